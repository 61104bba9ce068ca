/*
 * A user control that lets the logged-in cashier list, read, delete, compose and reply to messages
 * through MessagingManagement. The message list and the message editor share one area, and helper
 * methods switch their visibility and relabel the three buttons. The currentMode field decides
 * what each button click does in the Main, Read and Write states. Message IDs are recovered by
 * parsing the number before the first colon of the list entry text that ListMessages builds.
 */
using StoreClasses;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace FenvoTia.DashboardWidgets
{
    public partial class CommunicationBox : UserControl
    {
        /// <summary>
        /// Set by OpenMessage so that Delete in Read mode knows which message to remove; Send
        /// replaces it with each outgoing message.
        /// </summary>
        MessagingWrapper currMessage;
        clsMenuManager cmm;
        CommunicationBoxMode currentMode;
        /// <summary>
        /// Shared instance created in the constructor and used by every handler; ListMessages
        /// builds its own local instance instead.
        /// </summary>
        MessagingManagement mm;

        public enum CommunicationBoxMode
        {
            Main=0,
            Read=1,
            Write=2
        }
        /// <summary>
        /// The list is filled before the editor controls are hidden. "ALL EMPLOYEES" is added as
        /// the first recipient, ahead of each employee ID, and btnCompose_Click compares against
        /// that exact literal.
        /// </summary>
        public CommunicationBox(clsMenuManager mcmm)
        {
            InitializeComponent();
            cmm = mcmm;
            currentMode = CommunicationBoxMode.Main;
            mm = new MessagingManagement(cmm.CurrentStoreSettings.DatabaseServer);
            ListMessages();
            lblToFrom.Visible = false;
            cmbToFrom.Visible = false;
            rtbMessage.Visible = false;
            lstMessageList.Visible = true;
            EmployeeManagement em = new EmployeeManagement();
            cmbToFrom.Items.Add("ALL EMPLOYEES");
            em.GetAllEmployees().ForEach(z => cmbToFrom.Items.Add(z.EmployeeID));
        }

        /// <summary>
        /// Builds a new unread, undeleted message stamped with local time. To becomes the recipient
        /// EmployeeID, and the logged-in cashier is the sender.
        /// </summary>
        void Send(string To)
        {
            currMessage = new MessagingWrapper();
            currMessage.DateSent = DateTime.Now;
            currMessage.Deleted = false;
            currMessage.EmployeeID = To;
            currMessage.Message = rtbMessage.Text;
            currMessage.Sender = cmm.LoggedInCashier;
            currMessage.Unread = true;
            mm.SendMessage(currMessage);
        }

        /// <summary>
        /// Sends one separate copy per employee, so five employees yield five stored messages.
        /// </summary>
        void SendAll()
        {
            EmployeeManagement em = new EmployeeManagement();
            em.GetAllEmployees().ForEach(z => Send(z.EmployeeID));
        }

        /// <summary>
        /// Loads the message by ID and marks it read before showing it. The recipient box is
        /// disabled so the displayed sender cannot be edited.
        /// </summary>
        void OpenMessage(int messageid)
        {
            lstMessageList.Visible = false;
            rtbMessage.Visible = true;
            rtbMessage.ReadOnly = true;
            btnCompose.Text = "Reply";
            btnDelete.Text = "Delete";
            btnOpen.Text = "Back";
            lblToFrom.Visible = true;
            lblToFrom.Text = "From:";
            cmbToFrom.Visible = true;
            cmbToFrom.Enabled = false;
            MessagingWrapper msg = new MessagingWrapper(messageid);
            currMessage = msg;
            mm.MarkMessageRead(msg.MessageID);
            cmbToFrom.Text = msg.Sender;
            rtbMessage.Text = msg.Message;
        }

        /// <summary>
        /// Clears the text and the recipient and enables the recipient box, so btnCompose_Click's
        /// empty-recipient check applies until one is chosen.
        /// </summary>
        void NewMessage()
        {
            lstMessageList.Visible = false;
            rtbMessage.Visible = true;
            rtbMessage.ReadOnly = false;
            btnCompose.Text = "Send";
            btnDelete.Text = "Delete";
            btnOpen.Text = "Cancel";
            lblToFrom.Visible = true;
            rtbMessage.Text = "";
            cmbToFrom.Text = "";
            lblToFrom.Text = "To:";
            cmbToFrom.Text = "";
            cmbToFrom.Visible = true;
            cmbToFrom.Enabled = true;
        }

        /// <summary>
        /// Leaves cmbToFrom's text and disabled state as OpenMessage set them, so the reply goes to
        /// whatever that box holds.
        /// </summary>
        void ReplyToMessage()
        {
            lstMessageList.Visible = false;
            rtbMessage.Visible = true;
            rtbMessage.Text = "";
            rtbMessage.ReadOnly = false;
            btnCompose.Text = "Send";
            btnDelete.Text = "Delete";
            btnOpen.Text = "Cancel";
            lblToFrom.Text = "To:";
        }

        /// <summary>
        /// Only switches controls back and does not reload the list; callers that change stored
        /// data call ListMessages themselves.
        /// </summary>
        void ReturnToMainScreen()
        {
            lstMessageList.Visible = true;
            rtbMessage.Visible = false;
            btnCompose.Text = "Compose";
            btnDelete.Text = "Delete";
            btnOpen.Text = "Open";
            lblToFrom.Visible = false;
            cmbToFrom.Visible = false;
        }

        /// <summary>
        /// Each entry reads "ID: sender on short date". For an entry starting "42: ", Split(':')[0]
        /// gives "42", which the click handlers parse back to the ID.
        /// </summary>
        void ListMessages()
        {
            lstMessageList.Visible = true;
            lstMessageList.Items.Clear();
            MessagingManagement mm = new MessagingManagement(cmm.CurrentStoreSettings.DatabaseServer);
            List<MessagingWrapper> msgList = mm.GetAllMessagesForEmployee(cmm.LoggedInCashier);
            foreach(MessagingWrapper msg in msgList)
            {
                lstMessageList.Items.Add(msg.MessageID + ": " + msg.Sender + " on " + msg.DateSent.ToShortDateString());
            }

        }

        /// <summary>
        /// In Main mode this deletes the selected entry and does nothing if none is selected. In
        /// Read mode it deletes the open message. In Write mode it only discards the draft.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            switch (currentMode)
            {
                case CommunicationBoxMode.Main:
                    if (lstMessageList.SelectedIndex >= 0)
                    {
                        mm.MarkMessageDeleted(Int32.Parse(lstMessageList.SelectedItem.ToString().Split(':')[0]));
                        ListMessages();
                    }
                    break;
                case CommunicationBoxMode.Read:
                    mm.MarkMessageDeleted(currMessage.MessageID);
                    currentMode = CommunicationBoxMode.Main;
                    ListMessages();
                    ReturnToMainScreen();
                    break;
                case CommunicationBoxMode.Write:
                    ReturnToMainScreen();
                    currentMode = CommunicationBoxMode.Main;
                    break;
            }
        }

        private void btnCompose_Click(object sender, EventArgs e)
        {
            switch (currentMode)
            {
                case CommunicationBoxMode.Main:
                    NewMessage();
                    currentMode = CommunicationBoxMode.Write;
                    break;
                case CommunicationBoxMode.Read:
                    ReplyToMessage();
                    currentMode = CommunicationBoxMode.Write;
                    break;
                case CommunicationBoxMode.Write:
                    // This break leaves the switch with the mode still Write, so the draft stays
                    // on screen for a recipient to be chosen.
                    if (cmbToFrom.Text == "")
                    {
                        MessageBox.Show("Please Select an Employee To Send To");
                        break;
                    }
                    // The sentinel entry fans out through SendAll; any other text is treated as a
                    // single employee ID.
                    if (cmbToFrom.Text == "ALL EMPLOYEES")
                    {
                        SendAll();
                    }
                    else
                    {

                        Send(cmbToFrom.Text);
                    }

                    // The list is not reloaded here, so messages sent to the current cashier
                    // appear only after the next ListMessages call.
                    currentMode = CommunicationBoxMode.Main;
                    ReturnToMainScreen();
                    break;
            }
        }

        /// <summary>
        /// In Main mode this opens the selected entry, if any. In Read and Write modes the button
        /// is labelled Back or Cancel and returns to the list.
        /// </summary>
        private void btnOpen_Click(object sender, EventArgs e)
        {
            switch (currentMode)
            {
                case CommunicationBoxMode.Main:
                    if (lstMessageList.SelectedIndex >= 0)
                    {
                        OpenMessage(Int32.Parse(lstMessageList.SelectedItem.ToString().Split(':')[0]));
                        currentMode = CommunicationBoxMode.Read;
                    }
                    break;
                case CommunicationBoxMode.Read:
                    ReturnToMainScreen();
                    currentMode = CommunicationBoxMode.Main;
                    break;
                case CommunicationBoxMode.Write:
                    ReturnToMainScreen();
                    currentMode = CommunicationBoxMode.Main;
                    break;
            }
        }

        private void CommunicationBox_SizeChanged(object sender, EventArgs e)
        {
            this.ReviseLayout();
        }

        private void ReviseLayout()
        {
        }

        private void rtbMessage_TextChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Reuses the Open button's logic, so a double-click opens the selected message only in
        /// Main mode.
        /// </summary>
        private void lstMessageList_DoubleClick(object sender, EventArgs e)
        {
            btnOpen.PerformClick();
        }
    }
}

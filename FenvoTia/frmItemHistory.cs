/*
 * Shows one item's history as two report panels side by side, with mode-specific report panels
 * created by rdo*_CheckedChanged (sales, received, transfers-in or commerce-in) in the left host
 * and their counterparts (purchases, transfers-out or commerce-out) in the right. The form is
 * hosted inside another control rather than shown as a window. Each radio handler disposes both
 * current report panels and builds a new pair for its mode; New and Used also write 30/90/365-day
 * and total counts into the summary box. The resize handler keeps the two hosts splitting the
 * width. Pressing OK or Escape raises HistoryFinished, then disposes either this form or its
 * grandparent control.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using StoreClasses;
using Utilities;
using FenvoTia.DashboardWidgets;
using StoreClasses.Models;

namespace FenvoTia
{
    public partial class frmItemHistory : Form
    {
        /// <summary>
        /// When true, OK disposes Parent.Parent, the control two levels above this form, instead of
        /// the form itself.
        /// </summary>
        public bool CloseParentOnClose;
        clsMenuManager myMenuManager;
        private string ItemID;
        private string ItemName;

        /// <summary>
        /// Set after InitializeComponent; the resize handler does nothing while this is false.
        /// </summary>
        bool initialized;
        /// <summary>
        /// Raised by btnOK_Click with a null sender.
        /// </summary>
        public event HistoryFinishedHandler HistoryFinished;
        public delegate void HistoryFinishedHandler(object sender, EventArgs e);

        /// <summary>
        /// Escape is routed through the OK button, so it raises HistoryFinished and closes the same
        /// way a click does.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (keyData == Keys.Escape)
            {
                btnOK.PerformClick();
                return true;
            }

            return base.ProcessCmdKey(ref msg, keyData); // Let the parent do the rest
        }

        /// <summary>
        /// rp1 lives in panel1 and rp2 in panel2; every mode switch disposes and replaces both.
        /// </summary>
        ReportPanel rp1, rp2;

        /// <summary>
        /// The item's display name is looked up once through ItemWrapper and reused in every
        /// summary header.
        /// </summary>
        public frmItemHistory(ref clsMenuManager cmm, string mItemID, bool Close = false)
        {
            // Must be false so the form can be added as a child control of another container.
            TopLevel = false;
            myMenuManager = cmm;
            ItemID = mItemID;
            var t = new ItemWrapper(mItemID);
            ItemName = t.ItemName;
            
            InitializeComponent();
            CloseParentOnClose = Close;
            initialized = true;
            // The designer already checks rdoNew, so this assignment raises no CheckedChanged; the
            // New panels are therefore built explicitly below.
            rdoNew.Checked = true;

            if (rp1 != null)
                rp1.Dispose();

            rp1 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.NewSales);
            rp1.Parent = panel1;
            // Subtracting 2 and placing at (1,1) leaves a one-pixel margin on every side of the
            // host panel; a 494x556 panel1 gives a 492x554 report.
            rp1.Width = panel1.Width - 2;
            rp1.Height = panel1.Height - 2;
            rp1.Location = new Point(1, 1);

            if (rp2 != null)
                rp2.Dispose();

            rp2 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.NewPurchases);
            rp2.Parent = panel2;
            rp2.Width = panel2.Width - 2;
            rp2.Height = panel2.Height - 2;
            rp2.Location = new Point(1, 1);

            // The header is the name and ID, then one line per period from each panel's totals;
            // e.g. rp1.Quan30 = 5 and rp2.Quan30 = 12 gives "Last 30 Days:  5 Sold, 12 Bought".
            txtRecent.Text = ItemName + " (" + ItemID + ")" + Environment.NewLine;
            txtRecent.Text += "Last 30 Days:  " + rp1.Quan30.ToString() + " Sold, " + rp2.Quan30.ToString() + " Bought" + Environment.NewLine;
            txtRecent.Text += "Last 90 Days:  " + rp1.Quan90.ToString() + " Sold, " + rp2.Quan90.ToString() + " Bought" + Environment.NewLine;
            txtRecent.Text += "Last 365 Days:  " + rp1.Quan365.ToString() + " Sold, " + rp2.Quan365.ToString() + " Bought" + Environment.NewLine;
            txtRecent.Text += "Total:  " + rp1.QuanTotal.ToString() + " Sold, " + rp2.QuanTotal.ToString() + " Bought" + Environment.NewLine;

            // Overrides the RoyalBlue text colour set in the designer.
            txtRecent.ForeColor =Color.MidnightBlue;
            txtRecent.BackColor = Color.White;

            rdoNew.Focus();
        }

        /// <summary>
        /// Clears the menu manager's pending switch before completing it with true.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            myMenuManager.ClearSwitch();
            myMenuManager.CompleteSwitch(true);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Raised before disposal so subscribers run while this form and its parents still
            // exist.
            if (HistoryFinished != null)
                HistoryFinished(null, new EventArgs());

            if (CloseParentOnClose)
                this.Parent.Parent.Dispose();
            else
                this.Dispose();
        }

        /// <summary>
        /// CheckedChanged fires on both the radio being checked and the one being unchecked; the
        /// Checked test makes only the newly selected mode rebuild the panels.
        /// </summary>
        private void rdoNew_CheckedChanged(object sender, EventArgs e)
        {
            if (rdoNew.Checked)
            {
                if (rp1 != null)
                    rp1.Dispose();

                rp1 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.NewSales);
                rp1.Parent = panel1;
                rp1.Width = panel1.Width - 2;
                rp1.Height = panel1.Height - 2;
                rp1.Location = new Point(1, 1);

                if (rp2 != null)
                    rp2.Dispose();

                rp2 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.NewPurchases);
                rp2.Parent = panel2;
                rp2.Width = panel2.Width - 2;
                rp2.Height = panel2.Height - 2;
                rp2.Location = new Point(1, 1);

                txtRecent.Text = ItemName + " (" + ItemID + ")" + Environment.NewLine;
                txtRecent.Text += "Last 30 Days:  " + rp1.Quan30.ToString() + " Sold, " + rp2.Quan30.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Last 90 Days:  " + rp1.Quan90.ToString() + " Sold, " + rp2.Quan90.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Last 365 Days:  " + rp1.Quan365.ToString() + " Sold, " + rp2.Quan365.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Total:  " + rp1.QuanTotal.ToString() + " Sold, " + rp2.QuanTotal.ToString() + " Bought" + Environment.NewLine;
                txtRecent.ForeColor = Color.MidnightBlue;
                txtRecent.BackColor = Color.White;
            }
        }

        /// <summary>
        /// Same rebuild as New but with the used-item modes, and each new panel is invalidated to
        /// force a repaint.
        /// </summary>
        private void rdoUsed_CheckedChanged(object sender, EventArgs e)
        {
            if (rdoUsed.Checked)
            {
                if (rp1 != null)
                    rp1.Dispose();

                rp1 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.UsedSales);
                rp1.Parent = panel1;
                rp1.Width = panel1.Width - 2;
                rp1.Height = panel1.Height - 2;
                rp1.Location = new Point(1, 1);
                rp1.Invalidate();

                if (rp2 != null)
                    rp2.Dispose();

                rp2 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.UsedPurchases);
                rp2.Parent = panel2;
                rp2.Width = panel2.Width - 2;
                rp2.Height = panel2.Height - 2;
                rp2.Location = new Point(1, 1);
                rp2.Invalidate();

                txtRecent.Text = ItemName + " (" + ItemID + ")" + Environment.NewLine;
                txtRecent.Text += "Last 30 Days:  " + rp1.Quan30.ToString() + " Sold, " + rp2.Quan30.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Last 90 Days:  " + rp1.Quan90.ToString() + " Sold, " + rp2.Quan90.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Last 365 Days:  " + rp1.Quan365.ToString() + " Sold, " + rp2.Quan365.ToString() + " Bought" + Environment.NewLine;
                txtRecent.Text += "Total:  " + rp1.QuanTotal.ToString() + " Sold, " + rp2.QuanTotal.ToString() + " Bought" + Environment.NewLine;
                txtRecent.ForeColor = Color.MidnightBlue;
                txtRecent.BackColor = Color.White;
            }
        }

        /// <summary>
        /// Left shows transfers in and right transfers out; the summary box gets only the name and
        /// ID line, with no period counts.
        /// </summary>
        private void rdoTransfers_CheckedChanged(object sender, EventArgs e)
        {
            if (rdoTransfers.Checked)
            {
                if (rp1 != null)
                    rp1.Dispose();

                rp1 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.TransfersIn);
                rp1.Parent = panel1;
                rp1.Width = panel1.Width - 2;
                rp1.Height = panel1.Height - 2;
                rp1.Location = new Point(1, 1);

                if (rp2 != null)
                    rp2.Dispose();

                rp2 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.TransfersOut);
                rp2.Parent = panel2;
                rp2.Width = panel2.Width - 2;
                rp2.Height = panel2.Height - 2;
                rp2.Location = new Point(1, 1);

                txtRecent.Text = ItemName + " (" + ItemID + ")" + Environment.NewLine;
            }
        }

        /// <summary>
        /// Left shows commerce in and right commerce out; as with transfers, only the name and ID
        /// header is written.
        /// </summary>
        private void rdoEcommerce_CheckedChanged(object sender, EventArgs e)
        {
            if (rdoEcommerce.Checked)
            {
                if (rp1 != null)
                    rp1.Dispose();

                rp1 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.CommerceIn);
                rp1.Parent = panel1;
                rp1.Width = panel1.Width - 2;
                rp1.Height = panel1.Height - 2;
                rp1.Location = new Point(1, 1);

                if (rp2 != null)
                    rp2.Dispose();

                rp2 = new ReportPanel(myMenuManager, ItemID, ReportPanel.HistoryMode.CommerceOut);
                rp2.Parent = panel2;
                rp2.Width = panel2.Width - 2;
                rp2.Height = panel2.Height - 2;
                rp2.Location = new Point(1, 1);

                txtRecent.Text = ItemName + " (" + ItemID + ")" + Environment.NewLine;
            }
        }

        #region Resizing Parent
        /// <summary>
        /// Wired to ResizeEnd, ClientSizeChanged and SizeChanged, so it runs on any size change
        /// once initialized is set.
        /// </summary>
        private void frmItemHistory_ResizeEnd(object sender, EventArgs e)
        {
            if (initialized)
            {
                // Each host gets half the form width less 20, with integer division; at Width 1008
                // both become 484 wide and panel2 moves to x = 514.
                panel1.Width = this.Width / 2 - 20;
                panel2.Width = this.Width / 2- 20;
                panel2.Location = new Point(this.Width / 2 +10, 14);

                // Host heights follow their top/bottom anchors, so only the report panels need
                // resizing to keep the one-pixel margin.
                rp2.Width = panel2.Width - 2;
                rp2.Height = panel2.Height - 2;
                rp1.Width = panel1.Width - 2;
                rp1.Height = panel1.Height - 2;
            }
        }
        #endregion

    }
}

/*
 * Child form that arranges the cashier's dashboard widgets in a square grid inside DashboardPanel
 * and shows message, to-do and cashier labels in its status strip. The widget list is kept on the
 * shared clsMenuManager. If that list is empty, initializegrid loads it from the logged-in
 * cashier's saved dashboard, and every call then rebuilds all widgets from scratch. Load, panel
 * resize and resize-end all rebuild the grid, and each rebuild also refreshes the status labels
 * through SetLabels. Clicking the message or to-do label swaps DashboardPanel for MailPanel or
 * TasksPanel; the three panels overlap at the same location and size.
 */
using FenvoTia.DashboardWidgets;
using StoreClasses;
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    public partial class frmDashboard : Form
    {
        #region Message
        private clsMenuManager myMenuManager;
        private bool initialized = false;

        public frmDashboard(ref clsMenuManager cmm)
        {
            // Cleared before InitializeComponent so this form can be hosted inside another
            // container as a child control.
            TopLevel = false;
            InitializeComponent();
            TasksPanel.Visible = false;
            MailPanel.Visible = false;
            myMenuManager = cmm;
            myMenuManager.OnStartSwitch += new clsMenuManager.StartSwitchHandler(StartSwitch);
            // Set only after myMenuManager is assigned, so resize events raised while the designer
            // code sizes the panels do not start a grid rebuild.
            initialized = true;
            // A failure while building the labels during construction is swallowed, leaving the
            // designer's text; the later Load runs SetLabels again without this guard.
            try
            {
                SetLabels();
            }
            catch { }
        }

        private void SetLabels()
        {
            int Messages = CheckMessages();
            int Tasks = CheckTasks();
            txtMessages.Text = Messages == 1 ? "1 Message" : Messages.ToString() + " Messages";
            txtTasks.Text = Tasks == 1 ? "1 ToDo" : Tasks.ToString() + " ToDos";

            EmployeeWrapper ew = new EmployeeWrapper(myMenuManager.LoggedInCashier);
            // The blank test trims, but the substitution compares the raw names, so an empty name
            // becomes a single space while a whitespace-only name is kept as is; FirstName "A"
            // with an empty LastName gives "Cashier 5 - A" followed by two spaces.
            if (ew.FirstName.Trim() != "" || ew.LastName.Trim() != "")
                this.txtEmployee.Text = "Cashier " + ew.EmployeeID + " - " + (ew.FirstName == "" ? " " : ew.FirstName) + " " + (ew.LastName == "" ? " " : ew.LastName);
            else
                this.txtEmployee.Text = "Cashier " + ew.EmployeeID;
            // Set to RightToLeft.Yes after the text is written, overriding the designer's No for
            // these three labels.
            this.txtEmployee.RightToLeft = RightToLeft.Yes;
            this.txtMessages.RightToLeft = RightToLeft.Yes;
            this.txtTasks.RightToLeft = RightToLeft.Yes;
        }

        /// <summary>
        /// Answers the manager's switch request with ClearSwitch and then CompleteSwitch(true),
        /// without setting a PendingForm.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            myMenuManager.ClearSwitch();
            myMenuManager.CompleteSwitch(true);
        }

        private int CheckMessages()
        {
            // A fresh management object is created on each call and pointed at the current store's
            // database server; the count covers every message returned for the logged-in cashier.
            MessagingManagement mm = new MessagingManagement(myMenuManager.CurrentStoreSettings.DatabaseServer);
            return mm.GetAllMessagesForEmployee(myMenuManager.LoggedInCashier).Count();
        }

        private int CheckTasks()
        {
            // Same pattern as CheckMessages, applied to to-do items.
            TodoManagement tm = new TodoManagement(myMenuManager.CurrentStoreSettings.DatabaseServer);
            return tm.GetAllTodosForEmployee(myMenuManager.LoggedInCashier).Count();
        }

        #endregion Message

        private void btnLeftPanel_Click(object sender, EventArgs e)
        {
        }

        private void frmDashboard_Load(object sender, EventArgs e)
        {
            // Builds the grid once when the form loads; later rebuilds come from the resize
            // handlers.
            initializegrid();
        }

        /// <summary>
        /// Initializes the grid
        /// </summary>
        private void initializegrid()
        {
            SetLabels();
            // The controls are copied to a list, then removed, then disposed, because disposing a
            // child removes it from the live collection that a loop would be walking.
            var oldWidgets = this.DashboardPanel.Controls.Cast<Control>().ToList();
            this.DashboardPanel.Controls.Clear();
            foreach (Control c in oldWidgets) c.Dispose();
            // An empty manager list means nothing is loaded yet; the saved values are converted
            // one by one to WidgetTypes and kept on the manager for later rebuilds.
            if (myMenuManager.DashboardWidgets.Count == 0)
            {
                var emp = new EmployeeWrapper(myMenuManager.LoggedInCashier);
                myMenuManager.DashboardWidgets = emp.GetDashboard().ConvertAll(z => (WidgetTypes)z);
            }

            int nWidgets = myMenuManager.DashboardWidgets.Count;
            // If the list is still empty after loading, the panel stays blank, and the next
            // rebuild tries the saved dashboard again.
            if (nWidgets == 0)
            {
                return;
            }
            // Example: 5 widgets give ceil(sqrt 5) = 3, a 3 by 3 grid; on a 1002 by 618 panel each
            // cell is 334 by 206, and the cells fill row by row.
            int GridDim = (int)Math.Ceiling(Math.Sqrt(nWidgets));
            int yStart = 0, xStart = 0;
            int RowHeight = DashboardPanel.Height / GridDim;
            int ColWidth = DashboardPanel.Width / GridDim;
            // A panel shorter or narrower than GridDim pixels gives a zero cell size, so no
            // widgets are built.
            if (RowHeight == 0 || ColWidth == 0) { return; }

            foreach (WidgetTypes w in myMenuManager.DashboardWidgets)
            {
                switch (w)
                {
                    case WidgetTypes.LastItemsSold:
                        ReportPanel last = new ReportPanel(myMenuManager, WidgetTypes.LastItemsSold);
                        // Each widget is 4 pixels smaller than its cell and offset by 2, leaving a
                        // 4-pixel gap between neighbours; in the example above the third widget
                        // sits at (670, 2) and measures 330 by 202.
                        last.Height = RowHeight - 4;
                        last.Width = ColWidth - 4;
                        last.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(last);
                        break;

                    case WidgetTypes.Messaging:
                        CommunicationBox cb = new CommunicationBox(myMenuManager);
                        cb.Height = RowHeight - 4;
                        cb.Width = ColWidth - 4;
                        cb.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(cb);
                        break;

                    case WidgetTypes.RecentTrades:
                        ReportPanel rt = new ReportPanel(myMenuManager, WidgetTypes.RecentTrades);
                        rt.Height = RowHeight - 4;
                        rt.Width = ColWidth - 4;
                        rt.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(rt);
                        break;

                    case WidgetTypes.SalesReport:
                        BarGraphPanel rs = new BarGraphPanel(myMenuManager, WidgetTypes.SalesReport);
                        rs.Height = RowHeight - 4;
                        rs.Width = ColWidth - 4;
                        rs.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(rs);
                        break;

                    case WidgetTypes.ScheduleDisplay:
                        ReportPanel sd = new ReportPanel(myMenuManager, WidgetTypes.ScheduleDisplay);
                        sd.Height = RowHeight - 4;
                        sd.Width = ColWidth - 4;
                        sd.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(sd);
                        break;

                    case WidgetTypes.SpecialOrders:
                        ReportPanel so = new ReportPanel(myMenuManager, WidgetTypes.SpecialOrders);
                        so.Height = RowHeight - 4;
                        so.Width = ColWidth - 4;
                        so.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(so);
                        break;

                    case WidgetTypes.Todo:
                        ToDo td = new ToDo(myMenuManager);
                        td.Height = RowHeight - 4;
                        td.Width = ColWidth - 4;
                        td.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(td);
                        break;

                    case WidgetTypes.TopCustomers:
                        BarGraphPanel tc = new BarGraphPanel(myMenuManager, WidgetTypes.TopCustomers);
                        tc.Height = RowHeight - 4;
                        tc.Width = ColWidth - 4;
                        tc.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(tc);
                        break;

                    case WidgetTypes.TopItemsSold:
                        BarGraphPanel ts = new BarGraphPanel(myMenuManager, WidgetTypes.TopItemsSold);
                        ts.Height = RowHeight - 4;
                        ts.Width = ColWidth - 4;
                        ts.Location = new Point(2 + xStart * ColWidth, 2 + yStart * RowHeight);
                        this.DashboardPanel.Controls.Add(ts);
                        break;
                }

                // Move to the next position
                xStart++;
                // The cell advances even for a type with no case above, which leaves that cell
                // empty; after GridDim columns the position wraps to the next row.
                if (xStart == GridDim)
                {
                    xStart = 0;
                    yStart++;
                }
            }
        }

        /// <summary>
        /// Same ClearSwitch and CompleteSwitch pair as StartSwitch, with PendingForm set between
        /// the two calls to the layout form's name.
        /// </summary>
        private void btnDashboardSettings_Click(object sender, EventArgs e)
        {
            myMenuManager.ClearSwitch();
            myMenuManager.PendingForm = "frmDashboardLayout";
            myMenuManager.CompleteSwitch(true);
        }

        /// <summary>
        /// DashboardPanel is anchored on all sides, so it resizes with the form and every size
        /// change rebuilds all widgets; initialized blocks these rebuilds during construction.
        /// </summary>
        private void DashboardPanel_Resize(object sender, EventArgs e)
        {
            if (initialized)
            {
                initializegrid();
            }
        }

        /// <summary>
        /// Rebuilds once more when the user finishes resizing the form.
        /// </summary>
        private void frmDashboard_ResizeEnd(object sender, EventArgs e)
        {
            if (initialized)
            {
                initializegrid();
            }
        }

        private void txtMessages_Click(object sender, EventArgs e)
        {
            // Toggle: a second click returns to the dashboard; otherwise a new CommunicationBox
            // replaces whatever MailPanel held, and the tasks view is hidden.
            if (MailPanel.Visible == true)
            {
                MailPanel.Visible = false;
                DashboardPanel.Visible = true;
            }
            else
            {
                TasksPanel.Visible = false;
                DashboardPanel.Visible = false;

                CommunicationBox cb = new CommunicationBox(myMenuManager)
                {
                    Dock = DockStyle.Fill,
                    Location = new Point(2, 2),
                };

                MailPanel.Visible = true;
                MailPanel.Controls.Clear();
                cb.Height = MailPanel.Height - 4;
                cb.Width = MailPanel.Width - 4;

                MailPanel.Controls.Add(cb);
                // Needed because the three panels overlap at the same location and size, so
                // MailPanel must be on top to be seen.
                MailPanel.BringToFront();
            }
            // The counts are refreshed after either direction of the toggle.
            SetLabels();
        }

        private void txtTasks_Click(object sender, EventArgs e)
        {
            // Same toggle as txtMessages_Click for to-do items; when shown, TasksPanel is docked
            // to fill the form and MailPanel is hidden.
            if (TasksPanel.Visible == true)
            {
                TasksPanel.Visible = false;
                DashboardPanel.Visible = true;
            }
            else
            {
                DashboardPanel.Visible = false;

                ToDo td = new ToDo(myMenuManager)
                {
                    Dock = DockStyle.Fill,
                    Location = new Point(2, 2),
                };
                TasksPanel.Dock = DockStyle.Fill;
                MailPanel.Visible = false;
                TasksPanel.Controls.Clear();
                TasksPanel.Controls.Add(td);
                TasksPanel.Visible = true;
            }
            // Refreshes the counts so they reflect any change made in the to-do view.
            SetLabels();
        }
    }
}

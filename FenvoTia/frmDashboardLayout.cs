/*
 * Lets the logged-in cashier pick and order dashboard widgets inside the menu manager's host. The
 * constructor gives an OrderedChoice every WidgetTypes value plus the cashier's saved layout. Save
 * stores the choice through EmployeeWrapper and copies it into the menu manager. Save and Cancel
 * both leave through BackToDashboard.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;
using FenvoTia.DashboardWidgets;

namespace FenvoTia
{
    /// <summary>
    /// Chooses the cashier's dashboard widgets and their order (EmployeeDashboards), then goes
    /// back to the dashboard.
    /// </summary>
    public partial class frmDashboardLayout : Form
    {
        clsMenuManager myMenuManager;
        EmployeeWrapper ew;
        OrderedChoice widgets;

        public frmDashboardLayout(ref clsMenuManager cmm)
        {
            // A non-top-level form can be added to another control, which is how it is hosted.
            TopLevel = false;
            myMenuManager = cmm;
            ew = new EmployeeWrapper(cmm.LoggedInCashier);
            // The saved layout comes back as ints, so each is cast to WidgetTypes and then boxed
            // to match the enum values the control holds.
            widgets = new OrderedChoice(Enum.GetValues(typeof(WidgetTypes)).Cast<object>(), ew.GetDashboard().Select(w => (object)(WidgetTypes)w)) { Location = new System.Drawing.Point(12, 12), Name = "widgets" };
            Controls.Add(widgets);
            FormFields.AddButton(this, "btnSave", "Save", 12, 390, btnSave_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 132, 390, (s, e) => BackToDashboard());
            Name = "frmDashboardLayout";
            Text = "Dashboard Layout";
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            var chosen = widgets.Chosen.Cast<WidgetTypes>().ToList();
            if (!ew.SaveDashboardLayout(chosen.Select(w => (int)w).ToList()))
            {
                MessageBox.Show("The dashboard layout could not be saved.", "FenvoTia");
                return;
            }
            // This runs only after a successful save, so a failed save leaves the menu manager's
            // widget list as it was.
            myMenuManager.DashboardWidgets = chosen;
            BackToDashboard();
        }

        private void BackToDashboard()
        {
            // The pending form is set between ClearSwitch and CompleteSwitch, so the switch lands
            // on frmDashboard.
            myMenuManager.ClearSwitch();
            myMenuManager.PendingForm = "frmDashboard";
            myMenuManager.CompleteSwitch(true);
        }
    }
}

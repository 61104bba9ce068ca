/*
 * Lets the logged-in cashier choose and order the inventory grid's columns from ItemWrapper's
 * property names, with the cashier's saved columns chosen to start with. Save stores the chosen
 * names through EmployeeWrapper and returns to the inventory lookup through the menu manager.
 * Cancel returns without saving, and a failed save keeps this screen open.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Chooses the columns of the cashier's inventory grid and their order (EmployeeItemGrids),
    /// then goes back to the inventory lookup.
    /// </summary>
    public partial class frmItemGridLayout : Form
    {
        clsMenuManager myMenuManager;
        EmployeeWrapper ew;
        OrderedChoice columns;

        public frmItemGridLayout(ref clsMenuManager cmm)
        {
            // With TopLevel false the form can be placed inside another control as a screen
            // instead of opening as its own window.
            TopLevel = false;
            myMenuManager = cmm;
            ew = new EmployeeWrapper(cmm.LoggedInCashier);
            string[] fields = typeof(ItemWrapper).GetProperties().Select(p => p.Name).ToArray();
            // Saved names that are not ItemWrapper properties are dropped, and the saved order is
            // kept: a saved list Price, Foo, Title starts with Price and Title chosen.
            columns = new OrderedChoice(fields, ew.GetItemGrid().Where(f => fields.Contains(f))) { Location = new System.Drawing.Point(12, 12), Name = "columns" };
            Controls.Add(columns);
            FormFields.AddButton(this, "btnSave", "Save", 12, 390, btnSave_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 132, 390, (s, e) => BackToLookup());
            Name = "frmItemGridLayout";
            Text = "Item Grid Layout";
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Chosen items are cast to string before saving, so a false result shows the message
            // and skips the return to the lookup.
            if (!ew.SaveItemGridLayout(columns.Chosen.Cast<string>().ToList()))
            {
                MessageBox.Show("The grid layout could not be saved.", "FenvoTia");
                return;
            }
            BackToLookup();
        }

        private void BackToLookup()
        {
            myMenuManager.ClearSwitch();
            myMenuManager.PendingForm = "frmInventoryLookup";
            myMenuManager.CompleteSwitch(true);
        }
    }
}

/*
 * An embedded screen that collects add-on item IDs in a list and, on Save, writes a Modifiers row
 * for every pair of found item and listed add-on that is not stored yet. The items come from
 * ItemManagement.GetItems with the filter given at construction. Save and Cancel both end in
 * Finish, which raises AddOnFinished and then disposes the form, so a host must react to the event
 * instead of reusing the form.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Sets the add-on items (Modifiers rows) offered with every item the lookup's search found.
    /// </summary>
    public partial class frmAddons : Form
    {
        public delegate void AddOnFinishedHandler(object sender, EventArgs e);
        public event AddOnFinishedHandler AddOnFinished;

        clsMenuManager myMenuManager;
        ItemFilter filter;
        TextBox txtItemID;
        ListBox lstAddons;

        public frmAddons(ref clsMenuManager cmm, ItemFilter Filter)
        {
            // TopLevel is false so the form can be placed inside another control instead of
            // opening as its own window.
            TopLevel = false;
            myMenuManager = cmm;
            filter = Filter;
            int y = 12;
            txtItemID = FormFields.Add(this, "Add-on item ID", new TextBox() { Name = "txtItemID" }, ref y);
            // At x = 400 the button sits just right of the first row, whose control spans 170 to
            // at least 390.
            FormFields.AddButton(this, "btnAdd", "Add", 400, 10, btnAdd_Click);
            lstAddons = FormFields.Add(this, "Add-on items", new ListBox() { Name = "lstAddons", Height = 200 }, ref y);
            FormFields.AddButton(this, "btnRemove", "Remove", 400, lstAddons.Top, (s, e) => { if (lstAddons.SelectedItem != null) lstAddons.Items.Remove(lstAddons.SelectedItem); });
            // By now FormFields.Add has moved y below the add-on list, so Save and Cancel end up
            // under it.
            FormFields.AddButton(this, "btnSave", "Save", 170, y + 8, btnSave_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (s, e) => Finish());
            FormBorderStyle = FormBorderStyle.None;
            Name = "frmAddons";
            Text = "Add-on Items";
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            string id = txtItemID.Text.Trim();
            // Blank and repeated IDs are ignored without a message. Trimming happens first, so " A
            // " repeats "A", and repeats never reach the inventory lookup.
            if (id == "" || lstAddons.Items.Contains(id))
                return;
            if (!new ItemManagement().ItemExists(id))
            {
                MessageBox.Show("Item " + id + " is not in inventory.", "FenvoTia");
                return;
            }
            lstAddons.Items.Add(id);
            txtItemID.Text = "";
        }

        /// <summary>
        /// Adds each listed add-on to every item found; add-ons an item already has stay once.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            // Cast<string> holds because btnAdd only ever adds strings to this list.
            List<string> addons = lstAddons.Items.Cast<string>().ToList();
            var db = EntityUtility.getEntities();
            foreach (string item in new ItemManagement().GetItems(filter))
            {
                foreach (string addon in addons)
                {
                    // An item is never made its own add-on. Each new row takes the store from the
                    // station settings.
                    if (addon != item && !db.Modifiers.Any(m => m.ItemNum == item && m.Modifier_ItemNum == addon))
                        db.Modifiers.Add(new StoreClasses.Models.Modifier() { ItemNum = item, Modifier_ItemNum = addon, Store_ID = myMenuManager.StationSettings.Store_ID });
                }
            }
            // All new rows are saved in one call, and Finish runs only after it returns.
            db.SaveChanges();
            Finish();
        }

        private void Finish()
        {
            // The event is raised with a null sender rather than the form.
            if (AddOnFinished != null)
                AddOnFinished(null, new EventArgs());
            // Disposing after raising the event means handlers run while the form still exists.
            Dispose();
        }
    }
}

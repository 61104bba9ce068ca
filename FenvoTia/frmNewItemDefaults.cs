/*
 * Edits the station's new-item defaults held in the menu manager's StationSettings. Each default
 * gets a value control and its own "Use" checkbox, all filled from the current settings. The
 * constructor builds the rows top to bottom with a running y. Save copies the controls back onto
 * the same StationWrapper object and persists it. A successful Save and Cancel both end in Finish,
 * which raises DefaultsFinished and disposes the form; the form is borderless and not top-level,
 * so it is hosted inside another container.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Sets this station's defaults for new items (department, category, vendor, price, cost,
    /// retail price), each with its own switch, as QuickImportUtility applies them.
    /// </summary>
    public partial class frmNewItemDefaults : Form
    {
        /// <summary>
        /// Same shape as EventHandler; subscribers are told the form is done, whether it was saved
        /// or cancelled.
        /// </summary>
        public delegate void DefaultsFinishedHandler(object sender, EventArgs e);
        public event DefaultsFinishedHandler DefaultsFinished;

        /// <summary>
        /// Gives access to StationSettings, which is read in the constructor and written back in
        /// btnSave_Click.
        /// </summary>
        clsMenuManager myMenuManager;
        CheckBox chkUseDefaults, chkDepartment, chkCategory, chkVendor, chkPrice, chkCost, chkRetail;
        ComboBox cboDepartment, cboCategory, cboVendor;
        NumericUpDown numPrice, numCost, numRetail;

        /// <summary>
        /// The three lists fill the combo boxes, and the stored IDs in StationSettings pick which
        /// entry starts selected.
        /// </summary>
        public frmNewItemDefaults(ref clsMenuManager cmm, List<CategoryWrapper> cats, List<DepartmentWrapper> depts, List<VendorWrapper> vendors)
        {
            // Not top-level, so the caller must place it inside another control instead of showing
            // it as a window.
            TopLevel = false;
            myMenuManager = cmm;
            StationWrapper s = cmm.StationSettings;
            // Running vertical position: each FormFields.Add gets y by reference, so the next row
            // is placed from the updated value.
            int y = 12;
            chkUseDefaults = FormFields.Add(this, "Use defaults", new CheckBox() { Name = "chkUseDefaults", Checked = s.UseDefaults }, ref y);
            // Switch is called before the matching Add, so its checkbox takes the y of the row
            // that Add then places.
            chkDepartment = Switch("Department", s.UseDefaultDepartment, y);
            // The stored department ID is matched case-insensitively, so "dept1" selects "DEPT1";
            // no match gives null as the initial choice.
            cboDepartment = FormFields.Add(this, "Department", FormFields.List(depts, depts.FirstOrDefault(d => string.Equals(d.DepartmentID, s.DefDept_ID, StringComparison.CurrentCultureIgnoreCase))), ref y);
            chkCategory = Switch("Category", s.UseDefaultCategory, y);
            cboCategory = FormFields.Add(this, "Category", FormFields.List(cats, cats.FirstOrDefault(c => string.Equals(c.CategoryID, s.DefCat_ID, StringComparison.CurrentCultureIgnoreCase))), ref y);
            chkVendor = Switch("Vendor", s.UseDefaultVendor1, y);
            cboVendor = FormFields.Add(this, "Vendor", FormFields.List(vendors, vendors.FirstOrDefault(v => string.Equals(v.VendorNumber, s.DefVendor_Number, StringComparison.CurrentCultureIgnoreCase))), ref y);
            chkPrice = Switch("Price", s.UseDefaultPrice, y);
            numPrice = FormFields.Add(this, "Price", FormFields.Number(100000, 2, (decimal)s.DefPrice), ref y);
            chkCost = Switch("Cost", s.UseDefaultCost, y);
            numCost = FormFields.Add(this, "Cost", FormFields.Number(100000, 2, (decimal)s.DefCost), ref y);
            chkRetail = Switch("Retail", s.UseDefaultRetailPrice, y);
            numRetail = FormFields.Add(this, "Retail price", FormFields.Number(100000, 2, (decimal)s.DefRetail_Price), ref y);
            FormFields.AddButton(this, "btnSave", "Save", 170, y + 8, btnSave_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (o, e) => Finish());
            FormBorderStyle = FormBorderStyle.None;
            Name = "frmNewItemDefaults";
            Text = "New Item Defaults";
        }

        /// <summary>
        /// The "use this default" box to the right of the row at y.
        /// </summary>
        private CheckBox Switch(string Field, bool Value, int y)
        {
            // Fixed x of 400 puts every switch in one column to the right of the fields; only y
            // differs per row.
            CheckBox c = new CheckBox() { Name = "chkUse" + Field, Text = "Use", Checked = Value, Location = new System.Drawing.Point(400, y), AutoSize = true };
            Controls.Add(c);
            return c;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Writes straight into the shared StationWrapper instance, so other holders of
            // StationSettings see the new values even before the save.
            StationWrapper s = myMenuManager.StationSettings;
            s.UseDefaults = chkUseDefaults.Checked;
            s.UseDefaultDepartment = chkDepartment.Checked;
            // With no department selected, the ?? keeps the previous ID: a stored "D1" stays "D1"
            // rather than becoming null.
            s.DefDept_ID = (cboDepartment.SelectedItem as DepartmentWrapper)?.DepartmentID ?? s.DefDept_ID;
            s.UseDefaultCategory = chkCategory.Checked;
            s.DefCat_ID = (cboCategory.SelectedItem as CategoryWrapper)?.CategoryID ?? s.DefCat_ID;
            s.UseDefaultVendor1 = chkVendor.Checked;
            s.DefVendor_Number = (cboVendor.SelectedItem as VendorWrapper)?.VendorNumber ?? s.DefVendor_Number;
            s.UseDefaultPrice = chkPrice.Checked;
            // The controls hold decimals while the settings hold doubles, hence the casts both
            // here and in the constructor.
            s.DefPrice = (double)numPrice.Value;
            s.UseDefaultCost = chkCost.Checked;
            s.DefCost = (double)numCost.Value;
            s.UseDefaultRetailPrice = chkRetail.Checked;
            s.DefRetail_Price = (double)numRetail.Value;
            // On failure the form stays open so the user can retry; the values already written
            // into s stay in memory.
            if (!s.SaveOrUpdate())
            {
                MessageBox.Show("The defaults could not be saved.", "FenvoTia");
                return;
            }
            Finish();
        }

        private void Finish()
        {
            // Raised with a null sender before Dispose, so handlers run while the form still
            // exists.
            if (DefaultsFinished != null)
                DefaultsFinished(null, new EventArgs());
            Dispose();
        }
    }
}

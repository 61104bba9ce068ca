/*
 * Shows an item's fields in a generated form, writes the edits back into the ItemWrapper passed
 * in, and saves it. DialogResult.OK is set only when the save succeeds. The constructor builds the
 * controls from the item and lookup lists, locks the ID unless the item is new, and disables Save
 * in read-only mode. Save requires an ID and a name, and rejects a new item whose ID is already in
 * inventory.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Edits one item (a new or imported one, or one in stock): its IDs, name, department,
    /// category, vendor, prices, costs and quantities. OK saves the item.
    /// </summary>
    public partial class frmInventoryEdit : Form
    {
        clsMenuManager myMenuManager;
        ItemWrapper item;
        bool NewItem;
        TextBox txtItemID, txtItemName, txtDescription;
        ComboBox cboDepartment, cboCategory, cboVendor;
        NumericUpDown numNewPrice, numUsedPrice, numNewCost, numNewInStock, numUsedInStock;
        Button btnOK, btnCancel;

        public frmInventoryEdit(ref clsMenuManager cmm, ItemWrapper Item, List<CategoryWrapper> cats, List<DepartmentWrapper> depts, List<VendorWrapper> vendors, bool New, bool ReadOnly)
        {
            myMenuManager = cmm;
            item = Item;
            NewItem = New;
            // The controls are filled from item, so item must be assigned before this call.
            InitializeComponent(cats, depts, vendors);
            // The ID can be typed only for a new item, so an existing item's key cannot be changed
            // here.
            txtItemID.ReadOnly = !New;
            btnOK.Enabled = !ReadOnly;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (txtItemID.Text.Trim() == "" || txtItemName.Text.Trim() == "")
            {
                MessageBox.Show("An item needs an ID and a name.", "FenvoTia");
                return;
            }
            if (NewItem && new ItemManagement().ItemExists(txtItemID.Text.Trim()))
            {
                MessageBox.Show("Item " + txtItemID.Text.Trim() + " is already in inventory.", "FenvoTia");
                return;
            }
            // The wrapper is updated before saving, so if the save fails it still holds the edited
            // values.
            item.ItemID = txtItemID.Text.Trim();
            item.ItemName = txtItemName.Text.Trim();
            item.ItemDesc1 = txtDescription.Text;
            // With no department chosen, for example when the stored ID matched no list entry, the
            // item keeps its previous department.
            item.DepartmentID = (cboDepartment.SelectedItem as DepartmentWrapper)?.DepartmentID ?? item.DepartmentID;
            item.CategoryID = (cboCategory.SelectedItem as CategoryWrapper)?.CategoryID ?? item.CategoryID;
            item.VendorNumber = (cboVendor.SelectedItem as VendorWrapper)?.VendorNumber ?? item.VendorNumber;
            item.NewPrice = numNewPrice.Value;
            // A null UsedPrice appears as 0 in its box, so saving writes 0 back.
            item.UsedPrice = numUsedPrice.Value;
            item.NewCost = numNewCost.Value;
            // The boxes hold decimals and the item keeps stock as doubles, hence the casts.
            item.NewInStock = (double)numNewInStock.Value;
            item.UsedInStock = (double)numUsedInStock.Value;
            if (item.SaveOrUpdate())
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                MessageBox.Show("The item could not be saved.", "FenvoTia");
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void InitializeComponent(List<CategoryWrapper> cats, List<DepartmentWrapper> depts, List<VendorWrapper> vendors)
        {
            int y = 12;
            txtItemID = FormFields.Add(this, "Item ID", new TextBox() { Name = "txtItemID", Text = item.ItemID }, ref y);
            txtItemName = FormFields.Add(this, "Name", new TextBox() { Name = "txtItemName", Text = item.ItemName }, ref y);
            txtDescription = FormFields.Add(this, "Description", new TextBox() { Name = "txtDescription", Text = item.ItemDesc1 }, ref y);
            cboDepartment = FormFields.Add(this, "Department", FormFields.List(depts, depts.FirstOrDefault(d => string.Equals(d.DepartmentID, item.DepartmentID, StringComparison.CurrentCultureIgnoreCase))), ref y);
            cboCategory = FormFields.Add(this, "Category", FormFields.List(cats, cats.FirstOrDefault(c => string.Equals(c.CategoryID, item.CategoryID, StringComparison.CurrentCultureIgnoreCase))), ref y);
            cboVendor = FormFields.Add(this, "Vendor", FormFields.List(vendors, vendors.FirstOrDefault(v => string.Equals(v.VendorNumber, item.VendorNumber, StringComparison.CurrentCultureIgnoreCase))), ref y);
            numNewPrice = FormFields.Add(this, "New Price", FormFields.Number(100000, 2, item.NewPrice), ref y);
            numUsedPrice = FormFields.Add(this, "Used Price", FormFields.Number(100000, 2, item.UsedPrice ?? 0), ref y);
            numNewCost = FormFields.Add(this, "New Cost", FormFields.Number(100000, 2, item.NewCost), ref y);
            numNewInStock = FormFields.Add(this, "New In Stock", FormFields.Number(1000000, 0, (decimal)item.NewInStock), ref y);
            numUsedInStock = FormFields.Add(this, "Used In Stock", FormFields.Number(1000000, 0, (decimal)(item.UsedInStock ?? 0)), ref y);
            btnOK = FormFields.AddButton(this, "btnOK", "Save", 170, y + 8, btnOK_Click);
            btnCancel = FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, btnCancel_Click);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new System.Drawing.Size(420, y + 50);
            Name = "frmInventoryEdit";
            Text = "Item";
        }
    }
}

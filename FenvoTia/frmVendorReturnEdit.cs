/*
 * Edits one vendor return header and its item lines, then writes them to the Ret_Summary and
 * Ret_Details tables. The constructor fills the fields from the VendorReturnWrapper and binds its
 * Items through a BindingList to the grid. Add Item scans an item and appends a line priced at its
 * new cost. Save upserts the header and rebuilds the detail rows in one SaveChanges. Save and
 * Cancel both end in Finish, which raises EditFinished and disposes the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Edits one vendor return: vendor, reference, shipping, instructions, its lines (item, new or
    /// used, quantity, cost, vendor part number) and whether it is closed. Save writes Ret_Summary
    /// and Ret_Details.
    /// </summary>
    public partial class frmVendorReturnEdit : Form
    {
        /// <summary>
        /// Raised with a null sender both after a save and on Cancel.
        /// </summary>
        public event EventHandler EditFinished;

        clsMenuManager myMenuManager;
        VendorReturnWrapper ret;
        ComboBox cboVendor;
        TextBox txtReference, txtShipVia, txtTerms, txtInstructions, txtItemID;
        CheckBox chkClosed;
        DataGridView dgvItems;
        /// <summary>
        /// Grid edits and Add Item go through this list; Save reads its rows.
        /// </summary>
        BindingList<VendorReturnItem> items;

        public frmVendorReturnEdit(VendorReturnWrapper Return, ref clsMenuManager cmm, bool New)
        {
            myMenuManager = cmm;
            ret = Return;
            items = new BindingList<VendorReturnItem>(ret.Items);
            List<VendorWrapper> vendors = new VendorManagement().GetAllVendors(cmm.StationSettings.ShowVendorsbyDescription);
            int y = 12;
            FormFields.Add(this, "Return", new Label() { Name = "lblReturn", Text = ret.VendorReturnID.ToString() + (New ? " (new)" : ""), AutoSize = true }, ref y);
            // The return's vendor is matched case-insensitively; no match leaves no vendor chosen,
            // which Save refuses.
            cboVendor = FormFields.Add(this, "Vendor", FormFields.List(vendors, vendors.FirstOrDefault(v => string.Equals(v.VendorNumber, ret.VendorID, StringComparison.CurrentCultureIgnoreCase))), ref y);
            cboVendor.Name = "cboVendor";
            txtReference = FormFields.Add(this, "Reference", new TextBox() { Name = "txtReference", Text = ret.Reference }, ref y);
            txtShipVia = FormFields.Add(this, "Ship via", new TextBox() { Name = "txtShipVia", Text = ret.ShipVia }, ref y);
            txtTerms = FormFields.Add(this, "Terms", new TextBox() { Name = "txtTerms", Text = ret.Terms }, ref y);
            txtInstructions = FormFields.Add(this, "Instructions", new TextBox() { Name = "txtInstructions", Text = ret.Instructions }, ref y);
            // Status "C" means closed; any other value starts unchecked.
            chkClosed = FormFields.Add(this, "Closed", new CheckBox() { Name = "chkClosed", Checked = ret.Status == "C" }, ref y);
            txtItemID = FormFields.Add(this, "Add item ID", new TextBox() { Name = "txtItemID" }, ref y);
            FormFields.AddButton(this, "btnAddItem", "Add Item", 400, txtItemID.Top - 2, btnAddItem_Click);
            // User row-adding is off, so lines come only from Add Item.
            dgvItems = new DataGridView() { Name = "dgvItems", Location = new System.Drawing.Point(12, y), Size = new System.Drawing.Size(700, 220), AllowUserToAddRows = false, DataSource = items, Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            Controls.Add(dgvItems);
            y += 230;
            FormFields.AddButton(this, "btnSave", "Save", 170, y, btnSave_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 290, y, (s, e) => Finish());
            FormBorderStyle = FormBorderStyle.None;
            Name = "frmVendorReturnEdit";
            Text = "Vendor Return";
        }

        private void btnAddItem_Click(object sender, EventArgs e)
        {
            // Only the first match is used when the scan finds several items.
            List<ItemWrapper> found = new ItemManagement().ScanItem(txtItemID.Text.Trim(), false, false);
            if (found == null || found.Count == 0)
            {
                MessageBox.Show("Item " + txtItemID.Text.Trim() + " is not in inventory.", "FenvoTia");
                return;
            }
            ItemWrapper i = found[0];
            VendorWrapper vendor = cboVendor.SelectedItem as VendorWrapper;
            // With no vendor chosen yet, the item's own vendor number decides which part number is
            // taken.
            string vendorNumber = vendor == null ? i.VendorNumber : vendor.VendorNumber;
            items.Add(new VendorReturnItem()
            {
                ItemID = i.ItemID,
                Name = i.ItemName,
                Description = i.ItemDesc1,
                QuantityReturned = 1,
                CostPer = i.NewCost,
                VendorPartNumber = string.Equals(i.VendorNumber2, vendorNumber, StringComparison.CurrentCultureIgnoreCase) ? i.VendorPartNumber2
                    : string.Equals(i.VendorNumber3, vendorNumber, StringComparison.CurrentCultureIgnoreCase) ? i.VendorPartNumber3 : i.VendorPartNumber1
            });
            txtItemID.Text = "";
        }

        /// <summary>
        /// Writes the header and replaces the lines with those shown.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            VendorWrapper vendor = cboVendor.SelectedItem as VendorWrapper;
            if (vendor == null)
            {
                MessageBox.Show("Choose the vendor.", "FenvoTia");
                return;
            }
            // Commits a cell still being edited so its value is in items before totals and rows
            // are built.
            dgvItems.EndEdit();
            var db = EntityUtility.getEntities();
            // Looks up the header by return number; a new one takes the return's creation date.
            StoreClasses.Models.Ret_Summary s = db.Ret_Summary.FirstOrDefault(z => z.Ret_Number == ret.VendorReturnID);
            if (s == null)
            {
                s = new StoreClasses.Models.Ret_Summary() { Ret_Number = ret.VendorReturnID, DateTime = ret.DateCreated };
                db.Ret_Summary.Add(s);
            }
            s.Vendor_Number = vendor.VendorNumber;
            s.Reference = txtReference.Text;
            s.Ship_Via = txtShipVia.Text;
            s.Terms = txtTerms.Text;
            s.Instructions = txtInstructions.Text;
            s.Status = chkClosed.Checked ? "C" : "O";
            // The return date is set the first time the return is saved closed, and is kept if it
            // is later reopened.
            if (chkClosed.Checked && s.Ret_Date == null)
                s.Ret_Date = DateTime.Now;
            s.Last_Modified = DateTime.Now;
            s.Total_Cost = items.Sum(i => i.CostPer * i.QuantityReturned);
            // Only the first five company-info lines become ship-to lines; fewer lines leave the
            // rest null.
            string[] shipTo = myMenuManager.StoreSettings.CompanyInfo ?? new string[0];
            s.ShipTo_1 = shipTo.ElementAtOrDefault(0);
            s.ShipTo_2 = shipTo.ElementAtOrDefault(1);
            s.ShipTo_3 = shipTo.ElementAtOrDefault(2);
            s.ShipTo_4 = shipTo.ElementAtOrDefault(3);
            s.ShipTo_5 = shipTo.ElementAtOrDefault(4);
            // Deletes every stored line of this return, then re-adds the grid's lines numbered
            // from 1, so removed or reordered lines leave no gaps.
            db.Ret_Details.RemoveRange(db.Ret_Details.Where(d => d.Ret_Number == ret.VendorReturnID));
            int line = 0;
            foreach (VendorReturnItem i in items)
            {
                db.Ret_Details.Add(new StoreClasses.Models.Ret_Details()
                {
                    Ret_Number = ret.VendorReturnID,
                    LineNum = ++line,
                    ItemNum = i.ItemID,
                    Quan_Returned = (double)i.QuantityReturned,
                    CostPer = i.CostPer,
                    Vendor_Part_Number = i.VendorPartNumber,
                    Store_ID = myMenuManager.StationSettings.Store_ID,
                    Used = i.Used
                });
            }
            // One call writes the header, the deletions and the new lines together.
            db.SaveChanges();
            Finish();
        }

        /// <summary>
        /// Cancel also ends here, so nothing is written, but lines already added stay in the
        /// return's Items in memory.
        /// </summary>
        private void Finish()
        {
            if (EditFinished != null)
                EditFinished(null, new EventArgs());
            Dispose();
        }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Makes an open purchase order for one item at once: vendor, quantity, cost, new or used.
    /// </summary>
    public partial class frmInstantPO : Form
    {
        public delegate void POFinishedHandler(object sender, EventArgs e);
        /// <summary>
        /// Raised with a null sender, so a handler cannot tell from sender which form finished.
        /// </summary>
        public event POFinishedHandler POFinished;

        clsMenuManager myMenuManager;
        ItemWrapper item;
        ComboBox cboVendor;
        NumericUpDown numQuantity, numCost;
        CheckBox chkUsed;
        TextBox txtInstructions;

        public frmInstantPO(clsMenuManager cmm, List<VendorWrapper> vendors, string ItemID, string ItemName)
        {
            // The form is not top-level, so it can be placed inside another control.
            TopLevel = false;
            myMenuManager = cmm;
            item = new ItemWrapper(ItemID);
            int y = 12;
            FormFields.Add(this, "Item", new Label() { Name = "lblItem", Text = ItemID + "  " + ItemName, AutoSize = true }, ref y);
            // The vendor is matched to the item's primary vendor number, ignoring case. If none
            // matches, nothing is preselected, and Create then asks for a vendor.
            cboVendor = FormFields.Add(this, "Vendor", FormFields.List(vendors, vendors.FirstOrDefault(v => string.Equals(v.VendorNumber, item.VendorNumber, StringComparison.CurrentCultureIgnoreCase))), ref y);
            cboVendor.Name = "cboVendor";
            // Math.Max makes the starting quantity at least 1. A reorder quantity of 0 shows 1,
            // and 6 shows 6.
            numQuantity = FormFields.Add(this, "Quantity", FormFields.Number(100000, 0, Math.Max(1, item.ReorderQuantity)), ref y);
            numQuantity.Name = "numQuantity";
            numCost = FormFields.Add(this, "Cost each", FormFields.Number(100000, 2, item.NewCost), ref y);
            numCost.Name = "numCost";
            chkUsed = FormFields.Add(this, "Used", new CheckBox() { Name = "chkUsed" }, ref y);
            txtInstructions = FormFields.Add(this, "Instructions", new TextBox() { Name = "txtInstructions" }, ref y);
            FormFields.AddButton(this, "btnCreate", "Create PO", 170, y + 8, btnCreate_Click);
            FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (s, e) => Finish());
            FormBorderStyle = FormBorderStyle.None;
            Name = "frmInstantPO";
            Text = "Instant Purchase Order";
        }

        private void btnCreate_Click(object sender, EventArgs e)
        {
            VendorWrapper vendor = cboVendor.SelectedItem as VendorWrapper;
            if (vendor == null || numQuantity.Value <= 0)
            {
                MessageBox.Show("Choose a vendor and a quantity.", "FenvoTia");
                return;
            }
            // The PO number is taken before either row is built, so the summary and the detail
            // line share it.
            int po = new PurchaseOrderManager().NextPONumber();
            var db = EntityUtility.getEntities();
            // Total_Cost is quantity times unit cost: 4 at 12.50 gives 50.00.
            db.PO_Summary.Add(new StoreClasses.Models.PO_Summary()
            {
                PO_Number = po,
                DateTime = DateTime.Now,
                Due_Date = DateTime.Today.AddDays(7),
                Last_Modified = DateTime.Now,
                Vendor_Number = vendor.VendorNumber,
                Status = "O",
                Instructions = txtInstructions.Text,
                Total_Cost = numQuantity.Value * numCost.Value,
                Total_Cost_Received = 0
            });
            // This is the order's only line, so LineNum is fixed at 1.
            db.PO_Details.Add(new StoreClasses.Models.PO_Details()
            {
                PO_Number = po,
                LineNum = 1,
                ItemNum = item.ItemID,
                Quan_Ordered = (double)numQuantity.Value,
                Quan_Received = 0,
                CostPer = numCost.Value,
                Vendor_Part_Number = VendorPartNumber(vendor.VendorNumber),
                Store_ID = myMenuManager.StationSettings.Store_ID,
                Used = chkUsed.Checked,
                LastDateReceived = DateTime.Now
            });
            // Both rows go in one SaveChanges, so they are written together.
            db.SaveChanges();
            MessageBox.Show("Purchase order " + po + " was created.", "FenvoTia");
            Finish();
        }

        /// <summary>
        /// The item's part number at this vendor, from whichever of its three vendor slots names it.
        /// </summary>
        private string VendorPartNumber(string VendorNumber)
        {
            if (string.Equals(item.VendorNumber2, VendorNumber, StringComparison.CurrentCultureIgnoreCase))
                return item.VendorPartNumber2;
            if (string.Equals(item.VendorNumber3, VendorNumber, StringComparison.CurrentCultureIgnoreCase))
                return item.VendorPartNumber3;
            return item.VendorPartNumber1;
        }

        private void Finish()
        {
            // Listeners are told before Dispose, while the form still exists.
            if (POFinished != null)
                POFinished(null, new EventArgs());
            Dispose();
        }
    }
}

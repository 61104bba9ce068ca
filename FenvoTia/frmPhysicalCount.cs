/*
 * Records a hand count during a physical inventory, one item ID and quantity at a time.
 * btnCount_Click strips a configured new or used prefix from the typed ID. It passes a one-record
 * list to PhysicalInventory.ProcessCipherlab on the form's own instance, which keeps the count
 * across entries, and logs each accepted entry at the top of the list box. Done only raises
 * CountFinished; it neither closes nor disposes the form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Counts items by hand during a physical inventory: each scan or typed ID with its quantity,
    /// new or used, is added to the count as a terminal's records are.
    /// </summary>
    public partial class frmPhysicalCount : Form
    {
        public event EventHandler CountFinished;

        clsMenuManager myMenuManager;
        /// <summary>
        /// One instance for the form's lifetime, so every entry goes into the same count.
        /// </summary>
        PhysicalInventory pi = new PhysicalInventory();
        TextBox txtItemID;
        NumericUpDown numQuantity;
        CheckBox chkUsed;
        ListBox lstCounted;

        public frmPhysicalCount(ref clsMenuManager cmm)
        {
            TopLevel = false;
            myMenuManager = cmm;
            int y = 12;
            txtItemID = FormFields.Add(this, "Item ID", new TextBox() { Name = "txtItemID" }, ref y);
            numQuantity = FormFields.Add(this, "Quantity", FormFields.Number(100000, 0, 1), ref y);
            numQuantity.Name = "numQuantity";
            chkUsed = FormFields.Add(this, "Used", new CheckBox() { Name = "chkUsed" }, ref y);
            // Set as AcceptButton, so Enter in the item box counts the entry.
            AcceptButton = FormFields.AddButton(this, "btnCount", "Count", 170, y, btnCount_Click);
            y += 40;
            lstCounted = FormFields.Add(this, "Counted", new ListBox() { Name = "lstCounted", Height = 240 }, ref y);
            FormFields.AddButton(this, "btnDone", "Done", 170, y + 8, (s, e) => { if (CountFinished != null) CountFinished(null, new EventArgs()); });
            FormBorderStyle = FormBorderStyle.None;
            Name = "frmPhysicalCount";
            Text = "Physical Count";
        }

        private void btnCount_Click(object sender, EventArgs e)
        {
            string id = txtItemID.Text.Trim();
            // Prefixes are compared case-insensitively: with new prefix "N", "n123" becomes "123".
            // The used prefix is checked afterwards on the result, and a stripped prefix does not
            // set the Used box.
            if (myMenuManager.StoreSettings.NewPrefixEnabled && id.ToUpper().StartsWith(myMenuManager.StoreSettings.NewPrefix.ToUpper()))
                id = id.Substring(myMenuManager.StoreSettings.NewPrefix.Length);
            if (myMenuManager.StoreSettings.UsedPrefixEnabled && id.ToUpper().StartsWith(myMenuManager.StoreSettings.UsedPrefix.ToUpper()))
                id = id.Substring(myMenuManager.StoreSettings.UsedPrefix.Length);
            // An empty entry, or one that was only a prefix, is ignored without a message.
            if (id == "")
                return;
            // A non-empty return string is treated as error text; the entry is then not logged and
            // the fields are kept for correction.
            string errors = pi.ProcessCipherlab(new List<CipherlabItems>() { new CipherlabItems() { ItemID = id, Used = chkUsed.Checked, Quantity = (int)numQuantity.Value } });
            if (errors != "")
            {
                MessageBox.Show(errors, "FenvoTia");
                return;
            }
            // Newest entry goes first, for example "123 (used) x 2".
            lstCounted.Items.Insert(0, id + (chkUsed.Checked ? " (used)" : "") + " x " + numQuantity.Value);
            txtItemID.Text = "";
            numQuantity.Value = 1;
            txtItemID.Focus();
        }
    }
}

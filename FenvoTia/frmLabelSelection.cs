/*
 * Builds a dialog of two drop-down lists and a number box. Print copies their choices into the
 * public fields SelectionMode, PriceLevelToPrint and QuantityToPrint and sets DialogResult to OK.
 * Cancel sets DialogResult to Cancel and leaves the fields unset. A caller should read the fields
 * only after an OK result.
 */
using System;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Asks how many labels to print for each item of a search: one per item in stock (all, new
    /// or used), or a given number at one price level.
    /// </summary>
    public partial class frmLabelSelection : Form
    {
        /// <summary>
        /// The order must match the cboMode texts, because btnOK_Click casts the selected index:
        /// index 3, "This many of each item", becomes SpecificQuantity.
        /// </summary>
        public enum QuantityMode { AllStock, NewStock, UsedStock, SpecificQuantity }
        /// <summary>
        /// Matches the cboPriceLevel texts by index in the same way: index 2, "Used Price 2",
        /// becomes UsedPrice2.
        /// </summary>
        public enum PriceLevel { NewPrice, UsedPrice, UsedPrice2 }

        public QuantityMode SelectionMode;
        public PriceLevel PriceLevelToPrint;
        public int QuantityToPrint;

        ComboBox cboMode, cboPriceLevel;
        NumericUpDown numQuantity;

        public frmLabelSelection()
        {
            // y is the running top edge, moved down by each FormFields.Add through ref. The
            // buttons sit at y + 8 and the client height is y + 50.
            int y = 12;
            cboMode = FormFields.Add(this, "Labels per item", FormFields.List(new[] { "One per item in stock", "One per new item in stock", "One per used item in stock", "This many of each item" }, null), ref y);
            cboMode.Name = "cboMode";
            // Selecting the first entry keeps SelectedIndex from being -1, which would cast to no
            // named mode.
            cboMode.SelectedIndex = 0;
            cboPriceLevel = FormFields.Add(this, "Price", FormFields.List(new[] { "New Price", "Used Price", "Used Price 2" }, null), ref y);
            cboPriceLevel.Name = "cboPriceLevel";
            cboPriceLevel.SelectedIndex = 0;
            numQuantity = FormFields.Add(this, "Labels of each item", FormFields.Number(1000, 0, 1), ref y);
            numQuantity.Name = "numQuantity";
            // Enter runs btnOK_Click and Escape triggers Cancel. Setting DialogResult closes the
            // form when it is shown as a modal dialog.
            AcceptButton = FormFields.AddButton(this, "btnOK", "Print", 170, y + 8, btnOK_Click);
            CancelButton = FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (s, e) => DialogResult = DialogResult.Cancel);
            ClientSize = new System.Drawing.Size(420, y + 50);
            Name = "frmLabelSelection";
            Text = "Print Labels";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            SelectionMode = (QuantityMode)cboMode.SelectedIndex;
            PriceLevelToPrint = (PriceLevel)cboPriceLevel.SelectedIndex;
            // Value is a decimal and is truncated to int. It is read whichever mode is chosen.
            QuantityToPrint = (int)numQuantity.Value;
            DialogResult = DialogResult.OK;
        }
    }
}

/*
 * Puts an item's stocked prices and the vendor's prices side by side in a read-only grid, one row
 * per price level. The caller reads DialogResult: OK means take the vendor's prices, and that
 * button is enabled only when CanUpdate is true.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Shows an item's prices in stock beside the vendor's: new, used, used 2, trade, trade 2,
    /// cash and cash 2. OK takes the vendor's prices (only when the cashier may update items).
    /// </summary>
    public partial class frmVendorDatabasePriceComparison : Form
    {
        /// <summary>
        /// Row order; position i in both price lists is taken to mean Levels[i].
        /// </summary>
        static readonly string[] Levels = { "New", "Used", "Used 2", "Trade", "Trade 2", "Cash", "Cash 2" };
        DataGridView dgvPrices;

        public frmVendorDatabasePriceComparison(string Code, string Title, List<string> StockedPrices, List<string> VendorPrices, bool CanUpdate)
        {
            DataTable prices = new DataTable();
            prices.Columns.Add("Price");
            prices.Columns.Add("In Stock");
            prices.Columns.Add("Vendor");
            // Short lists leave cells blank: with three stocked prices, rows Trade 2 to Cash 2
            // show "" in In Stock. Entries beyond the seventh are not shown.
            for (int i = 0; i < Levels.Length; i++)
                prices.Rows.Add(Levels[i], i < StockedPrices.Count ? StockedPrices[i] : "", i < VendorPrices.Count ? VendorPrices[i] : "");

            Label lblTitle = new Label() { Name = "lblTitle", Text = Code + "  " + Title, Dock = DockStyle.Top, Height = 24 };
            dgvPrices = new DataGridView() { Name = "dgvPrices", Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, RowHeadersVisible = false, DataSource = prices, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill };
            Panel pnlButtons = new Panel() { Dock = DockStyle.Bottom, Height = 40 };
            Button btnOK = FormFields.AddButton(pnlButtons, "btnOK", "Use Vendor Prices", 100, 6, (s, e) => DialogResult = DialogResult.OK);
            btnOK.Enabled = CanUpdate;
            CancelButton = FormFields.AddButton(pnlButtons, "btnCancel", "Close", 220, 6, (s, e) => DialogResult = DialogResult.Cancel);
            // Docked controls are laid out last-added first, so the title and button panel take
            // their edges before the grid fills the rest.
            Controls.Add(dgvPrices);
            Controls.Add(pnlButtons);
            Controls.Add(lblTitle);
            ClientSize = new System.Drawing.Size(420, 290);
            Name = "frmVendorDatabasePriceComparison";
            Text = "Price Comparison";
        }
    }
}

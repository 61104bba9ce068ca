/*
 * Shows one item's per-store new and used quantities from the head-office client in a read-only
 * grid. All the work happens in the constructor: it fetches the data once, binds a projected list
 * to the grid, and puts the item ID in a label above it.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Shows an item's new and used stock in every store of the chain, as the head-office server
    /// holds it.
    /// </summary>
    public partial class frmQuanDisplay : Form
    {
        public frmQuanDisplay(string ItemID, Clients.CorpSClient client)
        {
            string message;
            // The call is made in the constructor, so the form is not built until the fetch
            // returns.
            var stock = client.GetItemInformation(out message, ItemID);
            DataGridView dgvStock = new DataGridView() { Name = "dgvStock", Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, RowHeadersVisible = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill };
            // A null result binds an empty list, so the grid shows no rows instead of failing.
            dgvStock.DataSource = (stock ?? new System.Collections.Generic.List<CorpPOCO.ItemStoreInformation>())
                .Select(s => new { Store = s.StoreID, New = s.NewQuantity, Used = s.UsedQuantity }).ToList();
            // The returned message appears only when the fetch gave null; on success the label
            // shows just the item ID.
            Label lblMessage = new Label() { Name = "lblMessage", Dock = DockStyle.Top, Height = 24, Text = "Item " + ItemID + (stock == null ? ": " + message : "") };
            Controls.Add(dgvStock);
            Controls.Add(lblMessage);
            ClientSize = new System.Drawing.Size(360, 260);
            Name = "frmQuanDisplay";
            Text = "Stock Check";
        }
    }
}

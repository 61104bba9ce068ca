/*
 * Shows a titled, read-only grid filled by one SQL query against the store database. The first
 * constructor picks a dashboard widget's query from WidgetTypes. The second picks one item-history
 * list from HistoryMode and binds the item, used flag and store as parameters. Both pass the query
 * to LoadReport, which fills the grid. When the result has Date and Quantity columns, it also sums
 * quantities over trailing day windows into the Quan properties.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using Utilities;

namespace FenvoTia.DashboardWidgets
{
    /// <summary>
    /// A titled list from the store database: a dashboard widget (last sales, trades, today's
    /// appointments, open special orders) or one side of an item's history, with the quantities of
    /// the last 30, 90 and 365 days and in all.
    /// </summary>
    public partial class ReportPanel : UserControl
    {
        public enum HistoryMode
        {
            NewSales,
            NewPurchases,
            UsedSales,
            UsedPurchases,
            TransfersIn,
            TransfersOut,
            CommerceIn,
            CommerceOut
        }

        clsMenuManager myMenuManager;
        private Label lblTitle;
        private DataGridView dgvReport;

        /// <summary>
        /// These stay 0 for the widget lists, whose results have no Date column, and for the
        /// e-commerce lists, whose table has no columns at all.
        /// </summary>
        public double Quan30 { get; private set; }
        public double Quan90 { get; private set; }
        public double Quan365 { get; private set; }
        public double QuanTotal { get; private set; }

        /// <summary>
        /// Begins with "SELECT ", seven characters, which the widget constructor cuts off with
        /// Substring(7) to put TOP 20 in. Callers append the WHERE clause, which is why the string
        /// ends with a space.
        /// </summary>
        private const string Sales = "SELECT t.DateTime AS [Date], i.Invoice_Number AS [Invoice], i.ItemNum AS [Item], i.DiffItemName AS [Name], i.Quantity, i.PricePer AS [Price] FROM Invoice_Itemized i JOIN Invoice_Totals t ON i.Invoice_Number = t.Invoice_Number ";
        private const string Purchases = "SELECT DateTime AS [Date], 'Received' AS [Type], Vendor_Number AS [Vendor], Quantity, CostPer AS [Cost] FROM Inventory_In WHERE ItemNum = @item AND Used = @used";
        /// <summary>
        /// Appended after Purchases for used items. UNION ALL takes its column names from the first
        /// SELECT, so trade-in rows show the customer number under Vendor and the price under Cost,
        /// with 'Trade-in' as Type.
        /// </summary>
        private const string Trades = " UNION ALL SELECT t.DateTime, 'Trade-in', t.CustNum, i.Quantity, i.PricePer FROM Invoice_Itemized i JOIN Invoice_Totals t ON i.Invoice_Number = t.Invoice_Number WHERE t.Status = 'C' AND i.Trade_In = 1 AND i.ItemNum = @item";
        /// <summary>
        /// Ends with "AND " so the caller appends the store condition. The join matches on both
        /// transfer ID and source store. Quantity adds the new and used counts, treating null as 0.
        /// </summary>
        private const string Transfers = "SELECT s.Date_Created AS [Date], s.StoreTransferID AS [Transfer], s.From_StoreID AS [From], s.To_StoreID AS [To], ISNULL(i.New_Quan, 0) + ISNULL(i.Used_Quan, 0) AS Quantity FROM StoreTransferItems i JOIN StoreTransfers s ON i.StoreTransferID = s.StoreTransferID AND i.From_StoreID = s.From_StoreID WHERE i.ItemNum = @item AND ";

        public ReportPanel(clsMenuManager cmm, WidgetTypes wt)
        {
            myMenuManager = cmm;
            InitializeComponent();
            switch (wt)
            {
                case WidgetTypes.LastItemsSold:
                    // Gives "SELECT TOP 20 t.DateTime AS [Date], ..." so the query keeps a single
                    // SELECT with the row limit.
                    LoadReport("Last Items Sold", "SELECT TOP 20 " + Sales.Substring(7) + "WHERE t.Status = 'C' AND i.Trade_In = 0 ORDER BY t.DateTime DESC");
                    break;
                case WidgetTypes.RecentTrades:
                    LoadReport("Recent Trades", "SELECT TOP 20 " + Sales.Substring(7) + "WHERE t.Status = 'C' AND i.Trade_In = 1 ORDER BY t.DateTime DESC");
                    break;
                case WidgetTypes.ScheduleDisplay:
                    // Covers today from midnight up to, but not including, the next midnight.
                    LoadReport("Today's Schedule", "SELECT StartDateTime AS [Start], EndDateTime AS [End], ISNULL(EmployeeID, ResourceID) AS [With], CustomerID AS [Customer], ItemID AS [Item], Note FROM Appointments WHERE StartDateTime >= @from AND StartDateTime < @to ORDER BY StartDateTime",
                        new SqlParameter("@from", DateTime.Today), new SqlParameter("@to", DateTime.Today.AddDays(1)));
                    break;
                case WidgetTypes.SpecialOrders:
                    LoadReport("Open Special Orders", "SELECT ScheduledFillDate AS [Fill By], CustNum AS [Customer], ItemNum AS [Item], Quan AS [Quantity], TotalPrice AS [Total], AmountPaid AS [Paid], Status FROM SpecialOrders WHERE ActualFillDate IS NULL ORDER BY ScheduledFillDate");
                    break;
            }
        }

        public ReportPanel(clsMenuManager cmm, string ItemID, HistoryMode mode)
        {
            myMenuManager = cmm;
            InitializeComponent();
            SqlParameter item = new SqlParameter("@item", ItemID);
            // An unset Store_ID becomes an empty string, so the transfer lists then match only
            // rows whose store ID is empty.
            SqlParameter store = new SqlParameter("@store", cmm.StationSettings.Store_ID ?? "");
            switch (mode)
            {
                case HistoryMode.NewSales:
                case HistoryMode.UsedSales:
                    LoadReport(mode == HistoryMode.NewSales ? "New Sales" : "Used Sales", Sales + "WHERE t.Status = 'C' AND i.Trade_In = 0 AND i.ItemNum = @item AND i.Used_Item = @used ORDER BY t.DateTime DESC",
                        item, new SqlParameter("@used", mode == HistoryMode.UsedSales));
                    break;
                case HistoryMode.NewPurchases:
                    LoadReport("New Purchases", Purchases + " ORDER BY DateTime DESC", item, new SqlParameter("@used", false));
                    break;
                case HistoryMode.UsedPurchases:
                    // ORDER BY 1 sorts the combined received and trade-in rows by their first
                    // column, the date, newest first.
                    LoadReport("Used Purchases", Purchases + Trades + " ORDER BY 1 DESC", item, new SqlParameter("@used", true));
                    break;
                case HistoryMode.TransfersIn:
                    LoadReport("Transfers In", Transfers + "s.To_StoreID = @store ORDER BY s.Date_Created DESC", item, store);
                    break;
                case HistoryMode.TransfersOut:
                    LoadReport("Transfers Out", Transfers + "s.From_StoreID = @store ORDER BY s.Date_Created DESC", item, store);
                    break;
                case HistoryMode.CommerceIn:
                    // E-commerce orders are kept by the head-office server, not in the store
                    // database, so these lists stay empty here.
                    LoadReport("E-commerce In", null);
                    // A null query yields an empty table with no columns, so the grid is blank and
                    // the totals stay 0.
                    break;
                case HistoryMode.CommerceOut:
                    LoadReport("E-commerce Out", null);
                    break;
            }
        }

        private void LoadReport(string Title, string sql, params SqlParameter[] parameters)
        {
            lblTitle.Text = Title;
            DataTable dt = new DataTable();
            if (sql != null)
            {
                try
                {
                    // Opens a new connection for each load, and the using blocks dispose it. Any
                    // exception while connecting or filling is swallowed, and the grid then shows
                    // whatever dt holds.
                    using (SqlConnection conn = Database.CreateConnection(myMenuManager.CurrentStoreSettings.DatabaseServer, "esc_v20", "sa", ""))
                    using (SqlCommand cmd = new SqlCommand(sql, conn))
                    {
                        // Each SqlParameter is created per panel and added to this single command
                        // only.
                        cmd.Parameters.AddRange(parameters);
                        new SqlDataAdapter(cmd).Fill(dt);
                    }
                }
                catch { }
            }
            dgvReport.DataSource = dt;
            if (dt.Columns.Contains("Date") && dt.Columns.Contains("Quantity"))
            {
                // Rows with a null date or quantity are left out of every total.
                var rows = dt.AsEnumerable().Where(r => r["Date"] != DBNull.Value && r["Quantity"] != DBNull.Value)
                    .Select(r => new { Date = Convert.ToDateTime(r["Date"]), Quantity = Convert.ToDouble(r["Quantity"]) }).ToList();
                // Windows count back from midnight today, so a whole calendar day is included. For
                // example, on the 31st, AddDays(-30) gives the 1st at 00:00, so a sale at 15:00 on
                // the 1st counts. Each window contains the smaller ones, and QuanTotal counts
                // every row.
                Quan30 = rows.Where(r => r.Date >= DateTime.Today.AddDays(-30)).Sum(r => r.Quantity);
                Quan90 = rows.Where(r => r.Date >= DateTime.Today.AddDays(-90)).Sum(r => r.Quantity);
                Quan365 = rows.Where(r => r.Date >= DateTime.Today.AddDays(-365)).Sum(r => r.Quantity);
                QuanTotal = rows.Sum(r => r.Quantity);
            }
        }

        private void InitializeComponent()
        {
            this.lblTitle = new System.Windows.Forms.Label();
            this.dgvReport = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dgvReport)).BeginInit();
            this.SuspendLayout();
            this.lblTitle.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Height = 22;
            this.dgvReport.AllowUserToAddRows = false;
            this.dgvReport.AllowUserToDeleteRows = false;
            this.dgvReport.ReadOnly = true;
            this.dgvReport.RowHeadersVisible = false;
            this.dgvReport.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvReport.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvReport.Name = "dgvReport";
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Controls.Add(this.dgvReport);
            this.Controls.Add(this.lblTitle);
            this.Name = "ReportPanel";
            ((System.ComponentModel.ISupportInitialize)(this.dgvReport)).EndInit();
            this.ResumeLayout(false);
        }
    }
}

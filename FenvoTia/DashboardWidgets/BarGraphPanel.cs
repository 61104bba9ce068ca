/*
 * Fills a docked chart with one of three dashboard reports, chosen by the widget type passed in.
 * The constructor stores the menu manager and widget type, builds the controls, and then loads the
 * report at once. Each case replaces the designer's series and fetches a query result from the
 * current store's database server. It then binds series members to that result's columns, styles
 * the axes and sets the title.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using DBClasses;
using Utilities;

namespace FenvoTia.DashboardWidgets
{
    public partial class BarGraphPanel : UserControl
    {
        /// <summary>
        /// Supplies the current store settings, whose database server each report query connects
        /// to.
        /// </summary>
        clsMenuManager myMenuManager;
        /// <summary>
        /// Selects which report LoadReport draws; a value matching no case leaves the designer's
        /// empty series and blank title.
        /// </summary>
        WidgetTypes mwt;
        public BarGraphPanel(clsMenuManager cmm, WidgetTypes wt)
        {
            myMenuManager = cmm;
            mwt = wt;
            // Must run before LoadReport because it creates chtBasicChart and the ChartArea1 area
            // and title that every case refers to.
            InitializeComponent();
            LoadReport();
        }
        void LoadReport()
        {
            switch (mwt)
            {
                case WidgetTypes.SalesReport:
                    // Removes the designer's Series1 so that index 0 below refers to the new
                    // "Sales" series.
                    chtBasicChart.Series.Clear();
                    chtBasicChart.Series.Add("Sales");
                    chtBasicChart.Series[0].ChartType = SeriesChartType.Line;
                    chtBasicChart.Series[0].MarkerStyle = MarkerStyle.Square;
                    chtBasicChart.Series[0].BorderWidth = 3;
                    chtBasicChart.Series[0].MarkerSize = 10;
                    // The dateadd/datediff expression truncates each timestamp to midnight, giving
                    // one row per day that has sales, oldest first. The window starts just after
                    // midnight seven days ago and ends at 23:59:59 today; run on the 10th, it
                    // covers the 3rd through the 10th.
                    string sql = "select dateadd(day, datediff(day, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as Sales from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '"+DateTime.Now.Date.AddDays(-7).ToString("MM-dd-yyyy")+"' and datetime < '"+DateTime.Now.ToString("MM-dd-yyyy") +" 23:59:59' GROUP BY dateadd(day, datediff(day, 0, datetime),0) order by dateadd(day, datediff(day, 0, datetime),0) asc";
                    System.Data.SqlClient.SqlConnection conn = Database.CreateConnection(myMenuManager.CurrentStoreSettings.DatabaseServer, "esc_v20", "sa", "<db-password>");
                    DataSet ds = DBUtility.GetDataset(sql, "Report", conn);
                    chtBasicChart.DataSource = ds.Tables[0];
                    // Binds by column position rather than name, so the query must keep the day
                    // first and the total second.
                    chtBasicChart.Series[0].XValueMember = ds.Tables[0].Columns[0].ToString();
                    chtBasicChart.Series[0].YValueMembers = ds.Tables[0].Columns[1].ToString();
                    chtBasicChart.ChartAreas["ChartArea1"].AxisY.LabelStyle = new LabelStyle() { Format = "C" };
                    chtBasicChart.Series[0].ToolTip = "Period Starting: #VALX" + Environment.NewLine +"Sales = #VALY{C}";
                    // Above 40 points, markers are dropped and the line thinned so dense data
                    // stays readable.
                    if (ds.Tables[0].Rows.Count > 40)
                    {
                        chtBasicChart.Series[0].MarkerStyle = MarkerStyle.None;
                        chtBasicChart.Series[0].BorderWidth = 1;
                    }
                    // Copies the rows into the series using the member names set above; it must
                    // follow those assignments.
                    chtBasicChart.DataBind();
                    chtBasicChart.Titles[0].Text = "Sales over Last Week";

                    break;
                case WidgetTypes.TopItemsSold:
                    chtBasicChart.Series.Clear();
                    chtBasicChart.Series.Add("TopItems");
                    
                    chtBasicChart.Series["TopItems"].XValueMember = "Title";
                    chtBasicChart.Series["TopItems"].YValueMembers = "TotalQuantity";
                    // An interval of 1 labels every bar, and the 90 degree angle turns long names
                    // vertical so they fit.
                    chtBasicChart.ChartAreas["ChartArea1"].AxisX.Interval = 1;
                    chtBasicChart.ChartAreas["ChartArea1"].AxisX.LabelStyle = new LabelStyle() { Angle = 90 };
                    
                    conn = Database.CreateConnection(myMenuManager.CurrentStoreSettings.DatabaseServer, "esc_v20", "sa", "<db-password>");
                    // Grouping by ItemNum as well as name means items that share a name but differ
                    // in number appear as separate bars.
                    ds = DBUtility.GetDataset("select top 10 diffitemname as Title, SUM(quantity) as TotalQuantity from invoice_itemized join invoice_totals on invoice_itemized.invoice_number = invoice_totals.invoice_number where Status = 'C' and itemnum <> 'GC' and itemnum <> 'SO-PRO' and itemnum <> 'non_inventory' group by ItemNum, diffitemname order by SUM(Quantity) desc", "TopItems", conn);
                    chtBasicChart.DataSource = ds;
                    chtBasicChart.Titles[0].Text = "Top Selling Items by Quantity";
                    break;
                case WidgetTypes.TopCustomers:
                    chtBasicChart.Series.Clear();
                    chtBasicChart.Series.Add("TopCustomers");

                    chtBasicChart.Series["TopCustomers"].XValueMember = "Name";
                    chtBasicChart.Series["TopCustomers"].YValueMembers = "TotalSpending";
                    chtBasicChart.ChartAreas["ChartArea1"].AxisX.Interval = 1;
                    chtBasicChart.ChartAreas["ChartArea1"].AxisX.LabelStyle = new LabelStyle() { Angle = 90 };
                    // Formats the Y axis labels as currency, since the values are spending totals.
                    chtBasicChart.ChartAreas["ChartArea1"].AxisY.LabelStyle = new LabelStyle() { Format = "C" };

                    conn = Database.CreateConnection(myMenuManager.CurrentStoreSettings.DatabaseServer, "esc_v20", "sa", "<db-password>");
                    // Grouping by CustNum keeps customers with identical names apart; customer
                    // number 101 is left out of the ranking.
                    ds = DBUtility.GetDataset("select top 10 (customer.First_Name + ' ' + customer.Last_Name) as Name, SUM(Grand_Total) as TotalSpending from invoice_totals join Customer on Customer.CustNum = Invoice_Totals.CustNum where Status = 'C' and customer.CustNum <> '101' group by customer.CustNum, Customer.First_Name, Customer.Last_Name order by SUM(grand_total) desc", "TopCustomers", conn);
                    chtBasicChart.DataSource = ds;
                    chtBasicChart.Titles[0].Text = "Top Spending Customers";
                    break;
            }
        }
    }
}

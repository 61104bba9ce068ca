/*
 * A plain record for one purchase-report row: type, ID, quantity, date, vendor and cost as text.
 */
using System;
using System.Windows.Forms;

namespace FenvoTia.DashboardWidgets
{
    public class PurchaseReport
    {
        public string Type { get; set; }
        public string ID { get; set; }
        public int Quantity { get; set; }
        public DateTime Date { get; set; }
        public string VendorID { get; set; }
        public string Cost { get; set; }
    }
}

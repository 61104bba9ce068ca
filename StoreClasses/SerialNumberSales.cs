/*
 * A plain data holder for one invoice line carrying a serial number, with price, used and trade-in
 * flags as settable properties and no behavior.
 */
using System.Data.Entity;

namespace StoreClasses
{
    public class SerialNumberSales
    {
        public int InvoiceID { get; set; }
        public string ItemID { get; set; }
        public string ItemName { get; set; }
        public string Description { get; set; }
        public int LineNumber { get; set; }
        public string SerialNumber { get; set; }
        public decimal Price { get; set; }
        public bool Used { get; set; }

        public bool TradeIn { get; set; }
    }
}

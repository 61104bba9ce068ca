using System;

namespace StoreClasses
{
    /// <summary>
    /// One special order (a SpecialOrders row) with the item's name and stock, as the special order
    /// lists show it.
    /// </summary>
    public class SpecialOrderWrapper
    {
        public int SpecialOrderID { get; set; }
        public DateTime SpecialOrderDate { get; set; }
        public DateTime ScheduledFillDate { get; set; }
        public DateTime? ActualFillDate { get; set; }
        public string CustomerID { get; set; }
        public string ItemID { get; set; }
        public string ItemName { get; set; }
        /// <summary>
        /// "O" open, "C" closed.
        /// </summary>
        public string Status { get; set; }
        public decimal AmountPaid { get; set; }
        public decimal TotalPrice { get; set; }
        public bool Used { get; set; }
        public bool Preorder { get; set; }
        public int? InvoiceNumberOrdered { get; set; }
        public int? InvoiceNumberPaidInFull { get; set; }
        public int? PurchaseOrderID { get; set; }
        public double QuantityOrdered { get; set; }
        public double NewQuantity { get; set; }
        public double UsedQuantity { get; set; }
    }

    /// <summary>
    /// What SpecialOrderManagement.GetSpecialOrders keeps: "" (the default) for a text field or null
    /// for a flag means any.
    /// </summary>
    public class SpecialOrderFilter
    {
        public string CustomerID = "";
        public string ItemID = "";
        public string Status = "";
        public bool? Preorder;
        public bool? Used;
    }
}

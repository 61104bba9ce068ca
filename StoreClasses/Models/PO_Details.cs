/*
 * Holds one purchase order line: the item, ordered and received quantities, unit cost and vendor
 * part. LastDateReceived is not nullable, so it reads DateTime.MinValue until set.
 */
using System;

namespace StoreClasses.Models
{
    public partial class PO_Details
    {
        public int PO_Number { get; set; }
        public string ItemNum { get; set; }
        public int LineNum { get; set; }
        public Nullable<double> Quan_Ordered { get; set; }
        public decimal CostPer { get; set; }
        public Nullable<double> Quan_Received { get; set; }
        public string Vendor_Part_Number { get; set; }
        public string Store_ID { get; set; }
        public bool Used { get; set; }
        public System.DateTime LastDateReceived { get; set; }
    }
}

/*
 * Records one stock-in entry: which item and store, how much at what unit cost, when, from which
 * vendor, and by which cashier and station. InID is its only int identifier.
 */
using System;

namespace StoreClasses.Models
{
    public partial class Inventory_In
    {
        public int InID { get; set; }
        public string ItemNum { get; set; }
        public string Store_ID { get; set; }
        public double Quantity { get; set; }
        public decimal CostPer { get; set; }
        public Nullable<System.DateTime> DateTime { get; set; }
        public string Vendor_Number { get; set; }
        public bool Dirty { get; set; }
        public bool Used { get; set; }
        public string Cashier_ID { get; set; }
        public string Station_ID { get; set; }
    }
}

/*
 * Holds one invoice line: the item, quantity, per-unit cost and price, and three tax amounts, plus
 * flags for used, trade-in, tax-exempt, and changed price or cost.
 */
using System;

namespace StoreClasses.Models
{
    public partial class Invoice_Itemized
    {
        /// <summary>
        /// Invoice_Number matches the int field of the same name on Invoice_Totals, and together
        /// with LineNum it places the line within that invoice.
        /// </summary>
        public int Invoice_Number { get; set; }
        public int LineNum { get; set; }
        public string ItemNum { get; set; }
        public double Quantity { get; set; }
        public decimal CostPer { get; set; }
        public decimal PricePer { get; set; }
        public decimal Tax1Per { get; set; }
        public decimal Tax2Per { get; set; }
        public decimal Tax3Per { get; set; }
        public bool Serial_Num { get; set; }
        public string Kit_ItemNum { get; set; }
        public Nullable<int> BC_Invoice_Number { get; set; }
        public Nullable<float> LineDisc { get; set; }
        public string DiffItemName { get; set; }
        public Nullable<int> NumScans { get; set; }
        public Nullable<int> numBonus { get; set; }
        public bool Used_Item { get; set; }
        public string Spare1 { get; set; }
        public bool Trade_In { get; set; }
        public string Spare2 { get; set; }
        public string EndCustomer { get; set; }
        public bool TaxExempt { get; set; }
        public bool ChangedPrice { get; set; }
        public bool ChangedCost { get; set; }
        /// <summary>
        /// Nullable bools here, like Taxable1 to Taxable3 below, have three states. Null is not the
        /// same as false, so any check must decide how to treat it.
        /// </summary>
        public Nullable<bool> CashTrade { get; set; }
        public string Condition { get; set; }
        public string Store_ID { get; set; }
        public Nullable<int> PromoNumber { get; set; }
        public Nullable<int> Promotion_ID { get; set; }
        public decimal PrepayAmount { get; set; }
        public Nullable<int> SO_Num { get; set; }
        public Nullable<bool> Taxable1 { get; set; }
        public Nullable<bool> Taxable2 { get; set; }
        public Nullable<bool> Taxable3 { get; set; }
    }
}

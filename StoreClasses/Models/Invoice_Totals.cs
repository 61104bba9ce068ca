/*
 * Holds one invoice's header and totals: customer, cashier, station, cost, price, three tax
 * totals, grand total, tender and change, per-tender amounts and subtotals. The constructor starts
 * DiscountCards empty so cards can be attached without a null check.
 */
using System;
using System.Collections.Generic;

namespace StoreClasses.Models
{
    public partial class Invoice_Totals
    {
        public Invoice_Totals()
        {
            DiscountCards = new HashSet<DiscountCard>();
        }

        public int Invoice_Number { get; set; }
        public string Store_ID { get; set; }
        public string CustNum { get; set; }
        public Nullable<System.DateTime> DateTime { get; set; }
        /// <summary>
        /// Money totals are decimal, but Discount below is a nullable float, so combining it with
        /// them needs a cast.
        /// </summary>
        public decimal Total_Cost { get; set; }
        public Nullable<float> Discount { get; set; }
        public decimal Total_Price { get; set; }
        public decimal Total_Tax1 { get; set; }
        public decimal Total_Tax2 { get; set; }
        public decimal Total_Tax3 { get; set; }
        public decimal Grand_Total { get; set; }
        public Nullable<decimal> Amt_Tendered { get; set; }
        public Nullable<decimal> Amt_Change { get; set; }
        public bool ShipToUsed { get; set; }
        public bool InvoiceNotesUsed { get; set; }
        public string Status { get; set; }
        public string Cashier_ID { get; set; }
        public string Station_ID { get; set; }
        public string Payment_Method { get; set; }
        public Nullable<decimal> Acct_Balance_Due { get; set; }
        public Nullable<System.DateTime> Acct_FullyPaid_Date { get; set; }
        public string CheckNum { get; set; }
        /// <summary>
        /// Taxed_1 is a nullable int while the sales buckets beside it are decimal. Of those
        /// buckets, only NonTaxed_Sales may be null.
        /// </summary>
        public Nullable<int> Taxed_1 { get; set; }
        public decimal Taxed_Sales { get; set; }
        public Nullable<decimal> NonTaxed_Sales { get; set; }
        public decimal Tax_Exempt_Sales { get; set; }
        /// <summary>
        /// The tender amounts are plain decimals and read 0 when unset, while Tip_Amount after them
        /// is nullable.
        /// </summary>
        public decimal CA_Amount { get; set; }
        public decimal CH_Amount { get; set; }
        public decimal CC_Amount { get; set; }
        public decimal OA_Amount { get; set; }
        public decimal GC_Amount { get; set; }
        public Nullable<decimal> Tip_Amount { get; set; }
        public Nullable<decimal> Old_Balance { get; set; }
        public Nullable<int> Num_People_Party { get; set; }
        public Nullable<decimal> AcctBalanceBefore { get; set; }
        public string Salesperson { get; set; }
        public bool Dirty { get; set; }
        public bool PromotionsApplied { get; set; }
        public decimal PP_Amount { get; set; }
        /// <summary>
        /// The three subtotals are nullable, so any sum over them must handle null. In C#, adding a
        /// null decimal? to a value gives null, not the other value.
        /// </summary>
        public Nullable<decimal> SaleSubTotal { get; set; }
        public Nullable<decimal> ReturnSubTotal { get; set; }
        public Nullable<decimal> TradeInSubTotal { get; set; }

        public virtual ICollection<DiscountCard> DiscountCards { get; set; }
    }
}

/*
 * Loads one invoice's totals row through the entity context and copies it into flat properties for
 * callers. The int constructor queries Invoice_Totals by number. When a row is found, it maps each
 * column onto a property, fills a few null columns with defaults and translates the payment method
 * through InvoiceManagement. The parameterless constructor loads nothing. Both rely on the
 * per-instance context made by the field initializer.
 */
using System;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class InvoiceWrapper
    {

        #region Public Properties

        public int InvoiceID { get; set; }
        public string CustomerID { get; set; }
        public DateTime TransactionDate { get; set; }
        public decimal Cost { get; set; }
        public float? Discount { get; set; }
        public decimal SubTotal { get; set; }
        public decimal TotalTax1 { get; set; }
        public decimal TotalTax2 { get; set; }
        public decimal TotalTax3 { get; set; }
        public decimal GrandTotal { get; set; }
        public decimal? AmountPaid { get; set; }
        public decimal? Change { get; set; }
        public bool HasInvoiceNotes { get; set; }
        public string Status { get; set; }
        public string EmployeeID { get; set; }
        public string StationID { get; set; }
        public string PaymentMethod { get; set; }
        public decimal? AccountBalanceDue { get; set; }
        public string CheckNumber { get; set; }
        public decimal TaxedSales { get; set; }
        public decimal NonTaxedSales { get; set; }
        public decimal TaxExemptSales { get; set; }
        public decimal CashAmount { get; set; }
        public decimal CheckAmount { get; set; }
        public decimal CreditAmount { get; set; }
        public decimal AccountAmount { get; set; }
        public decimal GiftAmount { get; set; }
        public decimal PrepayAmount { get; set; }
        public decimal OldBalance { get; set; }
        public string SalesPerson { get; set; }
        public bool PromosApplied { get; set; }
        #endregion


        /// <summary>
        /// Field initializers run before any constructor body, so this context is ready when the
        /// int constructor queries it. Each wrapper creates its own.
        /// </summary>
        private esc_v20Entities1 db = EntityUtility.getEntities();

        public InvoiceWrapper(int InvoiceID)
        {
            // Any exception stops the copy at the property that threw and is passed on to the
            // caller.
            try
            {
                // Inside the lambda, InvoiceID is the constructor parameter, which shadows the
                // property of the same name. No ordering is given, so if several rows share the
                // number, the first one returned is used.
                var invoiceTotals = db.Invoice_Totals.FirstOrDefault(z => z.Invoice_Number == InvoiceID);
                if (invoiceTotals == null)
                {
                    // With no matching row the object keeps its defaults. InvoiceID stays 0,
                    // strings stay null, decimals stay 0 and TransactionDate stays
                    // DateTime.MinValue.
                    return;
                }
                this.InvoiceID = invoiceTotals.Invoice_Number;
                this.CustomerID = invoiceTotals.CustNum;
                this.EmployeeID = invoiceTotals.Cashier_ID;
                this.AccountAmount = invoiceTotals.OA_Amount;
                // Nullable columns such as this one, AmountPaid, Change and Discount are copied as
                // they are, so they can remain null.
                this.AccountBalanceDue = invoiceTotals.Acct_Balance_Due;
                this.AmountPaid = invoiceTotals.Amt_Tendered;
                this.CashAmount = invoiceTotals.CA_Amount;
                this.Change = invoiceTotals.Amt_Change;
                this.CheckAmount = invoiceTotals.CH_Amount;
                this.CheckNumber = invoiceTotals.CheckNum;
                this.Cost = invoiceTotals.Total_Cost;
                this.CreditAmount = invoiceTotals.CC_Amount;
                this.Discount = invoiceTotals.Discount;
                this.GiftAmount = invoiceTotals.GC_Amount;
                this.GrandTotal = invoiceTotals.Grand_Total;
                this.HasInvoiceNotes = invoiceTotals.InvoiceNotesUsed;
                // These two properties are non-nullable decimals, so a null column becomes 0 here
                // and in OldBalance.
                this.NonTaxedSales = invoiceTotals.NonTaxed_Sales ?? 0;
                this.OldBalance = (invoiceTotals.Old_Balance ?? 0);
                // The property holds the converted value returned by ConvertAbbrToLongTender, not
                // the raw stored column.
                this.PaymentMethod = InvoiceManagement.ConvertAbbrToLongTender(invoiceTotals.Payment_Method);
                this.PrepayAmount = invoiceTotals.PP_Amount;
                this.PromosApplied = invoiceTotals.PromotionsApplied;
                this.SalesPerson = invoiceTotals.Salesperson;
                this.StationID = invoiceTotals.Station_ID;
                this.Status = invoiceTotals.Status;
                this.SubTotal = invoiceTotals.Total_Price;
                this.TaxedSales = invoiceTotals.Taxed_Sales;
                this.TaxExemptSales = invoiceTotals.Tax_Exempt_Sales;
                this.TotalTax1 = invoiceTotals.Total_Tax1;
                this.TotalTax2 = invoiceTotals.Total_Tax2;
                this.TotalTax3 = invoiceTotals.Total_Tax3;
                // A missing date is replaced by the local time at construction. Two wrappers for
                // the same undated invoice can therefore show different dates.
                this.TransactionDate = invoiceTotals.DateTime ?? DateTime.Now;
            }
            catch
            {
                throw;
            }
        }
        /// <summary>
        /// Only the db initializer runs. No row is read, and every property keeps its default until
        /// the caller sets it.
        /// </summary>
        public InvoiceWrapper()
        {

        }
    }
}

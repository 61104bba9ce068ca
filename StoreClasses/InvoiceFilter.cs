/*
 * Holds a set of optional invoice search criteria as public fields. Every field can be left null,
 * and the constructor sets none of them.
 */
using System;

namespace StoreClasses
{
    public class InvoiceFilter
    {
        public string CustomerID;
        public int? InvoiceID;
        public decimal? GrandTotal;
        public decimal? CashAmount;
        public decimal? CheckAmount;
        public decimal? CreditAmount;
        public decimal? GiftCardAmount;
        public string CashierID;
        public string StationID;
        public DateTime? StartDate;
        public DateTime? EndDate;
        public bool? DiscountedInvoicesOnly;

        public InvoiceFilter()
        {

        }
    }
}

/*
 * Holds one row of decimal totals for a StoreID on a Date. Every value is stored as given.
 * NetSales, for example, is its own property rather than being computed from SalesBeforeDiscounts
 * and Discounts. The Amt and Num properties come in pairs with the same suffix: Cash, Check,
 * Credit, GiftCard, SORedeem and OnAccount.
 */
using System;
using POCO;

namespace CorpPOCO
{
    public class StoreTotal : StateTracker
    {
    
        #region Properties
    
		/// <summary>
		/// StoreID here is a plain string with no Store reference or fixup, so changing a Store
		/// does not update it.
		/// </summary>
		public string StoreID { get; set; }
		public DateTime Date { get; set; }
		public decimal SalesBeforeDiscounts { get; set; }
		public decimal Discounts { get; set; }
		public decimal NetSales { get; set; }
		public decimal TotalTax1 { get; set; }
		public decimal TotalTax2 { get; set; }
		public decimal TotalTax3 { get; set; }
		public decimal TotalTradeIn { get; set; }
		public decimal GiftCardsSold { get; set; }
		public decimal SOPRODeposits { get; set; }
		public decimal TradeInsCash { get; set; }
		public decimal TradeInsCredit { get; set; }
		public decimal CostOfGoodsSold { get; set; }
		public decimal NewSales { get; set; }
		public decimal UsedSales { get; set; }
		public decimal AmtCash { get; set; }
		public decimal AmtCheck { get; set; }
		public decimal AmtCredit { get; set; }
		public decimal AmtGiftCard { get; set; }
		public decimal AmtSORedeem { get; set; }
		public decimal AmtOnAccount { get; set; }
		/// <summary>
		/// The Num properties are typed decimal, like the Amt amounts.
		/// </summary>
		public decimal NumCash { get; set; }
		public decimal NumCheck { get; set; }
		public decimal NumCredit { get; set; }
		public decimal NumGiftCard { get; set; }
		public decimal NumSORedeem { get; set; }
		public decimal NumOnAccount { get; set; }

		#endregion
	}
}

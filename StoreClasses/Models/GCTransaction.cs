/*
 * Maps one GCTransactions row; GiftTransaction fills from and writes back every column. The gift
 * card search checks GiftCardID and TransactionDate to find recent activity.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One gift card transaction and the balance it left.
	/// </summary>
	public partial class GCTransaction
	{
		public int ID { get; set; }
		public string GiftCardID { get; set; }
		public DateTime TransactionDate { get; set; }
		public string TransType { get; set; }
		public string CashierID { get; set; }
		public string StationID { get; set; }
		public Nullable<int> InvoiceID { get; set; }
		public decimal Amount { get; set; }
		/// <summary>
		/// Stored as given; nothing here computes it from Amount.
		/// </summary>
		public decimal EndBalance { get; set; }
		public string AuthCode { get; set; }
		public string Last4 { get; set; }
		public string PrepaidAccount { get; set; }
		public string RefNumber { get; set; }
		public bool Preexisting { get; set; }
	}
}

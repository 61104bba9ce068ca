using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One charge or payment on a customer's account.
	/// </summary>
	public partial class AR_Transactions
	{
		public int TransactionID { get; set; }
		public string CustNum { get; set; }
		public Nullable<int> Invoice_Number { get; set; }
		public Nullable<DateTime> DateTime { get; set; }
		public decimal Amount { get; set; }
		public string Store_ID { get; set; }
	}
}

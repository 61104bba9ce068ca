using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A gift card issued by the store and its balance.
	/// </summary>
	public partial class GiftCard
	{
		public string GiftCardID { get; set; }
		public decimal Balance { get; set; }
		public string CreatingStore { get; set; }
		public Nullable<DateTime> DateCreated { get; set; }
		public Nullable<int> OriginalInvoiceID { get; set; }
		public bool GiftReceiptPrinted { get; set; }
		public string Store_ID { get; set; }
	}
}

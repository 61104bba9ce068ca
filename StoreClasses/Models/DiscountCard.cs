/*
 * Discount card record linking card number, item, store, customer and invoice number, with sale
 * and expiry dates.
 */
using System;

namespace StoreClasses.Models
{
	public class DiscountCard
	{
		public string DCNumber { get; set; }
		public string ItemNum { get; set; }
		public string Store_ID { get; set; }
		public string CustNum { get; set; }
		public DateTime SaleDate { get; set; }
		public DateTime ExpDate { get; set; }
		public int Invoice_Number { get; set; }

		/// <summary>
		/// These navigation properties are virtual, which lets Entity Framework lazy-load them.
		/// </summary>
		public virtual Customer Customer { get; set; }
		public virtual Inventory Inventory { get; set; }
		public virtual Invoice_Totals Invoice_Totals { get; set; }
	}
}

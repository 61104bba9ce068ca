using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// Rental terms of an item.
	/// </summary>
	public partial class Inventory_Rental_Info
	{
		public string ItemNum { get; set; }
		public string Store_ID { get; set; }
		public Nullable<decimal> Rental_Price { get; set; }
		public Nullable<int> Rental_Days { get; set; }
	}
}

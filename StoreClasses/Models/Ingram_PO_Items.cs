using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One line of an Ingram purchase order.
	/// </summary>
	public partial class Ingram_PO_Items
	{
		public int PO_Number { get; set; }
		public int LineItem { get; set; }
		public string Store_ID { get; set; }
		public string ItemNum { get; set; }
		public double Quan_Ordered { get; set; }
		public Nullable<decimal> Price { get; set; }
	}
}

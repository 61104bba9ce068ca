using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One item of a kit (bundle) and its quantity.
	/// </summary>
	public partial class Kit_Index
	{
		public string Kit_ID { get; set; }
		public string ItemNum { get; set; }
		public string Store_ID { get; set; }
		public double Quantity { get; set; }
		public double Discount { get; set; }
	}
}

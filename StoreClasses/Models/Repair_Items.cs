using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A part used on a repair.
	/// </summary>
	public partial class Repair_Items
	{
		public int RepairID { get; set; }
		public string ItemNum { get; set; }
		public string ItemName { get; set; }
		public decimal Price { get; set; }
		public int Quantity { get; set; }
		public bool Used { get; set; }
	}
}

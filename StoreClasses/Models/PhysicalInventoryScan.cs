using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The new and used quantities counted of one item in the physical inventory.
	/// </summary>
	public partial class PhysicalInventoryScan
	{
		public string ItemNum { get; set; }
		public double NewScanned { get; set; }
		public double UsedScanned { get; set; }
	}
}

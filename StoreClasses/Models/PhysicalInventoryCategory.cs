using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A category being counted in the physical inventory.
	/// </summary>
	public partial class PhysicalInventoryCategory
	{
		public string CategoryID { get; set; }
	}
}

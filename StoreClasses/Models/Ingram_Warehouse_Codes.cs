using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An Ingram warehouse code.
	/// </summary>
	public partial class Ingram_Warehouse_Codes
	{
		public string Code { get; set; }
		public string Description { get; set; }
	}
}

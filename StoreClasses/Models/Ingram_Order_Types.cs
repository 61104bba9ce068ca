using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An Ingram order type code.
	/// </summary>
	public partial class Ingram_Order_Types
	{
		public string Code { get; set; }
		public string Description { get; set; }
	}
}

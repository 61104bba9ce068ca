using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An Ingram shipping code.
	/// </summary>
	public partial class Ingram_Shipping_Codes
	{
		public string Code { get; set; }
		public string Description { get; set; }
	}
}

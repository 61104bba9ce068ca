using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An Ingram purchase order status code.
	/// </summary>
	public partial class Ingram_PO_Status_Codes
	{
		public string Code { get; set; }
		public string Description { get; set; }
	}
}

using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The five note lines printed on an invoice.
	/// </summary>
	public partial class Invoice_Totals_Notes
	{
		public int Invoice_Number { get; set; }
		public string Line1 { get; set; }
		public string Line2 { get; set; }
		public string Line3 { get; set; }
		public string Line4 { get; set; }
		public string Line5 { get; set; }
	}
}

using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A serial number sold on an invoice line.
	/// </summary>
	public partial class Invoice_Serial_Sales
	{
		public int Invoice_Number { get; set; }
		public int LineNum { get; set; }
		public string SerialNum { get; set; }
	}
}

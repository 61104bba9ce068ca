using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The header of an Ingram purchase order acknowledgement.
	/// </summary>
	public partial class Ingram_POA_Summary
	{
		public int PO_Number { get; set; }
		public string Store_ID { get; set; }
		public string PO_Status { get; set; }
		public string Vendor_Message { get; set; }
		public Nullable<double> Total_LineItems { get; set; }
	}
}

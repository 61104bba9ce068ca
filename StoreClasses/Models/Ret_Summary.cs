/*
 * Holds one header row for a return to a vendor, shaped like a purchase order header but with
 * Ret_Date and Total_Cost_Accepted where that has a due date and a received total.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The header of a return to a vendor: vendor, dates, shipping and totals.
	/// </summary>
	public partial class Ret_Summary
	{
		public int Ret_Number { get; set; }
		public Nullable<DateTime> DateTime { get; set; }
		public Nullable<DateTime> Ret_Date { get; set; }
		public Nullable<DateTime> Last_Modified { get; set; }
		public string Vendor_Number { get; set; }
		public string Status { get; set; }
		public string Reference { get; set; }
		public string Instructions { get; set; }
		public string Terms { get; set; }
		public string Ship_Via { get; set; }
		public string ShipTo_1 { get; set; }
		public string ShipTo_2 { get; set; }
		public string ShipTo_3 { get; set; }
		public string ShipTo_4 { get; set; }
		public string ShipTo_5 { get; set; }
		/// <summary>
		/// Both totals are nullable, so any reader needs a fallback, such as 0, for a missing
		/// value.
		/// </summary>
		public Nullable<decimal> Total_Cost { get; set; }
		public Nullable<decimal> Total_Cost_Accepted { get; set; }
	}
}

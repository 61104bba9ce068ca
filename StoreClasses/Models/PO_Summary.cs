/*
 * Holds one purchase order header row. PurchaseOrderWrapper(int) reads it by PO_Number and copies
 * each field, turning a null date into the current time and a null total into 0.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The header of a purchase order: vendor, dates, shipping and totals.
	/// </summary>
	public partial class PO_Summary
	{
		public int PO_Number { get; set; }
		public Nullable<DateTime> DateTime { get; set; }
		public Nullable<DateTime> Due_Date { get; set; }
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
		/// Null when no total is stored, in which case the wrapper reports a cost of 0.
		/// </summary>
		public Nullable<decimal> Total_Cost { get; set; }
		public Nullable<decimal> Total_Cost_Received { get; set; }
	}
}

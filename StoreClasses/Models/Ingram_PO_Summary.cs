/*
 * Maps the header row of an Ingram purchase order file: addressing, order, warehouse and shipping
 * codes, back-order settings, dates, yes/no flags and the line count.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The header of an Ingram purchase order file.
	/// </summary>
	public partial class Ingram_PO_Summary
	{
		public int PO_Number { get; set; }
		public string Store_ID { get; set; }
		public string File_Name { get; set; }
		public string Store_SAN { get; set; }
		public string Bill_To { get; set; }
		public string Ship_To { get; set; }
		public string Ship_To_Password { get; set; }
		public string PO_Type { get; set; }
		public string Order_Type { get; set; }
		public string Warehouse_Code { get; set; }
		public string Shipping { get; set; }
		public string BO_Code { get; set; }
		public string BO_Hold { get; set; }
		public string Cust_Comm_Info { get; set; }
		public string Special_Handling { get; set; }
		/// <summary>
		/// The three dates are nullable and may be absent, while the flags below are plain bools
		/// that always hold a value.
		/// </summary>
		public Nullable<DateTime> Creation_Date { get; set; }
		public Nullable<DateTime> BO_Cancel_Date { get; set; }
		public Nullable<DateTime> DNSB_Date { get; set; }
		public bool BOCD_Flag { get; set; }
		public bool Double_DC { get; set; }
		public bool DNSB_Flag { get; set; }
		public bool Greenlight { get; set; }
		public bool DC_Pairs { get; set; }
		public bool Drop_Ship_Flag { get; set; }
		public bool Bill_To_Flag { get; set; }
		/// <summary>
		/// An int here, while Ingram_POA_Summary keeps Total_LineItems as a double, so copying
		/// between them needs a conversion.
		/// </summary>
		public Nullable<int> Total_LineItems { get; set; }
	}
}

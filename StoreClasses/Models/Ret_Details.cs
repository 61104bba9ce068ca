/*
 * One return line, keyed by Ret_Number and LineNum: item, returned and accepted quantities,
 * CostPer, vendor part number, PO_Number, store and a used flag.
 */
using System;

namespace StoreClasses.Models
{
	public class Ret_Details
	{
		public int Ret_Number { get; set; }
		public string ItemNum { get; set; }
		public int LineNum { get; set; }
		public Nullable<double> Quan_Returned { get; set; }
		public decimal CostPer { get; set; }
		public Nullable<double> Quan_Accepted { get; set; }
		public string Vendor_Part_Number { get; set; }
		public Nullable<int> PO_Number { get; set; }
		public string Store_ID { get; set; }
		public bool Used { get; set; }
	}
}

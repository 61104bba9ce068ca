/*
 * Maps one line of an Ingram purchase order acknowledgement: ordered quantity and price, a status
 * code, and how much a primary and a secondary warehouse ship.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One line of an Ingram purchase order acknowledgement.
	/// </summary>
	public partial class Ingram_POA_Items
	{
		public int PO_Number { get; set; }
		public int LineItem { get; set; }
		public string Store_ID { get; set; }
		public string ItemNum { get; set; }
		public string POA_Status { get; set; }
		public string Discount_Code { get; set; }
		/// <summary>
		/// Nullable, so a line may lack a price or quantities.
		/// </summary>
		public Nullable<decimal> Price { get; set; }
		public Nullable<double> Quan_Ordered { get; set; }
		public string Prim_Warehouse { get; set; }
		public Nullable<double> Prim_Ship_Quan { get; set; }
		public string Sec_Warehouse { get; set; }
		public Nullable<double> Sec_Ship_Quan { get; set; }
	}
}

/*
 * Holds one supplier row: contact and address text, a tax id, optional Commission and Rent
 * amounts, and a required DefDiscount alongside the UseVendorDisc flag.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A supplier: contact, address and default discount.
	/// </summary>
	public partial class Vendor
	{
		/// <summary>
		/// Shares its name with Vendor_Number on PO_Summary, which PurchaseOrderWrapper copies into
		/// VendorID.
		/// </summary>
		public string Vendor_Number { get; set; }
		public string First_Name { get; set; }
		public string Last_Name { get; set; }
		public string Company { get; set; }
		public string Address_1 { get; set; }
		public string Address_2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip_Code { get; set; }
		public string Phone { get; set; }
		public string Phone2 { get; set; }
		public string Phone3 { get; set; }
		public string Fax { get; set; }
		public string email1 { get; set; }
		public string email2 { get; set; }
		public string Vendor_Tax_Id { get; set; }
		public Nullable<decimal> Commission { get; set; }
		public Nullable<decimal> Rent { get; set; }
		/// <summary>
		/// Not nullable, unlike Commission and Rent, so an object built in code starts at 0.
		/// </summary>
		public decimal DefDiscount { get; set; }
		public bool UseVendorDisc { get; set; }
		public bool Dirty { get; set; }
		public bool Active { get; set; }
		public string Store_ID { get; set; }
	}
}

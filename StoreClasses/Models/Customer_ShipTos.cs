/*
 * Maps one row of Customer_ShipTos: a named address with city, state and zip code, tied to a
 * customer by CustNum and to a store by Store_ID.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A ship-to address of a customer.
	/// </summary>
	public partial class Customer_ShipTos
	{
		public int ShipToID { get; set; }
		public string CustNum { get; set; }
		public string Name { get; set; }
		public string Address_1 { get; set; }
		public string Address_2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip_Code { get; set; }
		public string Store_ID { get; set; }
	}
}

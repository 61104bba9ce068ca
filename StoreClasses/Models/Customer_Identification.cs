using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// An identification document recorded for a customer.
	/// </summary>
	public partial class Customer_Identification
	{
		public string CustNum { get; set; }
		public string IDType { get; set; }
		public string IDNumber { get; set; }
		public string Store_ID { get; set; }
	}
}

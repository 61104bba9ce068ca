using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// The five text lines printed on the store's coupons.
	/// </summary>
	public partial class Coupon_Layout
	{
		public string Store_ID { get; set; }
		public string Line1 { get; set; }
		public string Line2 { get; set; }
		public string Line3 { get; set; }
		public string Line4 { get; set; }
		public string Line5 { get; set; }
	}
}

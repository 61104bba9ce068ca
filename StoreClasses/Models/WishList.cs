/*
 * An item a customer asked for, with request date, used flag, and item name, department and
 * category fields.
 */
using System;

namespace StoreClasses.Models
{
	public class WishList
	{
		public int WishListID { get; set; }
		public string ItemNum { get; set; }
		public string CustNum { get; set; }
		public bool Used { get; set; }
		public DateTime DateRequested { get; set; }

		public string ItemName { get; set; }
		public string DeptID { get; set; }
		public string CatID { get; set; }
	}
}

/*
 * Customer record with contact and address details, card fields, discount settings, account dates
 * and balances, bonus points, flags, free text and the customer's discount cards. Nullable members
 * stay null when no value is stored. The other members take their type's default on a new
 * instance.
 */
using System;
using System.Collections.Generic;


namespace StoreClasses.Models
{
	public class Customer
	{
		public Customer()
		{
			// Starts with an empty set, so cards can be added to a new customer without a null
			// check. The setter can still replace it.
			this.DiscountCards = new HashSet<DiscountCard>();
		}

		public string CustNum { get; set; }
		public string First_Name { get; set; }
		public string Last_Name { get; set; }
		public string Company { get; set; }
		public string Address_1 { get; set; }
		public string Address_2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip_Code { get; set; }
		public string Phone_1 { get; set; }
		public string Phone_2 { get; set; }
		public string Phone_3 { get; set; }
		public string Fax { get; set; }
		public string email1 { get; set; }
		public string email2 { get; set; }
		public string Website { get; set; }
		public string CC_Type { get; set; }
		public string CC_Num { get; set; }
		public string CC_Exp { get; set; }
		public string DLNum { get; set; }
		public string Discount_Level { get; set; }
		/// <summary>
		/// Held as float, so a value such as 0.1 is stored approximately rather than exactly, as a
		/// decimal would store it.
		/// </summary>
		public float Discount_Percent { get; set; }
		public Nullable<System.DateTime> Acct_Open_Date { get; set; }
		public Nullable<System.DateTime> Acct_Close_Date { get; set; }
		public Nullable<decimal> Acct_Balance { get; set; }
		public Nullable<decimal> Acct_Max_Balance { get; set; }
		public bool Bonus_Plan_Member { get; set; }
		public Nullable<int> Bonus_Points { get; set; }
		public bool Tax_Exempt { get; set; }
		public Nullable<System.DateTime> Member_Exp { get; set; }
		public bool Dirty { get; set; }
		public bool SendEmail { get; set; }
		public bool Active { get; set; }
		public Nullable<bool> Reference { get; set; }
		/// <summary>
		/// Not nullable, unlike the account dates, so a new customer holds the default DateTime
		/// until this is set.
		/// </summary>
		public System.DateTime Since { get; set; }
		public short Users { get; set; }
		public int NumReferrals { get; set; }
		public bool Reseller { get; set; }
		public string Store_ID { get; set; }
		public string UserDefined1 { get; set; }
		public string UserDefined2 { get; set; }
		public string Misc1 { get; set; }
		public string Misc2 { get; set; }
		public bool AccountActive { get; set; }
		public string Notes { get; set; }
		public virtual ICollection<DiscountCard> DiscountCards { get; set; }
	}
}

/*
 * Holds a flat customer record: names, company, discount and account values, billing and shipping
 * addresses, phones, emails, notes and several DC fields. No property checks or derives another,
 * and the class has no links to other types.
 */
using System;
using POCO;

namespace CorpPOCO
{
    public class TempCust : StateTracker
    {
    
        #region Properties
    
		public string CustomerID { get; set; }
		public string FirstName { get; set; }
		public string LastName { get; set; }
		public string Company { get; set; }
		public string DiscountLevel { get; set; }
		/// <summary>
		/// DiscountPercent is non-nullable, while Balance and CreditLimit below may be null.
		/// </summary>
		public decimal DiscountPercent { get; set; }
		public bool AccountActive { get; set; }
		public DateTime? DateOpened { get; set; }
		public decimal? Balance { get; set; }
		public decimal? CreditLimit { get; set; }
		public bool TaxExempt { get; set; }
		public string LocationCreated { get; set; }
		/// <summary>
		/// DateCreated is a non-nullable DateTime, so an instance that never sets it holds
		/// DateTime.MinValue.
		/// </summary>
		public DateTime DateCreated { get; set; }
		public string Address1 { get; set; }
		public string Address2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip { get; set; }
		public string ShippingFirstName { get; set; }
		public string ShippingLastName { get; set; }
		public string ShippingCompany { get; set; }
		public string ShippingAddress1 { get; set; }
		public string ShippingAddress2 { get; set; }
		public string ShippingCity { get; set; }
		public string ShippingState { get; set; }
		public string ShippingZip { get; set; }
		public string Phone1 { get; set; }
		public string Phone2 { get; set; }
		public string Phone3 { get; set; }
		public string Fax { get; set; }
		public string Email1 { get; set; }
		public string Email2 { get; set; }
		public string Website { get; set; }
		public string Notes { get; set; }
		public bool Active { get; set; }
		public string DCItemID { get; set; }
		public string DCNumber { get; set; }
		public DateTime? DCExpDate { get; set; }
		/// <summary>
		/// TransID is a plain int with no matching reference or fixup.
		/// </summary>
		public int TransID { get; set; }

		#endregion
	}
}

/*
 * Special order for a customer and item: quantity, total price, amount paid, status, linked order
 * and invoice numbers, and scheduled and actual fill dates.
 */
using System;

namespace StoreClasses.Models
{
	public class SpecialOrder
	{
		public int SpecialOrderID { get; set; }
		public string Store_ID { get; set; }
		public DateTime DateTime { get; set; }
		public string CustNum { get; set; }
		public string ItemNum { get; set; }
		public double Quan { get; set; }
		public decimal TotalPrice { get; set; }
		public decimal AmountPaid { get; set; }
		public string Status { get; set; }
		public Nullable<int> PO_Number { get; set; }
		public Nullable<int> InvNumOrdered { get; set; }
		public Nullable<int> InvNumPIF { get; set; }
		public DateTime ScheduledFillDate { get; set; }
		/// <summary>
		/// Nullable, while ScheduledFillDate is not, so an unfilled order can leave this null.
		/// </summary>
		public Nullable<DateTime> ActualFillDate { get; set; }
		public bool Preorder { get; set; }
		public bool Used { get; set; }
	}
}

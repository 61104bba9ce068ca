/*
 * Repair record: customer, technician, serial number and description, with estimate, deposit and
 * final cost, their invoice numbers, status and key dates.
 */
using System;

namespace StoreClasses.Models
{
	public class Repair
	{
		public int RepairID { get; set; }
		public string CustNum { get; set; }
		/// <summary>
		/// Costs, dates and invoice numbers are nullable, so each stays null until that stage is
		/// recorded.
		/// </summary>
		public decimal? EstimatedCost { get; set; }
		public decimal? Deposit { get; set; }
		public string Status { get; set; }
		public decimal? FinalCost { get; set; }
		public string TechnicianID { get; set; }
		public DateTime? DateInitiated { get; set; }
		public DateTime? LastModified { get; set; }
		public DateTime? DateOfEstimate { get; set; }
		public DateTime? DateFinalized { get; set; }
		public int? DepositInvoiceNumber { get; set; }
		public int? FinalizationInvoiceNumber { get; set; }
		public string SerialNumber { get; set; }
		public string Description { get; set; }

		public string First_Name { get; set; }
		public string Last_Name { get; set; }
	}
}

/*
 * Maps one CC_Trans row; CreditTransaction copies these columns field by field when loading and
 * saving, so each property here has a matching one there.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One card transaction with the processor's answer.
	/// </summary>
	public partial class CC_Trans
	{
		/// <summary>
		/// The value CreditTransaction looks rows up by.
		/// </summary>
		public int ID { get; set; }
		public int InvoiceID { get; set; }
		public DateTime TransactionDate { get; set; }
		public string TransType { get; set; }
		public decimal Amount { get; set; }
		public string Number { get; set; }
		public string CardType { get; set; }
		public string Expiration { get; set; }
		public string Approval { get; set; }
		public string Reference { get; set; }
		public string AcqRefData { get; set; }
		public string Token { get; set; }
		public string PrepaidAccount { get; set; }
		public string ProcessData { get; set; }
		public string PrintData { get; set; }
		public bool Queued { get; set; }
	}
}

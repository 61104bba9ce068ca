using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// A booking of an employee or a resource for a customer.
	/// </summary>
	public partial class Appointment
	{
		public int AppointmentID { get; set; }
		public string EmployeeID { get; set; }
		public string ResourceID { get; set; }
		public string CustomerID { get; set; }
		public string ItemID { get; set; }
		public string Note { get; set; }
		public DateTime StartDateTime { get; set; }
		public DateTime EndDateTime { get; set; }
		public bool Invoiced { get; set; }
	}
}

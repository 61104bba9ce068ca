/*
 * Holds one schedule entry for a cashier at a store, with optional start and end times and a
 * separate minute count.
 */
using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One shift or leave entry of an employee's schedule.
	/// </summary>
	public partial class Schedule
	{
		public int ScheduleID { get; set; }
		public string Cashier_ID { get; set; }
		public string Store_ID { get; set; }
		public string Spare1 { get; set; }
		public string Spare2 { get; set; }
		public Nullable<DateTime> StartDateTime { get; set; }
		public Nullable<DateTime> EndDateTime { get; set; }
		public string Type { get; set; }
		public string Spare3 { get; set; }
		/// <summary>
		/// Stored apart from the two times, so nothing here keeps it equal to their difference.
		/// </summary>
		public Nullable<int> NumMinutes { get; set; }
		public string Spare4 { get; set; }
		public string Spare5 { get; set; }
		public bool Dirty { get; set; }
	}
}

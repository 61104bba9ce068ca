using System;

namespace StoreClasses.Models
{
	/// <summary>
	/// One action a cashier took at a station, with when and what.
	/// </summary>
	public partial class Action
	{
		public int ActionID { get; set; }
		public string Cashier_ID { get; set; }
		public string Station_ID { get; set; }
		public Nullable<DateTime> Date_Time { get; set; }
		public string Description { get; set; }
	}
}

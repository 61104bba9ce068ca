/*
 * A timestamped note attached to a repair by RepairID.
 */
using System;

namespace StoreClasses.Models
{
	public class Repair_Notes
	{
		public int NoteID { get; set; }
		public int RepairID { get; set; }
		public string Notes { get; set; }
		public DateTime NoteDateTime { get; set; }
	}
}

/*
 * Price table for a department and field, with an active flag and the table's value rows.
 */
using System.Collections.Generic;

namespace StoreClasses.Models
{
	public class PriceTable
	{
		public PriceTable()
		{
			// An empty set lets rows be added to a new table directly.
			this.PriceTableValues = new HashSet<PriceTableValue>();
		}

		public int PriceTableID { get; set; }
		public string Dept_ID { get; set; }
		public string Field { get; set; }
		public bool Active { get; set; }

		public virtual ICollection<PriceTableValue> PriceTableValues { get; set; }
	}
}

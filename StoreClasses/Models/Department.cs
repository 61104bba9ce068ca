/*
 * Department record with description, type codes, a cost markup, flags and the department's
 * promotion links.
 */
using System;
using System.Collections.Generic;

namespace StoreClasses.Models
{
	public class Department
	{
		public Department()
		{
			// Starts with an empty set, so promotion links can be added to a new department
			// without a null check.
			this.PromotionDepts = new HashSet<PromotionDept>();
		}

		public string Dept_ID { get; set; }
		public string Store_ID { get; set; }
		public string Description { get; set; }
		public short Type { get; set; }
		public bool TSDisplay { get; set; }
		public float Cost_MarkUp { get; set; }
		public bool Dirty { get; set; }
		public string SubType { get; set; }
		public bool Active { get; set; }
		public virtual ICollection<PromotionDept> PromotionDepts { get; set; }
	}
}

/*
 * Category record with ID, store, description and flags, plus the category's promotion links.
 */
using System.Collections.Generic;

namespace StoreClasses.Models
{
	public class Category
	{
		public Category()
		{
			// Starts with an empty set, so promotion links can be added to a new category without
			// a null check.
			this.PromotionCats = new HashSet<PromotionCat>();
		}

		public string Cat_ID { get; set; }
		public string Store_ID { get; set; }
		public string Description { get; set; }
		public bool TSDisplay { get; set; }
		public bool Dirty { get; set; }
		public bool Active { get; set; }
		public virtual ICollection<PromotionCat> PromotionCats { get; set; }
	}
}

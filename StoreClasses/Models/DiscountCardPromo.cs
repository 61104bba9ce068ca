/*
 * Links an item and store to a promotion, with navigation to both.
 */
namespace StoreClasses.Models
{
	public class DiscountCardPromo
	{
		public string ItemNum { get; set; }
		public int Promotion_ID { get; set; }
		public string Store_ID { get; set; }
		public virtual Inventory Inventory { get; set; }
		public virtual Promotion Promotion { get; set; }
	}
}

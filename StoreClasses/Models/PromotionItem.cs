/*
 * Links a promotion to an inventory item. The id fields and the references are separate
 * properties, so setting one leaves the other unchanged.
 */
namespace StoreClasses.Models
{
    public partial class PromotionItem
    {
        public int Promotion_ID { get; set; }
        public string ItemNum { get; set; }
        public string Store_ID { get; set; }

        public virtual Inventory Inventory { get; set; }
        public virtual Promotion Promotion { get; set; }
    }
}

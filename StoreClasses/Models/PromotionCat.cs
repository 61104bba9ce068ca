/*
 * Links a promotion to a category. The id fields and the references are separate properties, so
 * setting one leaves the other unchanged.
 */
namespace StoreClasses.Models
{
    public partial class PromotionCat
    {
        public int Promotion_ID { get; set; }
        public string Store_ID { get; set; }
        public string Cat_ID { get; set; }

        public virtual Category Category { get; set; }
        public virtual Promotion Promotion { get; set; }
    }
}

/*
 * Links a promotion to a department. The id fields and the references are separate properties, so
 * setting one leaves the other unchanged.
 */
namespace StoreClasses.Models
{
    public partial class PromotionDept
    {
        public int Promotion_ID { get; set; }
        public string Store_ID { get; set; }
        public string Dept_ID { get; set; }

        public virtual Department Department { get; set; }
        public virtual Promotion Promotion { get; set; }
    }
}

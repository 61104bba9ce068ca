/*
 * Holds one promotion: its store, date range, type, discount or price, day-of-week flags and the
 * kinds of sale it covers. It also links to the categories, departments, items and discount card
 * promos it names. The constructor starts all four link collections empty.
 */
using System;
using System.Collections.Generic;

namespace StoreClasses.Models
{
    public partial class Promotion
    {
        public Promotion()
        {
            DiscountCardPromos = new HashSet<DiscountCardPromo>();
            PromotionCats = new HashSet<PromotionCat>();
            PromotionDepts = new HashSet<PromotionDept>();
            PromotionItems = new HashSet<PromotionItem>();
        }

        public int Promotion_ID { get; set; }
        public string Dept_ID { get; set; }
        public string Store_ID { get; set; }
        /// <summary>
        /// StartDate and EndDate are not nullable, so a promotion created without them reads
        /// DateTime.MinValue for both.
        /// </summary>
        public System.DateTime StartDate { get; set; }
        public System.DateTime EndDate { get; set; }
        public string Type { get; set; }
        /// <summary>
        /// Discount and Price are both nullable, so neither, one or both may be set.
        /// </summary>
        public Nullable<float> Discount { get; set; }
        public Nullable<decimal> Price { get; set; }
        public bool Active { get; set; }
        public bool DeptWide { get; set; }
        public bool Weekly { get; set; }
        public int Quantity { get; set; }
        /// <summary>
        /// The seven day flags are false on a new object.
        /// </summary>
        public bool Sunday { get; set; }
        public bool Monday { get; set; }
        public bool Tuesday { get; set; }
        public bool Wednesday { get; set; }
        public bool Thursday { get; set; }
        public bool Friday { get; set; }
        public bool Saturday { get; set; }
        public bool ApplyTo { get; set; }
        public int Period { get; set; }
        public bool NewItems { get; set; }
        public bool UsedItems { get; set; }
        public bool CreditTrades { get; set; }
        public bool CashTrades { get; set; }

        public virtual ICollection<DiscountCardPromo> DiscountCardPromos { get; set; }
        public virtual ICollection<PromotionCat> PromotionCats { get; set; }
        public virtual ICollection<PromotionDept> PromotionDepts { get; set; }
        public virtual ICollection<PromotionItem> PromotionItems { get; set; }
    }
}

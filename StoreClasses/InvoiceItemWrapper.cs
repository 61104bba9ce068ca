/*
 * Holds the fields of one invoice line as plain settable properties: item, quantity, cost, price,
 * three tax amounts, a line discount and several flags. Nothing in the class fills them, so
 * callers set each value themselves.
 */
using StoreClasses.Models;

namespace StoreClasses
{
    public class InvoiceItemWrapper
    {
        #region Public Properties
        public int InvoiceID { get; set; }
        public int LineNumber { get; set; }
        public string ItemID { get; set; }

        public decimal Quantity { get; set; }
        public decimal Cost { get; set; }
        public decimal Price { get; set; }
        public decimal Tax1 { get; set; }
        public decimal Tax2 { get; set; }
        public decimal Tax3 { get; set; }
        public bool SerialNumber { get; set; }
        public string KitItemID { get; set; }
        public float LineDiscount { get; set; }
        public string DiffItemName { get; set; }
        public bool Used { get; set; }
        public bool TradeIn { get; set; }
        public bool TaxExempt { get; set; }
        public bool ChangedPrice { get; set; }
        public bool ChangedCost { get; set; }
        public bool CashTrade { get; set; }
        public string Condition { get; set; }
        public string PromotionID { get; set; }
        public decimal PrepayAmount { get; set; }
        /// <summary>
        /// Nullable, so a line can carry no special order ID at all.
        /// </summary>
        public int? SpecialOrderID { get; set; }

        #endregion

        /// <summary>
        /// The field initializer runs on each construction, so every line object gets its own
        /// context from EntityUtility.getEntities.
        /// </summary>
        private esc_v20Entities1 db = EntityUtility.getEntities();
        /// <summary>
        /// Leaves every property at its type default: 0, false or null.
        /// </summary>
        public InvoiceItemWrapper()
        {

        }
    }
}

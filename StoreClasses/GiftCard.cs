using System;
using System.Collections.Generic;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// One gift card (a GiftCards row). The grid of the gift card screen binds to its properties.
    /// </summary>
    public class GiftCard
    {
        public string GiftCardID { get; set; }
        public string CreatingStore { get; set; }
        public DateTime? DateCreated { get; set; }
        public int? OriginalInvoiceID { get; set; }
        public decimal Balance { get; set; }
        public bool GiftReceiptPrinted { get; set; }

        public GiftCard()
        {
        }

        /// <summary>
        /// Loads the card; an unknown ID gives a card with that ID and a zero balance, which
        /// SaveOrUpdate then adds.
        /// </summary>
        public GiftCard(string GiftCardID)
        {
            this.GiftCardID = GiftCardID;
            var g = EntityUtility.getEntities().GiftCards.FirstOrDefault(z => z.GiftCardID == GiftCardID);
            if (g != null)
            {
                CreatingStore = g.CreatingStore;
                DateCreated = g.DateCreated;
                OriginalInvoiceID = g.OriginalInvoiceID;
                Balance = g.Balance;
                GiftReceiptPrinted = g.GiftReceiptPrinted;
            }
        }

        /// <summary>
        /// Inserts or overwrites the card's row. Returns false on any error.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                var db = EntityUtility.getEntities();
                Models.GiftCard g = db.GiftCards.FirstOrDefault(z => z.GiftCardID == GiftCardID);
                if (g == null)
                {
                    g = new Models.GiftCard() { GiftCardID = GiftCardID, Store_ID = "1001" };
                    db.GiftCards.Add(g);
                }
                g.CreatingStore = CreatingStore;
                g.DateCreated = DateCreated;
                g.OriginalInvoiceID = OriginalInvoiceID;
                g.Balance = Balance;
                g.GiftReceiptPrinted = GiftReceiptPrinted;
                db.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }
    }

    /// <summary>
    /// What GiftCardManagement.GiftCardSearch keeps; a null or empty field means any.
    /// </summary>
    public class GiftCardFilter
    {
        public int? OriginalInvoice { get; set; }
        public string GiftCardID { get; set; }
        public decimal? Maximum { get; set; }
        public decimal? Minimum { get; set; }
        /// <summary>
        /// Keeps only cards with no gift transaction on or after this date.
        /// </summary>
        public DateTime? NoActivitySince { get; set; }
    }

    public class GiftCardManagement
    {
        /// <summary>
        /// The cards that match every set field of the filter (the ID as a part), by ID.
        /// </summary>
        public List<GiftCard> GiftCardSearch(GiftCardFilter Filter)
        {
            var db = EntityUtility.getEntities();
            IQueryable<Models.GiftCard> cards = db.GiftCards;
            if (Filter.OriginalInvoice.HasValue) cards = cards.Where(z => z.OriginalInvoiceID == Filter.OriginalInvoice);
            if (!string.IsNullOrEmpty(Filter.GiftCardID)) cards = cards.Where(z => z.GiftCardID.Contains(Filter.GiftCardID));
            if (Filter.Maximum.HasValue) cards = cards.Where(z => z.Balance <= Filter.Maximum);
            if (Filter.Minimum.HasValue) cards = cards.Where(z => z.Balance >= Filter.Minimum);
            if (Filter.NoActivitySince.HasValue) cards = cards.Where(z => !db.GCTransactions.Any(t => t.GiftCardID == z.GiftCardID && t.TransactionDate >= Filter.NoActivitySince));
            return cards.OrderBy(z => z.GiftCardID).ToList().Select(z => new GiftCard()
            {
                GiftCardID = z.GiftCardID,
                CreatingStore = z.CreatingStore,
                DateCreated = z.DateCreated,
                OriginalInvoiceID = z.OriginalInvoiceID,
                Balance = z.Balance,
                GiftReceiptPrinted = z.GiftReceiptPrinted
            }).ToList();
        }
    }
}

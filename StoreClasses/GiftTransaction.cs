using System;
using System.Collections.Generic;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// One gift card transaction (a GCTransactions row). "Mercury" as GiftCardID means a card held
    /// by the processor. The gift card transactions report binds to its properties.
    /// </summary>
    public class GiftTransaction
    {
        public int TransactionID { get; set; }
        public string GiftCardID { get; set; }
        public DateTime TransactionDate { get; set; }
        /// <summary>
        /// "A" adjustment, "RD" redeem, "SL" sale of a card, or the processor's type string.
        /// </summary>
        public string TransType { get; set; }
        public string CashierID { get; set; }
        public string StationID { get; set; }
        public int? InvoiceID { get; set; }
        public decimal Amount { get; set; }
        public decimal EndBalance { get; set; }
        public string AuthCode { get; set; }
        public string Last4 { get; set; }
        public string PrepaidAccount { get; set; }
        public string RefNumber { get; set; }
        /// <summary>
        /// The card existed before this sale, so an "SL" was a reload rather than an issue.
        /// </summary>
        public bool Preexisting { get; set; }

        public GiftTransaction()
        {
        }

        /// <summary>
        /// Loads the transaction; throws when there is none with this ID.
        /// </summary>
        public GiftTransaction(int TransactionID)
        {
            Fill(EntityUtility.getEntities().GCTransactions.First(z => z.ID == TransactionID));
        }

        internal GiftTransaction(GCTransaction t)
        {
            Fill(t);
        }

        private void Fill(GCTransaction t)
        {
            TransactionID = t.ID;
            GiftCardID = t.GiftCardID;
            TransactionDate = t.TransactionDate;
            TransType = t.TransType;
            CashierID = t.CashierID;
            StationID = t.StationID;
            InvoiceID = t.InvoiceID;
            Amount = t.Amount;
            EndBalance = t.EndBalance;
            AuthCode = t.AuthCode;
            Last4 = t.Last4;
            PrepaidAccount = t.PrepaidAccount;
            RefNumber = t.RefNumber;
            Preexisting = t.Preexisting;
        }

        /// <summary>
        /// Adds the transaction, or overwrites the loaded one. Returns false on any error.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                var db = EntityUtility.getEntities();
                GCTransaction t = db.GCTransactions.FirstOrDefault(z => z.ID == TransactionID);
                if (t == null)
                {
                    t = new GCTransaction();
                    db.GCTransactions.Add(t);
                }
                t.GiftCardID = GiftCardID;
                t.TransactionDate = TransactionDate;
                t.TransType = TransType;
                t.CashierID = CashierID;
                t.StationID = StationID;
                t.InvoiceID = InvoiceID;
                t.Amount = Amount;
                t.EndBalance = EndBalance;
                t.AuthCode = AuthCode;
                t.Last4 = Last4;
                t.PrepaidAccount = PrepaidAccount;
                t.RefNumber = RefNumber;
                t.Preexisting = Preexisting;
                db.SaveChanges();
                TransactionID = t.ID;
                return true;
            }
            catch
            {
                return false;
            }
        }
    }

    public static class GiftTransactionManagement
    {
        /// <summary>
        /// The gift transactions of one invoice, oldest first.
        /// </summary>
        public static List<GiftTransaction> GetGiftTransactionsForInvoiceNumber(int InvoiceNumber)
        {
            return EntityUtility.getEntities().GCTransactions.Where(z => z.InvoiceID == InvoiceNumber).OrderBy(z => z.ID).ToList().Select(z => new GiftTransaction(z)).ToList();
        }

        /// <summary>
        /// The transactions of one card, oldest first.
        /// </summary>
        public static List<GiftTransaction> GetGiftTransactionsForGiftCardID(string GiftCardID)
        {
            return EntityUtility.getEntities().GCTransactions.Where(z => z.GiftCardID == GiftCardID).OrderBy(z => z.TransactionDate).ThenBy(z => z.ID).ToList().Select(z => new GiftTransaction(z)).ToList();
        }
    }
}

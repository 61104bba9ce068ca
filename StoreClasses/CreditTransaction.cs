/*
 * Carries one card transaction between the program and the CC_Trans table. The ID constructor
 * copies every column of one row into the properties. SaveOrUpdate writes them back through a
 * fresh context and inserts a row when none has TransactionID. It then copies the row's ID back
 * into TransactionID, so a later call on the same object finds and updates that row.
 */
using System;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// One card transaction and the processor's answer (a CC_Trans row).
    /// </summary>
    public class CreditTransaction
    {
        /// <summary>
        /// Zero on a new object; SaveOrUpdate looks rows up by this value.
        /// </summary>
        public int TransactionID { get; set; }
        public int InvoiceID { get; set; }
        public DateTime TransactionDate { get; set; }
        public string TransType { get; set; }
        public decimal Amount { get; set; }
        public string Number { get; set; }
        public string CardType { get; set; }
        public string Expiration { get; set; }
        public string Approval { get; set; }
        public string Reference { get; set; }
        public string AcqRefData { get; set; }
        public string Token { get; set; }
        public string PrepaidAccount { get; set; }
        public string ProcessData { get; set; }
        public string PrintData { get; set; }
        /// <summary>
        /// Kept for sending later, when the processor could not be reached.
        /// </summary>
        public bool Queued { get; set; }

        public CreditTransaction()
        {
        }

        /// <summary>
        /// Loads the transaction; throws when there is none with this ID.
        /// </summary>
        public CreditTransaction(int TransactionID)
        {
            CC_Trans t = EntityUtility.getEntities().CC_Trans.First(z => z.ID == TransactionID);
            // Columns are copied one to one, so a column added to CC_Trans must be added here and
            // in SaveOrUpdate too.
            this.TransactionID = t.ID;
            InvoiceID = t.InvoiceID;
            TransactionDate = t.TransactionDate;
            TransType = t.TransType;
            Amount = t.Amount;
            Number = t.Number;
            CardType = t.CardType;
            Expiration = t.Expiration;
            Approval = t.Approval;
            Reference = t.Reference;
            AcqRefData = t.AcqRefData;
            Token = t.Token;
            PrepaidAccount = t.PrepaidAccount;
            ProcessData = t.ProcessData;
            PrintData = t.PrintData;
            Queued = t.Queued;
        }

        /// <summary>
        /// Adds the transaction, or overwrites the loaded one. Returns false on any error.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                // A new context per call, so the row is fetched and tracked here, separately from
                // the one the constructor read.
                var db = EntityUtility.getEntities();
                CC_Trans t = db.CC_Trans.FirstOrDefault(z => z.ID == TransactionID);
                // No row with this ID, as with TransactionID zero on a new object: a new entity is
                // added and then filled like an existing one.
                if (t == null)
                {
                    t = new CC_Trans();
                    db.CC_Trans.Add(t);
                }
                // Every column is overwritten, nulls included, so the object must hold the whole
                // row, not just changed fields, before saving.
                t.InvoiceID = InvoiceID;
                t.TransactionDate = TransactionDate;
                t.TransType = TransType;
                t.Amount = Amount;
                t.Number = Number;
                t.CardType = CardType;
                t.Expiration = Expiration;
                t.Approval = Approval;
                t.Reference = Reference;
                t.AcqRefData = AcqRefData;
                t.Token = Token;
                t.PrepaidAccount = PrepaidAccount;
                t.ProcessData = ProcessData;
                t.PrintData = PrintData;
                t.Queued = Queued;
                // A database error here or above reaches the caller only as false, with no detail.
                db.SaveChanges();
                // After the insert the context holds the row's key, which is copied back so the
                // object now names its stored row.
                TransactionID = t.ID;
                return true;
            }
            catch
            {
                return false;
            }
        }
    }
}

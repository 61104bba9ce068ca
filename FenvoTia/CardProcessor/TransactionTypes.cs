using System;

namespace CardProcessor
{
    public enum TransactionTypes
    {
        CreditSale = 0,
        CreditReturn = 1,
        CreditVoiceAuth = 2,
        DebitSale = 3,
        DebitReturn = 4,
        CreditVoidSale = 5,
        CreditVoidReturn = 6,
        GiftSale = 7,
        GiftIssue = 8,
        GiftReload = 9,
        GiftBalance = 10,
        GiftVoidSale = 11,
        GiftVoidIssue = 12,
        GiftVoidReload = 13,
        Unknown = 14
    }

    /// <summary>
    /// The operations a sale can start. Processor casts these to TransactionTypes, so each member
    /// keeps the value of the TransactionTypes member of the same name.
    /// </summary>
    public enum TransactionTypesNoVoid
    {
        CreditSale = TransactionTypes.CreditSale,
        CreditReturn = TransactionTypes.CreditReturn,
        DebitSale = TransactionTypes.DebitSale,
        DebitReturn = TransactionTypes.DebitReturn,
        GiftSale = TransactionTypes.GiftSale,
        GiftIssue = TransactionTypes.GiftIssue,
        GiftReload = TransactionTypes.GiftReload,
        GiftBalance = TransactionTypes.GiftBalance
    }

    /// <summary>
    /// A transaction type and the string stored for it on CC_Trans and GCTransactions.
    /// </summary>
    public class TransactionStrings
    {
        public TransactionTypes TransactionType { get; set; }
        public string TransactionTypeString { get; set; }
    }
}

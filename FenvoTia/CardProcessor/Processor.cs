/*
 * Chooses a concrete iCardProcessor from Settings.ProcessingMethod and runs sales, returns and
 * gift balance checks through it. It also rebuilds earlier transactions from StoreClasses records
 * so they can be voided, and saves the latest result back to those records. The public Transaction
 * field holds the last request and response. ProcessTransaction and the void methods overwrite it,
 * and the two save methods read it, so a save must follow the operation it should record.
 * CreditStrings and GiftStrings convert between TransactionTypes values and the strings stored as
 * TransType. With no processor selected, the processing, void and save methods return true and do
 * nothing.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace CardProcessor
{
    public class Processor
    {
        public ProcessorSettings Settings;
        /// <summary>
        /// Holds the request and response of the most recent ProcessTransaction or void call.
        /// SaveCreditTransaction and SaveGiftTransaction read it. It is null until one of those
        /// calls assigns it.
        /// </summary>
        public ProcessorTransaction Transaction;
        /// <summary>
        /// This is null for ProcessingMethods.External and for any method value the constructor's
        /// switch does not handle. Every processing, void and save method checks it first.
        /// </summary>
        iCardProcessor p;

        /// <summary>
        /// String lookups use First, so a string that appears twice resolves to the earlier entry.
        /// "Debit" reads back as DebitSale and "Void" as CreditVoidSale. Because the Unknown entry
        /// is present, converting Unknown to a string does not throw.
        /// </summary>
        List<TransactionStrings> CreditStrings = new List<TransactionStrings>()
        {
            new TransactionStrings(){TransactionType=TransactionTypes.CreditSale,TransactionTypeString="Sale"},
            new TransactionStrings(){TransactionType=TransactionTypes.CreditReturn,TransactionTypeString="Return"},
            new TransactionStrings(){TransactionType=TransactionTypes.CreditVoiceAuth,TransactionTypeString="SendVoiceAuth"},
            new TransactionStrings(){TransactionType=TransactionTypes.DebitSale,TransactionTypeString="Debit"},
            new TransactionStrings(){TransactionType=TransactionTypes.DebitReturn,TransactionTypeString="Debit"},
            new TransactionStrings(){TransactionType=TransactionTypes.CreditVoidSale,TransactionTypeString="Void"},
            new TransactionStrings(){TransactionType=TransactionTypes.CreditVoidReturn,TransactionTypeString="Void"},
            new TransactionStrings(){TransactionType=TransactionTypes.Unknown,TransactionTypeString="Unknown"}
        };
        /// <summary>
        /// As with the credit list, "Void" reads back as GiftVoidSale, the first of its three
        /// entries.
        /// </summary>
        List<TransactionStrings> GiftStrings = new List<TransactionStrings>()
        {
            new TransactionStrings(){TransactionType=TransactionTypes.GiftSale,TransactionTypeString="Sale"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftIssue,TransactionTypeString="Issue"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftReload,TransactionTypeString="Reload"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftBalance,TransactionTypeString="Balance"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftVoidSale,TransactionTypeString="Void"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftVoidIssue,TransactionTypeString="Void"},
            new TransactionStrings(){TransactionType=TransactionTypes.GiftVoidReload,TransactionTypeString="Void"},
            new TransactionStrings(){TransactionType=TransactionTypes.Unknown,TransactionTypeString="Unknown"}
        };

        /// <summary>
        /// The switch has no default, so an unlisted ProcessingMethod leaves p null. The object
        /// then behaves as it does for External.
        /// </summary>
        public Processor(ProcessorSettings settings)
        {
            Settings = settings;
            switch (Settings.ProcessingMethod)
            {
                case ProcessingMethods.DSIEMVX:
                    p = new EMVX(settings);
                    break;
                case ProcessingMethods.TransSentry:
                    p = new TransSentry(settings);
                    break;
                case ProcessingMethods.Payment:
                    p = new Payment(settings);
                    break;
                case ProcessingMethods.External:
                    p = null;
                    break;
            }
        }

        /// <summary>
        /// First throws when no entry matches, and the catch turns that into Unknown. For example,
        /// "Refund" gives Unknown and "Return" gives CreditReturn.
        /// </summary>
        public TransactionTypes GetCreditTransactionType(string TransactionTypeString)
        {
            try
            {
                return CreditStrings.First(t => t.TransactionTypeString == TransactionTypeString).TransactionType;
            }
            catch
            {
                return TransactionTypes.Unknown;
            }
        }

        /// <summary>
        /// This lookup has no catch, so a type missing from CreditStrings, such as GiftSale, throws
        /// InvalidOperationException to the caller.
        /// </summary>
        public string GetCreditTransactionTypeString(TransactionTypes TransactionType)
        {
            return CreditStrings.First(t => t.TransactionType == TransactionType).TransactionTypeString;
        }

        /// <summary>
        /// Any string not in GiftStrings, including codes such as "RD", comes back as Unknown
        /// rather than throwing.
        /// </summary>
        public TransactionTypes GetGiftTransactionType(string TransactionTypeString)
        {
            try
            {
                return GiftStrings.First(t => t.TransactionTypeString == TransactionTypeString).TransactionType;
            }
            catch
            {
                return TransactionTypes.Unknown;
            }
        }

        /// <summary>
        /// Throws InvalidOperationException for a type absent from GiftStrings, such as CreditSale.
        /// </summary>
        public string GetGiftTransactionTypeString(TransactionTypes TransactionType)
        {
            return GiftStrings.First(t => t.TransactionType == TransactionType).TransactionTypeString;
        }

        /// <summary>
        /// Each case casts TransactionTypesNoVoid to TransactionTypes, which depends on the two
        /// enums sharing underlying values. Credit and debit cases take their TransType string from
        /// CreditStrings and gift cases from GiftStrings; CreditSale gives "Sale" and DebitReturn
        /// gives "Debit". The constructed request goes to the matching iCardProcessor method and
        /// its response is stored on Transaction.
        /// </summary>
        public bool ProcessTransaction(TransactionTypesNoVoid TransactionType, int InvoiceID, decimal Amount, bool Manual, bool PartialAuth, string EmployeeID, string CustomerID)
        {
            // Without a processor, the caller is told the transaction was approved even though no
            // card call was made.
            if (p == null)
            {
                return true;
            }
            try
            {
                switch (TransactionType)
                {
                    case TransactionTypesNoVoid.CreditSale:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetCreditTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.CreditSale(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.CreditReturn:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetCreditTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.CreditReturn(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.DebitSale:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetCreditTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.DebitSale(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.DebitReturn:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetCreditTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.DebitReturn(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.GiftSale:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetGiftTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.GiftSale(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.GiftIssue:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetGiftTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.GiftIssue(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.GiftReload:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetGiftTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.GiftReload(Transaction.request);
                        break;
                    case TransactionTypesNoVoid.GiftBalance:
                        Transaction = new ProcessorTransaction((TransactionTypes)TransactionType, GetGiftTransactionTypeString((TransactionTypes)TransactionType), InvoiceID, Amount, Manual, PartialAuth, EmployeeID, CustomerID);
                        Transaction.response = p.GiftBalance(Transaction.request);
                        break;
                }
                // ToUpper makes the comparison ignore case, so "Approved" also counts. A null
                // response or CmdStatus throws, and the catch below turns that into false.
                return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
            }
            catch (Exception)
            {
                return false;
            }

        }

        /// <summary>
        /// Returns false when the stored record cannot be loaded. LoadCreditTransaction returns
        /// null on any exception.
        /// </summary>
        public bool VoidCreditTransaction(int TransactionID)
        {
            if (p == null)
            {
                return true;
            }
            ProcessorTransaction t = LoadCreditTransaction(TransactionID);
            if (t == null)
            {
                return false;
            }
            return VoidCreditTransaction(t);

        }

        /// <summary>
        /// Builds the void request from the original response: amount, auth code, reference, record
        /// number and token. Manual is always false. Records from LoadCreditTransaction carry no
        /// SequenceNumber, so it keeps its default. Unlike ProcessTransaction there is no
        /// try/catch, so exceptions from p or a null t.response reach the caller.
        /// </summary>
        public bool VoidCreditTransaction(ProcessorTransaction t)
        {
            if (p == null)
            {
                return true;
            }
            Transaction = new ProcessorTransaction();
            Transaction.request = new ProcessorRequest()
            {
                AccountNumber = t.response.Account,
                AcqRefData = t.response.AcqRefData,
                Amount = t.response.Amount,
                AuthCode = t.response.AuthCode,
                CustomerID = t.request.CustomerID,
                InvoiceID = t.request.InvoiceID,
                Manual = false,
                OperatorID = t.request.OperatorID,
                PartialAuth = t.request.PartialAuth,
                ProcessData = t.response.ProcessData,
                RecordNo = t.response.RecordNo,
                RefNumber = t.response.ReferenceNumber,
                SequenceNumber = t.response.SequenceNumber,
                Token = t.response.Token
            };

            // Only CreditSale and CreditReturn can be voided here. Every other type returns false
            // without calling the processor. For example, a record stored as "Debit" loads as
            // DebitSale and lands in the default case.
            switch (t.request.TransactionType)
            {
                case TransactionTypes.CreditSale:
                    Transaction.request.TransactionType = TransactionTypes.CreditVoidSale;
                    // Sets TransactionTypeString to "Void", so a SaveCreditTransaction that
                    // follows stores TransType "Void".
                    Transaction.request.TransactionTypeString = GetCreditTransactionTypeString(Transaction.request.TransactionType);
                    Transaction.response = p.VoidCreditSale(Transaction.request);
                    return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
                case TransactionTypes.CreditReturn:
                    Transaction.request.TransactionType = TransactionTypes.CreditVoidReturn;
                    Transaction.request.TransactionTypeString = GetCreditTransactionTypeString(Transaction.request.TransactionType);
                    Transaction.response = p.VoidCreditReturn(Transaction.request);
                    return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
                default:
                    return false;
            }
        }

        public bool VoidGiftTransaction(int TransactionID)
        {
            if (p == null)
            {
                return true;
            }
            // Returns false when the gift record cannot be loaded; LoadGiftTransaction returns
            // null on any exception.
            ProcessorTransaction t = LoadGiftTransaction(TransactionID);
            if (t == null)
            {
                return false;
            }
            return VoidGiftTransaction(t);
        }

        /// <summary>
        /// Copies the same fields as the credit void except Manual, PartialAuth and SequenceNumber,
        /// which keep their defaults. There is no try/catch, so processor exceptions propagate.
        /// </summary>
        public bool VoidGiftTransaction(ProcessorTransaction t)
        {
            if (p == null)
            {
                return true;
            }
            Transaction = new ProcessorTransaction();
            Transaction.request = new ProcessorRequest()
            {
                AccountNumber = t.response.Account,
                AcqRefData = t.response.AcqRefData,
                Amount = t.response.Amount,
                AuthCode = t.response.AuthCode,
                CustomerID = t.request.CustomerID,
                InvoiceID = t.request.InvoiceID,
                OperatorID = t.request.OperatorID,
                ProcessData = t.response.ProcessData,
                RecordNo = t.response.RecordNo,
                RefNumber = t.response.ReferenceNumber,
                Token = t.response.Token
            };

            // GiftSale, GiftIssue and GiftReload have void calls. GiftBalance, Unknown and void
            // types fall to the default and return false.
            switch (t.request.TransactionType)
            {
                case TransactionTypes.GiftSale:
                    Transaction.request.TransactionType = TransactionTypes.GiftVoidSale;
                    // Sets TransactionTypeString to "Void", which SaveGiftTransaction then stores
                    // as TransType.
                    Transaction.request.TransactionTypeString = GetGiftTransactionTypeString(Transaction.request.TransactionType);
                    Transaction.response = p.VoidGiftSale(Transaction.request);
                    return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
                case TransactionTypes.GiftIssue:
                    Transaction.request.TransactionType = TransactionTypes.GiftVoidIssue;
                    Transaction.request.TransactionTypeString = GetGiftTransactionTypeString(Transaction.request.TransactionType);
                    Transaction.response = p.VoidGiftIssue(Transaction.request);
                    return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
                case TransactionTypes.GiftReload:
                    Transaction.request.TransactionType = TransactionTypes.GiftVoidReload;
                    Transaction.request.TransactionTypeString = GetGiftTransactionTypeString(Transaction.request.TransactionType);
                    Transaction.response = p.VoidGiftReload(Transaction.request);
                    return (Transaction.response.CmdStatus.ToUpper() == "APPROVED");
                default:
                    return false;
            }
        }

        /// <summary>
        /// Loads the stored credit record and its invoice by ID. Any exception, for example from a
        /// missing record, returns null. The stored TransType is mapped back through CreditStrings
        /// and also kept as the raw string. RecordNo is filled from Token, as in
        /// EMVX.CreateResponse.
        /// </summary>
        private ProcessorTransaction LoadCreditTransaction(int TransactionID)
        {
            try
            {
                StoreClasses.CreditTransaction t = new StoreClasses.CreditTransaction(TransactionID);
                StoreClasses.InvoiceWrapper i = new StoreClasses.InvoiceWrapper(t.InvoiceID);
                return new ProcessorTransaction()
                {
                    request = new ProcessorRequest()
                    {
                        InvoiceID = t.InvoiceID,
                        AccountNumber = t.Number,
                        AcqRefData = t.AcqRefData,
                        Amount = t.Amount,
                        AuthCode = t.Approval,
                        CustomerID = i.CustomerID,
                        OperatorID = i.EmployeeID,
                        ProcessData = t.ProcessData,
                        RecordNo = t.Token,
                        RefNumber = t.Reference,
                        Token = t.Token,
                        TransactionType = GetCreditTransactionType(t.TransType),
                        TransactionTypeString = t.TransType
                    },
                    response = new ProcessorResponse()
                    {
                        Account = t.Number,
                        AcqRefData = t.AcqRefData,
                        Amount = t.Amount,
                        AuthCode = t.Approval,
                        CardType = t.CardType,
                        PrePaidAccount = t.PrepaidAccount,
                        PrintData = t.PrintData,
                        ProcessData = t.ProcessData,
                        ReferenceNumber = t.Reference,
                        Token = t.Token,
                        RecordNo = t.Token,
                    }
                };
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// A null InvoiceID on the gift record is read as 0, both for the invoice lookup and for
        /// the request. AcqRefData is filled from RefNumber, and OperatorID comes from the record's
        /// CashierID rather than from the invoice.
        /// </summary>
        private ProcessorTransaction LoadGiftTransaction(int TransactionID)
        {
            try
            {
                StoreClasses.GiftTransaction t = new StoreClasses.GiftTransaction(TransactionID);
                StoreClasses.InvoiceWrapper i = new StoreClasses.InvoiceWrapper(t.InvoiceID ?? 0);
                ProcessorTransaction r = new ProcessorTransaction();
                r.request = new ProcessorRequest()
                {
                    InvoiceID = t.InvoiceID ?? 0,
                    AccountNumber = t.PrepaidAccount,
                    AcqRefData = t.RefNumber,
                    Amount = t.Amount,
                    AuthCode = t.AuthCode,
                    CustomerID = i.CustomerID,
                    OperatorID = t.CashierID,
                    RefNumber = t.RefNumber
                };
                // The stored code decides the type to void. "RD" maps to GiftSale. "SL" maps to
                // GiftReload when Preexisting is set and to GiftIssue otherwise. Any other string
                // is looked up in GiftStrings, so "Sale" gives GiftSale and an unlisted code gives
                // Unknown. TransactionTypeString always keeps the raw stored code.
                if (t.TransType == "RD")
                {
                    r.request.TransactionType = GetGiftTransactionType("Sale");
                    r.request.TransactionTypeString = t.TransType;
                }
                else if (t.TransType == "SL")
                {
                    if (t.Preexisting)
                    {
                        r.request.TransactionType = GetGiftTransactionType("Reload");
                        r.request.TransactionTypeString = t.TransType;
                    }
                    else
                    {
                        r.request.TransactionType = GetGiftTransactionType("Issue");
                        r.request.TransactionTypeString = t.TransType;
                    }
                }
                else
                {
                    r.request.TransactionType = GetGiftTransactionType(t.TransType);
                    r.request.TransactionTypeString = t.TransType;
                }
                // EndBalance is a decimal and is cast to double for the response Balance.
                // SaveGiftTransaction casts it back.
                r.response = new ProcessorResponse()
                {
                    Account = t.PrepaidAccount,
                    AcqRefData = t.RefNumber,
                    Amount = t.Amount,
                    AuthCode = t.AuthCode,
                    Balance = (double)t.EndBalance,
                    PrePaidAccount = t.PrepaidAccount,
                    ReferenceNumber = t.RefNumber,
                };
                return r;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Reads the shared Transaction. If no transaction has run, the null dereference is caught
        /// and false is returned. Expiration is written as "0" and Queued as false. TransType is
        /// the request's TransactionTypeString, such as "Sale" or "Void". The result is whatever
        /// SaveOrUpdate returns.
        /// </summary>
        public bool SaveCreditTransaction()
        {
            if (p == null)
            {
                return true;
            }

            try
            {
                StoreClasses.CreditTransaction t = new StoreClasses.CreditTransaction()
                {
                    AcqRefData = Transaction.response.AcqRefData,
                    Amount = Transaction.response.Amount,
                    Approval = Transaction.response.AuthCode,
                    CardType = Transaction.response.CardType,
                    Expiration = "0",
                    InvoiceID = Transaction.request.InvoiceID,
                    Number = Transaction.response.Account,
                    PrepaidAccount = Transaction.response.PrePaidAccount,
                    PrintData = Transaction.response.PrintData,
                    ProcessData = Transaction.response.ProcessData,
                    Queued = false,
                    Reference = Transaction.response.ReferenceNumber,
                    Token = Transaction.response.Token,
                    TransactionDate = DateTime.Now,
                    TransType = Transaction.request.TransactionTypeString,

                };
                return t.SaveOrUpdate();
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Also reads the shared Transaction. Balance is cast from double to decimal; an overflow
        /// there, or a missing Transaction, is caught and returns false. GiftCardID is a fixed
        /// literal, StationID comes from Settings.LaneID, and Last4 takes the response Account
        /// value.
        /// </summary>
        public bool SaveGiftTransaction()
        {
            if (p == null)
            {
                return true;
            }

            try
            {
                StoreClasses.GiftTransaction t = new StoreClasses.GiftTransaction()
                {
                    Amount = Transaction.response.Amount,
                    AuthCode = Transaction.response.AuthCode,
                    CashierID = Transaction.request.OperatorID,
                    EndBalance = (decimal)Transaction.response.Balance,
                    GiftCardID = "Mercury",
                    InvoiceID = Transaction.request.InvoiceID,
                    Last4 = Transaction.response.Account,
                    PrepaidAccount = Transaction.response.PrePaidAccount,
                    RefNumber = Transaction.response.ReferenceNumber,
                    StationID = Settings.LaneID,
                    TransactionDate = DateTime.Now,
                    TransType = Transaction.request.TransactionTypeString
                };
                return t.SaveOrUpdate();
            }
            catch
            {
                return false;

            }
        }


    }
}

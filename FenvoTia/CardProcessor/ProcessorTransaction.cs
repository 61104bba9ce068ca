/*
 * Carries one terminal operation as plain data. The caller fills a ProcessorRequest, and a back
 * end returns a ProcessorResponse for it. ProcessorTransaction pairs the two. Its value
 * constructor builds only the request and leaves the response field null for the caller to set.
 */
using System;

namespace CardProcessor
{
    /// <summary>
    /// What is sent to the terminal for one operation.
    /// </summary>
    public class ProcessorRequest
    {
        public TransactionTypes TransactionType;
        public string TransactionTypeString;
        public int InvoiceID;
        public decimal Amount;
        public bool Manual;
        /// <summary>
        /// "True" or "False", as the terminal takes it.
        /// </summary>
        public string PartialAuth;
        public string OperatorID;
        public string CustomerID;
        public string AccountNumber;
        public string AcqRefData;
        public string AuthCode;
        public string ProcessData;
        public string RecordNo;
        public string RefNumber;
        public string SequenceNumber;
        public string Token;
    }

    /// <summary>
    /// What the terminal answered.
    /// </summary>
    public class ProcessorResponse
    {
        public string CmdStatus;
        public string ReferenceNumber;
        public decimal Amount;
        public string AuthCode;
        public string Token;
        public string AcqRefData;
        public string ProcessData;
        public string PrePaidAccount;
        public string CardType;
        /// <summary>
        /// Set true together with CmdStatus "Error" by the unconnected back ends, whose
        /// TextResponse then names the back end.
        /// </summary>
        public bool Error;
        public string Account;
        public double Balance;
        public string TextResponse;
        public string SequenceNumber;
        public string PrintData;
        public string RecordNo;
    }

    /// <summary>
    /// One request and the response it got.
    /// </summary>
    public class ProcessorTransaction
    {
        public ProcessorRequest request;
        public ProcessorResponse response;

        /// <summary>
        /// Leaves both request and response null, so they must be assigned before they are read.
        /// </summary>
        public ProcessorTransaction()
        {
        }

        /// <summary>
        /// Fills only the request, so AccountNumber, AuthCode, RecordNo, Token and the other
        /// reference fields stay null. PartialAuth becomes "True" or "False" through bool.ToString,
        /// and SequenceNumber starts as an empty string rather than null.
        /// </summary>
        public ProcessorTransaction(TransactionTypes TransactionType, string TransactionTypeString, int InvoiceID, decimal Amount, bool Manual, bool PartialAuth, string EmployeeID, string CustomerID)
        {
            request = new ProcessorRequest()
            {
                TransactionType = TransactionType,
                TransactionTypeString = TransactionTypeString,
                InvoiceID = InvoiceID,
                Amount = Amount,
                Manual = Manual,
                PartialAuth = PartialAuth.ToString(),
                OperatorID = EmployeeID,
                CustomerID = CustomerID,
                SequenceNumber = ""
            };
        }
    }
}

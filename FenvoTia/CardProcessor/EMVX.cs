/*
 * Implements iCardProcessor by passing each request to one of two DSIPDCXWrapper instances: dsiemv
 * for credit and debit sales, returns and voids, and dsigift for prepaid operations. The
 * constructor configures both from the same ProcessorSettings, and they differ only in
 * SecureDevice. Every transaction method except SendVoiceAuth sends Settings.MerchantID and
 * Settings.LaneID plus fields of the ProcessorRequest. CreateResponse then copies the wrapper's
 * PDCXResponse into a ProcessorResponse.
 */
using System;
using DSIPDCXWrapper;
namespace CardProcessor
{
    public class EMVX : iCardProcessor
    {
        public ProcessorSettings Settings { get; set; }

        /// <summary>
        /// Reports false, which matches SendVoiceAuth returning null below.
        /// </summary>
        public bool SupportsVoiceAuth {  get { return false; } }

        public bool SupportsPostVoid { get { return true; } }

        public PromptingMethods PromptMethod { get { return PromptingMethods.AmountAndManual;} }

        /// <summary>
        /// The constructor replaces both of these initializer instances, so only the objects it
        /// configures are used for transactions.
        /// </summary>
        DSIPDCXWrapper.DSIPDCXWrapper dsiemv = new DSIPDCXWrapper.DSIPDCXWrapper();
        DSIPDCXWrapper.DSIPDCXWrapper dsigift = new DSIPDCXWrapper.DSIPDCXWrapper();

        /// <summary>
        /// The wrapper properties are copied once here, but every transaction call reads MerchantID
        /// and LaneID from Settings again. Changing Settings later therefore affects the call
        /// arguments but not the wrapper properties.
        /// </summary>
        public EMVX(ProcessorSettings settings)
        {
            Settings = settings;
            dsiemv = new DSIPDCXWrapper.DSIPDCXWrapper();
            dsiemv.MerchantID = settings.MerchantID;
            dsiemv.SecureDevice = settings.EMVDeviceType;
            dsiemv.ComPort = settings.DevicePort;
            // Server pairs are joined with "; ", so servers "a" and "b" give "a; b". An empty
            // second server leaves a trailing "; ".
            dsiemv.CreditHostList = settings.CreditServer1 + "; " + settings.CreditServer2;
            dsiemv.HostOrIP = settings.CreditServer1;
            dsiemv.Logging = settings.EnableLogging;
            dsiemv.LogFile = settings.LogLocation;
            dsiemv.GiftHostList = settings.GiftServer1 + "; " + settings.GiftServer2;

            dsigift = new DSIPDCXWrapper.DSIPDCXWrapper();
            dsigift.MerchantID = settings.MerchantID;
            // The gift wrapper uses PDCXDeviceType where the EMV wrapper uses EMVDeviceType. Every
            // other setting is copied the same way, including the credit host list and HostOrIP.
            dsigift.SecureDevice = settings.PDCXDeviceType;
            dsigift.ComPort = settings.DevicePort;
            dsigift.CreditHostList = settings.CreditServer1 + "; " + settings.CreditServer2;
            dsigift.HostOrIP = settings.CreditServer1;
            dsigift.Logging = settings.EnableLogging;
            dsigift.LogFile = settings.LogLocation;
            dsigift.GiftHostList = settings.GiftServer1 + "; " + settings.GiftServer2;
        }

        /// <summary>
        /// Copies the response field by field. RecordNo is filled from Token, so the two are equal,
        /// and a later void sends that value back as RecordNo.
        /// </summary>
        private ProcessorResponse CreateResponse(DSIPDCXWrapper.PDCXResponse r,string TransactionType)
        {
            return new ProcessorResponse()
            {
                CmdStatus = r.CmdStatus,
                ReferenceNumber = r.ReferenceNumber,
                Amount = r.Amount,
                AuthCode = r.AuthCode,
                Token = r.Token,
                AcqRefData = r.AcqRefData,
                ProcessData = r.ProcessData,
                PrePaidAccount = r.PrePaidAccount,
                CardType = r.CardType,
                Error = r.HasError,
                Account = r.Account,
                Balance = r.Balance,
                TextResponse = r.TextResponse,
                SequenceNumber = r.SequenceNumber,
                PrintData = r.PrintData,
                RecordNo = r.Token
            };
        }

        public ProcessorResponse CreditSale(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVSale(Settings.MerchantID, Settings.LaneID,Request.InvoiceID, Request.PartialAuth, Request.Amount,Request.Manual, Request.OperatorID, Request.SequenceNumber);
            return CreateResponse(r, "Credit");
        }

        public ProcessorResponse GiftSale(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidSale(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.PartialAuth, Request.Amount, Request.Manual, Request.OperatorID);
            return CreateResponse(r, "Sale");
        }

        /// <summary>
        /// Makes the same EMVSale call as CreditSale, except that the manual flag is always false,
        /// so keyed entry is never requested.
        /// </summary>
        public ProcessorResponse DebitSale(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVSale(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.PartialAuth, Request.Amount, false, Request.OperatorID, Request.SequenceNumber);
            return CreateResponse(r, "Credit");
        }

        /// <summary>
        /// A debit refund goes through the EMV return call, never keyed, like DebitSale.
        /// </summary>
        public ProcessorResponse DebitReturn(ProcessorRequest Request)
        {
            // The fourth argument is the string "False" here. The sale calls fill that position
            // from Request.PartialAuth.
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVReturn(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, "False", Request.Amount, false, Request.OperatorID, Request.SequenceNumber);
            return CreateResponse(r, "Return");
        }

        public ProcessorResponse GiftBalance(ProcessorRequest Request)
        {
            // A balance inquiry uses neither the request's invoice nor its amount: it sends
            // invoice 0 and amount 0M, and only Manual and OperatorID come from the request.
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidBalance(Settings.MerchantID, Settings.LaneID, 0, "False", 0M, Request.Manual, Request.OperatorID);
            return CreateResponse(r, "Balance");
        }

        public ProcessorResponse CreditReturn(ProcessorRequest Request)
        {
            // Matches DebitReturn, except that Request.Manual is passed through.
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVReturn(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, "False", Request.Amount, Request.Manual, Request.OperatorID, Request.SequenceNumber);
            return CreateResponse(r, "Return");
        }

        public ProcessorResponse GiftIssue(ProcessorRequest Request)
        {
            // The invoice ID is sent twice, the second time as a string in the final argument.
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidIssue(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, "False", Request.Amount, Request.Manual, Request.OperatorID,Request.InvoiceID.ToString());
            return CreateResponse(r, "Issue");
        }

        public ProcessorResponse GiftReload(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidReload(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, "False", Request.Amount, Request.Manual, Request.OperatorID);
            return CreateResponse(r, "Reload");
        }

        public ProcessorResponse VoidCreditSale(ProcessorRequest Request)
        {
            // Sends back ProcessData, AuthCode, AcqRefData, RecordNo and RefNumber.
            // Processor.VoidCreditTransaction copies these from the stored response of the
            // original sale.
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVVoidSale(Settings.MerchantID,Settings.LaneID,Request.InvoiceID,Request.Amount,Request.Manual,Request.OperatorID,Request.SequenceNumber,Request.ProcessData,Request.AuthCode,Request.AcqRefData,Request.RecordNo,Request.RefNumber);
            return CreateResponse(r, "Void");
        }
        public ProcessorResponse VoidCreditReturn(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsiemv.EMVVoidReturn(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.Amount, Request.Manual, Request.OperatorID, Request.SequenceNumber, Request.ProcessData, Request.AuthCode, Request.AcqRefData, Request.RecordNo, Request.RefNumber);
            return CreateResponse(r, "Void");
        }

        public ProcessorResponse VoidGiftSale(ProcessorRequest Request)
        {
            // The last argument is an empty string here, whereas VoidGiftIssue and VoidGiftReload
            // send Request.AccountNumber in that position.
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidVoidSale(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.AuthCode, Request.RefNumber, Request.Amount, Request.Manual, Request.OperatorID,"");
            return CreateResponse(r, "Void");
        }

        public ProcessorResponse VoidGiftIssue(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidVoidIssue(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.AuthCode, Request.RefNumber, Request.Amount, Request.Manual, Request.OperatorID, Request.AccountNumber);
            return CreateResponse(r, "Void");
        }
        public ProcessorResponse VoidGiftReload(ProcessorRequest Request)
        {
            DSIPDCXWrapper.PDCXResponse r = dsigift.PrePaidVoidReload(Settings.MerchantID, Settings.LaneID, Request.InvoiceID, Request.AuthCode, Request.RefNumber, Request.Amount, Request.Manual, Request.OperatorID, Request.AccountNumber);
            return CreateResponse(r, "Void");
        }

        /// <summary>
        /// Returns no response, and ProcessTransaction in Processor has no case that reaches this
        /// method.
        /// </summary>
        public ProcessorResponse SendVoiceAuth(ProcessorRequest Request)
        {
            return null;
        }


    }
}

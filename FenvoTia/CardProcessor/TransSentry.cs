using System;

namespace CardProcessor
{
    /// <summary>
    /// The TranSentry back end. No TranSentry client or host is reachable from this program, so
    /// each operation is answered as an error that names the back end, and the sale is not
    /// approved.
    /// </summary>
    public class TransSentry : UnconnectedProcessor
    {
        public TransSentry(ProcessorSettings settings) : base(settings, "TransSentry")
        {
        }
    }

    /// <summary>
    /// The Payment back end; like TransSentry it has no client here, so nothing is approved.
    /// </summary>
    public class Payment : UnconnectedProcessor
    {
        public Payment(ProcessorSettings settings) : base(settings, "Payment")
        {
        }
    }

    /// <summary>
    /// A back end whose terminal client is not installed: every operation answers Error.
    /// </summary>
    public abstract class UnconnectedProcessor : iCardProcessor
    {
        private string name;

        protected UnconnectedProcessor(ProcessorSettings settings, string Name)
        {
            Settings = settings;
            name = Name;
        }

        public ProcessorSettings Settings { get; set; }
        public bool SupportsVoiceAuth { get { return false; } }
        public bool SupportsPostVoid { get { return false; } }
        public PromptingMethods PromptMethod { get { return PromptingMethods.AmountOnly; } }

        private ProcessorResponse NotConnected(ProcessorRequest Request)
        {
            return new ProcessorResponse()
            {
                CmdStatus = "Error",
                Error = true,
                Amount = Request.Amount,
                TextResponse = name + " terminal client is not installed"
            };
        }

        public ProcessorResponse CreditSale(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse CreditReturn(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse DebitSale(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse DebitReturn(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse GiftSale(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse GiftIssue(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse GiftReload(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse GiftBalance(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse VoidCreditSale(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse VoidCreditReturn(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse VoidGiftSale(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse VoidGiftIssue(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse VoidGiftReload(ProcessorRequest Request) { return NotConnected(Request); }
        public ProcessorResponse SendVoiceAuth(ProcessorRequest Request) { return NotConnected(Request); }
    }
}

/*
 * Defines the contract that every terminal back end implements, so a caller can hold any back end,
 * such as TransSentry or Payment, through one type. Each operation takes one ProcessorRequest and
 * returns a ProcessorResponse.
 */
using System;

namespace CardProcessor
{
    /// <summary>
    /// One terminal back end. Each operation sends one request and gives the host's answer.
    /// </summary>
    public interface iCardProcessor
    {
        ProcessorSettings Settings { get; set; }
        /// <summary>
        /// UnconnectedProcessor returns false for both flags, yet it still answers SendVoiceAuth,
        /// with an error response.
        /// </summary>
        bool SupportsVoiceAuth { get; }
        bool SupportsPostVoid { get; }
        PromptingMethods PromptMethod { get; }

        ProcessorResponse CreditSale(ProcessorRequest Request);
        ProcessorResponse CreditReturn(ProcessorRequest Request);
        ProcessorResponse DebitSale(ProcessorRequest Request);
        ProcessorResponse DebitReturn(ProcessorRequest Request);
        ProcessorResponse GiftSale(ProcessorRequest Request);
        ProcessorResponse GiftIssue(ProcessorRequest Request);
        ProcessorResponse GiftReload(ProcessorRequest Request);
        ProcessorResponse GiftBalance(ProcessorRequest Request);
        ProcessorResponse VoidCreditSale(ProcessorRequest Request);
        ProcessorResponse VoidCreditReturn(ProcessorRequest Request);
        ProcessorResponse VoidGiftSale(ProcessorRequest Request);
        ProcessorResponse VoidGiftIssue(ProcessorRequest Request);
        ProcessorResponse VoidGiftReload(ProcessorRequest Request);
        ProcessorResponse SendVoiceAuth(ProcessorRequest Request);
    }
}

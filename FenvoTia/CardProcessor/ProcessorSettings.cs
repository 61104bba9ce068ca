using System;

namespace CardProcessor
{
    /// <summary>
    /// The terminal back ends a store can choose (StoreWrapper.CreditCardMethod). External means the
    /// cards are run on a terminal outside the program, so nothing is sent.
    /// </summary>
    public enum ProcessingMethods
    {
        DSIEMVX,
        TransSentry,
        Payment,
        External
    }

    /// <summary>
    /// How the register asks for a card payment: the amount only, or the amount and whether the
    /// card is keyed by hand.
    /// </summary>
    public enum PromptingMethods
    {
        AmountOnly,
        AmountAndManual
    }

    /// <summary>
    /// Merchant, device and host settings for one lane. They come from the store settings (merchant,
    /// host servers, logging) and the station settings (device names, PIN pad port, station ID).
    /// </summary>
    public class ProcessorSettings
    {
        public ProcessingMethods ProcessingMethod;
        public string MerchantID;
        public string EMVDeviceType;
        public string PDCXDeviceType;
        public int? DevicePort;
        public string CreditServer1;
        public string CreditServer2;
        public string GiftServer1;
        public string GiftServer2;
        public bool EnableLogging;
        public string LogLocation;
        public string LaneID;
    }
}

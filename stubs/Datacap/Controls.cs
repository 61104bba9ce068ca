// Stands in for the Datacap dsiEMVX and dsiPDCX ActiveX controls and the PIN pad behind them.
// There is no COM here: Microsoft.VisualBasic's CreateObject makes the class whose ProgId fits,
// from the assemblies beside the program. Each control keeps the host list it was configured
// with and hands every request (TStream XML) to the processor stand-in (Host.cs).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace DSIEMVXLib
{
    // EMV credit and debit on the PIN pad.
    [ProgId("DSIEMVX.DSIEMVXCtrl.1")]
    public class DsiEMVX
    {
        private readonly List<string> hosts = new List<string>();

        public string ServerIPConfig(string HostList, short ProcessControl)
        {
            return Datacap.Host.Configure(hosts, HostList);
        }

        public string ProcessTransaction(string XML)
        {
            return Datacap.Host.Process(XML, hosts, true);
        }
    }
}

namespace DSIPDCXLib
{
    // PrePaid (gift card) transactions on the PIN pad.
    [ProgId("DSIPDCX.DSIPDCXCtrl.1")]
    public class DSIPDCX
    {
        private readonly List<string> hosts = new List<string>();

        public string ServerIPConfig(string HostList, short ProcessControl)
        {
            return Datacap.Host.Configure(hosts, HostList);
        }

        public string ProcessTransaction(string XMLCommand, short ProcessControl, string ClientServerPassword, string UserTrace)
        {
            return Datacap.Host.Process(XMLCommand, hosts, false);
        }
    }
}

namespace Datacap
{
    // The card the customer presents on the pad (swiped, inserted or keyed at its prompt): the
    // environment variable DATACAP_CARD for credit and debit, DATACAP_GIFT_CARD for gift cards.
    internal static class PinPad
    {
        public static string Read(bool gift)
        {
            string card = Environment.GetEnvironmentVariable(gift ? "DATACAP_GIFT_CARD" : "DATACAP_CARD");
            return string.IsNullOrWhiteSpace(card) ? (gift ? "6050110000000018" : "4111111111111111") : card.Trim();
        }
    }
}

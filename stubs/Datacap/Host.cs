// Stands in for the card processor's hosts behind the Datacap controls. It answers each request
// (TStream) from its content with a reply (RStream): credit and debit approve or decline by the
// card (a valid number) and its open-to-buy (1000.00 per card, partial approval when allowed);
// gift cards by their state and balance. It echoes invoice and amount and makes reference, auth
// code, record (token), acquirer and process numbers. For the life of the process it keeps each
// card's open-to-buy, each gift card's balance and every approval, so voids, reloads and balances
// refer to what went before.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace Datacap
{
    internal static class Host
    {
        private const decimal CreditLimit = 1000m;
        private const string Alphabet = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ";

        private class Record
        {
            public string TranCode, Card, RefNo, AuthCode, RecordNo;
            public decimal Amount;
            public bool Voided;
        }

        private static readonly object Gate = new object();
        private static readonly Dictionary<string, decimal> OpenToBuy = new Dictionary<string, decimal>();
        private static readonly Dictionary<string, decimal> GiftBalances = new Dictionary<string, decimal>();
        private static readonly List<Record> Records = new List<Record>();
        private static readonly Random Rnd = new Random();
        private static int LastRefNo = Rnd.Next(1000, 9000) * 100;

        // HostList is "host1; host2"; empty entries are dropped.
        public static string Configure(List<string> hosts, string HostList)
        {
            hosts.Clear();
            hosts.AddRange((HostList ?? "").Split(';').Select(h => h.Trim()).Where(h => h != ""));
            return hosts.Count == 0 ? Error("004001", "NO HOSTS IN HOST LIST").ToString() : Reply("000000", "Success", "HOSTS: " + string.Join("; ", hosts), null, null).ToString();
        }

        public static string Process(string command, List<string> hosts, bool emv)
        {
            XElement t;
            try
            {
                t = XElement.Parse(command).Element("Transaction");
            }
            catch (XmlException e)
            {
                return Error("003001", "INVALID XML: " + e.Message).ToString();
            }
            int port;
            if (t == null)
                return Error("003002", "NO TRANSACTION").ToString();
            // Only whether some host is named, in the configured list or in the request's
            // HostOrIP, is checked; no connection is made to any of them, whereas the real Datacap
            // controls send the request on to those hosts.
            if (hosts.Count == 0 && string.IsNullOrWhiteSpace((string)t.Element("HostOrIP")))
                return Error("004001", "NO HOSTS IN HOST LIST").ToString();
            if (string.IsNullOrWhiteSpace((string)t.Element("MerchantID")))
                return Error("003003", "INVALID MERCHANT ID").ToString();
            if (string.IsNullOrWhiteSpace((string)t.Element("SecureDevice")))
                return Error("003004", "INVALID SECURE DEVICE").ToString();
            // The port is only parsed and required to be at least 1; no serial port is opened,
            // whereas the real control drives the PIN pad on that port.
            if (!int.TryParse((string)t.Element("ComPort"), out port) || port < 1)
                return Error("003005", "NO DEVICE ON COM PORT " + (string)t.Element("ComPort")).ToString();
            lock (Gate)
            {
                return (emv ? Emv(t) : PrePaid(t)).ToString();
            }
        }

        private static XElement Emv(XElement t)
        {
            string code = (string)t.Element("TranCode");
            decimal amount = Amount(t);
            Record original;
            if (code == "EMVVoidSale" || code == "EMVVoidReturn")
            {
                original = Records.FirstOrDefault(r => r.RecordNo == (string)t.Element("RecordNo"));
                string refused = Refused(t, original, code == "EMVVoidSale" ? "EMVSale" : "EMVReturn", amount);
                if (refused != null)
                    return Declined(t, refused, original?.Card, null);
                original.Voided = true;
                OpenToBuy[original.Card] = Available(original.Card) + (code == "EMVVoidSale" ? amount : -amount);
                return Approved(t, original.Card, amount, null);
            }
            if (code != "EMVSale" && code != "EMVReturn")
                return Error("003006", "INVALID TRANCODE " + code);
            if (amount <= 0)
                return Error("003007", "INVALID AMOUNT");
            string card = PinPad.Read(false);
            if (!Luhn(card))
                return Declined(t, "INVALID ACCT", card, null);
            decimal available = Available(card);
            if (code == "EMVReturn")
            {
                OpenToBuy[card] = available + amount;
                return Approved(t, card, amount, null);
            }
            decimal approved = amount;
            if (amount > available)
            {
                if ((string)t.Element("PartialAuth") != "Allow" || available <= 0)
                    return Declined(t, "DECLINED", card, null);
                approved = available;
            }
            OpenToBuy[card] = available - approved;
            return Approved(t, card, approved, null);
        }

        private static XElement PrePaid(XElement t)
        {
            string code = (string)t.Element("TranCode");
            decimal amount = Amount(t);
            string acct = (string)t.Element("Account")?.Element("AcctNo");
            bool fromPad = string.IsNullOrEmpty(acct) || acct == "SecureDevice" || acct == "Prompt";
            string card = fromPad ? PinPad.Read(true) : acct;
            decimal balance;
            if (code == "VoidSale" || code == "VoidIssue" || code == "VoidReload")
            {
                Record original = Records.FirstOrDefault(r => r.RefNo == (string)t.Element("RefNo") && r.AuthCode == (string)t.Element("TranInfo")?.Element("AuthCode"));
                bool sameCard = original != null && (fromPad ? card == original.Card : card.Length >= 4 && original.Card.EndsWith(card.Substring(card.Length - 4)));
                string refused = sameCard ? Refused(t, original, code == "VoidSale" ? "Sale" : code.Substring(4), amount) : "INVALID ACCT";
                if (refused != null)
                    return Declined(t, refused, original?.Card ?? card, null);
                card = original.Card;
                if (!GiftBalances.ContainsKey(card))
                    return Declined(t, "CARD NOT ACTIVE", card, null);
                balance = GiftBalances[card] + (code == "VoidSale" ? amount : -amount);
                if (balance < 0)
                    return Declined(t, "INSUFFICIENT FUNDS", card, GiftBalances[card]);
                original.Voided = true;
                GiftBalances[card] = balance;
                if (code == "VoidIssue")
                    GiftBalances.Remove(card);
                return Approved(t, card, amount, balance);
            }
            if (code != "Issue" && code != "Reload" && code != "Sale" && code != "NoNSFSale" && code != "Balance")
                return Error("003006", "INVALID TRANCODE " + code);
            if (code != "Balance" && amount <= 0)
                return Error("003007", "INVALID AMOUNT");
            if (card.Length < 12 || !card.All(char.IsDigit))
                return Declined(t, "INVALID ACCT", card, null);
            bool active = GiftBalances.TryGetValue(card, out balance);
            if (code == "Issue")
            {
                if (active)
                    return Declined(t, "CARD ALREADY ACTIVE", card, balance);
                GiftBalances[card] = amount;
                return Approved(t, card, amount, amount);
            }
            if (!active)
                return Declined(t, "CARD NOT ACTIVE", card, null);
            if (code == "Balance")
                return Approved(t, card, 0, balance);
            if (code == "Reload")
            {
                GiftBalances[card] = balance + amount;
                return Approved(t, card, amount, balance + amount);
            }
            decimal approved = Math.Min(amount, balance);
            if (approved <= 0 || (code == "NoNSFSale" && approved < amount))
                return Declined(t, "INSUFFICIENT FUNDS", card, balance);
            GiftBalances[card] = balance - approved;
            return Approved(t, card, approved, balance - approved);
        }

        // Why a void of the transaction found is refused, or null when it may go ahead.
        private static string Refused(XElement t, Record original, string originalCode, decimal amount)
        {
            if (original == null || (original.TranCode != originalCode && !(originalCode == "Sale" && original.TranCode == "NoNSFSale")))
                return "INVALID RECORD";
            if (original.Voided)
                return "ALREADY VOIDED";
            if (original.Amount != amount || original.AuthCode != (string)t.Element("TranInfo")?.Element("AuthCode") || original.RefNo != (string)t.Element("RefNo"))
                return "VOID DOES NOT MATCH ORIGINAL";
            return null;
        }

        private static XElement Approved(XElement t, string card, decimal approved, decimal? balance)
        {
            Record r = new Record
            {
                TranCode = (string)t.Element("TranCode"),
                Card = card,
                Amount = approved,
                RefNo = (++LastRefNo).ToString("D8"),
                AuthCode = Random(6),
                RecordNo = Random(24)
            };
            Records.Add(r);
            return Answer(t, "Approved", approved < Amount(t) ? "AP - PARTIAL" : "AP", card, r, approved, balance);
        }

        private static XElement Declined(XElement t, string text, string card, decimal? balance)
        {
            return Answer(t, "Declined", text, card, null, 0, balance);
        }

        private static XElement Answer(XElement t, string status, string text, string card, Record r, decimal approved, decimal? balance)
        {
            string code = (string)t.Element("TranCode");
            bool emv = code.StartsWith("EMV");
            string masked = card == null ? null : new string('X', Math.Max(card.Length - 4, 0)) + card.Substring(Math.Max(card.Length - 4, 0));
            string cardType = emv ? CardType(card) : "GIFT";
            XElement tran = new XElement("TranResponse",
                new XElement("MerchantID", (string)t.Element("MerchantID")),
                new XElement("AcctNo", masked),
                new XElement("CardType", cardType),
                new XElement("TranCode", code),
                new XElement("AuthCode", r?.AuthCode),
                new XElement("CaptureStatus", r == null ? "" : "Captured"),
                new XElement("RefNo", r?.RefNo),
                new XElement("InvoiceNo", (string)t.Element("InvoiceNo")),
                new XElement("OperatorID", (string)t.Element("OperatorID")),
                new XElement("Amount",
                    new XElement("Purchase", Money(Amount(t))),
                    new XElement("Authorize", Money(approved)),
                    balance == null ? null : new XElement("Balance", Money(balance.Value))),
                new XElement("AcqRefData", r == null ? null : "aEb" + Random(12)),
                new XElement("ProcessData", r == null ? null : "|00|" + Random(20)),
                new XElement("RecordNo", r?.RecordNo));
            XElement print = null;
            if (emv)
            {
                print = new XElement("PrintData",
                    new XElement("Line1", cardType + " " + masked),
                    new XElement("Line2", (t.Element("Account") != null ? "KEYED " : "CHIP ") + code.Substring(3).ToUpperInvariant()),
                    new XElement("Line3", "AMOUNT: $" + Money(approved)),
                    new XElement("Line4", "AUTH: " + r?.AuthCode + "  REF: " + r?.RefNo),
                    new XElement("Line5", status.ToUpperInvariant()));
            }
            return Reply("000000", status, text, tran, print, emv ? NextSequence((string)t.Element("SequenceNo")) : null);
        }

        private static XElement Error(string returnCode, string text)
        {
            return Reply(returnCode, "Error", text, null, null);
        }

        private static XElement Reply(string returnCode, string status, string text, XElement tran, XElement print, string sequenceNo = null)
        {
            return new XElement("RStream",
                new XElement("CmdResponse",
                    new XElement("ResponseOrigin", returnCode == "000000" ? "Processor" : "Client"),
                    new XElement("DSIXReturnCode", returnCode),
                    new XElement("CmdStatus", status),
                    new XElement("TextResponse", text),
                    new XElement("SequenceNo", sequenceNo)),
                tran, print);
        }

        private static decimal Available(string card)
        {
            decimal available;
            return OpenToBuy.TryGetValue(card, out available) ? available : CreditLimit;
        }

        private static decimal Amount(XElement t)
        {
            decimal amount;
            decimal.TryParse((string)t.Element("Amount")?.Element("Purchase"), NumberStyles.Number, CultureInfo.InvariantCulture, out amount);
            return amount;
        }

        private static string Money(decimal amount)
        {
            return amount.ToString("0.00", CultureInfo.InvariantCulture);
        }

        // The pad advances the sequence number it was given; a pad never used starts it.
        private static string NextSequence(string sequenceNo)
        {
            long n;
            return long.TryParse(sequenceNo, out n) ? (n + 1).ToString("D10") : "0010010010";
        }

        private static bool Luhn(string card)
        {
            if (card.Length < 12 || !card.All(char.IsDigit))
                return false;
            int sum = 0;
            for (int i = 0; i < card.Length; i++)
            {
                int d = card[card.Length - 1 - i] - '0';
                sum += i % 2 == 1 ? (d * 2 > 9 ? d * 2 - 9 : d * 2) : d;
            }
            return sum % 10 == 0;
        }

        private static string CardType(string card)
        {
            if (card == null) return null;
            if (card.StartsWith("4")) return "VISA";
            if (card.StartsWith("34") || card.StartsWith("37")) return "AMEX";
            if (card.StartsWith("5") || card.StartsWith("2")) return "M/C";
            if (card.StartsWith("6")) return "DCVR";
            return "OTHER";
        }

        private static string Random(int length)
        {
            return new string(Enumerable.Range(0, length).Select(i => Alphabet[Rnd.Next(Alphabet.Length)]).ToArray());
        }
    }
}

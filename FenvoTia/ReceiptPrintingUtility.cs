using System;
using System.Linq;
using System.Text;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Prints receipts on the station's receipt printer (StationSettings.ReceiptPrinter).
    /// </summary>
    public static class ReceiptPrintingUtility
    {
        const int Width = 40;

        /// <summary>
        /// A gift card receipt: the store's heading, the card, its balance and its transactions;
        /// the card is then marked as having had its receipt printed.
        /// </summary>
        public static bool PrintGiftCardReceiptToDriver(string GiftCardID, clsMenuManager cmm)
        {
            GiftCard card = new GiftCard(GiftCardID);
            StringBuilder r = new StringBuilder();
            foreach (string line in (cmm.StoreSettings.CompanyInfo ?? new string[0]).Where(l => !string.IsNullOrEmpty(l)))
                r.AppendLine(line.PadBoth(Width));
            r.AppendLine();
            r.AppendLine("GIFT CARD".PadBoth(Width));
            r.AppendLine(("Card " + card.GiftCardID).PadBoth(Width));
            r.AppendLine();
            foreach (GiftTransaction t in GiftTransactionManagement.GetGiftTransactionsForGiftCardID(GiftCardID))
                r.AppendLine(t.TransactionDate.ToString("MM/dd/yy") + " " + (t.TransType ?? "").PadRight(7) + t.Amount.ToString("C").PadLeft(Width - 16));
            r.AppendLine();
            r.AppendLine("Balance" + card.Balance.ToString("C").PadLeft(Width - 7));
            r.AppendLine(DateTime.Now.ToString("g").PadBoth(Width));
            r.Append("\n\n\n\n");
            if (!garlerex.RawPrinterHelper.SendStringToPrinter(cmm.StationSettings.ReceiptPrinter ?? "", r.ToString()))
                return false;
            card.GiftReceiptPrinted = true;
            return card.SaveOrUpdate();
        }
    }
}

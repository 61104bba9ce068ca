using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Prints item labels on the station's barcode printer (StationSettings.BarcodePrinter): one
    /// label per count in the queue, new labels at the new price, used ones at the used prices,
    /// each showing the station's label fields (LabelFields) in order.
    /// </summary>
    public static class LabelPrinterUtility
    {
        public static bool PrintLabelsWithDefaultValuesFromQueue(clsMenuManager cmm, List<BarcodeQueue> queue)
        {
            StringBuilder job = new StringBuilder();
            foreach (BarcodeQueue q in queue)
            {
                ItemWrapper item = new ItemWrapper(q.ItemID);
                for (int i = 0; i < q.NewQuantity; i++)
                    job.Append(Label(cmm, item, false, item.NewPrice));
                for (int i = 0; i < q.UsedQuantity; i++)
                    job.Append(Label(cmm, item, true, item.UsedPrice ?? 0));
                for (int i = 0; i < q.Used2Quantity; i++)
                    job.Append(Label(cmm, item, true, item.UsedPrice2));
            }
            if (job.Length == 0)
                return true;
            return garlerex.RawPrinterHelper.SendStringToPrinter(cmm.StationSettings.BarcodePrinter ?? "", job.ToString());
        }

        /// <summary>
        /// One label: a line per label field, ended by a form feed. Used labels carry the used
        /// prefix on their barcode, new ones the new prefix, where the store has them on.
        /// </summary>
        private static string Label(clsMenuManager cmm, ItemWrapper item, bool used, decimal price)
        {
            StoreWrapper store = cmm.StoreSettings;
            string prefix = used ? (store.UsedPrefixEnabled ? store.UsedPrefix : "") : (store.NewPrefixEnabled ? store.NewPrefix : "");
            StringBuilder label = new StringBuilder();
            foreach (string field in cmm.StationSettings.LabelFields ?? new List<string>())
            {
                switch (field.ToUpper())
                {
                    case "STORE": label.AppendLine((store.CompanyInfo ?? new string[0]).FirstOrDefault()); break;
                    case "NAME": label.AppendLine(item.ItemName); break;
                    case "DESCRIPTION": label.AppendLine(item.ItemDesc1); break;
                    case "DEPARTMENT": label.AppendLine(item.DepartmentID); break;
                    case "CATEGORY": label.AppendLine(item.CategoryID); break;
                    case "PARTNUMBER": label.AppendLine(item.VendorPartNumber1); break;
                    case "BARCODE": label.AppendLine("*" + prefix + item.ItemID + "*"); break;
                    case "RETAIL": label.AppendLine("Retail " + item.RetailPrice.ToString("C")); break;
                    case "PRICE": label.AppendLine((used ? "Used " : "") + price.ToString("C")); break;
                    case "NEWPRICE": label.AppendLine("New " + item.NewPrice.ToString("C")); break;
                }
            }
            return label.Append('\f').ToString();
        }
    }
}

using System;
using System.Collections.Generic;
using System.IO.Ports;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Reads the counts held by the Cipherlab data terminal in its cradle on the station's serial
    /// port (StationSettings.CL8000ComPort at CL8000Speed). Asked with "UPLOAD", the terminal sends
    /// one "barcode,quantity" line per record and then "END".
    /// </summary>
    public class CipherlabUtility
    {
        /// <summary>
        /// The terminal's records, each marked used or new as given; null when the terminal does
        /// not answer.
        /// </summary>
        public List<CipherlabItems> ImportFromCipherlab(bool DefaultUsed, clsMenuManager cmm)
        {
            int speed;
            if (!int.TryParse(cmm.StationSettings.CL8000Speed, out speed))
                speed = 9600;
            try
            {
                using (SerialPort port = new SerialPort("COM" + cmm.StationSettings.CL8000ComPort, speed, Parity.None, 8, StopBits.One))
                {
                    port.NewLine = "\r\n";
                    port.ReadTimeout = 5000;
                    port.Open();
                    port.WriteLine("UPLOAD");
                    List<CipherlabItems> result = new List<CipherlabItems>();
                    for (string line = port.ReadLine().Trim(); line != "END"; line = port.ReadLine().Trim())
                    {
                        string[] record = line.Split(',');
                        int quantity;
                        if (record[0] == "")
                            continue;
                        result.Add(new CipherlabItems()
                        {
                            ItemID = record[0],
                            Used = DefaultUsed,
                            Quantity = record.Length > 1 && int.TryParse(record[1], out quantity) ? quantity : 1
                        });
                    }
                    return result;
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Scanners send UPCs with leading zeros (EAN-13); an ID not in inventory as scanned takes
        /// the form without them when that one is.
        /// </summary>
        public void StripLeadingZeros(ref List<CipherlabItems> items, clsMenuManager cmm)
        {
            ItemManagement im = new ItemManagement();
            foreach (CipherlabItems item in items)
            {
                string stripped = item.ItemID.TrimStart('0');
                if (stripped != item.ItemID && stripped != "" && !im.ItemExists(item.ItemID) && im.ItemExists(stripped))
                    item.ItemID = stripped;
            }
        }
    }
}

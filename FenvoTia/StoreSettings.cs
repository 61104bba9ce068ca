/*
 * Holds the database server and VB6Location settings and stores them as a small XML file with a
 * Settings root. The constructor picks the file location and then loads both values if the file
 * exists; otherwise DatabaseServer stays empty and VB6Location keeps its default. CreateFile and
 * Save write the current values back, replacing the file.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Xml.Linq;

namespace FenvoTia
{
    public class StoreSettings
    {
        private string SettingsFileName;
        /// <summary>
        /// Shallow copy; both settings are strings, so the copy's values can be reassigned without
        /// touching the original.
        /// </summary>
        public object Clone()
        {
            return this.MemberwiseClone();
        }
        public StoreSettings()
        {
            DatabaseServer = "";
            VB6Location = "7597";
            // A marker file switches to a fixed settings location; otherwise the file sits beside
            // the executable.
            if (File.Exists(@"C:\Extreme\DevelopmentMachine.dat"))
            {
                SettingsFileName = @"C:\Extreme\FenvoTiaSettings.dat";
            }
            else
            {
                SettingsFileName = Application.StartupPath + @"\FenvoTiaSettings.dat";
            }
            if (SettingsExist())
            {
                XElement g;
                using (StreamReader reader = new StreamReader(SettingsFileName))
                {
                    g = XElement.Load(reader);
                    reader.Close();
                }
                DatabaseServer = GetElement(g, "DatabaseServer");
                VB6Location = GetElement(g, "VB6Location");
            }
        }
        public bool SettingsExist()
        {
            return File.Exists(SettingsFileName);
        }
        /// <summary>
        /// A missing element yields an empty string, so a partial file still loads; with duplicates
        /// the first one wins.
        /// </summary>
        private string GetElement(XElement RootElement, string ElementName)
        {
            var result = RootElement.Elements(ElementName);
            if (result.Count() == 0) return string.Empty;
            return result.First().Value;
        }
        public bool CreateFile(string DatabaseServer, string VB6Location)
        {
            this.DatabaseServer = DatabaseServer;
            this.VB6Location = VB6Location;
            return Save();
        }
        /// <summary>
        /// Writes a fresh document that replaces any existing file, returning false instead of
        /// throwing on any error, such as an unwritable location.
        /// </summary>
        public bool Save()
        {
            try
            {
                XDocument z = new XDocument(new XElement("Settings", new XElement("DatabaseServer", DatabaseServer), new XElement("VB6Location", VB6Location)));
                System.IO.TextWriter n = new System.IO.StreamWriter(SettingsFileName, false);
                n.Write(z.ToString());
                n.Close();
                return true;
            }
            catch
            {
                return false;
            }
        }
        public string DatabaseServer { get; set; }
        public string VB6Location { get; set; }

    }
}

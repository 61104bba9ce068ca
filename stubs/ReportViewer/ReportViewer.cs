// Stand-in for Microsoft ReportViewer (Microsoft.Reporting.WinForms), which no package served here
// provides: the members FenvoTia calls. RefreshReport reads the embedded RDLC named by
// LocalReport.ReportEmbeddedResource and shows, for each of its data sets, the data source of that
// name with the fields the report lists (no layout is rendered).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms
{
    public class ReportDataSource
    {
        public string Name { get; set; }
        public object Value { get; set; }

        public ReportDataSource(string name, object dataSourceValue)
        {
            Name = name;
            Value = dataSourceValue;
        }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource>
    {
        public ReportDataSource this[string name]
        {
            get { return this.FirstOrDefault(d => d.Name == name); }
        }
    }

    public class LocalReport
    {
        public string ReportEmbeddedResource { get; set; }
        public ReportDataSourceCollection DataSources { get; } = new ReportDataSourceCollection();

        /// <summary>
        /// The report runs in this program's domain, so there is nothing to release.
        /// </summary>
        public void ReleaseSandboxAppDomain()
        {
        }

        /// <summary>
        /// The report definition: its data sets, each with the fields it reads.
        /// </summary>
        public List<KeyValuePair<string, List<string>>> GetDataSets()
        {
            var result = new List<KeyValuePair<string, List<string>>>();
            Stream s = FindResource(ReportEmbeddedResource);
            if (s == null)
                return result;
            XDocument rdl = XDocument.Load(s);
            foreach (XElement ds in rdl.Descendants().Where(e => e.Name.LocalName == "DataSet"))
            {
                List<string> fields = ds.Descendants().Where(e => e.Name.LocalName == "DataField").Select(e => e.Value).ToList();
                result.Add(new KeyValuePair<string, List<string>>((string)ds.Attribute("Name"), fields));
            }
            return result;
        }

        private static Stream FindResource(string name)
        {
            if (string.IsNullOrEmpty(name))
                return null;
            foreach (Assembly a in new[] { Assembly.GetEntryAssembly() }.Concat(AppDomain.CurrentDomain.GetAssemblies()))
            {
                if (a == null || a.IsDynamic)
                    continue;
                Stream s = a.GetManifestResourceStream(name);
                if (s != null)
                    return s;
            }
            return null;
        }
    }

    public class ReportViewer : UserControl
    {
        public LocalReport LocalReport { get; } = new LocalReport();
        private Label lblReport;
        private TabControl tabData;

        public ReportViewer()
        {
            tabData = new TabControl() { Dock = DockStyle.Fill, Name = "tabData" };
            lblReport = new Label() { Dock = DockStyle.Top, Height = 24, Name = "lblReport" };
            Controls.Add(tabData);
            Controls.Add(lblReport);
        }

        /// <summary>
        /// Shows each data set of the report with the rows of its data source.
        /// </summary>
        public void RefreshReport()
        {
            tabData.TabPages.Clear();
            var sets = LocalReport.GetDataSets();
            lblReport.Text = (LocalReport.ReportEmbeddedResource ?? "") + (sets.Count == 0 ? " (report not found)" : "");
            foreach (var set in sets)
            {
                ReportDataSource source = LocalReport.DataSources[set.Key];
                DataTable table = new DataTable(set.Key);
                set.Value.ForEach(f => table.Columns.Add(f));
                if (source != null && source.Value is IEnumerable rows)
                {
                    foreach (object row in rows)
                    {
                        PropertyDescriptorCollection props = TypeDescriptor.GetProperties(row);
                        table.Rows.Add(set.Value.Select(f => props[f]?.GetValue(row) ?? (object)DBNull.Value).ToArray());
                    }
                }
                TabPage page = new TabPage(set.Key + (source == null ? " (no data source)" : ""));
                page.Controls.Add(new DataGridView() { Dock = DockStyle.Fill, DataSource = table, ReadOnly = true, AllowUserToAddRows = false, Name = "dgv" + set.Key });
                tabData.TabPages.Add(page);
            }
        }
    }
}

// Crystal Reports stand-in: the report viewer control (CrystalDecisions.Windows.Forms). It cannot
// render an .rpt; it shows which report, server, database and record selection it was given.
using System;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Windows.Forms
{
    public class CrystalReportViewer : UserControl
    {
        readonly TextBox view = new TextBox { Multiline = true, ReadOnly = true, Dock = DockStyle.Fill, Font = new Font(FontFamily.GenericMonospace, 10), ScrollBars = ScrollBars.Both };
        object source;

        public CrystalReportViewer() { Controls.Add(view); }

        public TableLogOnInfos LogOnInfo { get; } = new TableLogOnInfos();

        public string SelectionFormula { get; set; } = "";

        public object ReportSource
        {
            get => source;
            set
            {
                if (value is string file) { var doc = new ReportDocument(); doc.Load(file); value = doc; }
                source = value;
                RefreshReport();
            }
        }

        public void RefreshReport()
        {
            var doc = source as ReportDocument;
            // Only the first logon entry is shown and nothing connects, whereas the real viewer
            // applies each entry to the report's tables and queries the database.
            var ci = LogOnInfo.Count > 0 ? LogOnInfo[0].ConnectionInfo : new ConnectionInfo();
            string selection = SelectionFormula != "" ? SelectionFormula : doc?.RecordSelectionFormula ?? "";
            view.Text = string.Join(Environment.NewLine,
                "Report:    " + (doc?.FileName ?? "") + (doc != null && doc.IsPlaceholder ? "  (blank placeholder: file not found)" : ""),
                "Server:    " + ci.ServerName,
                "Database:  " + ci.DatabaseName + (ci.IntegratedSecurity ? "  (Windows sign-in)" : "  (user " + ci.UserID + ")"),
                "Selection: " + selection);
        }
    }
}

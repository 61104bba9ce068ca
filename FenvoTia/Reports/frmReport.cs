/*
 * Shows a report definition embedded as a resource, feeding it one or two binding sources named
 * DataSet1 and DataSet2. The constructor only stores its inputs. The viewer's Load handler
 * attaches the data and renders the report, and closing the form releases the report's sandbox app
 * domain.
 */
using System;
using System.Windows.Forms;

namespace FenvoTia.Reports
{
    public partial class frmReport : Form
    {
        string ReportName;
        BindingSource binding1, binding2;
        public frmReport(string ReportName, BindingSource binding1, BindingSource binding2)
        {
            InitializeComponent();
            this.ReportName = ReportName; this.binding1 = binding1;
            // When no second binding is given, the field stays null and Viewer_Load adds only
            // DataSet1.
            if (binding2 != null)
            {
                this.binding2 = binding2;
            }
        }

        private void Viewer_Load(object sender, EventArgs e)
        {
            Viewer.LocalReport.ReportEmbeddedResource = ReportName;
            Viewer.LocalReport.DataSources.Clear();
            // The data source names must match the dataset names declared inside the report
            // definition.
            Viewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WinForms.ReportDataSource("DataSet1", binding1));
            if (binding2 != null)
            {
                Viewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WinForms.ReportDataSource("DataSet2", binding2));
            }
            Viewer.RefreshReport();
            
        }

        private void frmReport_FormClosing(object sender, FormClosingEventArgs e)
        {
            Viewer.LocalReport.ReleaseSandboxAppDomain();
        }

        private void frmReport_Load(object sender, EventArgs e)
        {

        }

        private void frmReport_Load_1(object sender, EventArgs e)
        {
            Viewer.RefreshReport();
        }
    }
}

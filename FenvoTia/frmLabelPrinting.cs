using System;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// The label window the inventory lookup keeps a field for. The lookup prints labels through
    /// frmLabelSelection and LabelPrinterUtility and only disposes this window when it gives way
    /// to another screen, so the window holds nothing more.
    /// </summary>
    public partial class frmLabelPrinting : Form
    {
        public frmLabelPrinting()
        {
            Name = "frmLabelPrinting";
            Text = "Label Printing";
        }
    }
}

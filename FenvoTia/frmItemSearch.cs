using System;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// The item search window the inventory lookup keeps a field for. The lookup searches through
    /// its own quick-search box and only disposes this window when it gives way to another
    /// screen, so the window holds nothing more.
    /// </summary>
    public partial class frmItemSearch : Form
    {
        public frmItemSearch()
        {
            Name = "frmItemSearch";
            Text = "Item Search";
        }
    }
}

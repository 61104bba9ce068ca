/*
 * Shows modal customer or item lookup forms built on the given client and returns the selected
 * record, or null when the dialog closes without an OK result.
 */
using CorpPOCO;
using Clients;
using System.Windows.Forms;

namespace SearchScreens
{
    public class clsSearch
    {
        public Customer CustSearch(CorpSClient corps)
        {
            frmCustomers theRecord = new frmCustomers(corps);
            theRecord.ShowDialog();
            // Only an OK result counts as a selection, so closing or cancelling the form returns
            // null.
            if (theRecord.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                return theRecord.CustomerToReturn;
            }

            return null;
        }

        public Item DoSearch(CorpSClient corps)
        {
            frmItems theRecord = new frmItems(corps);
            theRecord.ShowDialog();
            if (theRecord.DialogResult == DialogResult.OK)
            {
                return theRecord.ItemToReturn;
            }

            return null;
        }
    }
}

/*
 * Builds one labelled text box per search field the caller passes, plus a sort-field combo. Search
 * trims each text into SearchStrings, in the order of the fields, reads the sort choice, and
 * closes with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Asks for the vendor catalogue search: one text per search field (blank searches all) and
    /// the sort field. SearchStrings follows the order of the fields given.
    /// </summary>
    public partial class frmVendorDatabaseSearchParameters : Form
    {
        /// <summary>
        /// Stays empty until Search is pressed.
        /// </summary>
        public List<string> SearchStrings = new List<string>();
        public string SortBy;

        /// <summary>
        /// Kept parallel to the SearchFields argument, so index i in SearchStrings belongs to field
        /// i.
        /// </summary>
        List<TextBox> txtFields = new List<TextBox>();
        ComboBox cboSortBy;

        public frmVendorDatabaseSearchParameters(List<string> SearchFields, List<string> SortFields)
        {
            int y = 12;
            foreach (string field in SearchFields)
                txtFields.Add(FormFields.Add(this, field, new TextBox() { Name = "txt" + field }, ref y));
            // The first sort field starts selected; an empty SortFields list gives null.
            cboSortBy = FormFields.Add(this, "Sort by", FormFields.List(SortFields, SortFields.FirstOrDefault()), ref y);
            cboSortBy.Name = "cboSortBy";
            AcceptButton = FormFields.AddButton(this, "btnOK", "Search", 170, y + 8, btnOK_Click);
            CancelButton = FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (s, e) => DialogResult = DialogResult.Cancel);
            ClientSize = new System.Drawing.Size(420, y + 50);
            Name = "frmVendorDatabaseSearchParameters";
            Text = "Search";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Blank texts stay in the list as "" so positions still line up with the fields.
            SearchStrings = txtFields.Select(t => t.Text.Trim()).ToList();
            // Null when nothing is selected.
            SortBy = cboSortBy.SelectedItem as string;
            DialogResult = DialogResult.OK;
        }
    }
}

/*
 * Collects optional gift card search criteria and exposes them as public nullable fields for the
 * caller to read after DialogResult.OK. A null field means that criterion is unused. The fields
 * are stacked with a running y passed by ref, and the buttons and window height are placed from
 * its final value.
 */
using System;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Asks for the gift card search: invoice, card number, balance range and no activity since a
    /// date. A blank field does not limit the search.
    /// </summary>
    public partial class frmGiftCardSearch : Form
    {
        /// <summary>
        /// These are set only when Search is pressed, so after Cancel they keep their defaults of
        /// null.
        /// </summary>
        public int? InvoiceNum;
        public string GiftCardID;
        public decimal? Maximum;
        public decimal? Minimum;
        public DateTime? NoActivitySince;

        TextBox txtInvoice, txtGiftCardID, txtMinimum, txtMaximum;
        DateTimePicker dtpNoActivitySince;

        public frmGiftCardSearch()
        {
            int y = 12;
            txtInvoice = FormFields.Add(this, "Original invoice", new TextBox() { Name = "txtInvoice" }, ref y);
            txtGiftCardID = FormFields.Add(this, "Gift card number", new TextBox() { Name = "txtGiftCardID" }, ref y);
            txtMinimum = FormFields.Add(this, "Balance at least", new TextBox() { Name = "txtMinimum" }, ref y);
            txtMaximum = FormFields.Add(this, "Balance at most", new TextBox() { Name = "txtMaximum" }, ref y);
            // The date check box starts unticked, so this criterion is off until the user ticks
            // it.
            dtpNoActivitySince = FormFields.Add(this, "No activity since", new DateTimePicker() { Name = "dtpNoActivitySince", ShowCheckBox = true, Checked = false, Format = DateTimePickerFormat.Short }, ref y);
            AcceptButton = FormFields.AddButton(this, "btnOK", "Search", 170, y + 8, btnOK_Click);
            CancelButton = FormFields.AddButton(this, "btnCancel", "Cancel", 290, y + 8, (s, e) => DialogResult = DialogResult.Cancel);
            ClientSize = new System.Drawing.Size(420, y + 50);
            Name = "frmGiftCardSearch";
            Text = "Gift Card Search";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            int i;
            decimal d;
            // Text that does not parse, such as "12a", becomes null just like a blank box. "1500"
            // gives 1500.
            InvoiceNum = int.TryParse(txtInvoice.Text, out i) ? i : (int?)null;
            // A box holding only spaces counts as blank, and any other entry is kept without
            // surrounding spaces.
            GiftCardID = txtGiftCardID.Text.Trim() == "" ? null : txtGiftCardID.Text.Trim();
            // Minimum and Maximum reuse d, which is safe because each result is copied out before
            // the next parse.
            Minimum = decimal.TryParse(txtMinimum.Text, out d) ? d : (decimal?)null;
            Maximum = decimal.TryParse(txtMaximum.Text, out d) ? d : (decimal?)null;
            // Date drops the time of day, so the search bound is the start of the chosen day.
            NoActivitySince = dtpNoActivitySince.Checked ? dtpNoActivitySince.Value.Date : (DateTime?)null;
            DialogResult = DialogResult.OK;
        }
    }
}

/*
 * Modal choice between replacing and adding to counts for a spreadsheet import. OK stores the
 * choice in mode and closes with DialogResult.OK; Cancel closes without touching mode.
 */
using System;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Asks how the imported spreadsheet counts apply: replace what was counted, or add to it.
    /// </summary>
    public partial class frmSpreadsheetImportModeSelect : Form
    {
        /// <summary>
        /// Written only by OK, so the caller should read it only after DialogResult.OK.
        /// </summary>
        public PhysicalInventory.SpreadsheetImportMode mode;
        RadioButton rdoReplace, rdoAdd;

        public frmSpreadsheetImportModeSelect()
        {
            // Replace starts checked; the two buttons form one group, so exactly one is selected.
            rdoReplace = new RadioButton() { Name = "rdoReplace", Text = "Replace the counts with the spreadsheet's", Checked = true, Location = new System.Drawing.Point(12, 12), AutoSize = true };
            rdoAdd = new RadioButton() { Name = "rdoAdd", Text = "Add the spreadsheet's counts to the counts", Location = new System.Drawing.Point(12, 40), AutoSize = true };
            Controls.Add(rdoReplace);
            Controls.Add(rdoAdd);
            AcceptButton = FormFields.AddButton(this, "btnOK", "OK", 12, 76, btnOK_Click);
            CancelButton = FormFields.AddButton(this, "btnCancel", "Cancel", 132, 76, (s, e) => DialogResult = DialogResult.Cancel);
            ClientSize = new System.Drawing.Size(340, 116);
            Name = "frmSpreadsheetImportModeSelect";
            Text = "Spreadsheet Import";
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Anything other than Add means Replace.
            mode = rdoAdd.Checked ? PhysicalInventory.SpreadsheetImportMode.Add : PhysicalInventory.SpreadsheetImportMode.Replace;
            DialogResult = DialogResult.OK;
        }
    }
}

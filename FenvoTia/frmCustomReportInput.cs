/*
 * Modal dialog that collects one report parameter, whose kind is set by the ReportInputTypes
 * passed to the constructor, plus an optional column width. The constructor hides every control
 * the mode does not use. For the category, department and vendor modes it also fills the drop-down
 * from the matching management class. The caller shows the dialog and, after DialogResult.OK,
 * reads InputString and ColumnWidth. btnOK_Click turns the visible control's value into
 * InputString and sets DialogResult, which closes the dialog; a failed number parse shows a
 * message and leaves the dialog open so the user can try again.
 */
using StoreClasses;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    public partial class frmCustomReportInput : Form
    {
        /// <summary>
        /// Set once in the constructor; both the control layout and btnOK_Click switch on it, so
        /// the two switches must stay in step when a mode is added.
        /// </summary>
        private ReportInputTypes Mode;
        private clsMenuManager myMenuManager;
        /// <summary>
        /// These lists are loaded in the constructor only to fill cboSelection; btnOK_Click casts
        /// SelectedItem back to the same wrapper type, so the mode that filled the combo must be
        /// the mode that reads it.
        /// </summary>
        private List<CategoryWrapper> cw;
        private List<VendorWrapper> vw;
        private List<DepartmentWrapper> dw;

        /// <summary>
        /// Result for the caller to read after DialogResult.OK. It is left unchanged for NoInput
        /// and when a number fails to parse. A date range gives its start and end, split by '|'.
        /// </summary>
        public string InputString;

        /// <summary>
        /// Overwritten from the spinner on every OK click, even a click rejected by a failed parse;
        /// when GetColumnWidth is false the hidden spinner keeps its designer value of 1.5, which
        /// is what this field receives.
        /// </summary>
        public decimal ColumnWidth = 1.5M;

        public frmCustomReportInput(ReportInputTypes InputMode, clsMenuManager cmm, bool GetColumnWidth, decimal DefaultWidth = 1.5M)
        {
            // The controls must exist before the mode logic below hides them or sets their values.
            InitializeComponent();

            Mode = InputMode;
            myMenuManager = cmm;

            if (!GetColumnWidth)
            {
                this.label1.Visible = false;
                this.numColumnWidth.Visible = false;
            }
            else
            {
                // The spinner allows 0.1 to 6 in steps of 0.1, so a DefaultWidth outside that
                // range makes NumericUpDown throw ArgumentOutOfRangeException here.
                this.numColumnWidth.Value = DefaultWidth;
            }

            // Every control starts visible from the designer, so each case hides what its mode
            // does not use; a ReportInputTypes value with no case here leaves all the controls
            // showing.
            switch (Mode)
            {
                // The checkbox stays visible and lblInput asks the question; on OK the result is
                // the bool's text, True or False.
                case ReportInputTypes.Boolean:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.cboSelection.Visible = false;
                    this.lblInput.Text = "True?";
                    break;

                case ReportInputTypes.Category:
                    CategoryManagement cm = new CategoryManagement();
                    // The station setting chooses the ordering or display flag passed to the
                    // loader; the combo shows each wrapper through its ToString, since no
                    // DisplayMember is set.
                    cw = cm.GetAllCategorys(cmm.StationSettings.ShowCategoriesbyDescription);
                    this.cboSelection.Items.Clear();
                    this.cboSelection.Items.AddRange(cw.ToArray());
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Category";
                    // Pre-selecting the first entry keeps SelectedItem from being null when OK is
                    // pressed; this needs the loaded list to hold at least one entry.
                    this.cboSelection.SelectedIndex = 0;
                    break;

                case ReportInputTypes.Date:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = true;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Select Date";
                    break;

                // The two pickers are joined in btnOK_Click as start, then '|', then end.
                case ReportInputTypes.DateRange:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = true;
                    this.dtpDate2.Visible = true;
                    this.txtInput.Visible = false;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Select Date Range";
                    break;

                // DecimalNumber, IntNumber and String all use the same free text box; they differ
                // only in how OK parses it.
                case ReportInputTypes.DecimalNumber:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = true;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Select Value";
                    break;

                case ReportInputTypes.Department:
                    DepartmentManagement dm = new DepartmentManagement();
                    dw = dm.GetAllDepartments(cmm.StationSettings.ShowDepartmentbyDescription);
                    this.cboSelection.Items.Clear();
                    this.cboSelection.Items.AddRange(dw.ToArray());
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Department";
                    this.cboSelection.SelectedIndex = 0;
                    break;

                case ReportInputTypes.IntNumber:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = true;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Select Value";
                    break;

                case ReportInputTypes.String:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = true;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Select Value";
                    break;

                // Even lblInput is hidden, leaving only the optional width spinner and the OK
                // button.
                case ReportInputTypes.NoInputNeeded:
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.cboSelection.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Visible = false;
                    break;

                case ReportInputTypes.Vendor:
                    VendorManagement vm = new VendorManagement();
                    // Same fill-and-preselect pattern as Category; OK returns the vendor's
                    // VendorNumber.
                    vw = vm.GetAllVendors(cmm.StationSettings.ShowVendorsbyDescription);
                    this.cboSelection.Items.Clear();
                    this.cboSelection.Items.AddRange(vw.ToArray());
                    this.numSelectValue.Visible = false;
                    this.dtpDate1.Visible = false;
                    this.dtpDate2.Visible = false;
                    this.txtInput.Visible = false;
                    this.chkInputBool.Visible = false;
                    this.lblInput.Text = "Vendor";
                    this.cboSelection.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// Also reached by pressing Enter, because btnOK is the form's AcceptButton; a case that
        /// sets DialogResult closes the modal dialog.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            ColumnWidth = this.numColumnWidth.Value;

            switch (Mode)
            {
                case ReportInputTypes.NoInputNeeded:
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.Boolean:
                    InputString = this.chkInputBool.Checked.ToString();
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.Category:
                    InputString = ((CategoryWrapper)this.cboSelection.SelectedItem).CategoryID;
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.Date:
                    // DateTime.ToString uses the current culture's format and includes the time of
                    // day held by the picker.
                    InputString = this.dtpDate1.Value.ToString();
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.DateRange:
                    InputString = this.dtpDate1.Value.ToString() + "|" + this.dtpDate2.Value.ToString();
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.DecimalNumber:
                    decimal dInput;

                    // TryParse uses the current culture and allows surrounding spaces, so " 2.50 "
                    // is stored as "2.50"; the stored text is the re-formatted value, not the raw
                    // input.
                    if (decimal.TryParse(this.txtInput.Text, out dInput))
                    {
                        InputString = dInput.ToString();
                        this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    }
                    else
                    {
                        // No DialogResult is set, so the dialog stays open with InputString
                        // unchanged for another try.
                        System.Windows.Forms.MessageBox.Show("Enter a valid number", "FenvoTia");
                    }
                    break;

                case ReportInputTypes.Department:
                    InputString = ((DepartmentWrapper)this.cboSelection.SelectedItem).DepartmentID;
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.IntNumber:
                    int intInput;

                    // Example: " 007 " parses to 7 and InputString becomes "7"; text with a
                    // decimal point, or a value beyond the int range, fails and falls through to
                    // the message.
                    if (int.TryParse(txtInput.Text, out intInput))
                    {
                        InputString = intInput.ToString();
                        this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show("Enter a valid number", "FenvoTia");
                    }
                    break;

                case ReportInputTypes.String:
                    // Taken exactly as typed, empty text included, with no parse step.
                    InputString = this.txtInput.Text;
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;

                case ReportInputTypes.Vendor:
                    // Vendors pass their VendorNumber, while categories and departments pass their
                    // ID fields.
                    InputString = ((VendorWrapper)this.cboSelection.SelectedItem).VendorNumber;
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                    break;
            }
        }
    }
}

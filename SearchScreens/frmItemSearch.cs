/*
 * Modal item-search dialog. The constructor fills the department, category and vendor combos with
 * a leading blank entry and the sort combo with every ItemSortOptions value. Search copies the
 * fields into a new ItemFilter and the public sort and page values, then closes with OK; Cancel
 * leaves them untouched.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using EPOSCorpServiceS;

namespace SearchScreens
{
    /// <summary>
    /// Asks for the item search: item number, name, manufacturer, department, category and vendor
    /// (picked from the IDs the head office has), active items only, sort column and direction, and
    /// page size. On OK the choices are in Filter, SortOption, Ascending and PageSize.
    /// </summary>
    public class frmItemSearch : Form
    {
        /// <summary>
        /// These defaults are what the caller sees if OK is never pressed; PageSize 25 matches the
        /// control's starting value.
        /// </summary>
        public ItemFilter Filter = new ItemFilter();
        public ItemSortOptions SortOption;
        public bool Ascending = true;
        public int PageSize = 25;

        /// <summary>
        /// Any list may be null (its fetch failed); its box then offers only the blank choice.
        /// </summary>
        public frmItemSearch(List<string> departmentIDs, List<string> categoryIDs, List<string> vendorIDs)
        {
            InitializeComponent();
            FillIDs(cboDepartment, departmentIDs);
            FillIDs(cboCategory, categoryIDs);
            FillIDs(cboVendor, vendorIDs);
            cboSort.DataSource = Enum.GetValues(typeof(ItemSortOptions));
        }

        void FillIDs(ComboBox box, List<string> ids)
        {
            // A blank entry first, selected, so an untouched box returns "" as its ID.
            box.Items.Add("");
            if (ids != null)
                box.Items.AddRange(ids.ToArray());
            box.SelectedIndex = 0;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // A fresh filter on each OK; the drop-down-only combos' Text is the chosen ID or "".
            Filter = new ItemFilter
            {
                ItemID = txtItemID.Text.Trim(),
                Name = txtName.Text.Trim(),
                Manufacturer = txtManufacturer.Text.Trim(),
                DepartmentID = cboDepartment.Text,
                CategoryID = cboCategory.Text,
                VendorID = cboVendor.Text,
                ShowOnlyActive = chkActive.Checked
            };
            // SelectedItem is the enum value itself, bound from Enum.GetValues, so the cast is
            // direct.
            SortOption = (ItemSortOptions)cboSort.SelectedItem;
            Ascending = !chkDescending.Checked;
            // The control allows 1 to 1000 with no decimals, so the conversion is exact.
            PageSize = (int)nudPageSize.Value;
            DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        #region Windows Form Designer generated code

        internal TextBox txtItemID;
        internal TextBox txtName;
        internal TextBox txtManufacturer;
        internal ComboBox cboDepartment;
        internal ComboBox cboCategory;
        internal ComboBox cboVendor;
        internal ComboBox cboSort;
        internal CheckBox chkActive;
        internal CheckBox chkDescending;
        internal NumericUpDown nudPageSize;
        internal Button btnOK;
        internal Button btnCancel;

        /// <summary>
        /// Captions and fields are laid out in pairs 30 pixels apart: the third pair sits with its
        /// field at y 72 and its label at y 75.
        /// </summary>
        private void InitializeComponent()
        {
            this.txtItemID = new TextBox();
            this.txtName = new TextBox();
            this.txtManufacturer = new TextBox();
            this.cboDepartment = new ComboBox();
            this.cboCategory = new ComboBox();
            this.cboVendor = new ComboBox();
            this.cboSort = new ComboBox();
            this.chkActive = new CheckBox();
            this.chkDescending = new CheckBox();
            this.nudPageSize = new NumericUpDown();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.txtItemID.Name = "txtItemID";
            this.txtName.Name = "txtName";
            this.txtManufacturer.Name = "txtManufacturer";
            this.cboDepartment.Name = "cboDepartment";
            this.cboCategory.Name = "cboCategory";
            this.cboVendor.Name = "cboVendor";
            this.cboSort.Name = "cboSort";
            this.chkActive.Name = "chkActive";
            this.chkDescending.Name = "chkDescending";
            this.nudPageSize.Name = "nudPageSize";
            this.btnOK.Name = "btnOK";
            this.btnCancel.Name = "btnCancel";
            string[] captions = { "Item Number", "Name", "Manufacturer", "Department", "Category", "Vendor", "Sort By", "Page Size" };
            Control[] fields = { txtItemID, txtName, txtManufacturer, cboDepartment, cboCategory, cboVendor, cboSort, nudPageSize };
            for (int i = 0; i < fields.Length; i++)
            {
                this.Controls.Add(new Label { Text = captions[i], Location = new System.Drawing.Point(12, 15 + i * 30), Size = new System.Drawing.Size(100, 20) });
                fields[i].Location = new System.Drawing.Point(120, 12 + i * 30);
                fields[i].Size = new System.Drawing.Size(200, 20);
                this.Controls.Add(fields[i]);
            }
            this.cboDepartment.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboCategory.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboVendor.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboSort.DropDownStyle = ComboBoxStyle.DropDownList;
            this.nudPageSize.Minimum = 1;
            this.nudPageSize.Maximum = 1000;
            this.nudPageSize.Value = 25;
            this.chkActive.Text = "Active items only";
            this.chkActive.Location = new System.Drawing.Point(120, 252);
            this.chkActive.Size = new System.Drawing.Size(200, 20);
            this.chkDescending.Text = "Descending";
            this.chkDescending.Location = new System.Drawing.Point(120, 276);
            this.chkDescending.Size = new System.Drawing.Size(200, 20);
            this.btnOK.Text = "Search";
            this.btnOK.Location = new System.Drawing.Point(120, 310);
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Location = new System.Drawing.Point(245, 310);
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.Controls.AddRange(new Control[] { chkActive, chkDescending, btnOK, btnCancel });
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(340, 350);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Search Items";
        }

        #endregion
    }
}

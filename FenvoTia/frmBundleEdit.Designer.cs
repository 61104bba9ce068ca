namespace FenvoTia
{
    partial class frmBundleEdit
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.dgvBundleItems = new System.Windows.Forms.DataGridView();
            this.btnLookup = new System.Windows.Forms.Button();
            this.txtScanItemID = new System.Windows.Forms.TextBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.chkTax1 = new System.Windows.Forms.CheckBox();
            this.chkTax2 = new System.Windows.Forms.CheckBox();
            this.chkTax3 = new System.Windows.Forms.CheckBox();
            this.txtBundleItemID = new System.Windows.Forms.TextBox();
            this.txtBundleName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.cboDepartment = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cboCategory = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.numCalculatedPrice = new System.Windows.Forms.NumericUpDown();
            this.numOverridePrice = new System.Windows.Forms.NumericUpDown();
            this.label5 = new System.Windows.Forms.Label();
            this.chkOverride = new System.Windows.Forms.CheckBox();
            this.btnDelete = new System.Windows.Forms.Button();
            this.numCalculatedUsed = new System.Windows.Forms.NumericUpDown();
            this.label6 = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.numOverrideUsed = new System.Windows.Forms.NumericUpDown();
            this.lblNew = new System.Windows.Forms.Label();
            this.lblUsed = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dgvBundleItems)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCalculatedPrice)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numOverridePrice)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCalculatedUsed)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numOverrideUsed)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvBundleItems
            // 
            this.dgvBundleItems.AllowUserToAddRows = false;
            this.dgvBundleItems.AllowUserToDeleteRows = false;
            this.dgvBundleItems.AllowUserToResizeColumns = false;
            this.dgvBundleItems.AllowUserToResizeRows = false;
            this.dgvBundleItems.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvBundleItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvBundleItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvBundleItems.Location = new System.Drawing.Point(6, 60);
            this.dgvBundleItems.MultiSelect = false;
            this.dgvBundleItems.Name = "dgvBundleItems";
            this.dgvBundleItems.RowHeadersVisible = false;
            this.dgvBundleItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvBundleItems.Size = new System.Drawing.Size(994, 461);
            this.dgvBundleItems.TabIndex = 2;
            this.dgvBundleItems.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvBundleItems_CellValidating);
            this.dgvBundleItems.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvBundleItems_CellValueChanged);
            // 
            // btnLookup
            // 
            this.btnLookup.Location = new System.Drawing.Point(228, 10);
            this.btnLookup.Name = "btnLookup";
            this.btnLookup.Size = new System.Drawing.Size(66, 42);
            this.btnLookup.TabIndex = 1;
            this.btnLookup.Text = "Lookup";
            this.btnLookup.UseVisualStyleBackColor = true;
            this.btnLookup.Click += new System.EventHandler(this.btnLookup_Click);
            // 
            // txtScanItemID
            // 
            this.txtScanItemID.Location = new System.Drawing.Point(6, 22);
            this.txtScanItemID.Name = "txtScanItemID";
            this.txtScanItemID.Size = new System.Drawing.Size(216, 20);
            this.txtScanItemID.TabIndex = 0;
            this.txtScanItemID.TextChanged += new System.EventHandler(this.txtScanItemID_TextChanged);
            this.txtScanItemID.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtScanItemID_KeyPress);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.btnCancel.Location = new System.Drawing.Point(930, 550);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(70, 50);
            this.btnCancel.TabIndex = 18;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            this.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.btnSave.Location = new System.Drawing.Point(854, 551);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(70, 50);
            this.btnSave.TabIndex = 17;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // chkTax1
            // 
            this.chkTax1.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.chkTax1.AutoSize = true;
            this.chkTax1.Location = new System.Drawing.Point(697, 551);
            this.chkTax1.Name = "chkTax1";
            this.chkTax1.Size = new System.Drawing.Size(53, 17);
            this.chkTax1.TabIndex = 13;
            this.chkTax1.Text = "Tax 1";
            this.chkTax1.UseVisualStyleBackColor = true;
            // 
            // chkTax2
            // 
            this.chkTax2.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.chkTax2.AutoSize = true;
            this.chkTax2.Location = new System.Drawing.Point(697, 574);
            this.chkTax2.Name = "chkTax2";
            this.chkTax2.Size = new System.Drawing.Size(53, 17);
            this.chkTax2.TabIndex = 14;
            this.chkTax2.Text = "Tax 2";
            this.chkTax2.UseVisualStyleBackColor = true;
            // 
            // chkTax3
            // 
            this.chkTax3.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.chkTax3.AutoSize = true;
            this.chkTax3.Location = new System.Drawing.Point(697, 597);
            this.chkTax3.Name = "chkTax3";
            this.chkTax3.Size = new System.Drawing.Size(53, 17);
            this.chkTax3.TabIndex = 15;
            this.chkTax3.Text = "Tax 3";
            this.chkTax3.UseVisualStyleBackColor = true;
            // 
            // txtBundleItemID
            // 
            this.txtBundleItemID.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.txtBundleItemID.Location = new System.Drawing.Point(84, 527);
            this.txtBundleItemID.MaxLength = 20;
            this.txtBundleItemID.Name = "txtBundleItemID";
            this.txtBundleItemID.Size = new System.Drawing.Size(154, 20);
            this.txtBundleItemID.TabIndex = 3;
            // 
            // txtBundleName
            // 
            this.txtBundleName.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.txtBundleName.Location = new System.Drawing.Point(84, 553);
            this.txtBundleName.MaxLength = 40;
            this.txtBundleName.Name = "txtBundleName";
            this.txtBundleName.Size = new System.Drawing.Size(154, 20);
            this.txtBundleName.TabIndex = 4;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 530);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(77, 13);
            this.label1.TabIndex = 9;
            this.label1.Text = "Bundle Item ID";
            // 
            // label2
            // 
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(4, 555);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(71, 13);
            this.label2.TabIndex = 9;
            this.label2.Text = "Bundle Name";
            // 
            // cboDepartment
            // 
            this.cboDepartment.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.cboDepartment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDepartment.FormattingEnabled = true;
            this.cboDepartment.Location = new System.Drawing.Point(325, 527);
            this.cboDepartment.Name = "cboDepartment";
            this.cboDepartment.Size = new System.Drawing.Size(150, 21);
            this.cboDepartment.TabIndex = 6;
            // 
            // label3
            // 
            this.label3.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(257, 530);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(62, 13);
            this.label3.TabIndex = 9;
            this.label3.Text = "Department";
            // 
            // cboCategory
            // 
            this.cboCategory.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCategory.FormattingEnabled = true;
            this.cboCategory.Location = new System.Drawing.Point(325, 552);
            this.cboCategory.Name = "cboCategory";
            this.cboCategory.Size = new System.Drawing.Size(150, 21);
            this.cboCategory.TabIndex = 7;
            // 
            // label4
            // 
            this.label4.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(257, 555);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(49, 13);
            this.label4.TabIndex = 9;
            this.label4.Text = "Category";
            // 
            // numCalculatedPrice
            // 
            this.numCalculatedPrice.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.numCalculatedPrice.DecimalPlaces = 2;
            this.numCalculatedPrice.Enabled = false;
            this.numCalculatedPrice.InterceptArrowKeys = false;
            this.numCalculatedPrice.Location = new System.Drawing.Point(611, 528);
            this.numCalculatedPrice.Maximum = new decimal(new int[] {
            50000,
            0,
            0,
            0});
            this.numCalculatedPrice.Minimum = new decimal(new int[] {
            50000,
            0,
            0,
            -2147483648});
            this.numCalculatedPrice.Name = "numCalculatedPrice";
            this.numCalculatedPrice.Size = new System.Drawing.Size(70, 20);
            this.numCalculatedPrice.TabIndex = 9;
            this.numCalculatedPrice.ThousandsSeparator = true;
            // 
            // numOverridePrice
            // 
            this.numOverridePrice.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.numOverridePrice.DecimalPlaces = 2;
            this.numOverridePrice.Location = new System.Drawing.Point(611, 578);
            this.numOverridePrice.Maximum = new decimal(new int[] {
            50000,
            0,
            0,
            0});
            this.numOverridePrice.Minimum = new decimal(new int[] {
            50000,
            0,
            0,
            -2147483648});
            this.numOverridePrice.Name = "numOverridePrice";
            this.numOverridePrice.Size = new System.Drawing.Size(70, 20);
            this.numOverridePrice.TabIndex = 11;
            this.numOverridePrice.ThousandsSeparator = true;
            // 
            // label5
            // 
            this.label5.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(493, 530);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(109, 13);
            this.label5.TabIndex = 12;
            this.label5.Text = "Calculated New Price";
            // 
            // chkOverride
            // 
            this.chkOverride.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.chkOverride.AutoSize = true;
            this.chkOverride.CheckAlign = System.Drawing.ContentAlignment.TopCenter;
            this.chkOverride.Location = new System.Drawing.Point(492, 586);
            this.chkOverride.Name = "chkOverride";
            this.chkOverride.Size = new System.Drawing.Size(78, 31);
            this.chkOverride.TabIndex = 8;
            this.chkOverride.Text = "Override Price";
            this.chkOverride.UseVisualStyleBackColor = true;
            this.chkOverride.CheckedChanged += new System.EventHandler(this.chkOverride_CheckedChanged);
            // 
            // btnDelete
            // 
            this.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.btnDelete.Location = new System.Drawing.Point(778, 551);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(70, 50);
            this.btnDelete.TabIndex = 16;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // numCalculatedUsed
            // 
            this.numCalculatedUsed.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.numCalculatedUsed.DecimalPlaces = 2;
            this.numCalculatedUsed.Enabled = false;
            this.numCalculatedUsed.InterceptArrowKeys = false;
            this.numCalculatedUsed.Location = new System.Drawing.Point(611, 553);
            this.numCalculatedUsed.Maximum = new decimal(new int[] {
            50000,
            0,
            0,
            0});
            this.numCalculatedUsed.Minimum = new decimal(new int[] {
            50000,
            0,
            0,
            -2147483648});
            this.numCalculatedUsed.Name = "numCalculatedUsed";
            this.numCalculatedUsed.ReadOnly = true;
            this.numCalculatedUsed.Size = new System.Drawing.Size(70, 20);
            this.numCalculatedUsed.TabIndex = 10;
            this.numCalculatedUsed.ThousandsSeparator = true;
            // 
            // label6
            // 
            this.label6.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(493, 556);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(112, 13);
            this.label6.TabIndex = 12;
            this.label6.Text = "Calculated Used Price";
            // 
            // txtDescription
            // 
            this.txtDescription.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.txtDescription.Location = new System.Drawing.Point(84, 578);
            this.txtDescription.MaxLength = 40;
            this.txtDescription.Name = "txtDescription";
            this.txtDescription.Size = new System.Drawing.Size(154, 20);
            this.txtDescription.TabIndex = 5;
            // 
            // label7
            // 
            this.label7.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(4, 580);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(60, 13);
            this.label7.TabIndex = 9;
            this.label7.Text = "Description";
            // 
            // numOverrideUsed
            // 
            this.numOverrideUsed.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.numOverrideUsed.DecimalPlaces = 2;
            this.numOverrideUsed.Location = new System.Drawing.Point(611, 603);
            this.numOverrideUsed.Maximum = new decimal(new int[] {
            50000,
            0,
            0,
            0});
            this.numOverrideUsed.Minimum = new decimal(new int[] {
            50000,
            0,
            0,
            -2147483648});
            this.numOverrideUsed.Name = "numOverrideUsed";
            this.numOverrideUsed.Size = new System.Drawing.Size(70, 20);
            this.numOverrideUsed.TabIndex = 12;
            this.numOverrideUsed.ThousandsSeparator = true;
            // 
            // lblNew
            // 
            this.lblNew.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.lblNew.AutoSize = true;
            this.lblNew.Location = new System.Drawing.Point(576, 582);
            this.lblNew.Name = "lblNew";
            this.lblNew.Size = new System.Drawing.Size(29, 13);
            this.lblNew.TabIndex = 12;
            this.lblNew.Text = "New";
            // 
            // lblUsed
            // 
            this.lblUsed.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.lblUsed.AutoSize = true;
            this.lblUsed.Location = new System.Drawing.Point(576, 605);
            this.lblUsed.Name = "lblUsed";
            this.lblUsed.Size = new System.Drawing.Size(32, 13);
            this.lblUsed.TabIndex = 12;
            this.lblUsed.Text = "Used";
            // 
            // frmBundleEdit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 630);
            this.Controls.Add(this.lblUsed);
            this.Controls.Add(this.lblNew);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.numOverrideUsed);
            this.Controls.Add(this.numOverridePrice);
            this.Controls.Add(this.numCalculatedUsed);
            this.Controls.Add(this.numCalculatedPrice);
            this.Controls.Add(this.cboCategory);
            this.Controls.Add(this.cboDepartment);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.txtDescription);
            this.Controls.Add(this.txtBundleName);
            this.Controls.Add(this.txtBundleItemID);
            this.Controls.Add(this.chkTax1);
            this.Controls.Add(this.chkTax2);
            this.Controls.Add(this.chkOverride);
            this.Controls.Add(this.chkTax3);
            this.Controls.Add(this.txtScanItemID);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnLookup);
            this.Controls.Add(this.dgvBundleItems);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmBundleEdit";
            this.Text = "frmBundleList";
            ((System.ComponentModel.ISupportInitialize)(this.dgvBundleItems)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCalculatedPrice)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numOverridePrice)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCalculatedUsed)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numOverrideUsed)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.DataGridView dgvBundleItems;
        private System.Windows.Forms.Button btnLookup;
        private System.Windows.Forms.TextBox txtScanItemID;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.CheckBox chkTax1;
        private System.Windows.Forms.CheckBox chkTax2;
        private System.Windows.Forms.CheckBox chkTax3;
        private System.Windows.Forms.TextBox txtBundleItemID;
        private System.Windows.Forms.TextBox txtBundleName;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cboDepartment;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cboCategory;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown numCalculatedPrice;
        private System.Windows.Forms.NumericUpDown numOverridePrice;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.CheckBox chkOverride;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.NumericUpDown numCalculatedUsed;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.NumericUpDown numOverrideUsed;
        private System.Windows.Forms.Label lblNew;
        private System.Windows.Forms.Label lblUsed;
    }
}

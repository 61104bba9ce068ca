namespace FenvoTia
{
    partial class frmCustomReportInput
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

        private void InitializeComponent()
        {
            this.cboSelection = new System.Windows.Forms.ComboBox();
            this.lblInput = new System.Windows.Forms.Label();
            this.dtpDate1 = new System.Windows.Forms.DateTimePicker();
            this.dtpDate2 = new System.Windows.Forms.DateTimePicker();
            this.numSelectValue = new System.Windows.Forms.NumericUpDown();
            this.numColumnWidth = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.txtInput = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.chkInputBool = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.numSelectValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numColumnWidth)).BeginInit();
            this.SuspendLayout();
            // 
            // cboSelection
            // 
            this.cboSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSelection.FormattingEnabled = true;
            this.cboSelection.Location = new System.Drawing.Point(101, 25);
            this.cboSelection.Name = "cboSelection";
            this.cboSelection.Size = new System.Drawing.Size(154, 21);
            this.cboSelection.TabIndex = 0;
            // 
            // lblInput
            // 
            this.lblInput.AutoSize = true;
            this.lblInput.Location = new System.Drawing.Point(155, 9);
            this.lblInput.Name = "lblInput";
            this.lblInput.Size = new System.Drawing.Size(40, 13);
            this.lblInput.TabIndex = 1;
            this.lblInput.Text = "Select:";
            // 
            // dtpDate1
            // 
            this.dtpDate1.Location = new System.Drawing.Point(79, 25);
            this.dtpDate1.Name = "dtpDate1";
            this.dtpDate1.Size = new System.Drawing.Size(203, 20);
            this.dtpDate1.TabIndex = 2;
            // 
            // dtpDate2
            // 
            this.dtpDate2.Location = new System.Drawing.Point(79, 72);
            this.dtpDate2.Name = "dtpDate2";
            this.dtpDate2.Size = new System.Drawing.Size(203, 20);
            this.dtpDate2.TabIndex = 2;
            // 
            // numSelectValue
            // 
            this.numSelectValue.Location = new System.Drawing.Point(101, 25);
            this.numSelectValue.Name = "numSelectValue";
            this.numSelectValue.Size = new System.Drawing.Size(94, 20);
            this.numSelectValue.TabIndex = 3;
            // 
            // numColumnWidth
            // 
            this.numColumnWidth.DecimalPlaces = 1;
            this.numColumnWidth.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.numColumnWidth.Location = new System.Drawing.Point(125, 142);
            this.numColumnWidth.Maximum = new decimal(new int[] {
            6,
            0,
            0,
            0});
            this.numColumnWidth.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.numColumnWidth.Name = "numColumnWidth";
            this.numColumnWidth.Size = new System.Drawing.Size(113, 20);
            this.numColumnWidth.TabIndex = 4;
            this.numColumnWidth.Value = new decimal(new int[] {
            15,
            0,
            0,
            65536});
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(144, 126);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(75, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "Width (inches)";
            // 
            // txtInput
            // 
            this.txtInput.Location = new System.Drawing.Point(119, 26);
            this.txtInput.Name = "txtInput";
            this.txtInput.Size = new System.Drawing.Size(118, 20);
            this.txtInput.TabIndex = 6;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(133, 236);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(84, 44);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // chkInputBool
            // 
            this.chkInputBool.AutoSize = true;
            this.chkInputBool.Location = new System.Drawing.Point(168, 29);
            this.chkInputBool.Name = "chkInputBool";
            this.chkInputBool.Size = new System.Drawing.Size(15, 14);
            this.chkInputBool.TabIndex = 8;
            this.chkInputBool.UseVisualStyleBackColor = true;
            // 
            // frmCustomReportInput
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(358, 292);
            this.ControlBox = false;
            this.Controls.Add(this.chkInputBool);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtInput);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.numColumnWidth);
            this.Controls.Add(this.numSelectValue);
            this.Controls.Add(this.dtpDate2);
            this.Controls.Add(this.dtpDate1);
            this.Controls.Add(this.lblInput);
            this.Controls.Add(this.cboSelection);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmCustomReportInput";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = " ";
            ((System.ComponentModel.ISupportInitialize)(this.numSelectValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numColumnWidth)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ComboBox cboSelection;
        private System.Windows.Forms.Label lblInput;
        private System.Windows.Forms.DateTimePicker dtpDate1;
        private System.Windows.Forms.DateTimePicker dtpDate2;
        private System.Windows.Forms.NumericUpDown numSelectValue;
        private System.Windows.Forms.NumericUpDown numColumnWidth;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtInput;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.CheckBox chkInputBool;
    }
}

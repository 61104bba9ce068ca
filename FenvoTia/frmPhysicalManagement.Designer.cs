namespace FenvoTia
{
    partial class frmPhysicalManagement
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
            this.pnlDepartmentCategories = new System.Windows.Forms.Panel();
            this.btnBeginInventory = new System.Windows.Forms.Button();
            this.chkCategories = new System.Windows.Forms.CheckBox();
            this.chkDepartments = new System.Windows.Forms.CheckBox();
            this.clbCategories = new System.Windows.Forms.CheckedListBox();
            this.clbDepartments = new System.Windows.Forms.CheckedListBox();
            this.pnlInventoryActions = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.btnShowDeptCats = new System.Windows.Forms.Button();
            this.btnCancelInventory = new System.Windows.Forms.Button();
            this.btnFinalizeInventory = new System.Windows.Forms.Button();
            this.btnImportfromDevice = new System.Windows.Forms.Button();
            this.btnCSVImport = new System.Windows.Forms.Button();
            this.btnDiscReportbyCat = new System.Windows.Forms.Button();
            this.btnCSVExport = new System.Windows.Forms.Button();
            this.btnStandardDiscReport = new System.Windows.Forms.Button();
            this.btnContinueCounting = new System.Windows.Forms.Button();
            this.pnlDepartmentCategories.SuspendLayout();
            this.pnlInventoryActions.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlDepartmentCategories
            // 
            this.pnlDepartmentCategories.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)));
            this.pnlDepartmentCategories.Controls.Add(this.btnBeginInventory);
            this.pnlDepartmentCategories.Controls.Add(this.chkCategories);
            this.pnlDepartmentCategories.Controls.Add(this.chkDepartments);
            this.pnlDepartmentCategories.Controls.Add(this.clbCategories);
            this.pnlDepartmentCategories.Controls.Add(this.clbDepartments);
            this.pnlDepartmentCategories.Location = new System.Drawing.Point(33, 33);
            this.pnlDepartmentCategories.Name = "pnlDepartmentCategories";
            this.pnlDepartmentCategories.Size = new System.Drawing.Size(875, 564);
            this.pnlDepartmentCategories.TabIndex = 0;
            // 
            // btnBeginInventory
            // 
            this.btnBeginInventory.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBeginInventory.Location = new System.Drawing.Point(771, 516);
            this.btnBeginInventory.Name = "btnBeginInventory";
            this.btnBeginInventory.Size = new System.Drawing.Size(90, 45);
            this.btnBeginInventory.TabIndex = 4;
            this.btnBeginInventory.Text = "Begin Inventory";
            this.btnBeginInventory.UseVisualStyleBackColor = true;
            this.btnBeginInventory.Click += new System.EventHandler(this.btnBeginInventory_Click);
            // 
            // chkCategories
            // 
            this.chkCategories.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.chkCategories.AutoSize = true;
            this.chkCategories.Location = new System.Drawing.Point(470, 475);
            this.chkCategories.Name = "chkCategories";
            this.chkCategories.Size = new System.Drawing.Size(90, 17);
            this.chkCategories.TabIndex = 3;
            this.chkCategories.Text = "All Categories";
            this.chkCategories.UseVisualStyleBackColor = true;
            this.chkCategories.CheckedChanged += new System.EventHandler(this.chkCategories_CheckedChanged);
            // 
            // chkDepartments
            // 
            this.chkDepartments.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.chkDepartments.AutoSize = true;
            this.chkDepartments.Location = new System.Drawing.Point(18, 475);
            this.chkDepartments.Name = "chkDepartments";
            this.chkDepartments.Size = new System.Drawing.Size(100, 17);
            this.chkDepartments.TabIndex = 1;
            this.chkDepartments.Text = "All Departments";
            this.chkDepartments.UseVisualStyleBackColor = true;
            this.chkDepartments.CheckedChanged += new System.EventHandler(this.chkDepartments_CheckedChanged);
            // 
            // clbCategories
            // 
            this.clbCategories.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Right)));
            this.clbCategories.FormattingEnabled = true;
            this.clbCategories.Location = new System.Drawing.Point(470, 15);
            this.clbCategories.Name = "clbCategories";
            this.clbCategories.Size = new System.Drawing.Size(391, 454);
            this.clbCategories.TabIndex = 2;
            // 
            // clbDepartments
            // 
            this.clbDepartments.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.clbDepartments.FormattingEnabled = true;
            this.clbDepartments.Location = new System.Drawing.Point(18, 15);
            this.clbDepartments.Name = "clbDepartments";
            this.clbDepartments.Size = new System.Drawing.Size(391, 454);
            this.clbDepartments.TabIndex = 0;
            // 
            // pnlInventoryActions
            // 
            this.pnlInventoryActions.Controls.Add(this.label2);
            this.pnlInventoryActions.Controls.Add(this.label1);
            this.pnlInventoryActions.Controls.Add(this.btnShowDeptCats);
            this.pnlInventoryActions.Controls.Add(this.btnCancelInventory);
            this.pnlInventoryActions.Controls.Add(this.btnFinalizeInventory);
            this.pnlInventoryActions.Controls.Add(this.btnImportfromDevice);
            this.pnlInventoryActions.Controls.Add(this.btnCSVImport);
            this.pnlInventoryActions.Controls.Add(this.btnDiscReportbyCat);
            this.pnlInventoryActions.Controls.Add(this.btnCSVExport);
            this.pnlInventoryActions.Controls.Add(this.btnStandardDiscReport);
            this.pnlInventoryActions.Controls.Add(this.btnContinueCounting);
            this.pnlInventoryActions.Location = new System.Drawing.Point(12, 12);
            this.pnlInventoryActions.Name = "pnlInventoryActions";
            this.pnlInventoryActions.Size = new System.Drawing.Size(923, 612);
            this.pnlInventoryActions.TabIndex = 1;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(32, 195);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(47, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "CSV File";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(29, 124);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(101, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Discrepancy Report";
            // 
            // btnShowDeptCats
            // 
            this.btnShowDeptCats.Location = new System.Drawing.Point(162, 33);
            this.btnShowDeptCats.Name = "btnShowDeptCats";
            this.btnShowDeptCats.Size = new System.Drawing.Size(101, 53);
            this.btnShowDeptCats.TabIndex = 1;
            this.btnShowDeptCats.Text = "Show Departments and Categories";
            this.btnShowDeptCats.UseVisualStyleBackColor = true;
            this.btnShowDeptCats.Click += new System.EventHandler(this.btnShowDeptCats_Click);
            // 
            // btnCancelInventory
            // 
            this.btnCancelInventory.Location = new System.Drawing.Point(29, 426);
            this.btnCancelInventory.Name = "btnCancelInventory";
            this.btnCancelInventory.Size = new System.Drawing.Size(101, 53);
            this.btnCancelInventory.TabIndex = 8;
            this.btnCancelInventory.Text = "Cancel Inventory Process";
            this.btnCancelInventory.UseVisualStyleBackColor = true;
            this.btnCancelInventory.Click += new System.EventHandler(this.btnCancelInventory_Click);
            // 
            // btnFinalizeInventory
            // 
            this.btnFinalizeInventory.Location = new System.Drawing.Point(29, 347);
            this.btnFinalizeInventory.Name = "btnFinalizeInventory";
            this.btnFinalizeInventory.Size = new System.Drawing.Size(101, 53);
            this.btnFinalizeInventory.TabIndex = 7;
            this.btnFinalizeInventory.Text = "Finalize and Update Inventory";
            this.btnFinalizeInventory.UseVisualStyleBackColor = true;
            this.btnFinalizeInventory.Click += new System.EventHandler(this.btnFinalizeInventory_Click);
            // 
            // btnImportfromDevice
            // 
            this.btnImportfromDevice.Location = new System.Drawing.Point(29, 267);
            this.btnImportfromDevice.Name = "btnImportfromDevice";
            this.btnImportfromDevice.Size = new System.Drawing.Size(101, 53);
            this.btnImportfromDevice.TabIndex = 6;
            this.btnImportfromDevice.Text = "Import from Device";
            this.btnImportfromDevice.UseVisualStyleBackColor = true;
            this.btnImportfromDevice.Click += new System.EventHandler(this.btnImportFromDevice_Click);
            // 
            // btnCSVImport
            // 
            this.btnCSVImport.Location = new System.Drawing.Point(283, 175);
            this.btnCSVImport.Name = "btnCSVImport";
            this.btnCSVImport.Size = new System.Drawing.Size(101, 53);
            this.btnCSVImport.TabIndex = 5;
            this.btnCSVImport.Text = "Import File";
            this.btnCSVImport.UseVisualStyleBackColor = true;
            this.btnCSVImport.Click += new System.EventHandler(this.btnCSVImport_Click);
            // 
            // btnDiscReportbyCat
            // 
            this.btnDiscReportbyCat.Location = new System.Drawing.Point(283, 104);
            this.btnDiscReportbyCat.Name = "btnDiscReportbyCat";
            this.btnDiscReportbyCat.Size = new System.Drawing.Size(101, 53);
            this.btnDiscReportbyCat.TabIndex = 3;
            this.btnDiscReportbyCat.Text = "By Category";
            this.btnDiscReportbyCat.UseVisualStyleBackColor = true;
            this.btnDiscReportbyCat.Click += new System.EventHandler(this.btnDiscReportbyCat_Click);
            // 
            // btnCSVExport
            // 
            this.btnCSVExport.Location = new System.Drawing.Point(162, 175);
            this.btnCSVExport.Name = "btnCSVExport";
            this.btnCSVExport.Size = new System.Drawing.Size(101, 53);
            this.btnCSVExport.TabIndex = 4;
            this.btnCSVExport.Text = "Export File";
            this.btnCSVExport.UseVisualStyleBackColor = true;
            this.btnCSVExport.Click += new System.EventHandler(this.btnCSVExport_Click);
            // 
            // btnStandardDiscReport
            // 
            this.btnStandardDiscReport.Location = new System.Drawing.Point(162, 104);
            this.btnStandardDiscReport.Name = "btnStandardDiscReport";
            this.btnStandardDiscReport.Size = new System.Drawing.Size(101, 53);
            this.btnStandardDiscReport.TabIndex = 2;
            this.btnStandardDiscReport.Text = "Standard";
            this.btnStandardDiscReport.UseVisualStyleBackColor = true;
            this.btnStandardDiscReport.Click += new System.EventHandler(this.btnStandardDiscReport_Click);
            // 
            // btnContinueCounting
            // 
            this.btnContinueCounting.Location = new System.Drawing.Point(32, 33);
            this.btnContinueCounting.Name = "btnContinueCounting";
            this.btnContinueCounting.Size = new System.Drawing.Size(101, 53);
            this.btnContinueCounting.TabIndex = 0;
            this.btnContinueCounting.Text = "Continue Counting";
            this.btnContinueCounting.UseVisualStyleBackColor = true;
            this.btnContinueCounting.Click += new System.EventHandler(this.btnContinueCounting_Click);
            // 
            // frmPhysicalManagement
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(940, 630);
            this.Controls.Add(this.pnlInventoryActions);
            this.Controls.Add(this.pnlDepartmentCategories);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmPhysicalManagement";
            this.Text = "Physical Management";
            this.pnlDepartmentCategories.ResumeLayout(false);
            this.pnlDepartmentCategories.PerformLayout();
            this.pnlInventoryActions.ResumeLayout(false);
            this.pnlInventoryActions.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Panel pnlDepartmentCategories;
        private System.Windows.Forms.CheckedListBox clbCategories;
        private System.Windows.Forms.CheckedListBox clbDepartments;
        private System.Windows.Forms.CheckBox chkCategories;
        private System.Windows.Forms.CheckBox chkDepartments;
        private System.Windows.Forms.Button btnBeginInventory;
        private System.Windows.Forms.Panel pnlInventoryActions;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnShowDeptCats;
        private System.Windows.Forms.Button btnCancelInventory;
        private System.Windows.Forms.Button btnFinalizeInventory;
        private System.Windows.Forms.Button btnImportfromDevice;
        private System.Windows.Forms.Button btnCSVImport;
        private System.Windows.Forms.Button btnDiscReportbyCat;
        private System.Windows.Forms.Button btnCSVExport;
        private System.Windows.Forms.Button btnStandardDiscReport;
        private System.Windows.Forms.Button btnContinueCounting;
    }
}

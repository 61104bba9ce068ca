namespace FenvoTia
{
    partial class frmVendorDatabaseSearch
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
            this.dupDatabase = new System.Windows.Forms.DomainUpDown();
            this.dgvSearchResults = new System.Windows.Forms.DataGridView();
            this.label1 = new System.Windows.Forms.Label();
            this.btnImport = new System.Windows.Forms.Button();
            this.btnSearch = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.btnPrevious = new System.Windows.Forms.Button();
            this.btnExit = new System.Windows.Forms.Button();
            this.lblPages = new System.Windows.Forms.Label();
            this.chkInventoryInfo = new System.Windows.Forms.CheckBox();
            this.btnPriceCompare = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).BeginInit();
            this.SuspendLayout();
            // 
            // dupDatabase
            // 
            this.dupDatabase.Items.Add("AEC");
            this.dupDatabase.Items.Add("AMS");
            this.dupDatabase.Items.Add("BRE");
            this.dupDatabase.Items.Add("Ingram Entertainment");
            this.dupDatabase.Items.Add("Superfile");
            this.dupDatabase.Items.Add("VGPC");
            this.dupDatabase.Location = new System.Drawing.Point(12, 12);
            this.dupDatabase.Name = "dupDatabase";
            this.dupDatabase.ReadOnly = true;
            this.dupDatabase.Size = new System.Drawing.Size(138, 20);
            this.dupDatabase.TabIndex = 0;
            this.dupDatabase.Text = "BRE";
            this.dupDatabase.SelectedItemChanged += new System.EventHandler(this.dupDatabase_SelectedItemChanged);
            // 
            // dgvSearchResults
            // 
            this.dgvSearchResults.AllowUserToAddRows = false;
            this.dgvSearchResults.AllowUserToDeleteRows = false;
            this.dgvSearchResults.AllowUserToResizeColumns = false;
            this.dgvSearchResults.AllowUserToResizeRows = false;
            this.dgvSearchResults.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvSearchResults.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells;
            this.dgvSearchResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSearchResults.Location = new System.Drawing.Point(12, 38);
            this.dgvSearchResults.MultiSelect = false;
            this.dgvSearchResults.Name = "dgvSearchResults";
            this.dgvSearchResults.ReadOnly = true;
            this.dgvSearchResults.RowHeadersVisible = false;
            this.dgvSearchResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvSearchResults.Size = new System.Drawing.Size(1009, 538);
            this.dgvSearchResults.TabIndex = 2;
            this.dgvSearchResults.DoubleClick += new System.EventHandler(this.dgvSearchResults_DoubleClick);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(156, 14);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(53, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Database";
            // 
            // btnImport
            // 
            this.btnImport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnImport.Location = new System.Drawing.Point(12, 582);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(91, 55);
            this.btnImport.TabIndex = 3;
            this.btnImport.Text = "Import";
            this.btnImport.UseVisualStyleBackColor = true;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnSearch.Location = new System.Drawing.Point(109, 582);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(91, 55);
            this.btnSearch.TabIndex = 4;
            this.btnSearch.Text = "Search";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnNext
            // 
            this.btnNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnNext.Location = new System.Drawing.Point(796, 582);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(91, 55);
            this.btnNext.TabIndex = 9;
            this.btnNext.Text = "Next";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnPrevious
            // 
            this.btnPrevious.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnPrevious.Location = new System.Drawing.Point(699, 582);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new System.Drawing.Size(91, 55);
            this.btnPrevious.TabIndex = 8;
            this.btnPrevious.Text = "Previous";
            this.btnPrevious.UseVisualStyleBackColor = true;
            this.btnPrevious.Click += new System.EventHandler(this.btnPrevious_Click);
            // 
            // btnExit
            // 
            this.btnExit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExit.Location = new System.Drawing.Point(930, 582);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(91, 55);
            this.btnExit.TabIndex = 10;
            this.btnExit.Text = "Exit";
            this.btnExit.UseVisualStyleBackColor = true;
            this.btnExit.Visible = false;
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // lblPages
            // 
            this.lblPages.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.lblPages.AutoSize = true;
            this.lblPages.Location = new System.Drawing.Point(400, 603);
            this.lblPages.Name = "lblPages";
            this.lblPages.Size = new System.Drawing.Size(0, 13);
            this.lblPages.TabIndex = 6;
            // 
            // chkInventoryInfo
            // 
            this.chkInventoryInfo.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.chkInventoryInfo.AutoSize = true;
            this.chkInventoryInfo.Location = new System.Drawing.Point(403, 620);
            this.chkInventoryInfo.Name = "chkInventoryInfo";
            this.chkInventoryInfo.Size = new System.Drawing.Size(162, 17);
            this.chkInventoryInfo.TabIndex = 7;
            this.chkInventoryInfo.Text = "Display Inventory Information";
            this.chkInventoryInfo.UseVisualStyleBackColor = true;
            this.chkInventoryInfo.CheckedChanged += new System.EventHandler(this.chkInventoryInfo_CheckedChanged);
            // 
            // btnPriceCompare
            // 
            this.btnPriceCompare.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnPriceCompare.Location = new System.Drawing.Point(206, 582);
            this.btnPriceCompare.Name = "btnPriceCompare";
            this.btnPriceCompare.Size = new System.Drawing.Size(91, 55);
            this.btnPriceCompare.TabIndex = 5;
            this.btnPriceCompare.Text = "Price Comparison";
            this.btnPriceCompare.UseVisualStyleBackColor = true;
            this.btnPriceCompare.Click += new System.EventHandler(this.btnPriceCompare_Click);
            // 
            // frmVendorDatabaseSearch
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1033, 649);
            this.Controls.Add(this.chkInventoryInfo);
            this.Controls.Add(this.lblPages);
            this.Controls.Add(this.btnPrevious);
            this.Controls.Add(this.btnExit);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.btnPriceCompare);
            this.Controls.Add(this.btnSearch);
            this.Controls.Add(this.btnImport);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.dgvSearchResults);
            this.Controls.Add(this.dupDatabase);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmVendorDatabaseSearch";
            this.Text = "frmVendorDatabaseSearch";
            this.Load += new System.EventHandler(this.frmVendorDatabaseSearch_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.DomainUpDown dupDatabase;
        private System.Windows.Forms.DataGridView dgvSearchResults;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.Button btnPrevious;
        private System.Windows.Forms.Button btnExit;
        private System.Windows.Forms.Label lblPages;
        private System.Windows.Forms.CheckBox chkInventoryInfo;
        private System.Windows.Forms.Button btnPriceCompare;
    }
}

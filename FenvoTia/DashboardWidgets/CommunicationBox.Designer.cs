namespace FenvoTia.DashboardWidgets
{
    partial class CommunicationBox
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
            this.rtbMessage = new System.Windows.Forms.RichTextBox();
            this.lstMessageList = new System.Windows.Forms.ListBox();
            this.btnOpen = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnCompose = new System.Windows.Forms.Button();
            this.lblToFrom = new System.Windows.Forms.Label();
            this.cmbToFrom = new System.Windows.Forms.ComboBox();
            this.lblReportName = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // rtbMessage
            // 
            this.rtbMessage.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rtbMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtbMessage.Location = new System.Drawing.Point(0, 54);
            this.rtbMessage.Name = "rtbMessage";
            this.rtbMessage.Size = new System.Drawing.Size(827, 445);
            this.rtbMessage.TabIndex = 0;
            this.rtbMessage.Text = "";
            this.rtbMessage.TextChanged += new System.EventHandler(this.rtbMessage_TextChanged);
            // 
            // lstMessageList
            // 
            this.lstMessageList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lstMessageList.FormattingEnabled = true;
            this.lstMessageList.Location = new System.Drawing.Point(0, 26);
            this.lstMessageList.Name = "lstMessageList";
            this.lstMessageList.Size = new System.Drawing.Size(827, 472);
            this.lstMessageList.TabIndex = 1;
            this.lstMessageList.DoubleClick += new System.EventHandler(this.lstMessageList_DoubleClick);
            // 
            // btnOpen
            // 
            this.btnOpen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnOpen.Location = new System.Drawing.Point(9, 516);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(87, 50);
            this.btnOpen.TabIndex = 2;
            this.btnOpen.Text = "Open";
            this.btnOpen.UseVisualStyleBackColor = true;
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.btnDelete.Location = new System.Drawing.Point(372, 516);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(87, 50);
            this.btnDelete.TabIndex = 3;
            this.btnDelete.Text = "Delete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnCompose
            // 
            this.btnCompose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCompose.Location = new System.Drawing.Point(740, 516);
            this.btnCompose.Name = "btnCompose";
            this.btnCompose.Size = new System.Drawing.Size(87, 50);
            this.btnCompose.TabIndex = 4;
            this.btnCompose.Text = "Compose";
            this.btnCompose.UseVisualStyleBackColor = true;
            this.btnCompose.Click += new System.EventHandler(this.btnCompose_Click);
            // 
            // lblToFrom
            // 
            this.lblToFrom.AutoSize = true;
            this.lblToFrom.Location = new System.Drawing.Point(6, 30);
            this.lblToFrom.Name = "lblToFrom";
            this.lblToFrom.Size = new System.Drawing.Size(23, 13);
            this.lblToFrom.TabIndex = 6;
            this.lblToFrom.Text = "To:";
            // 
            // cmbToFrom
            // 
            this.cmbToFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbToFrom.FormattingEnabled = true;
            this.cmbToFrom.Location = new System.Drawing.Point(57, 27);
            this.cmbToFrom.Name = "cmbToFrom";
            this.cmbToFrom.Size = new System.Drawing.Size(424, 21);
            this.cmbToFrom.TabIndex = 7;
            // 
            // lblReportName
            // 
            this.lblReportName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblReportName.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblReportName.ForeColor = System.Drawing.Color.MidnightBlue;
            this.lblReportName.Location = new System.Drawing.Point(211, 0);
            this.lblReportName.Name = "lblReportName";
            this.lblReportName.Size = new System.Drawing.Size(411, 24);
            this.lblReportName.TabIndex = 8;
            this.lblReportName.Text = "Messages";
            this.lblReportName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblReportName.UseCompatibleTextRendering = true;
            // 
            // CommunicationBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblReportName);
            this.Controls.Add(this.cmbToFrom);
            this.Controls.Add(this.lblToFrom);
            this.Controls.Add(this.btnCompose);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnOpen);
            this.Controls.Add(this.rtbMessage);
            this.Controls.Add(this.lstMessageList);
            this.Name = "CommunicationBox";
            this.Size = new System.Drawing.Size(832, 579);
            this.SizeChanged += new System.EventHandler(this.CommunicationBox_SizeChanged);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.RichTextBox rtbMessage;
        private System.Windows.Forms.ListBox lstMessageList;
        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnCompose;
        private System.Windows.Forms.Label lblToFrom;
        private System.Windows.Forms.ComboBox cmbToFrom;
        private System.Windows.Forms.Label lblReportName;
    }
}

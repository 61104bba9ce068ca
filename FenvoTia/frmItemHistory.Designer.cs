namespace FenvoTia
{
    partial class frmItemHistory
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

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RadioButton rdoNew;
        private System.Windows.Forms.RadioButton rdoUsed;
        private System.Windows.Forms.RadioButton rdoTransfers;
        private System.Windows.Forms.RadioButton rdoEcommerce;
        private System.Windows.Forms.TextBox txtRecent;

        private void InitializeComponent()
        {
            this.btnOK = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.rdoNew = new System.Windows.Forms.RadioButton();
            this.rdoUsed = new System.Windows.Forms.RadioButton();
            this.rdoTransfers = new System.Windows.Forms.RadioButton();
            this.rdoEcommerce = new System.Windows.Forms.RadioButton();
            this.txtRecent = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(908, 618);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(88, 51);
            this.btnOK.TabIndex = 6;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left))));
            this.panel1.Location = new System.Drawing.Point(10, 14);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(494, 556);
            this.panel1.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Right))));
            this.panel2.Location = new System.Drawing.Point(514, 14);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(484, 556);
            this.panel2.TabIndex = 1;
            // 
            // rdoNew
            // 
            this.rdoNew.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rdoNew.AutoSize = true;
            this.rdoNew.Checked = true;
            this.rdoNew.Location = new System.Drawing.Point(12, 592);
            this.rdoNew.Name = "rdoNew";
            this.rdoNew.Size = new System.Drawing.Size(47, 17);
            this.rdoNew.TabIndex = 2;
            this.rdoNew.TabStop = true;
            this.rdoNew.Text = "New";
            this.rdoNew.UseVisualStyleBackColor = true;
            this.rdoNew.CheckedChanged += new System.EventHandler(this.rdoNew_CheckedChanged);
            // 
            // rdoUsed
            // 
            this.rdoUsed.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rdoUsed.AutoSize = true;
            this.rdoUsed.Location = new System.Drawing.Point(12, 609);
            this.rdoUsed.Name = "rdoUsed";
            this.rdoUsed.Size = new System.Drawing.Size(50, 17);
            this.rdoUsed.TabIndex = 3;
            this.rdoUsed.Text = "Used";
            this.rdoUsed.UseVisualStyleBackColor = true;
            this.rdoUsed.CheckedChanged += new System.EventHandler(this.rdoUsed_CheckedChanged);
            // 
            // rdoTransfers
            // 
            this.rdoTransfers.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rdoTransfers.AutoSize = true;
            this.rdoTransfers.Location = new System.Drawing.Point(12, 626);
            this.rdoTransfers.Name = "rdoTransfers";
            this.rdoTransfers.Size = new System.Drawing.Size(69, 17);
            this.rdoTransfers.TabIndex = 4;
            this.rdoTransfers.Text = "Transfers";
            this.rdoTransfers.UseVisualStyleBackColor = true;
            this.rdoTransfers.CheckedChanged += new System.EventHandler(this.rdoTransfers_CheckedChanged);
            // 
            // rdoEcommerce
            // 
            this.rdoEcommerce.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.rdoEcommerce.AutoSize = true;
            this.rdoEcommerce.Location = new System.Drawing.Point(12, 643);
            this.rdoEcommerce.Name = "rdoEcommerce";
            this.rdoEcommerce.Size = new System.Drawing.Size(81, 17);
            this.rdoEcommerce.TabIndex = 5;
            this.rdoEcommerce.Text = "Ecommerce";
            this.rdoEcommerce.UseVisualStyleBackColor = true;
            this.rdoEcommerce.CheckedChanged += new System.EventHandler(this.rdoEcommerce_CheckedChanged);
            // 
            // txtRecent
            // 
            this.txtRecent.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.txtRecent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtRecent.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtRecent.ForeColor = System.Drawing.Color.RoyalBlue;
            this.txtRecent.Location = new System.Drawing.Point(326, 576);
            this.txtRecent.Multiline = true;
            this.txtRecent.Name = "txtRecent";
            this.txtRecent.ReadOnly = true;
            this.txtRecent.Size = new System.Drawing.Size(357, 103);
            this.txtRecent.TabIndex = 7;
            this.txtRecent.Text = "TES";
            // 
            // frmItemHistory
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 681);
            this.Controls.Add(this.txtRecent);
            this.Controls.Add(this.rdoEcommerce);
            this.Controls.Add(this.rdoTransfers);
            this.Controls.Add(this.rdoUsed);
            this.Controls.Add(this.rdoNew);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmItemHistory";
            this.Text = "frmItemHistory";
            this.ResizeEnd += new System.EventHandler(this.frmItemHistory_ResizeEnd);
            this.ClientSizeChanged += new System.EventHandler(this.frmItemHistory_ResizeEnd);
            this.SizeChanged += new System.EventHandler(this.frmItemHistory_ResizeEnd);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

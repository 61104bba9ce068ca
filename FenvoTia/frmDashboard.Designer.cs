namespace FenvoTia
{
    partial class frmDashboard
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
            this.components = new System.ComponentModel.Container();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.report1ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.report2ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.report3ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.DashboardPanel = new System.Windows.Forms.Panel();
            this.MailPanel = new System.Windows.Forms.Panel();
            this.TasksPanel = new System.Windows.Forms.Panel();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.txtMessages = new System.Windows.Forms.ToolStripStatusLabel();
            this.txtTasks = new System.Windows.Forms.ToolStripStatusLabel();
            this.txtEmployee = new System.Windows.Forms.ToolStripStatusLabel();
            this.contextMenuStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.report1ToolStripMenuItem,
            this.report2ToolStripMenuItem,
            this.report3ToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(119, 70);
            // 
            // report1ToolStripMenuItem
            // 
            this.report1ToolStripMenuItem.Name = "report1ToolStripMenuItem";
            this.report1ToolStripMenuItem.Size = new System.Drawing.Size(118, 22);
            this.report1ToolStripMenuItem.Text = "Report 1";
            // 
            // report2ToolStripMenuItem
            // 
            this.report2ToolStripMenuItem.Name = "report2ToolStripMenuItem";
            this.report2ToolStripMenuItem.Size = new System.Drawing.Size(118, 22);
            this.report2ToolStripMenuItem.Text = "Report 2";
            // 
            // report3ToolStripMenuItem
            // 
            this.report3ToolStripMenuItem.Name = "report3ToolStripMenuItem";
            this.report3ToolStripMenuItem.Size = new System.Drawing.Size(118, 22);
            this.report3ToolStripMenuItem.Text = "Report 3";
            // 
            // DashboardPanel
            // 
            this.DashboardPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.DashboardPanel.BackColor = System.Drawing.SystemColors.Control;
            this.DashboardPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.DashboardPanel.Location = new System.Drawing.Point(3, 3);
            this.DashboardPanel.Name = "DashboardPanel";
            this.DashboardPanel.Size = new System.Drawing.Size(1002, 618);
            this.DashboardPanel.TabIndex = 2;
            this.DashboardPanel.Resize += new System.EventHandler(this.DashboardPanel_Resize);
            // 
            // MailPanel
            // 
            this.MailPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.MailPanel.BackColor = System.Drawing.SystemColors.Control;
            this.MailPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.MailPanel.Location = new System.Drawing.Point(3, 3);
            this.MailPanel.Name = "MailPanel";
            this.MailPanel.Size = new System.Drawing.Size(1002, 618);
            this.MailPanel.TabIndex = 3;
            // 
            // TasksPanel
            // 
            this.TasksPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.TasksPanel.BackColor = System.Drawing.SystemColors.Control;
            this.TasksPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.TasksPanel.Location = new System.Drawing.Point(3, 3);
            this.TasksPanel.Name = "TasksPanel";
            this.TasksPanel.Size = new System.Drawing.Size(1002, 618);
            this.TasksPanel.TabIndex = 3;
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.txtMessages,
            this.txtTasks,
            this.txtEmployee});
            this.statusStrip1.Location = new System.Drawing.Point(0, 627);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.statusStrip1.Size = new System.Drawing.Size(1008, 22);
            this.statusStrip1.TabIndex = 3;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // txtMessages
            // 
            this.txtMessages.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.txtMessages.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtMessages.ForeColor = System.Drawing.Color.Blue;
            this.txtMessages.Name = "txtMessages";
            this.txtMessages.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.txtMessages.Size = new System.Drawing.Size(67, 17);
            this.txtMessages.Text = "0 Messages";
            this.txtMessages.Click += new System.EventHandler(this.txtMessages_Click);
            // 
            // txtTasks
            // 
            this.txtTasks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.txtTasks.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtTasks.ForeColor = System.Drawing.Color.Blue;
            this.txtTasks.Name = "txtTasks";
            this.txtTasks.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.txtTasks.Size = new System.Drawing.Size(45, 17);
            this.txtTasks.Text = "0 Tasks";
            this.txtTasks.Click += new System.EventHandler(this.txtTasks_Click);
            // 
            // txtEmployee
            // 
            this.txtEmployee.Name = "txtEmployee";
            this.txtEmployee.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.txtEmployee.Size = new System.Drawing.Size(154, 17);
            this.txtEmployee.Text = "Cashier 01 - Pat Morgan";
            // 
            // frmDashboard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(1008, 649);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.DashboardPanel);
            this.Controls.Add(this.MailPanel);
            this.Controls.Add(this.TasksPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmDashboard";
            this.Text = "frmDashboard";
            this.Load += new System.EventHandler(this.frmDashboard_Load);
            this.ResizeEnd += new System.EventHandler(this.frmDashboard_ResizeEnd);
            this.contextMenuStrip1.ResumeLayout(false);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem report1ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem report2ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem report3ToolStripMenuItem;
        private System.Windows.Forms.Panel DashboardPanel;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel txtMessages;
        private System.Windows.Forms.ToolStripStatusLabel txtTasks;
        private System.Windows.Forms.Panel MailPanel;
        private System.Windows.Forms.Panel TasksPanel;
        private System.Windows.Forms.ToolStripStatusLabel txtEmployee;
    }
}

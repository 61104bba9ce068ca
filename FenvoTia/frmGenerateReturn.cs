/*
 * Shows the line items of one invoice in a read-only grid and turns the rows the user selects into
 * a pipe-delimited return string. The constructor loads the items and sets up the columns. Return
 * checks each selected row and fills ReturnList before closing with OK, while Back also closes
 * with OK but leaves ReturnList empty. A caller reads ReturnList after the dialog closes, so an
 * empty string means nothing is to be returned.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using StoreClasses;

namespace FenvoTia
{
	/// <summary>
	/// Summary description for frmGenerateReturn.
	/// </summary>
	public class frmGenerateReturn : System.Windows.Forms.Form
	{
		/// <summary>
		/// Items bound to the grid; a row's Index is used directly as its position in this list.
		/// </summary>
		private System.Collections.Generic.List<InvoiceItemWrapper> iiw;
		private int InvoiceID;
		private clsMenuManager myMenuManager;
		/// <summary>
		/// Holds five fields per item, and items are joined with the same separator, so two items
		/// give ten fields in one string, e.g. "A1|True|9.99|1|42|B2|False|5|2|42".
		/// </summary>
		public string ReturnList; //Format itemID|Used|Price|Quantity|CustomerID
		private System.Windows.Forms.DataGridView dgvInvoiceItems;
		private System.Windows.Forms.Button btnBack;
		private System.Windows.Forms.Button btnReturn;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public frmGenerateReturn(int InvoiceNumber, clsMenuManager cmm)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			InvoiceID = InvoiceNumber;
			myMenuManager = cmm;
			InvoiceManagement im = new InvoiceManagement();
			ReturnList = "";

			iiw = im.GetItems(InvoiceNumber);
			im.GetTotals(InvoiceNumber);

			dgvInvoiceItems.DataSource = iiw;

			// Only the listed columns stay visible; every other property of the item type is
			// hidden by the default branch.
			foreach (DataGridViewColumn dgvc in dgvInvoiceItems.Columns)
			{
				switch (dgvc.Name)
				{
					case "LineNumber":
						dgvc.HeaderText = "Line";
						break;
					case "ItemID":
						dgvc.HeaderText = "Item ID";
						break;
					case "Price":
						dgvc.DefaultCellStyle.Format = "c";
						break;
					case "DiffItemName":
						dgvc.HeaderText = "Display Name";
						break;
					case "TradeIn":
						dgvc.HeaderText = "Trade In";
						break;
					case "CashTrade":
						dgvc.HeaderText = "Cash Trade";
						break;
					case "Quantity":
						break;
					case "Used":
						break;
					case "Condition":
						break;
					default:
						dgvc.Visible = false;
						break;
				}
			}
			
		}

		private void Back(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		private void InitializeComponent() {
			this.dgvInvoiceItems = new System.Windows.Forms.DataGridView();
			this.btnBack = new System.Windows.Forms.Button();
			this.btnReturn = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.dgvInvoiceItems)).BeginInit();
			this.SuspendLayout();
			// 
			// dgvInvoiceItems
			// 
			this.dgvInvoiceItems.AllowUserToAddRows = false;
			this.dgvInvoiceItems.AllowUserToDeleteRows = false;
			this.dgvInvoiceItems.AllowUserToResizeColumns = false;
			this.dgvInvoiceItems.AllowUserToResizeRows = false;
			this.dgvInvoiceItems.Anchor = (AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right);
			this.dgvInvoiceItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells;
			this.dgvInvoiceItems.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvInvoiceItems.Location = new System.Drawing.Point(3, 3);
			this.dgvInvoiceItems.Name = "dgvInvoiceItems";
			this.dgvInvoiceItems.ReadOnly = true;
			this.dgvInvoiceItems.RowHeadersVisible = false;
			this.dgvInvoiceItems.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.dgvInvoiceItems.Size = new System.Drawing.Size(862, 473);
			this.dgvInvoiceItems.TabIndex = 1;
			// 
			// btnBack
			// 
			this.btnBack.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			this.btnBack.Location = new System.Drawing.Point(785, 482);
			this.btnBack.Name = "btnBack";
			this.btnBack.Size = new System.Drawing.Size(80, 49);
			this.btnBack.TabIndex = 2;
			this.btnBack.Text = "Back";
			this.btnBack.UseVisualStyleBackColor = true;
			this.btnBack.Click += new System.EventHandler(this.Back);
			// 
			// btnReturn
			// 
			this.btnReturn.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			this.btnReturn.Location = new System.Drawing.Point(699, 482);
			this.btnReturn.Name = "btnReturn";
			this.btnReturn.Size = new System.Drawing.Size(80, 49);
			this.btnReturn.TabIndex = 2;
			this.btnReturn.Text = "Return Items";
			this.btnReturn.UseVisualStyleBackColor = true;
			this.btnReturn.Click += new System.EventHandler(this.Return);
			// 
			// frmGenerateReturn
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(869, 542);
			this.ControlBox = false;
			this.Controls.Add(this.btnReturn);
			this.Controls.Add(this.btnBack);
			this.Controls.Add(this.dgvInvoiceItems);
			this.Name = "frmGenerateReturn";
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Generate Return";
			((System.ComponentModel.ISupportInitialize)(this.dgvInvoiceItems)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void Return(object sender, System.EventArgs e)
		{
			if (dgvInvoiceItems.SelectedRows.Count == 0)
				return;

			// Poll the selected rows for the item details and build the return list
			ReturnList = "";

			// Every selected row must pass all three checks; one rejected row empties ReturnList
			// and leaves the dialog open without a result.
			for (int i = 0; i < dgvInvoiceItems.SelectedRows.Count;i++)
			{
				// The separator goes before every item except the first.
				if (ReturnList != "")
					ReturnList += "|";
				
				if (iiw[dgvInvoiceItems.SelectedRows[i].Index].ItemID.Equals("GC", StringComparison.CurrentCultureIgnoreCase))
				{
					MessageBox.Show("You cannot return gift cards through this interface.", "FenvoTia");
					ReturnList = "";
					return;
				}
			    if (iiw[dgvInvoiceItems.SelectedRows[i].Index].TradeIn)
			    {
			        MessageBox.Show("You cannot return tradeins", "FenvoTia");
			        ReturnList = "";
			        return;
			    }
				if (iiw[dgvInvoiceItems.SelectedRows[i].Index].ItemID.Equals("SO-PRO", StringComparison.CurrentCultureIgnoreCase))
				{
					MessageBox.Show("You cannot return special order deposits through this interface.  Cancel the special order through the special orders menu instead", "FenvoTia");
					ReturnList = "";
					return;
				}
				// CustomerID is read from the same invoice each time, so it is identical for every
				// item.
				ReturnList += iiw[dgvInvoiceItems.SelectedRows[i].Index].ItemID + "|" +
					iiw[dgvInvoiceItems.SelectedRows[i].Index].Used + "|" +
					iiw[dgvInvoiceItems.SelectedRows[i].Index].Price + "|" +
					iiw[dgvInvoiceItems.SelectedRows[i].Index].Quantity + "|" +
					new InvoiceWrapper(InvoiceID).CustomerID;
			}

			DialogResult = DialogResult.OK;
		}

	}
}

/*
 * Lists gift cards in a grid hosted inside another window and lets the user search, adjust a
 * balance, reprint a receipt or view transaction history for the selected card. GiftCards holds
 * the current search result and Filter holds the criteria that produced it. After a search or an
 * adjustment the list is fetched again with Filter, and DisplayGrid rebinds it. Every per-card
 * action refuses a card whose ID is "MERCURY". The menu manager's switch event is answered at once
 * by clearing it and completing the switch with true.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using StoreClasses;

namespace FenvoTia
{
	/// <summary>
	/// Summary description for frmGiftCards.
	/// </summary>
	public class frmGiftCards : System.Windows.Forms.Form
	{
		private System.Windows.Forms.DataGridView dgvGiftCards;
		private System.Windows.Forms.Button btnSearch;
		/// <summary>
		/// Current search result; grid row indexes are used directly as positions in this list.
		/// </summary>
		private System.Collections.Generic.List<StoreClasses.GiftCard> GiftCards;
		private clsMenuManager myMenuManager;
		private System.Windows.Forms.Button btnAdjust;
		/// <summary>
		/// Criteria reused to refresh the list after an adjustment; starts empty, matching the
		/// initial unfiltered search.
		/// </summary>
		private StoreClasses.GiftCardFilter Filter;
		private StoreClasses.GiftCardManagement gcm = new GiftCardManagement();
		private System.Windows.Forms.Button btnHistory;
		private System.Windows.Forms.Button btnReprintGiftReceipt;
		private System.Windows.Forms.Button btnExit;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public frmGiftCards(ref clsMenuManager cmm, bool InRegister = false)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Not top-level, so the form can be hosted as a child control of another form.
			TopLevel = false;

            GiftCards = gcm.GiftCardSearch(new GiftCardFilter());

			Filter = new StoreClasses.GiftCardFilter();

			myMenuManager = cmm;
			myMenuManager.OnStartSwitch += new clsMenuManager.StartSwitchHandler(StartSwitch);
			// In the register only Exit is offered; elsewhere only History is offered.
			btnExit.Visible = InRegister;
			btnHistory.Visible = !InRegister;
			DisplayGrid();
		}

		private void StartSwitch(object sender, System.EventArgs e)
		{
			myMenuManager.ClearSwitch();
			myMenuManager.CompleteSwitch(true);
		}

		private void btnSearch_Click(object sender, System.EventArgs e)
		{
			frmGiftCardSearch f = new frmGiftCardSearch();
			f.ShowDialog();
			// A cancelled search keeps the previous Filter and grid.
			if (f.DialogResult == DialogResult.OK)
			{
				Filter = new GiftCardFilter()
				{
				    OriginalInvoice = f.InvoiceNum,
				    GiftCardID = f.GiftCardID,
				    Maximum = f.Maximum,
				    Minimum = f.Minimum,
					NoActivitySince =  f.NoActivitySince
				};
				GiftCards = gcm.GiftCardSearch(Filter);
				DisplayGrid();
			}
		}

		private void DisplayGrid()
		{
			// Called after every fetch, so headers, currency format and hidden columns are applied
			// to the columns of the new binding.
			dgvGiftCards.DataSource = GiftCards;
			dgvGiftCards.ReadOnly = true;
			foreach (DataGridViewColumn dgvc in dgvGiftCards.Columns)
			{
				switch (dgvc.Name)
				{
					case "GiftCardID":
						dgvc.HeaderText = "Gift Card ID";
						break;
					case "CreatingStore":
						dgvc.HeaderText = "Store";
						break;
					case "DateCreated":
						dgvc.HeaderText = "Date Created";
						break;
					case "OriginalInvoiceID":
						dgvc.HeaderText = "Invoice Created";
						break;
					case "Balance":
						dgvc.DefaultCellStyle.Format = "c";
						break;
					case "GiftReceiptPrinted":
						dgvc.HeaderText = "Printed";
						break;
					default:
						dgvc.Visible = false;
						break;
				}
			}
		}

		private void btnAdjust_Click(object sender, System.EventArgs e)
		{
			// The grid allows only a single selection, so SelectedRows[0] is the chosen card.
			if (dgvGiftCards.SelectedRows.Count == 0)
				return;

			if (GiftCards[dgvGiftCards.SelectedRows[0].Index].GiftCardID.Equals("MERCURY", StringComparison.CurrentCultureIgnoreCase))
			{
				MessageBox.Show("You cannot adjust a Mercury gift card through this interface", "Error");
				return;
			}

			frmGiftCardBalanceAdjustment frmGCBA = new frmGiftCardBalanceAdjustment(GiftCards[dgvGiftCards.SelectedRows[0].Index], ref myMenuManager);
			frmGCBA.ShowDialog();

			// Refetched with the same Filter after the dialog closes, so the grid reflects the
			// dialog's outcome whatever it was.
			GiftCards = gcm.GiftCardSearch(Filter);

			DisplayGrid();
		}

		private void btnReprintGiftReceipt_Click(object sender, System.EventArgs e)
		{
			if (dgvGiftCards.SelectedRows.Count == 0)
				return;

			if (GiftCards[dgvGiftCards.SelectedRows[0].Index].GiftCardID.Equals("MERCURY", StringComparison.CurrentCultureIgnoreCase))
			{
				MessageBox.Show("You cannot reprint Mercury gift cards through this interface", "Error");
				return;
			}
			ReceiptPrintingUtility.PrintGiftCardReceiptToDriver(GiftCards[dgvGiftCards.SelectedRows[0].Index].GiftCardID, myMenuManager);
		}

		private void btnHistory_Click(object sender, System.EventArgs e)
		{
			if (dgvGiftCards.SelectedRows.Count == 0)
				return;

			if (GiftCards[dgvGiftCards.SelectedRows[0].Index].GiftCardID.Equals("MERCURY", StringComparison.CurrentCultureIgnoreCase))
			{
				MessageBox.Show("You cannot get the history for Mercury gift cards through this interface", "Error");
				return;
			}
			
			List<GiftTransaction> lgt = StoreClasses.GiftTransactionManagement.GetGiftTransactionsForGiftCardID(GiftCards[dgvGiftCards.SelectedRows[0].Index].GiftCardID);

			// The report reads the transactions through this binding source; it is shown
			// non-modally, so this screen stays usable.
			BindingSource bs = new BindingSource()
			{
				DataSource = lgt
			};

			Reports.frmReport fr = new Reports.frmReport("CSharpForms.Reports.GiftCardTransactions.rdlc", bs, null);
			fr.Show();

		}

		private void btnExit_Click(object sender, System.EventArgs e)
		{
			// Only reachable when InRegister is true, since the button is hidden otherwise.
			this.DialogResult = DialogResult.Cancel;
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
			this.dgvGiftCards = new System.Windows.Forms.DataGridView();
			this.btnSearch = new System.Windows.Forms.Button();
			this.btnAdjust = new System.Windows.Forms.Button();
			this.btnHistory = new System.Windows.Forms.Button();
			this.btnReprintGiftReceipt = new System.Windows.Forms.Button();
			this.btnExit = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.dgvGiftCards)).BeginInit();
			this.SuspendLayout();
			// 
			// dgvGiftCards
			// 
			this.dgvGiftCards.AllowUserToAddRows = false;
			this.dgvGiftCards.AllowUserToDeleteRows = false;
			this.dgvGiftCards.AllowUserToResizeColumns = false;
			this.dgvGiftCards.AllowUserToResizeRows = false;
			this.dgvGiftCards.Anchor = (AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
            | AnchorStyles.Left) 
            | AnchorStyles.Right));
			this.dgvGiftCards.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
			this.dgvGiftCards.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dgvGiftCards.Location = new System.Drawing.Point(12, 6);
			this.dgvGiftCards.MultiSelect = false;
			this.dgvGiftCards.Name = "dgvGiftCards";
			this.dgvGiftCards.ReadOnly = true;
			this.dgvGiftCards.RowHeadersVisible = false;
			this.dgvGiftCards.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.dgvGiftCards.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.dgvGiftCards.Size = new System.Drawing.Size(1005, 492);
			this.dgvGiftCards.TabIndex = 5;
			// 
			// btnSearch
			// 
			this.btnSearch.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
			this.btnSearch.Location = new System.Drawing.Point(12, 506);
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Size = new System.Drawing.Size(88, 50);
			this.btnSearch.TabIndex = 0;
			this.btnSearch.Text = "Search";
			this.btnSearch.UseVisualStyleBackColor = true;
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			// 
			// btnAdjust
			// 
			this.btnAdjust.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
			this.btnAdjust.Location = new System.Drawing.Point(402, 506);
			this.btnAdjust.Name = "btnAdjust";
			this.btnAdjust.Size = new System.Drawing.Size(88, 50);
			this.btnAdjust.TabIndex = 1;
			this.btnAdjust.Text = "Adjust";
			this.btnAdjust.UseVisualStyleBackColor = true;
			this.btnAdjust.Click += new System.EventHandler(this.btnAdjust_Click);
			// 
			// btnHistory
			// 
			this.btnHistory.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
			this.btnHistory.Location = new System.Drawing.Point(496, 506);
			this.btnHistory.Name = "btnHistory";
			this.btnHistory.Size = new System.Drawing.Size(88, 50);
			this.btnHistory.TabIndex = 2;
			this.btnHistory.Text = "History";
			this.btnHistory.UseVisualStyleBackColor = true;
			this.btnHistory.Click += new System.EventHandler(this.btnHistory_Click);
			// 
			// btnReprintGiftReceipt
			// 
			this.btnReprintGiftReceipt.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left));
			this.btnReprintGiftReceipt.Location = new System.Drawing.Point(590, 506);
			this.btnReprintGiftReceipt.Name = "btnReprintGiftReceipt";
			this.btnReprintGiftReceipt.Size = new System.Drawing.Size(88, 50);
			this.btnReprintGiftReceipt.TabIndex = 3;
			this.btnReprintGiftReceipt.Text = "Reprint Gift Receipt";
			this.btnReprintGiftReceipt.UseVisualStyleBackColor = true;
			this.btnReprintGiftReceipt.Click += new System.EventHandler(this.btnReprintGiftReceipt_Click);
			// 
			// btnExit
			// 
			this.btnExit.Anchor = (AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right));
			this.btnExit.Location = new System.Drawing.Point(929, 506);
			this.btnExit.Name = "btnExit";
			this.btnExit.Size = new System.Drawing.Size(88, 50);
			this.btnExit.TabIndex = 4;
			this.btnExit.Text = "Exit";
			this.btnExit.UseVisualStyleBackColor = true;
			this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
			// 
			// frmGiftCards
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(1029, 568);
			this.Controls.Add(this.btnExit);
			this.Controls.Add(this.btnReprintGiftReceipt);
			this.Controls.Add(this.btnHistory);
			this.Controls.Add(this.btnAdjust);
			this.Controls.Add(this.btnSearch);
			this.Controls.Add(this.dgvGiftCards);
			this.FormBorderStyle = FormBorderStyle.None;
			this.Name = "frmGiftCards";
			this.Text = "frmGiftCards";
			((System.ComponentModel.ISupportInitialize)(this.dgvGiftCards)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

	}
}

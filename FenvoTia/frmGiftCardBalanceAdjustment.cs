/*
 * Raises or lowers one gift card's balance by an amount, saves the card, then saves a type A
 * GiftTransaction with the signed amount, resulting balance, cashier and station. The constructor
 * shows the card and starts in add mode with a 1000 cap. The radio handlers reset numAmount's
 * Maximum to suit the chosen direction. OK closes with DialogResult.OK after both saves, and
 * Cancel saves nothing.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
	/// <summary>
	/// Summary description for frmGiftCardBalanceAdjustment.
	/// </summary>
	public class frmGiftCardBalanceAdjustment : System.Windows.Forms.Form
	{
		private GiftCard currGC;
		private clsMenuManager myMenuManager;
		private System.Windows.Forms.Label lblGiftCardID;
		private System.Windows.Forms.Label lblCurrentBalance;
		private System.Windows.Forms.RadioButton rdoAdd;
		private System.Windows.Forms.RadioButton rdoDeduct;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.NumericUpDown numAmount;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Adjusts one card's stored balance and logs the change as a gift transaction.
		/// </summary>
		public frmGiftCardBalanceAdjustment(GiftCard GC, ref clsMenuManager cmm)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			currGC = GC;
			myMenuManager = cmm;

			lblCurrentBalance.Text = currGC.Balance.ToString("C");
			lblGiftCardID.Text = currGC.GiftCardID;
			// A card with no balance has nothing to deduct, so only adding is offered.
			if (currGC.Balance == 0m)
			{
				rdoDeduct.Enabled = false;
			}
			// The designer already checks rdoAdd, so this raises no CheckedChanged, and the next
			// line sets the add-mode cap itself.
			rdoAdd.Checked = true;
			// The designer leaves NumericUpDown's default Maximum of 100, so without this line
			// additions would stop at 100.
			numAmount.Maximum = 1000;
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
			this.lblGiftCardID = new System.Windows.Forms.Label();
			this.lblCurrentBalance = new System.Windows.Forms.Label();
			this.rdoAdd = new System.Windows.Forms.RadioButton();
			this.rdoDeduct = new System.Windows.Forms.RadioButton();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.numAmount = new System.Windows.Forms.NumericUpDown();
			((System.ComponentModel.ISupportInitialize)(this.numAmount)).BeginInit();
			this.SuspendLayout();
			// 
			// lblGiftCardID
			// 
			this.lblGiftCardID.AutoSize = true;
			this.lblGiftCardID.Location = new System.Drawing.Point(45, 25);
			this.lblGiftCardID.Name = "lblGiftCardID";
			this.lblGiftCardID.Size = new System.Drawing.Size(35, 13);
			this.lblGiftCardID.TabIndex = 0;
			this.lblGiftCardID.Text = "label1";
			// 
			// lblCurrentBalance
			// 
			this.lblCurrentBalance.AutoSize = true;
			this.lblCurrentBalance.Location = new System.Drawing.Point(45, 58);
			this.lblCurrentBalance.Name = "lblCurrentBalance";
			this.lblCurrentBalance.Size = new System.Drawing.Size(35, 13);
			this.lblCurrentBalance.TabIndex = 1;
			this.lblCurrentBalance.Text = "label1";
			// 
			// rdoAdd
			// 
			this.rdoAdd.AutoSize = true;
			this.rdoAdd.Checked = true;
			this.rdoAdd.Location = new System.Drawing.Point(48, 129);
			this.rdoAdd.Name = "rdoAdd";
			this.rdoAdd.Size = new System.Drawing.Size(98, 17);
			this.rdoAdd.TabIndex = 3;
			this.rdoAdd.TabStop = true;
			this.rdoAdd.Text = "Add to Balance";
			this.rdoAdd.UseVisualStyleBackColor = true;
			this.rdoAdd.CheckedChanged += new System.EventHandler(this.rdoAdd_CheckedChanged);
			// 
			// rdoDeduct
			// 
			this.rdoDeduct.AutoSize = true;
			this.rdoDeduct.Location = new System.Drawing.Point(48, 162);
			this.rdoDeduct.Name = "rdoDeduct";
			this.rdoDeduct.Size = new System.Drawing.Size(125, 17);
			this.rdoDeduct.TabIndex = 4;
			this.rdoDeduct.TabStop = true;
			this.rdoDeduct.Text = "Deduct from Balance";
			this.rdoDeduct.UseVisualStyleBackColor = true;
			this.rdoDeduct.CheckedChanged += new System.EventHandler(this.rdoDeduct_CheckedChanged);
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(12, 193);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(83, 49);
			this.btnOK.TabIndex = 5;
			this.btnOK.Text = "OK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(169, 193);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(83, 49);
			this.btnCancel.TabIndex = 6;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// numAmount
			// 
			this.numAmount.DecimalPlaces = 2;
			this.numAmount.Location = new System.Drawing.Point(45, 91);
			this.numAmount.Name = "numAmount";
			this.numAmount.Size = new System.Drawing.Size(101, 20);
			this.numAmount.TabIndex = 2;
			// 
			// frmGiftCardBalanceAdjustment
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(270, 254);
			this.ControlBox = false;
			this.Controls.Add(this.numAmount);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.rdoDeduct);
			this.Controls.Add(this.rdoAdd);
			this.Controls.Add(this.lblCurrentBalance);
			this.Controls.Add(this.lblGiftCardID);
			this.Name = "frmGiftCardBalanceAdjustment";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Balance Adjustment";
			((System.ComponentModel.ISupportInitialize)(this.numAmount)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// Zero is refused. The amount box has no negative range, so the direction comes only
			// from the radio buttons.
			if (numAmount.Value == 0m)
			{
				MessageBox.Show("You cannot do an adjustment for $0.00");
				return;
			}

			if (rdoAdd.Checked)
			{
				// The balance is changed before the transaction is built, so EndBalance records
				// the balance after the change.
				currGC.Balance += numAmount.Value;
				currGC.SaveOrUpdate();
				// Additions store a positive Amount: a balance of 25.00 plus 10.00 saves 35.00,
				// with Amount 10.00 and EndBalance 35.00.
				GiftTransaction gt = new GiftTransaction()
			    {
			        GiftCardID = currGC.GiftCardID,
			        TransactionDate = DateTime.Now,
			        TransType = "A",
			        CashierID = myMenuManager.LoggedInCashier,
			        StationID = myMenuManager.StationSettings.Station_ID,
			        Amount = numAmount.Value,
			        EndBalance = currGC.Balance,
			        AuthCode = ""
			    };
				gt.SaveOrUpdate();
			}
			else
			{
				currGC.Balance -= numAmount.Value;
				currGC.SaveOrUpdate();
                // Deductions are logged with a negative Amount under the same type A as additions.
                // A balance of 25.00 minus 10.00 saves 15.00, with Amount -10.00 and EndBalance
                // 15.00.
                GiftTransaction gt = new GiftTransaction()
                {
                    GiftCardID = currGC.GiftCardID,
                    TransactionDate = DateTime.Now,
                    TransType = "A",
                    CashierID = myMenuManager.LoggedInCashier,
                    StationID = myMenuManager.StationSettings.Station_ID,
                    Amount = -numAmount.Value,
                    EndBalance = currGC.Balance,
                    AuthCode = ""
                };
			    gt.SaveOrUpdate();

			}

			// Setting DialogResult closes the modal dialog and hands OK back to the caller.
			this.DialogResult = DialogResult.OK;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// The card and log are written only in btnOK_Click, so Cancel leaves both untouched.
			DialogResult = DialogResult.Cancel;
		}

		private void rdoAdd_CheckedChanged(object sender, System.EventArgs e)
		{
			// CheckedChanged also fires when the button is unchecked, so the guard acts only on
			// the newly chosen direction.
			if (rdoAdd.Checked)
			{
				// A single addition is capped at 1000.
				numAmount.Maximum = 1000;
			}
		}

		private void rdoDeduct_CheckedChanged(object sender, System.EventArgs e)
		{
			if (rdoDeduct.Checked)
			{
				// A deduction is capped at the current balance, so the card cannot go below zero
				// through this form.
				if (numAmount.Value > currGC.Balance)
				{
					// With a balance of 12.50 and 40.00 entered, switching to deduct drops the
					// amount to 12.50.
					numAmount.Value = currGC.Balance;
				}

				// Switching back to add restores the 1000 cap but keeps whatever amount was left
				// here.
				numAmount.Maximum = currGC.Balance;
			}
		}


	}
}

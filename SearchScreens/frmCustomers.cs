/*
 * Modal customer lookup against the head-office client. Find fetches one customer by the typed
 * number into found, shows a summary or a not-found text, and enables Select only when a customer
 * came back. Enter triggers Find because it is the AcceptButton.
 */
using System;
using System.Windows.Forms;
using CorpPOCO;
using Clients;

namespace SearchScreens
{
    /// <summary>
    /// Looks a customer up at the head office by customer number and shows who it is. Select hands
    /// the customer back in CustomerToReturn and closes with OK; Exit closes with Cancel.
    /// </summary>
    public class frmCustomers : Form
    {
        /// <summary>
        /// Set only by Select, and stays null when the form is closed with Exit.
        /// </summary>
        public Customer CustomerToReturn;

        CorpSClient corps;
        /// <summary>
        /// The latest Find result, replaced on every Find.
        /// </summary>
        Customer found;

        public frmCustomers(CorpSClient corps)
        {
            InitializeComponent();
            this.corps = corps;
        }

        private void btnFind_Click(object sender, EventArgs e)
        {
            string message;
            try
            {
                // The out message is not shown; any exception is reported as a communication error
                // and treated as not found.
                found = corps.GetCustomer(out message, txtCustomerID.Text.Trim());
            }
            catch
            {
                MessageBox.Show("Error communicating with corporate service");
                found = null;
            }
            // Select always hands back the customer currently displayed.
            btnSelect.Enabled = found != null;
            // Three lines of name and address, then the balance to two decimals; a null balance
            // shows as 0.00.
            lblCustomer.Text = found == null ? "No customer found."
                : String.Format("{0} {1} {2}\n{3}\n{4}, {5} {6}\nBalance: {7:0.00}", found.FirstName, found.LastName, found.Company,
                    found.Address1, found.City, found.State, found.Zip, found.Balance.GetValueOrDefault());
        }

        private void btnSelect_Click(object sender, EventArgs e)
        {
            CustomerToReturn = found;
            DialogResult = DialogResult.OK;
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            // DialogResult is set before Close so the caller sees Cancel.
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        #region Windows Form Designer generated code

        internal TextBox txtCustomerID;
        internal Button btnFind;
        internal Label lblCustomer;
        internal Button btnSelect;
        internal Button btnExit;

        private void InitializeComponent()
        {
            this.txtCustomerID = new TextBox();
            this.btnFind = new Button();
            this.lblCustomer = new Label();
            this.btnSelect = new Button();
            this.btnExit = new Button();
            this.txtCustomerID.Name = "txtCustomerID";
            this.btnFind.Name = "btnFind";
            this.lblCustomer.Name = "lblCustomer";
            this.btnSelect.Name = "btnSelect";
            this.btnExit.Name = "btnExit";
            this.Controls.Add(new Label { Text = "Customer Number", Location = new System.Drawing.Point(12, 15), AutoSize = true });
            this.txtCustomerID.Location = new System.Drawing.Point(120, 12);
            this.txtCustomerID.Size = new System.Drawing.Size(150, 20);
            this.btnFind.Text = "Find";
            this.btnFind.Location = new System.Drawing.Point(280, 10);
            this.btnFind.Click += new EventHandler(this.btnFind_Click);
            this.lblCustomer.Location = new System.Drawing.Point(12, 45);
            this.lblCustomer.Size = new System.Drawing.Size(340, 80);
            this.btnSelect.Text = "Select";
            this.btnSelect.Enabled = false;
            this.btnSelect.Location = new System.Drawing.Point(120, 135);
            this.btnSelect.Click += new EventHandler(this.btnSelect_Click);
            this.btnExit.Text = "Exit";
            this.btnExit.Location = new System.Drawing.Point(280, 135);
            this.btnExit.Click += new EventHandler(this.btnExit_Click);
            this.Controls.AddRange(new Control[] { txtCustomerID, btnFind, lblCustomer, btnSelect, btnExit });
            this.AcceptButton = this.btnFind;
            this.ClientSize = new System.Drawing.Size(370, 175);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Find Customer";
        }

        #endregion
    }
}

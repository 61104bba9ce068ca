using System;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia.DashboardWidgets
{
    /// <summary>
    /// The logged-in cashier's to-do list: open entries, a box to add one, and a button that marks
    /// the selected entry done.
    /// </summary>
    public partial class ToDo : UserControl
    {
        clsMenuManager myMenuManager;
        private Label lblTitle;
        private ListBox lstToDo;
        private TextBox txtNew;
        private Button btnAdd;
        private Button btnDone;
        private Panel pnlButtons;

        public ToDo(clsMenuManager cmm)
        {
            myMenuManager = cmm;
            InitializeComponent();
            LoadList();
        }

        private void LoadList()
        {
            lstToDo.DataSource = new TodoManagement(myMenuManager.CurrentStoreSettings.DatabaseServer).GetAllTodosForEmployee(myMenuManager.LoggedInCashier);
            lstToDo.DisplayMember = "ToDo1";
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            if (txtNew.Text.Trim() == "")
                return;
            var db = EntityUtility.getEntities();
            // The new entry is saved with its text trimmed, marked not done and owned by the
            // logged-in cashier.
            db.ToDoes.Add(new StoreClasses.Models.ToDo() { EmployeeID = myMenuManager.LoggedInCashier, ToDo1 = txtNew.Text.Trim(), Done = false });
            db.SaveChanges();
            txtNew.Text = "";
            LoadList();
        }

        private void btnDone_Click(object sender, EventArgs e)
        {
            StoreClasses.Models.ToDo selected = lstToDo.SelectedItem as StoreClasses.Models.ToDo;
            if (selected == null)
                return;
            var db = EntityUtility.getEntities();
            StoreClasses.Models.ToDo entry = db.ToDoes.First(z => z.ToDoID == selected.ToDoID);
            entry.Done = true;
            entry.CompleteDate = DateTime.Now;
            db.SaveChanges();
            LoadList();
        }

        private void InitializeComponent()
        {
            this.lblTitle = new System.Windows.Forms.Label();
            this.lstToDo = new System.Windows.Forms.ListBox();
            this.txtNew = new System.Windows.Forms.TextBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnDone = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            this.lblTitle.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold);
            this.lblTitle.Height = 22;
            this.lblTitle.Text = "To Do";
            this.lstToDo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstToDo.Name = "lstToDo";
            this.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlButtons.Height = 28;
            this.txtNew.Name = "txtNew";
            this.txtNew.Location = new System.Drawing.Point(2, 3);
            this.txtNew.Width = 150;
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Text = "Add";
            this.btnAdd.Location = new System.Drawing.Point(156, 2);
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.btnDone.Name = "btnDone";
            this.btnDone.Text = "Done";
            this.btnDone.Location = new System.Drawing.Point(234, 2);
            this.btnDone.Click += new System.EventHandler(this.btnDone_Click);
            this.pnlButtons.Controls.Add(this.txtNew);
            this.pnlButtons.Controls.Add(this.btnAdd);
            this.pnlButtons.Controls.Add(this.btnDone);
            this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Controls.Add(this.lstToDo);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.lblTitle);
            this.Name = "ToDo";
            this.ResumeLayout(false);
        }
    }
}

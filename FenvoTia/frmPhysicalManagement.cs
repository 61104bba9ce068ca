/*
 * Runs a physical inventory session as a panel hosted inside a parent window. The constructor asks
 * PhysicalInventory whether a session is already open and shows either the action panel or the
 * department and category selection panel. Starting a session moves from selection to actions. The
 * actions hand counting to a child form, write discrepancy reports, export and import CSV data,
 * load scans from a handheld device, and cancel or finalize the session. The menu manager's switch
 * event is answered in StartSwitch, which uses the fpc field to decide whether leaving needs
 * confirmation.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;
using Utilities;
using StoreClasses;
using DBClasses;

namespace FenvoTia
{
    public partial class frmPhysicalManagement : Form
    {
        /// <summary>
        /// Session object shared by every handler; it holds the inventory state the buttons act on.
        /// </summary>
        PhysicalInventory pi;
        clsMenuManager myMenuManager;
        /// <summary>
        /// Child counting form; stays null until Continue Counting is first pressed, and
        /// StartSwitch reads it to decide whether to warn.
        /// </summary>
        frmPhysicalCount fpc;
        /// <summary>
        /// Filled once in the constructor and used only to populate the checked list boxes.
        /// </summary>
        List<CategoryWrapper> cats;
        List<DepartmentWrapper> depts;

        public frmPhysicalManagement(ref clsMenuManager cmm)
        {
            InitializeComponent();
            pi = new PhysicalInventory();
            TopLevel = false;
            myMenuManager = cmm;
            // SetPanels runs here, before the list boxes are filled, so its unchecking loops see
            // zero items at this point.
            if (pi.CheckInProgress())
            {
                SetPanels(true);
            }
            else
            {
                SetPanels(false);
            }
            CategoryManagement cm = new CategoryManagement();
            DepartmentManagement dm = new DepartmentManagement();
            // Subscribing makes every menu switch pass through StartSwitch, which must call
            // CompleteSwitch with true or false.
            myMenuManager.OnStartSwitch += StartSwitch;
            cats = cm.GetAllCategorys(false);
            depts = dm.GetAllDepartments(false);
            cats.ForEach(z => clbCategories.Items.Add(z));
            depts.ForEach(z => clbDepartments.Items.Add(z));
        }

        /// <summary>
        /// Approves or vetoes a menu switch. With no counting form it clears and approves at once.
        /// Otherwise the user confirms discarding; Yes disposes the child form and approves, No
        /// sends CompleteSwitch(false). Any non-null fpc triggers the prompt, including one already
        /// disposed after its count finished.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            if (fpc==null)
            {
                myMenuManager.ClearSwitch();
                myMenuManager.CompleteSwitch(true);
            }
            else
            {
                if (MessageBox.Show("Leave Physical Inventory?", "Discard Changes", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    fpc.Dispose();
                    myMenuManager.ClearSwitch();
                    myMenuManager.CompleteSwitch(true);
                }
                else
                    myMenuManager.CompleteSwitch(false);
            }
            
        }

        /// <summary>
        /// True shows the action panel filling the form. False shows the selection panel with every
        /// box cleared, ready for a new session.
        /// </summary>
        public void SetPanels(bool Inv)
        {
            if (Inv)
            {
                pnlInventoryActions.Visible = true;
                pnlInventoryActions.Dock = DockStyle.Fill;
                pnlDepartmentCategories.Visible = false;
            }
            else
            {
                pnlInventoryActions.Visible = false;
                pnlDepartmentCategories.Visible = true;
                // Setting Checked to false raises CheckedChanged only when the value changes, so
                // the loops below clear the lists even when the All boxes were already off.
                chkCategories.Checked = false;
                chkDepartments.Checked = false;
                for (int i =0;i<clbCategories.Items.Count;i++)
                    clbCategories.SetItemChecked(i, chkCategories.Checked);
                for (int i = 0; i < clbDepartments.Items.Count; i++)
                    clbDepartments.SetItemChecked(i, chkDepartments.Checked);
            }
                
        }

        /// <summary>
        /// These locals shadow the fields of the same name, so the selection sent to the session
        /// never touches the lists loaded at construction.
        /// </summary>
        private void btnBeginInventory_Click(object sender, EventArgs e)
        {
            List<CategoryWrapper> cats = new List<CategoryWrapper>();
            List<DepartmentWrapper> depts = new List<DepartmentWrapper>();

            // Either the All box or at least one ticked entry is required for departments, and the
            // same rule applies to categories below; failing either leaves the form unchanged.
            if (!chkDepartments.Checked && clbDepartments.CheckedItems.Count == 0)
            {
                MessageBox.Show("At least one department must be selected to initiate a physical inventory", "No Departments Selected");
                return;
            }

            if (!chkCategories.Checked && clbCategories.CheckedItems.Count == 0)
            {
                MessageBox.Show("At least one category must be selected to initiate a physical inventory", "No Categories Selected");
                return;
            }

            // With All ticked, a fresh list is fetched from the database rather than reusing the
            // cached field.
            if (chkCategories.Checked)
                cats = new CategoryManagement().GetAllCategorys(false);
            else
                foreach (var c in clbCategories.CheckedItems)
                    cats.Add(c as CategoryWrapper);

            if (chkDepartments.Checked)
                depts = new DepartmentManagement().GetAllDepartments(false);
            else
                foreach (var d in clbDepartments.CheckedItems)
                    depts.Add(d as DepartmentWrapper);

            // The panel switch below repeats SetPanels(true) by hand, but only after the session
            // is started.
            pi.InitiatePhysicalInventory(cats, depts);

            pnlInventoryActions.Visible = true;
            pnlInventoryActions.Dock = DockStyle.Fill;
            pnlDepartmentCategories.Visible = false;
        }

        /// <summary>
        /// The child form takes this form's parent slot while this one is hidden; Fpc_CountFinished
        /// reverses that by disposing the child and showing this form.
        /// </summary>
        private void btnContinueCounting_Click(object sender, EventArgs e)
        {
            fpc = new frmPhysicalCount(ref myMenuManager);
            Hide();
            fpc.Parent = Parent;
            fpc.Show();
            fpc.CountFinished += Fpc_CountFinished;
            fpc.Dock = DockStyle.Fill;
        }

        private void Fpc_CountFinished(object sender, EventArgs e)
        {
            fpc.Dispose();
            Show();
        }

        private void btnShowDeptCats_Click(object sender, EventArgs e)
        {
            // Shows two separate message boxes, categories first, each line formatted as "ID
            // (Description)".
            List<CategoryWrapper> cl = pi.GetCategories();
            List<DepartmentWrapper> dl = pi.GetDepartments();
            string msg = "";
            msg = "Categories" + Environment.NewLine;
            foreach (var c in cl)
            {
                msg += c.CategoryID + " (" + c.Description + ")" + Environment.NewLine;
            }
            MessageBox.Show(msg, "Categories", MessageBoxButtons.OK);
            msg = "Departments" + Environment.NewLine;
            foreach (var d in dl)
            {
                msg += d.DepartmentID + " (" + d.Description + ")" + Environment.NewLine;
            }
            MessageBox.Show(msg, "Departments", MessageBoxButtons.OK);
        }

        private void btnStandardDiscReport_Click(object sender, EventArgs e)
        {
            // The report goes to the station's picture directory with a trailing backslash added,
            // or to My Documents when that directory does not exist; the path must be non-empty
            // because Last() throws on an empty sequence.
            string dirPath = myMenuManager.StationSettings.PictureDirectory;

            if (dirPath.Last() != '\\') dirPath += "\\";

            if (!System.IO.Directory.Exists(dirPath))
                dirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

            // The second check is needed because GetFolderPath returns the My Documents path
            // without a trailing separator.
            if (dirPath.Last() != '\\') dirPath += "\\";

            string dr = pi.GetDiscrepancyReport(false, myMenuManager.StoreSettings.CompanyInfo.ToList());
            
           
           
            // The file name carries only month, day and four-digit year, so reports made the same
            // day overwrite each other; Process.Start opens the file with the default handler for
            // .txt.
            System.IO.File.WriteAllText(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt", dr);
            System.Diagnostics.Process.Start(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt");
        }

        private void btnDiscReportbyCat_Click(object sender, EventArgs e)
        {
            // Same as the standard report except the first argument is true; the report text is
            // built before the output folder is resolved.
            string dr = pi.GetDiscrepancyReport(true, myMenuManager.StoreSettings.CompanyInfo.ToList());
            string dirPath = myMenuManager.StationSettings.PictureDirectory;

            if (dirPath.Last() != '\\') dirPath += "\\";

            if (!System.IO.Directory.Exists(dirPath))
                dirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

            if (dirPath.Last() != '\\') dirPath += "\\";
            System.IO.File.WriteAllText(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt", dr);
            System.Diagnostics.Process.Start(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt");
        }

        private void btnCSVExport_Click(object sender, EventArgs e)
        {
            // Uses the same folder rule as the reports; the message recomputes the file name from
            // the clock instead of reusing the one written.
            string export = pi.ExportToCSV();
            string dirPath = myMenuManager.StationSettings.PictureDirectory;

            if (dirPath.Last() != '\\') dirPath += "\\";

            if (!System.IO.Directory.Exists(dirPath))
                dirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

            if (dirPath.Last() != '\\') dirPath += "\\";
            System.IO.File.WriteAllText(dirPath + "InvExport" + DateTime.Now.ToString("MMddyyyy") + ".csv", export);

            MessageBox.Show("File was exported to: " + dirPath + "InvExport" + DateTime.Now.ToString("MMddyyyy") + ".csv" );
        }

        /// <summary>
        /// The import mode dialog appears only when the spreadsheet load returns true; the update
        /// then runs only if the dialog closes with OK.
        /// </summary>
        private void btnCSVImport_Click(object sender, EventArgs e)
        {
            garlerex.garlerex dnf = new garlerex.garlerex();
            if (dnf.ImportInventorySpreadsheet(myMenuManager.CurrentStoreSettings.DatabaseServer, "esc_v20"))
            {
                frmSpreadsheetImportModeSelect fss = new frmSpreadsheetImportModeSelect();
                fss.ShowDialog();
                if (fss.DialogResult == DialogResult.OK)
                {
                    if (pi.ExecuteSpreadsheetImportUpdate(fss.mode))
                        MessageBox.Show("Spreadsheet imported", "FenvoTia");
                    else
                        MessageBox.Show("Error updating from spreadsheet", "FenvoTia");
                }
            }

            
        }

        private void btnImportFromDevice_Click(object sender, EventArgs e)
        {
            CipherlabUtility cipher = new CipherlabUtility();
            List<CipherlabItems> cis;
            // The Yes/No answer becomes the default condition flag passed to the device import for
            // every scanned item.
            bool used = MessageBox.Show("Default items to used?", "Used or New", MessageBoxButtons.YesNo) == DialogResult.Yes;

            cis = cipher.ImportFromCipherlab(used, myMenuManager);
            // A null list means the device could not be reached; an empty list still goes on to
            // processing.
            if (cis == null)
            {
                MessageBox.Show("Error connecting to device", "FenvoTia");
                return;
            }
            // Leading zeros are removed from the scanned codes before the session matches them.
            cipher.StripLeadingZeros(ref cis, myMenuManager);
            string errorReport = pi.ProcessCipherlab(cis);
            // An empty string from ProcessCipherlab means every record succeeded; any other text
            // is written to an error file in the report folder and opened.
            if (errorReport != "")
            {
                MessageBox.Show("Some records could not be processed.  Showing error report", "Physical Inventory");
                string dirPath = myMenuManager.StationSettings.PictureDirectory;

                if (dirPath.Last() != '\\') dirPath += "\\";

                if (!System.IO.Directory.Exists(dirPath))
                    dirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

                if (dirPath.Last() != '\\') dirPath += "\\";
                string dr = "InvError" + DateTime.Now.ToString("MMddyyyy") + ".txt";
                System.IO.File.WriteAllText(dirPath + dr, errorReport);
                System.Diagnostics.Process.Start(dirPath + dr);
            }
            else
            {
                // The success count is the number of records read from the device.
                MessageBox.Show(cis.Count.ToString() + " records processed successfully", "Physical Inventory");
            }
        }

        private void btnCancelInventory_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Are you certain you want to abandon this physical inventory?  This cannot be undone.", "Cancel Physical Inventory", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // The selection panel is restored only when the session reports a successful
                // cancel; on failure the action panel stays.
                if (pi.CancelPhysicalInventory())
                {
                    SetPanels(false);
                }
                else
                {
                    MessageBox.Show("An error occured canceling your physical inventory.  If this persists, contact support.", "FenvoTia");
                }

            }
        }

        private void btnFinalizeInventory_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Are you certain you want to finalize this physical inventory?  This will adjust your stock levels.", "Cancel Physical Inventory", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // The outer catch covers failures creating the connection; the inner one covers
                // the backup command and settings save. Both let the user either stop or finalize
                // without a backup.
                try
                {
                    //make a backup
                    SqlConnection conn = Database.CreateConnection(myMenuManager.CurrentStoreSettings.DatabaseServer, "master", "sa", "YOUR_DB_PASSWORD");
                    string NonQuery = null;
                    // The backup file name is stamped to the minute, and single quotes in the path
                    // are doubled so they stay inside the T-SQL string literal.
                    NonQuery = "backup database esc_v20 to disk = '" + (myMenuManager.StoreSettings.BackupDirectory + "\\Inventory_" + System.DateTime.Now.ToString("yyyy-MM-dd_HH-mm") + ".bak").Replace("'", "''") + "' with init";

                    try
                    {
                        DBUtility.ExecuteNonQuery(NonQuery, conn, 300);
                        myMenuManager.StoreSettings.SaveOrUpdate();
                        MessageBox.Show("A backup was created", "FenvoTia");
                    }
                    catch (Exception)
                    {
                        if (MessageBox.Show("There was an error making a backup of the database before finalizing.  Do you want to proceed anyways?", "FenvoTia", MessageBoxButtons.YesNo) == DialogResult.No) 
                            return;
                    }
                   
                }
                catch
                {
                    if (MessageBox.Show("There was an error making a backup of the database before finalizing.  Do you want to proceed anyways?", "FenvoTia", MessageBoxButtons.YesNo) == DialogResult.No) return;
                }


                // The discrepancy report is written and opened before CompletePhysicalInventory
                // runs, so it is produced before stock levels are adjusted.
                string dr = pi.GetDiscrepancyReport(false, myMenuManager.StoreSettings.CompanyInfo.ToList());

                string dirPath = myMenuManager.StationSettings.PictureDirectory;

                if (dirPath.Last() != '\\') dirPath += "\\";

                if (!System.IO.Directory.Exists(dirPath))
                    dirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);

                if (dirPath.Last() != '\\') dirPath += "\\";

                System.IO.File.WriteAllText(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt", dr);
                System.Diagnostics.Process.Start(dirPath + "Discrepancy" + DateTime.Now.ToString("MMddyyyy") + ".txt");

                // Only a successful completion returns the form to the selection panel for a new
                // session.
                if (pi.CompletePhysicalInventory())
                {
                    SetPanels(false);
                }
                else
                {
                    MessageBox.Show("An error occured finalizing your physical inventory.  If this persists, contact support.", "FenvoTia");
                }

            }
        }

        /// <summary>
        /// Ticking All checks every department and disables the list so single entries cannot be
        /// unticked; unticking clears them all and re-enables it.
        /// </summary>
        private void chkDepartments_CheckedChanged(object sender, EventArgs e)
        {
            for (int i = 0; i < clbDepartments.Items.Count; i++)
                clbDepartments.SetItemChecked(i, chkDepartments.Checked);
            clbDepartments.Enabled = !chkDepartments.Checked;
        }

        private void chkCategories_CheckedChanged(object sender, EventArgs e)
        {
            for (int i = 0; i < clbCategories.Items.Count; i++)
                clbCategories.SetItemChecked(i, chkCategories.Checked);
            clbCategories.Enabled = !chkCategories.Checked;
        }
    }
}

/*
 * Shows a paged grid of inventory items that match one shared ItemFilter, lets the user edit cells
 * in place (each committed edit is validated and saved at once), and lets them pick an item or
 * open related screens in this form's place. The first page is fetched by bw2 when the form loads,
 * later searches and reloads run through bw1, and Next, Previous and the page-number box fetch
 * pages synchronously on the UI thread. All of these read and move thisItemFilter.StartRecord,
 * refresh RecordCount and refill the bound list iw. Page loads and row saves wait on the static
 * mutex mut, each with a short timeout. A constructor must run InitializeForm before Load, because
 * Load and the grid rely on the lookup lists, the workers and the menu manager it sets up.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Data;
using System.Windows.Forms;
using StoreClasses;

using System.Data.Common;
using System.Data.OleDb;

using System.IO;

using System.Data.SqlClient;

namespace FenvoTia
{
    public partial class frmInventoryLookup : Form
    {
        /// <summary>
        /// The filter every page load, export and label print hands to ItemManagement. Its
        /// StartRecord is the paging offset that the Next, Previous and page-number handlers move.
        /// </summary>
        private StoreClasses.ItemFilter thisItemFilter = new ItemFilter();

        /// <summary>
        /// Set by btnSelect_Click to a new ItemWrapper built from the chosen row's ItemID. Callers
        /// read it after the form ends with DialogResult.OK.
        /// </summary>
        public ItemWrapper SelectedItem;
        /// <summary>
        /// Snapshot of chkUsed taken at the moment an item is selected.
        /// </summary>
        public bool SelectedUsed;
        private frmLabelPrinting flp;

        /// <summary>
        /// Static, so all instances share one Mutex, and each InitializeForm call replaces it. The
        /// workers, the paging buttons and CellEndEdit each wait on it with a timeout and skip
        /// their work if it is not acquired in time.
        /// </summary>
        private static Mutex mut;
        private BackgroundWorker bw1;

        private clsMenuManager myMenuManager;

        private frmItemSearch f;
        private frmInventoryEdit fe;
        private frmItemHistory fih;
        private frmInstantPO fip;
        private frmNewItemDefaults fnid;
        private frmAddons fadd;
        private EmployeeWrapper ew;
        /// <summary>
        /// Row source bound to dgvInventory. It is still null when InitializeForm binds it. Load
        /// (suppressed search) or Bw2_RunWorkerCompleted binds a real list, and later loads clear
        /// and refill that same list.
        /// </summary>
        public BindingList<ItemWrapper> iw;
        /// <summary>
        /// Buffer that Bw1_DoWork fills on the worker thread. Bw1_RunWorkerCompleted copies it into
        /// iw on the UI thread, so the bound list is only changed there.
        /// </summary>
        private List<ItemWrapper> biw = new List<ItemWrapper>();
        /// <summary>
        /// The vendor, category and department lists are loaded once in InitializeForm.
        /// CellValidating checks typed IDs against them, and they are handed to child screens.
        /// </summary>
        private List<VendorWrapper> vendorlist;
        private List<CategoryWrapper> catlist;
        private List<DepartmentWrapper> deptlist;
        private bool IsEnterprise;
        /// <summary>
        /// Total matching records, returned through GetItemsPaged's out parameter on every page
        /// fetch. The "of N" label divides it by PageSize.
        /// </summary>
        int RecordCount;
        /// <summary>
        /// Stays 0 until Load or a worker sets it to 50. The paging handlers divide by it, so a
        /// page load must have run before they are used.
        /// </summary>
        int PageSize;
        private BackgroundWorker bw2;
        private AutoCompleteStringCollection DepartmentAuto;
        private AutoCompleteStringCollection CategoryAuto;
        private AutoCompleteStringCollection VendorAuto;
        /// <summary>
        /// Only the constructor that takes a filter sets this, so chkSchedule_CheckedChanged
        /// reloads only on those forms. That constructor ticks chkSchedule before setting this
        /// flag, so the tick itself starts no load.
        /// </summary>
        private bool Initialized = false;

        /// <summary>
        /// Uses the caller's edition flag instead of reading the license, shows the exit button and
        /// hides the grid-layout menu item.
        /// </summary>
        public frmInventoryLookup(ref clsMenuManager cmm, bool Enterprise)
        {
            InitializeForm(ref cmm);
            IsEnterprise = Enterprise;
            btnExit.Visible = true;
            tsmChangeGridLayout.Visible = false;

            stockCheckEnterpriseToolStripMenuItem.Visible = IsEnterprise;
        }

        /// <summary>
        /// Sets the enterprise flag when the license edition text contains "Enterprise". The exit
        /// button and the grid-layout item keep their designer settings.
        /// </summary>
        public frmInventoryLookup(ref clsMenuManager cmm)
        {
            InitializeForm(ref cmm);
            IsEnterprise = cmm.mLicense.Edition.Contains("Enterprise");
            stockCheckEnterpriseToolStripMenuItem.Visible = IsEnterprise;
        }

        /// <summary>
        /// Starts from a filter supplied by the caller, with the scheduling checkbox ticked. See
        /// Initialized for why that tick does not trigger a search.
        /// </summary>
        public frmInventoryLookup(ref clsMenuManager cmm, bool Enterprise, ItemFilter f)
        {
            InitializeForm(ref cmm);
            IsEnterprise = Enterprise;
            btnExit.Visible = true;
            tsmChangeGridLayout.Visible = false;
            stockCheckEnterpriseToolStripMenuItem.Visible = IsEnterprise;
            thisItemFilter = f;
            chkSchedule.Checked = true;
            Initialized = true;
        }

        public void HideScheduler()
        {
            chkSchedule.Visible = false;
        }

        public void SetUsed(bool Used)
        {
            chkUsed.Checked = Used;
        }

        public void HideUsed()
        {
            chkUsed.Visible = false;
        }

        /// <summary>
        /// Setup shared by every constructor. It creates the mutex and both workers but wires only
        /// bw1's handlers, because Load creates and wires a fresh bw2 itself. InitializeComponent
        /// has to come before the event subscription and grid binding that follow, since the
        /// controls do not exist until it runs. It then loads the vendor, category and department
        /// lists, passing the station's by-description flags, and builds an autocomplete source
        /// from each list's IDs.
        /// </summary>
        private void InitializeForm(ref clsMenuManager cmm)
        {
            mut = new Mutex();
            bw1 = new BackgroundWorker();
            bw2 = new BackgroundWorker();
            //Setup the background worker objects
            bw1.WorkerReportsProgress = false;
            bw1.WorkerSupportsCancellation = true;
            bw1.DoWork += new DoWorkEventHandler(Bw1_DoWork);
            bw1.RunWorkerCompleted += new RunWorkerCompletedEventHandler(Bw1_RunWorkerCompleted);
            biw = new List<ItemWrapper>();

            myMenuManager = cmm;
            InitializeComponent();
            myMenuManager.OnStartSwitch += new clsMenuManager.StartSwitchHandler(StartSwitch);
            // Permissions and the saved grid column list used by initializeGrid, the menu actions
            // and the export all come from this wrapper of the logged-in cashier.
            ew = new EmployeeWrapper(cmm.LoggedInCashier);

            dgvInventory.DataSource = iw;
            VendorManagement vm = new VendorManagement();
            CategoryManagement cm = new CategoryManagement();
            DepartmentManagement dm = new DepartmentManagement();
            vendorlist = vm.GetAllVendors(myMenuManager.StationSettings.ShowVendorsbyDescription);
            catlist = cm.GetAllCategorys(myMenuManager.StationSettings.ShowCategoriesbyDescription);
            deptlist = dm.GetAllDepartments(myMenuManager.StationSettings.ShowDepartmentbyDescription);

            VendorAuto = new AutoCompleteStringCollection();
            // Autocomplete offers the same ID values that CellValidating accepts, not
            // descriptions.
            VendorAuto.AddRange(vendorlist.Select(z => z.VendorNumber).ToArray());

            DepartmentAuto = new AutoCompleteStringCollection();
            DepartmentAuto.AddRange(deptlist.Select(z => z.DepartmentID).ToArray());

            CategoryAuto = new AutoCompleteStringCollection();
            CategoryAuto.AddRange(catlist.Select(z => z.CategoryID).ToArray());
        }

        /// <summary>
        /// Runs on a worker thread. If mut is not free within 500 ms the fetch is skipped, biw
        /// keeps its old rows, and the completed handler shows them again. Results go into biw
        /// instead of iw because iw is bound to the grid, which must only change on the UI thread.
        /// The finally block releases mut even when the query throws.
        /// </summary>
        private void Bw1_DoWork(object sender, DoWorkEventArgs e)
        {
            if (mut.WaitOne(500))
            {
                ItemManagement im = new ItemManagement();
                PageSize = 50;

                try
                {
                    biw.Clear();
                    biw.AddRange(im.GetItemsPaged(thisItemFilter, out RecordCount));
                }
                finally
                {
                    mut.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Runs on the UI thread. The page number uses integer division, so StartRecord 100 with
        /// PageSize 50 shows page 3. The page total rounds up in decimal, so 101 records shows "of
        /// 3".
        /// </summary>
        private void Bw1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            txtPageNumber.Text = (thisItemFilter.StartRecord / PageSize + 1).ToString();
            label2.Text = "of " + Math.Ceiling((decimal)RecordCount / (decimal)PageSize);

            // Clearing and refilling the existing bound list keeps the grid's DataSource and
            // column setup. Assigning a new list would need a rebind and initializeGrid again.
            iw.Clear();
            biw.ForEach(t =>
            {
                iw.Add(t);
            });
            pictureBox1.Visible = false;
            dgvInventory.Enabled = true;
            dgvInventory.Visible = true;
            dgvInventory.PerformLayout();
        }

        /// <summary>
        /// First-page load started by Load. Unlike bw1, it builds a new BindingList into iw, which
        /// the completed handler then binds. mut is released before a query exception is rethrown
        /// and after a normal finish. If cancellation was requested during the query, the result is
        /// flagged cancelled so the completed handler leaves the grid alone.
        /// </summary>
        private void Bw2_DoWork(object sender, DoWorkEventArgs e)
        {
            if (mut.WaitOne(500))
            {
                ItemManagement im = new ItemManagement();
                PageSize = 50;
                try
                {
                    iw = new BindingList<ItemWrapper>(im.GetItemsPaged(thisItemFilter, out RecordCount));
                }
                catch
                {
                    mut.ReleaseMutex();
                    throw;
                }
                if (bw2.CancellationPending)
                {
                    e.Cancel = true;
                }
                else
                {
                    mut.ReleaseMutex();
                }
            }
        }

        /// <summary>
        /// Binds the new iw and only then calls initializeGrid, which configures the grid's
        /// columns. If anything here throws, the empty catch leaves the busy picture showing and
        /// the grid hidden.
        /// </summary>
        private void Bw2_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                if (!e.Cancelled)
                {
                    txtPageNumber.Text = (thisItemFilter.StartRecord / PageSize + 1).ToString();
                    label2.Text = "of " + Math.Ceiling((decimal)RecordCount / (decimal)PageSize);
                    dgvInventory.DataSource = iw;
                    initializeGrid();
                    
                    pictureBox1.Visible = false;
                    dgvInventory.Enabled = true;
                    dgvInventory.Visible = true;
                    dgvInventory.PerformLayout();
                }
            }
            catch { }

        }
        /// <summary>
        /// Handles the menu manager's request to switch screens. If fe exists and this form is
        /// hidden, the user is asked whether to discard, and any answer but Yes refuses with
        /// CompleteSwitch(false). Otherwise it cancels busy workers, disposes each child form that
        /// was created, and accepts the switch. Bw1_DoWork never reads CancellationPending, so only
        /// bw2 can end early.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            // This form hides itself whenever it opens a child screen in its own place, so Visible
            // false means such a screen is showing.
            if (fe != null && this.Visible == false && MessageBox.Show("You have unsaved changes. Do you want to discard?", "Items", MessageBoxButtons.YesNo) != DialogResult.Yes)
            {
                myMenuManager.CompleteSwitch(false);
            }
            else
            {
                if (bw1 != null && bw1.IsBusy)
                {
                    bw1.CancelAsync();
                }
                if (bw2 != null && bw2.IsBusy)
                {
                    bw2.CancelAsync();
                }
                if (f != null)
                {
                    f.Dispose();
                }
                if (fih != null)
                {
                    fih.Dispose();
                }

                if (fe != null)
                {
                    fe.Dispose();
                }
                if (fnid != null)
                {
                    fnid.Dispose();
                }
                if (fip != null)
                {
                    fip.Dispose();
                }
                if (flp != null)
                {
                    flp.Dispose();
                }
                if (fadd != null)
                    fadd.Dispose();
                // The same ClearSwitch then CompleteSwitch(true) pair is used by the Change Grid
                // Layout menu item.
                myMenuManager.ClearSwitch();
                myMenuManager.CompleteSwitch(true);
            }
        }
        /// <summary>
        /// When the store's SuppressSearch setting is on and the filter is not for physical
        /// inventory, it shows an empty, configured grid without querying. Otherwise it hides the
        /// grid behind pictureBox1 and starts a newly created bw2 to fetch the first page.
        /// Exceptions are swallowed.
        /// </summary>
        private void frmInventoryGrid_Load(object sender, EventArgs e)
        {
            try
            {
                if (myMenuManager.StoreSettings.SuppressSearch && !thisItemFilter.inPhysicalInventory)
                {
                    // Set here too, so the paging handlers have a non-zero page size even though
                    // no page was fetched.
                    PageSize = 50;
                    iw = new BindingList<ItemWrapper>();
                    dgvInventory.DataSource = iw;
                    initializeGrid();
                }
                else
                {
                    pictureBox1.Visible = true;
                    dgvInventory.Enabled = false;
                    dgvInventory.Visible = false;
                    bw2 = new BackgroundWorker();
                    bw2.WorkerReportsProgress = false;
                    bw2.WorkerSupportsCancellation = true;
                    bw2.DoWork += new DoWorkEventHandler(Bw2_DoWork);
                    bw2.RunWorkerCompleted += new RunWorkerCompletedEventHandler(Bw2_RunWorkerCompleted);

                    bw2.RunWorkerAsync();
                }
            }
            catch { }

        }

        /// <summary>
        /// Applies the employee's saved column list. Columns not in the list are hidden. Every
        /// column is made read-only when the employee has neither UpdateItems nor Administrator, or
        /// when ManageItems or NoGridEditing is set. The second loop then sets display order plus
        /// per-column locks and currency formats, and each of its locks ORs in the first loop's
        /// lock so it can never unlock a column.
        /// </summary>
        private void initializeGrid()
        {


            List<string> gridlist = ew.GetItemGrid();

            dgvInventory.AutoGenerateColumns = false;
            foreach (DataGridViewColumn c in dgvInventory.Columns)
            {
                if (!gridlist.Contains(c.Name))
                {
                    c.Visible = false;
                }
                if ((ew.PermissionList.UpdateItems == false && ew.PermissionList.Administrator == false)
                    || myMenuManager.ManageItems || myMenuManager.StoreSettings.NoGridEditing)
                {
                    c.ReadOnly = true;
                }
            }



            // Reversing and counting down gives each saved name its position in the original list.
            // For [A, B, C] the loop visits C, B, A and assigns 2, 1, 0. A name with no matching
            // column still uses up its index.
            gridlist.Reverse();
            int DispIX = gridlist.Count;

            foreach (string s in gridlist)
            {
                DispIX--;
                // The column indexer returns null for a name that is not in the grid.
                if (dgvInventory.Columns[s] != null)
                {
                    dgvInventory.Columns[s].DisplayIndex = DispIX;
                    switch (s)
                    {
                        case "ItemID":
                        case "DateEntered":
                        case "LastDateSold":

                            dgvInventory.Columns[s].ReadOnly = true;
                            break;
                        case "NewCost":
                        case "UsedCost":
                            // Cost columns are editable only for employees with ChangeCost
                            // together with UpdateItems, or Administrator. An administrator on a
                            // store with NoGridEditing still stays read-only because of the OR
                            // with the earlier lock.
                            dgvInventory.Columns[s].ReadOnly = (((ew.PermissionList.ChangeCost &&
                                ew.PermissionList.UpdateItems) ||
                                ew.PermissionList.Administrator) ? false : true)
                                || dgvInventory.Columns[s].ReadOnly ;
                            dgvInventory.Columns[s].DefaultCellStyle.Format = "c";
                            break;
                        case "UsedInStock":
                        case "NewInStock":
                            // Stock quantities follow the same rule using ChangeQuan.
                            // AuditQuantityChanges locks them for everyone, administrators
                            // included.
                            dgvInventory.Columns[s].ReadOnly = (((ew.PermissionList.ChangeQuan &&
                                ew.PermissionList.UpdateItems)
                                || ew.PermissionList.Administrator) ? false : true)
                                || dgvInventory.Columns[s].ReadOnly
                                || myMenuManager.StoreSettings.AuditQuantityChanges;
                            break;
                        case "RetailPrice":

                        case "VendorCost1":
                        case "VendorCost2":
                        case "VendorCost3":
                        case "CaseCost":

                        case "VendorRetail1":
                        case "VendorRetail2":
                        case "VendorRetail3":
                        case "PreorderDeposit":
                            dgvInventory.Columns[s].DefaultCellStyle.Format = "c";
                            break;
                        case "NewPrice":
                        case "UsedPrice":
                        case "TradeinPrice":
                        case "TradeinPrice2":
                        case "UsedPrice2":
                        case "TradeinPriceCash":
                        case "TradeinPriceCash2":
                            // When the store generates trade-in or used prices automatically, all
                            // of these price columns are locked. They still get currency
                            // formatting.
                            dgvInventory.Columns[s].ReadOnly = myMenuManager.StoreSettings.AutoGenTradein || myMenuManager.StoreSettings.AutoGenUsed || dgvInventory.Columns[s].ReadOnly;
                            dgvInventory.Columns[s].DefaultCellStyle.Format = "c";
                            break;
                        default:
                            break;
                    }
                }
            }


        }


        /// <summary>
        /// Takes the row of the first selected cell and builds a fresh ItemWrapper from that row's
        /// ItemID. It then sets DialogResult OK, which closes the form only when it was shown with
        /// ShowDialog. With no cell selected it does nothing.
        /// </summary>
        private void btnSelect_Click(object sender, EventArgs e)
        {
            if (dgvInventory.SelectedCells.Count < 1)
                return;
            SelectedUsed = chkUsed.Checked;
            SelectedItem = new ItemWrapper(iw[dgvInventory.SelectedCells[0].RowIndex].ItemID);
            DialogResult = DialogResult.OK;
            // On the lookup screen (not as a dialog) a kit opens in the bundle editor.
            if (!Modal && SelectedItem.Kit)
            {
                frmBundleEdit fb = new frmBundleEdit(ref myMenuManager, new Bundle { BundleItemID = SelectedItem.ItemID }, false);
                Hide();
                fb.Parent = Parent;
                // When the bundle editor signals it has finished, this form is shown again.
                fb.BundleFinished += (s, ev) => Show();
                fb.Show();
                fb.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Any conversion or commit error reverts the cell to its previous value. Handling this
        /// event stops the grid's default error dialog.
        /// </summary>
        private void dgvInventory_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            dgvInventory.CancelEdit();  
        }

        /// <summary>
        /// Saves the edited row at once with SaveOrUpdate, but only if mut is free within 100 ms.
        /// Otherwise the change stays in memory only. The three special ItemIDs, compared
        /// case-insensitively, are never saved. The row's error text is cleared first so a message
        /// from CellValidating does not linger.
        /// </summary>
        private void dgvInventory_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if(mut.WaitOne(100))
            {
            dgvInventory.Rows[e.RowIndex].ErrorText = String.Empty;
            if (iw[e.RowIndex].ItemID.ToUpper() != "NON_INVENTORY" && iw[e.RowIndex].ItemID.ToUpper() != "GC" && iw[e.RowIndex].ItemID.ToUpper() != "SO-PRO")
            {
                bool saved = iw[e.RowIndex].SaveOrUpdate();
            }
                mut.ReleaseMutex();
            }
        }

        /// <summary>
        /// Runs before a cell's new value commits. Edits on the special items are always reverted.
        /// Each column then either sets row error text and cancels, which keeps the editor open for
        /// correction, or cancels and calls CancelEdit, which silently restores the old value.
        /// Length limits are 20 for ItemID3, vendor part numbers and TPOSDisplayName, 50 for names,
        /// descriptions and display poles, 40 for Manufacturer and 200 for Notes.
        /// </summary>
        private void dgvInventory_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            if (iw[e.RowIndex].ItemID.ToUpper() == "NON_INVENTORY" || iw[e.RowIndex].ItemID.ToUpper() == "GC" || iw[e.RowIndex].ItemID.ToUpper() == "SO-PRO")
            {
                dgvInventory.CancelEdit();
                return;
            }

            // ItemID2 is checked for spaces only, with no length limit.
            if (dgvInventory.Columns[e.ColumnIndex].Name == "ItemID2" )
            {
                if (e.FormattedValue.ToString().Contains(" "))
                {
                    dgvInventory.Rows[e.RowIndex].ErrorText = "ItemID2 may not contain spaces";
                    e.Cancel = true;
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "ItemID3" )
            {
                // A value over 20 characters gets the same spaces message.
                if (e.FormattedValue.ToString().Length > 20 || (e.FormattedValue != null && e.FormattedValue.ToString().Contains(" ")))
                {
                    dgvInventory.Rows[e.RowIndex].ErrorText = "ItemID3 may not contain spaces";
                    e.Cancel = true;
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "ItemName" )
            {
                // Item names must be 1 to 50 characters. Both an empty name and a 51-character
                // name show the "required" message.
                if (e.FormattedValue.ToString().Length > 50 || e.FormattedValue == null || e.FormattedValue.ToString() == "")
                {
                    dgvInventory.Rows[e.RowIndex].ErrorText = "Item Name is a required field";
                    e.Cancel = true;
                }
            } else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "ItemDesc1" )
            {
                if (e.FormattedValue.ToString().Length > 50 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }  else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "ItemDesc2" )
            {
                if (e.FormattedValue.ToString().Length > 50 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            } else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "Manufacturer" )
            {
                if (e.FormattedValue.ToString().Length > 40 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            } else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "DepartmentID" )
            {
                // An exact match passes. A case-only match rewrites the editor text to the stored
                // casing, for example "tools" becomes "TOOLS" when that is the stored ID. Anything
                // else is rejected with an error.
                if (deptlist.Count(z => z.DepartmentID == e.FormattedValue.ToString()) == 0)
                {
                    if (deptlist.Count(z => z.DepartmentID.ToUpper() == e.FormattedValue.ToString().ToUpper()) > 0)
                    {
                        (dgvInventory.EditingControl).Text = deptlist.First(z => z.DepartmentID.ToUpper() == e.FormattedValue.ToString().ToUpper()).DepartmentID;
                    }
                    else
                    {
                        dgvInventory.Rows[e.RowIndex].ErrorText = e.FormattedValue + " is not a valid Department ID";
                        e.Cancel = true;
                    }
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "CategoryID" )
                {
                // Same exact, case-corrected or rejected rule as departments, checked against
                // catlist.
                if (catlist.Count(z => z.CategoryID == e.FormattedValue.ToString()) == 0)
                    {
                    if (catlist.Count(z => z.CategoryID.ToUpper() == e.FormattedValue.ToString().ToUpper()) > 0)
                    {
                        (dgvInventory.EditingControl).Text = catlist.First(z => z.CategoryID.ToUpper() == e.FormattedValue.ToString().ToUpper()).CategoryID;
                    }
                    else
                    {
                        dgvInventory.Rows[e.RowIndex].ErrorText = e.FormattedValue + " is not a valid Category ID";
                        e.Cancel = true;
                    }
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorNumber")
            {
                // Unlike department and category, an empty vendor number is allowed. Otherwise it
                // follows the same case-correcting rule against vendorlist.
                if (e.FormattedValue != null && e.FormattedValue.ToString() != "" && !vendorlist.Exists(z => z.VendorNumber == e.FormattedValue.ToString()))
                {
                    if (vendorlist.Count(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()) > 0)
                    {
                        (dgvInventory.EditingControl).Text = vendorlist.First(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()).VendorNumber;
                    }
                    else
                    {
                        dgvInventory.Rows[e.RowIndex].ErrorText = e.FormattedValue + " is not a valid Vendor ID";
                        e.Cancel = true;
                    }
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorNumber2")
            {
                if (e.FormattedValue != null && e.FormattedValue.ToString() != "" && !vendorlist.Exists(z => z.VendorNumber == e.FormattedValue.ToString()))
                {
                    if (vendorlist.Count(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()) > 0)
                    {
                        (dgvInventory.EditingControl).Text = vendorlist.First(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()).VendorNumber;
                    }
                    else
                    {
                        dgvInventory.Rows[e.RowIndex].ErrorText = e.FormattedValue + " is not a valid Vendor ID";
                        e.Cancel = true;
                    }
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorNumber3")
            {
                if (e.FormattedValue != null && e.FormattedValue.ToString() != "" && !vendorlist.Exists(z => z.VendorNumber == e.FormattedValue.ToString()))
                {
                    if (vendorlist.Count(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()) > 0)
                    {
                        (dgvInventory.EditingControl).Text = vendorlist.First(z => z.VendorNumber.ToUpper() == e.FormattedValue.ToString().ToUpper()).VendorNumber;
                    }
                    else
                    {
                        dgvInventory.Rows[e.RowIndex].ErrorText = e.FormattedValue + " is not a valid Vendor ID";
                        e.Cancel = true;
                    }
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorPartNumber1")
            {
                // Vendor part number over 20 characters silently reverts.
                if (e.FormattedValue.ToString().Length > 20 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorPartNumber2")
            {
                if (e.FormattedValue.ToString().Length > 20 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "VendorPartNumber3")
            {
                if (e.FormattedValue.ToString().Length > 20 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "DisplayPole1")
            {
                if (e.FormattedValue.ToString().Length > 50 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "DisplayPole2")
            {
                if (e.FormattedValue.ToString().Length > 50 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if (dgvInventory.Columns[e.ColumnIndex].Name == "Notes")
            {
                // Notes over 200 characters silently revert.
                if (e.FormattedValue.ToString().Length > 200|| e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
            else
            if(dgvInventory.Columns[e.ColumnIndex].Name == "TPOSDisplayName")
            {
                if (e.FormattedValue.ToString().Length > 20 || e.FormattedValue == null)
                {
                    e.Cancel = true;
                    dgvInventory.CancelEdit();
                }
            }
        }

        /// <summary>
        /// Fetches the next page synchronously on the UI thread. It advances only while another
        /// page exists: with PageSize 50 and RecordCount 120, StartRecord 0 moves to 50, but at 100
        /// the check 150 &lt; 120 fails and nothing changes. iw is cleared before the query, so a
        /// failed fetch leaves an empty grid and stale labels.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (mut.WaitOne(1000))
            {
                if (PageSize + thisItemFilter.StartRecord < RecordCount)
                {
                    thisItemFilter.StartRecord = thisItemFilter.StartRecord + PageSize;
                    iw.Clear();
                    try
                    {
                        new ItemManagement().GetItemsPaged(thisItemFilter, out RecordCount).ForEach(t =>
                        {
                            iw.Add(t);
                        });

                        txtPageNumber.Text = (thisItemFilter.StartRecord / PageSize + 1).ToString();
                        label2.Text = "of " + Math.Ceiling((decimal)RecordCount / (decimal)PageSize);
                    }
                    catch { }
                }
                mut.ReleaseMutex();
            }
        }

        /// <summary>
        /// Steps back one page and clamps at the first record, so StartRecord 30 becomes 0. On the
        /// first page it does nothing.
        /// </summary>
        private void btnPrevious_Click(object sender, EventArgs e)
        {
            if (mut.WaitOne(1000))
            {
                if (thisItemFilter.StartRecord > 0)
                {
                    if (thisItemFilter.StartRecord - PageSize > 0)
                    {
                        thisItemFilter.StartRecord = thisItemFilter.StartRecord - PageSize;
                    }
                    else
                    {
                        thisItemFilter.StartRecord = 0;
                    }
                    iw.Clear();

                    try
                    {
                        new ItemManagement().GetItemsPaged(thisItemFilter, out RecordCount).ForEach(t =>
                        {
                            iw.Add(t);
                        });

                        txtPageNumber.Text = (thisItemFilter.StartRecord / PageSize + 1).ToString();
                        label2.Text = "of " + Math.Ceiling((decimal)RecordCount / (decimal)PageSize);
                    }
                    catch { }
                }
                mut.ReleaseMutex();
            }
        }

        /// <summary>
        /// On Enter with a whole number, jumps to that page. A target past the end goes to the
        /// start of the last page: RecordCount 120 and target 9 give 400 &gt; 120, so StartRecord
        /// becomes 120 / 50 * 50 = 100. A target of 0 or less gives a negative start, which is
        /// clamped to 0. It does not wait on mut.
        /// </summary>
        private void txtPageNumber_KeyPress(object sender, KeyPressEventArgs e)
        {
            int target;
            if (e.KeyChar == 13 && Int32.TryParse(txtPageNumber.Text, out target))
            {
                if (PageSize * (target - 1) > RecordCount)
                {
                    thisItemFilter.StartRecord = (RecordCount / PageSize) * PageSize;
                }
                else
                {
                    thisItemFilter.StartRecord = (target - 1) * PageSize;
                    
                }
                if (thisItemFilter.StartRecord < 0)
                {
                    thisItemFilter.StartRecord = 0;
                }
                iw.Clear();

                try
                {
                    new ItemManagement().GetItemsPaged(thisItemFilter, out RecordCount).ForEach(t =>
                    {
                        iw.Add(t);
                    });

                    // The box is rewritten from the new start, so StartRecord 100 shows ceil(2) +
                    // 1 = 3. The "of N" label is not updated here.
                    txtPageNumber.Text = ((int)(Math.Ceiling((double)thisItemFilter.StartRecord / PageSize) + 1)).ToString();
                }
                catch { }
            }
        }

        /// <summary>
        /// Dispatches on the clicked item's Text, so each case string must match the menu caption
        /// exactly. Child screens all follow the same pattern: create the screen with this form's
        /// data, hide this form, give the screen this form's parent, subscribe to its finish event
        /// so this form is shown again, then show and dock it to fill.
        /// </summary>
        private void cmsMenu_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {

            ToolStripItem ti = e.ClickedItem;
            switch (ti.Text)
            {
                case "Change Grid Layout":
                    myMenuManager.ClearSwitch();
                    myMenuManager.PendingForm = "frmItemGridLayout";
                    myMenuManager.CompleteSwitch(true);
                    break;
                case "Check Item History":

                    if (dgvInventory.SelectedCells.Count == 0)
                        break;
                    // The history screen opens for the row of the first selected cell.
                    fih = new frmItemHistory(ref myMenuManager, iw[dgvInventory.SelectedCells[0].RowIndex].ItemID, false);
                    Hide();
                    fih.Parent = Parent;
                    fih.HistoryFinished += new frmItemHistory.HistoryFinishedHandler(Fih_HistoryFinished);
                    fih.Show();
                    fih.Dock = DockStyle.Fill;
                    
                    break;

                case "Set Add-on Items":

                    // Add-ons apply to every item matching the filter, not just the selection. The
                    // count is RecordCount from the last fetch, and only more than one item asks
                    // for confirmation.
                    if (RecordCount <= 0)
                        break;
                    if (RecordCount > 1)
                    {
                        if (MessageBox.Show("You are about to set add-ons for " + RecordCount.ToString() + " items.  Proceed?"
                           , "FenvoTia",
                            MessageBoxButtons.YesNo) == DialogResult.No)
                        {
                            break;
                        }
                    }

                    fadd = new frmAddons(ref myMenuManager, thisItemFilter);
                    Hide();
                    fadd.Parent = Parent;
                    fadd.AddOnFinished += new frmAddons.AddOnFinishedHandler(Fadd_AddOnFinished);
                    fadd.Show();
                    fadd.Dock = DockStyle.Fill;
                    break;
                case "Instant Purchase Order":
                    if (dgvInventory.SelectedCells.Count == 0)
                        break;

                    // Rows with an empty ItemID are skipped.
                    if (iw[dgvInventory.SelectedCells[0].RowIndex].ItemID == "")
                    {
                        break;
                    }
                    else
                    {
                        fip = new frmInstantPO(myMenuManager, vendorlist, iw[dgvInventory.SelectedCells[0].RowIndex].ItemID, iw[dgvInventory.SelectedCells[0].RowIndex].ItemName);
                        Hide();
                        fip.Parent = Parent;
                        fip.POFinished += new frmInstantPO.POFinishedHandler(Fip_POFinished);
                        fip.Show();
                        fip.Dock = DockStyle.Fill;
                        
                    }
                    break;

                case "New Item Defaults":
                    fnid = new frmNewItemDefaults(ref myMenuManager, catlist, deptlist, vendorlist);
                    Hide();
                    fnid.Parent = Parent;
                    fnid.DefaultsFinished += new frmNewItemDefaults.DefaultsFinishedHandler(Fnid_DefaultsFinished);
                    fnid.Show();
                    fnid.Dock = DockStyle.Fill;
                    break;

                case "Stock Check (Enterprise)":
                    if (dgvInventory.SelectedCells.Count == 0)
                        break;

                    if (iw[dgvInventory.SelectedCells[0].RowIndex].ItemID == "")
                    {
                        break;
                    }
                    else
                    {
                        // A new corporate client is built from station settings on each click. The
                        // quantity dialog is shown modally for the selected ItemID.
                        Clients.Credentials credentials = new Clients.Credentials(myMenuManager.StationSettings.EnterpriseUsername
                            , myMenuManager.StationSettings.EnterprisePassword, myMenuManager.StationSettings.CertificateLocation
                            , myMenuManager.StationSettings.EnterprisePassword);
                        Clients.CorpSClient eClient = new Clients.CorpSClient(myMenuManager.StationSettings.CorpIP
                            , myMenuManager.StationSettings.CorpPort.ToString()
                            , credentials);

                        frmQuanDisplay sta = new frmQuanDisplay(iw[dgvInventory.SelectedCells[0].RowIndex].ItemID, eClient);
                        sta.StartPosition = FormStartPosition.CenterParent;
                        sta.ShowDialog();
                    }
                    break;
                case "Export to Text File":
                    // This local f hides the frmItemSearch field inside this case. Cancelling the
                    // dialog leaves FileName empty, so nothing is exported.
                    SaveFileDialog f = new SaveFileDialog();
                    f.Filter = "Text File(*.txt)|*.txt";
                    f.ShowDialog();
                    if (f.FileName != "")
                    {
                        ExportSearch(thisItemFilter, f.FileName);
                    }
                    break;
                case "Mass Print Labels":
                    // Requires Administrator or PrintBarcodes, and does nothing without a message
                    // otherwise. All Stock queues each item's new and used counts, while New Stock
                    // and Used Stock zero the other count. Specific Quantity queues the chosen
                    // count at one price level, and only the UsedPrice2 level fills Used2Quantity.
                    if (ew.PermissionList.Administrator || ew.PermissionList.PrintBarcodes)
                    {
                        frmLabelSelection selform = new frmLabelSelection();
                        selform.ShowDialog();
                        if (selform.DialogResult == DialogResult.OK)
                        {
                            // Fetches every matching item, not just the page shown.
                            List<ItemSimple> ItemsToPrint = GetSimpleItems(thisItemFilter);
                            List<BarcodeQueue> myBQ;

                            switch (selform.SelectionMode)
                            {
                                case frmLabelSelection.QuantityMode.AllStock:

                                    myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = z.NewQuantity, UsedQuantity = z.UsedQuantity, Used2Quantity = 0 }).ToList();

                                    LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                    break;
                                case frmLabelSelection.QuantityMode.NewStock:
                                    myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = z.NewQuantity, UsedQuantity = 0, Used2Quantity = 0}).ToList();

                                    LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                    break;
                                case frmLabelSelection.QuantityMode.UsedStock:
                                    myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = 0, UsedQuantity = z.UsedQuantity, Used2Quantity = 0 }).ToList();

                                    LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                    break;
                                case frmLabelSelection.QuantityMode.SpecificQuantity:

                                    switch (selform.PriceLevelToPrint)
                                    {
                                        case frmLabelSelection.PriceLevel.NewPrice:
                                            myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = selform.QuantityToPrint, UsedQuantity = 0, Used2Quantity = 0 }).ToList();

                                            LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                            break;
                                        case frmLabelSelection.PriceLevel.UsedPrice:
                                            myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = 0, UsedQuantity = selform.QuantityToPrint, Used2Quantity = 0 }).ToList();

                                            LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                            break;
                                        case frmLabelSelection.PriceLevel.UsedPrice2:
                                            myBQ = ItemsToPrint.Select(z => new BarcodeQueue { ItemID = z.ItemID, NewQuantity = 0, UsedQuantity = 0, Used2Quantity = selform.QuantityToPrint }).ToList();

                                            LabelPrinterUtility.PrintLabelsWithDefaultValuesFromQueue(myMenuManager, myBQ);
                                            break;
                                        default:
                                            break;
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                    break;

            }
        }

        private void Fadd_AddOnFinished(object sender, EventArgs e)
        {
            Show();
        }

        /// <summary>
        /// Temporarily widens the filter to start at 0 with a page size of 100000, so the file
        /// covers up to that many matches instead of the current page. Columns follow the
        /// employee's grid list. itemf is the form's own filter, so the finally block restores both
        /// values to keep the grid's paging intact even when writing fails.
        /// </summary>
        private void ExportSearch(ItemFilter itemf, String FileName)
        {
            var oldStart = itemf.StartRecord;
            var oldSize = itemf.PageSize;
            itemf.StartRecord = 0;
            itemf.PageSize = 100000;
            try
            {
                ItemManagement im = new ItemManagement();
                im.WriteItemsTabDelimited(itemf, FileName
                    ,ew.GetItemGrid());
            }
            finally
            {
                itemf.StartRecord = oldStart;
                itemf.PageSize = oldSize;
            }
        }

        /// <summary>
        /// Uses the same widen-then-restore pattern as ExportSearch, returning simple rows for
        /// label printing.
        /// </summary>
        private List<ItemSimple> GetSimpleItems(ItemFilter itemf)
        {
            var oldStart = itemf.StartRecord;
            var oldSize = itemf.PageSize;
            itemf.StartRecord = 0;
            itemf.PageSize = 100000;
            try
            {
                ItemManagement im = new ItemManagement();
                return im.GetSimpleItemsFiltered(itemf);
            }
            finally
            {
                itemf.StartRecord = oldStart;
                itemf.PageSize = oldSize;
            }
        }

        /// <summary>
        /// Shows the form again and reloads the current page through bw1 behind the busy picture.
        /// bw1 must be idle here, since RunWorkerAsync throws while it is busy.
        /// </summary>
        private void Fip_POFinished(object sender, EventArgs e)
        {
            Show();
            pictureBox1.Visible = true;
            dgvInventory.Enabled = false;
            dgvInventory.Visible = false;
            bw1.RunWorkerAsync();
        }

        private void Fih_HistoryFinished(object sender, EventArgs e)
        {
            Show();
        }

        private void Fnid_DefaultsFinished(object sender, EventArgs e)
        {
            Show();
        }


        private void btnExit_Click(object sender, EventArgs e)
        {
            // Closes the form only when it was shown modally. SelectedItem keeps whatever value it
            // already had.
            DialogResult = DialogResult.Cancel;

        }

        /// <summary>
        /// The grid can reuse one TextBox editor across columns, so each time an editor is shown
        /// this handler attaches the right autocomplete source or switches autocomplete off.
        /// Otherwise a department list could carry over into a notes cell. The header text of the
        /// first selected cell's column chooses the case, so headers must equal these IDs. Errors,
        /// such as having no selected cell, are ignored.
        /// </summary>
        private void dgvInventory_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {

            try
            {
                string HeaderValue = dgvInventory.Columns[dgvInventory.SelectedCells[0].ColumnIndex].HeaderText;
                switch (HeaderValue)
                {
                    case "DepartmentID":
                        TextBox dep = e.Control as TextBox;
                        if (dep != null)
                        {
                            dep.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                            dep.AutoCompleteSource = AutoCompleteSource.CustomSource;
                            dep.AutoCompleteCustomSource = DepartmentAuto;
                        }
                        break;

                    case "CategoryID":
                        TextBox cat = e.Control as TextBox;
                        if (cat != null)
                        {
                            cat.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                            cat.AutoCompleteSource = AutoCompleteSource.CustomSource;
                            cat.AutoCompleteCustomSource = CategoryAuto;
                        }
                        break;

                    case "VendorNumber":
                    case "VendorNumber2":
                    case "VendorNumber3":
                        TextBox ven = e.Control as TextBox;
                        if (ven != null)
                        {
                            ven.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
                            ven.AutoCompleteSource = AutoCompleteSource.CustomSource;
                            ven.AutoCompleteCustomSource = VendorAuto;
                        }
                        break;
                    default:
                        TextBox def = e.Control as TextBox;
                        if (def != null)
                        {
                            def.AutoCompleteMode = AutoCompleteMode.None;
                        }
                        break;

                }
            }
            catch { }
        }

        private void txtQuickSearch_TextChanged(object sender, EventArgs e)
        {
            
        }

        /// <summary>
        /// On Enter with text, strips a configured new or used prefix case-insensitively, so prefix
        /// "N" turns "n123" into "123". Both checks run in turn on the remaining text. It then
        /// starts a quick search from record 0 via bw1. If bw1 is busy, RunWorkerAsync throws, the
        /// empty catch swallows it, and the running search finishes instead.
        /// </summary>
        private void txtQuickSearch_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == 13)
            {
                if (txtQuickSearch.Text.Trim() != "")
                {
                    try
                    {
                        // The trimmed, stripped text is written back into the box, and that text
                        // becomes the search string.
                        if(myMenuManager.StoreSettings.NewPrefixEnabled && txtQuickSearch.Text.Trim().ToUpper().StartsWith(myMenuManager.StoreSettings.NewPrefix.ToUpper()))
                            txtQuickSearch.Text = txtQuickSearch.Text.Trim().Substring(myMenuManager.StoreSettings.NewPrefix.Length);
                        if (myMenuManager.StoreSettings.UsedPrefixEnabled && txtQuickSearch.Text.Trim().ToUpper().StartsWith(myMenuManager.StoreSettings.UsedPrefix.ToUpper()))
                            txtQuickSearch.Text = txtQuickSearch.Text.Trim().Substring(myMenuManager.StoreSettings.UsedPrefix.Length);


                        thisItemFilter.QuickSearch = true;
                        thisItemFilter.QuickSearchString = txtQuickSearch.Text;
                        thisItemFilter.StartRecord = 0;
                        pictureBox1.Visible = true;
                        dgvInventory.Enabled = false;
                        dgvInventory.Visible = false;
                        
                        e.Handled = true;
                        bw1.RunWorkerAsync();
                    }
                    catch { }
                }
                else
                {
                    if (bw1.IsBusy)
                    {
                        e.Handled = true;
                        return;
                    }
                    // Empty text resets the filter to show everything. Quick search, scheduling
                    // and any criteria passed in by the constructor are dropped, and only
                    // inPhysicalInventory is kept.
                    bool ip = thisItemFilter?.inPhysicalInventory ?? false;
                    thisItemFilter = new ItemFilter();
                    thisItemFilter.inPhysicalInventory = ip;
                    pictureBox1.Visible = true;
                    dgvInventory.Enabled = false;
                    dgvInventory.Visible = false;
                    

                    e.Handled = true;

                    bw1.RunWorkerAsync();
                }
            }
        }

        private void txtQuickSearch_KeyDown(object sender, KeyEventArgs e)
        {

        }

        private void txtQuickSearch_MouseClick(object sender, MouseEventArgs e)
        {

        }

        private void txtQuickSearch_Enter(object sender, EventArgs e)
        {

        }

        private void dgvInventory_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        private void dgvInventory_DoubleClick(object sender, EventArgs e)
        {
            // Double-clicking picks the row exactly as the Select button does.
            btnSelect.PerformClick();
        }

        private void chkSchedule_CheckedChanged(object sender, EventArgs e)
        {
            // Re-runs the current quick-search text with the scheduling-only flag toggled.
            // StartRecord is not reset, so the fetch keeps the current offset.
            if (Initialized)
            {
                thisItemFilter.GetOnlyForScheduling = chkSchedule.Checked;
                thisItemFilter.QuickSearch = true;
                thisItemFilter.QuickSearchString = txtQuickSearch.Text;
                pictureBox1.Visible = true;
                dgvInventory.Enabled = false;
                dgvInventory.Visible = false;
                bw1.RunWorkerAsync();
            }
        }
    }
}

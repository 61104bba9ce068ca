/*
 * Shows corporate items one page at a time in a read-only grid and lets the user pick one for the
 * caller. Load fetches the first page with an empty filter. Search, Previous and Next change the
 * shared filter, sort and offset fields and then call GetPage, which fetches the page, rebinds the
 * grid and updates the record label. Department, category and vendor ID lists are fetched once and
 * cached for the search dialog. Column order and widths can be saved to user settings, are
 * reapplied on every rebind, and can be reset to the layout captured at load.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using CorpPOCO;
using Clients;

namespace SearchScreens
{
    public class frmItems : Form
    {
        /// <summary>
        /// Set only by Select, and stays null when the form is closed with Exit.
        /// </summary>
        public Item ItemToReturn;

        /// <summary>
        /// Service client supplied by the caller; every fetch in this form goes through it.
        /// </summary>
        CorpSClient corps;
        string message;
        /// <summary>
        /// Current page of items, null until the first successful GetItems call; btnSelect_Click
        /// looks up the chosen item here.
        /// </summary>
        List<Item> Items;
        /// <summary>
        /// Starts as a new, unset filter, so the first page on load uses whatever that filter
        /// selects by default; a search dialog that returns OK replaces it.
        /// </summary>
        EPOSCorpServiceS.ItemFilter Filter = new EPOSCorpServiceS.ItemFilter();
        EPOSCorpServiceS.ItemSortOptions SortOption;
        /// <summary>
        /// CurrentRow is the zero-based offset of the first record on the page, and TotalRows is
        /// the count that the service reports for the whole filter.
        /// </summary>
        int CurrentRow, TotalRows;
        /// <summary>
        /// Page size and sort direction in effect until a search dialog returns OK.
        /// </summary>
        int PageSize = 25;
        bool Ascending = true;
        List<Store> Stores;
        /// <summary>
        /// The department, category and vendor caches stay null until a fetch succeeds, because
        /// btnSearch_Click assigns each Load result back to them.
        /// </summary>
        List<string> DepartmentIDs;
        List<string> CategoryIDs;
        List<string> VendorIDs;
        /// <summary>
        /// Column layout taken from the designer before any saved layout is applied; Reset returns
        /// to it.
        /// </summary>
        StringCollection defaultGridSettings;
       
        /// <summary>
        /// Controls start at their designer positions, and the Resize handler moves them whenever
        /// the size changes.
        /// </summary>
        public frmItems(CorpSClient corps)
        {
            InitializeComponent();
            this.corps = corps;
            Resize += new EventHandler(ResizedFormHandler);
        }

        /// <summary>
        /// Layout offsets are taken from the outer Width and Height, not ClientSize. At the minimum
        /// size of 950 by 683 the grid is 870 by 423, and Select sits at x 425.
        /// </summary>
        private void ResizedFormHandler(object sender, System.EventArgs e)
        {
            Grid.Size = new Size(Width - 80, Height - 260);
            btnSelect.Location = new Point((Width - 332)/2 + 116, Height - 220);
            // At height 683, Search and Exit sit at y 586, the label at 523, and Select with the
            // paging buttons at 463. The grid ends at 36 + 423 = 459, which leaves 4 pixels above
            // that row.
            btnSearch.Location = new Point(27, Height - 97);
            btnExit.Location = new Point(Width - 153, Height - 97);
            lblRecords.Location = new Point(27, Height - 160);
            btnPrevious.Location = new Point(27, Height - 220);
            btnNext.Location = new Point(Width - 153, Height - 220);
        }

        /// <summary>
        /// Returns the cached list if one exists. On a service error it shows a message and returns
        /// null, so the fetch is retried on the next call.
        /// </summary>
        List<Store> LoadStores()
        {
            if (Stores != null)
            {
                return Stores;
            }
            else
            {
                try
                {
                    return corps.GetStores(out message);
                }
                catch
                {
                    MessageBox.Show("Error communicating with corporate service");
                    return null;
                }
            }
        }
        /// <summary>
        /// Follows the same cache-then-fetch pattern as LoadStores, for department IDs. The cache
        /// only holds because the caller stores the result back into DepartmentIDs.
        /// </summary>
        List<string> LoadDepartments()
        {
            if (DepartmentIDs != null)
            {
                return DepartmentIDs;
            }
            else
            {
                try
                {
                    return corps.GetDepartmentIDs();
                }
                catch
                {
                    MessageBox.Show("Error communicating with corporate service");
                    return null;
                }
            }
        }
        /// <summary>
        /// Same pattern for category IDs; a failure returns null and shows its own message box.
        /// </summary>
        List<string> LoadCategorys()
        {
            if (CategoryIDs != null)
            {
                return CategoryIDs;
            }
            else
            {
                try
                {
                    return corps.GetCategoryIDs();
                }
                catch
                {
                    MessageBox.Show("Error communicating with corporate service");
                    return null;
                }
            }
        }
        /// <summary>
        /// Same pattern for vendor IDs. A search where all three fetches fail shows three message
        /// boxes in a row.
        /// </summary>
        List<string> LoadVendors()
        {
            if (VendorIDs != null)
            {
                return VendorIDs;
            }
            else
            {
                try
                {
                    return corps.GetVendorIDs();
                }
                catch
                {
                    MessageBox.Show("Error communicating with corporate service");
                    return null;
                }
            }
        }
        /// <summary>
        /// Every search and paging step ends here. It fetches the page at CurrentRow using the
        /// current filter, sort, direction and PageSize, then rebinds and relabels.
        /// </summary>
        void GetPage()
        {
            // If the service call fails, Items keeps the previous page and the grid is redrawn
            // with it.
            try
            {
            // TotalRows comes back as an out value from this call, and both the label and the Next
            // check depend on it.
            Items = corps.GetItems(out message, out TotalRows, Filter, SortOption, Ascending, CurrentRow, PageSize);
            }
            catch
            {
                MessageBox.Show("Error communicating with corporate service");
            }
            LoadGrid();
            // The last record number is capped at the total. For example, CurrentRow 50, PageSize
            // 25 and TotalRows 60 show "Record(s) 51 - 60 of 60". An empty result shows "1 - 0 of
            // 0".
            int e = CurrentRow + PageSize;
            if (e > TotalRows) e = TotalRows;
            lblRecords.Text = String.Format("Record(s) {0} - {1} of {2}", (CurrentRow + 1).ToString(),
                e.ToString(), TotalRows.ToString());
        }        
        /// <summary>
        /// Called only from GetPage, after Items has been refreshed.
        /// </summary>
        void LoadGrid()
        {
            // Clearing the source first forces a full rebind. The columns survive because
            // AutoGenerateColumns is false, but the saved layout is reapplied after every page.
            Grid.DataSource = null;
            Grid.DataSource = Items;
            // Settings are read on each call, so a layout that Save or Reset has just written
            // takes effect at the next rebind.
            loadGridSettings(Properties.Settings.Default.ItemsGridSettings);
        }

        private void frmItems_Load(object sender, EventArgs e)
        {
            // This must run before GetPage applies the saved layout, so it records the designer
            // layout that Reset returns to.
            defaultGridSettings = getGridSettings();
            GetPage();
            // Stores are fetched after the first page is shown. A failed fetch leaves Stores null
            // and shows its own message.
            Stores = LoadStores();                     
        }
        void loadGridSettings(StringCollection cols)
        {
            // Only a null collection, meaning no layout has ever been saved, is caught here and
            // leaves the designer layout. An empty collection after a reset changes nothing. Bad
            // numbers or a column index beyond the grid still throw.
            try
            {
                String[] s = new String[cols.Count];
                cols.CopyTo(s, 0);
                // Sorting applies DisplayIndex values from lowest to highest, so earlier
                // assignments are not shifted by later ones.
                Array.Sort(s);
                for (int i = 0; i < s.Length; i++)
                {
                    String[] t = s[i].Split(',');
                    // The third field is the column's collection index, so an entry always reaches
                    // the same column wherever the user dragged it. For example, "03,200,5" gives
                    // column 5 DisplayIndex 3 and width 200.
                    int ix = int.Parse(t[2]);
                    Grid.Columns[ix].DisplayIndex = (Int16.Parse(t[0]));
                    Grid.Columns[ix].Width = (Int16.Parse(t[1]));
                }
            }
            catch (NullReferenceException)
            {
                //leaving default settings
            }
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            // Setting Cancel before Close gives a ShowDialog caller a definite non-OK result.
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnSearch_Click(object sender, EventArgs e)
        {            
            // Each list is fetched from the service only once and then reused. A failed fetch
            // leaves null, so the next search tries again.
            DepartmentIDs = LoadDepartments();
            CategoryIDs = LoadCategorys();
            VendorIDs = LoadVendors();
            // The dialog receives the cached lists as they stand, and any of them may be null
            // after a failed fetch.
            frmItemSearch f = new frmItemSearch(DepartmentIDs, CategoryIDs, VendorIDs);
            // This form is hidden while the modal search dialog is open and is shown again
            // whatever the dialog returned.
            Hide();
            f.ShowDialog();
            Show();           
            // Any other result leaves the filter, sort, page size and offset unchanged, and
            // nothing is fetched again.
            if (f.DialogResult == DialogResult.OK)
            {
                Filter = f.Filter;
                SortOption = f.SortOption;
                Ascending = f.Ascending;
                PageSize = f.PageSize;
                // A new filter or page size invalidates the old offset, so paging restarts at the
                // first record.
                CurrentRow = 0;
                GetPage();
            }
        }

        private void btnPrevious_Click(object sender, EventArgs e)
        {
            if (CurrentRow > 0)
            {
                if (CurrentRow <= PageSize)
                    CurrentRow = 0;
                else
                    CurrentRow = CurrentRow - PageSize;
                GetPage();
            }
        }
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (CurrentRow + PageSize < TotalRows)
            {
                CurrentRow = CurrentRow + PageSize;
                GetPage();
            }
        }

        private void mnuSaveGrid_Click(object sender, EventArgs e)
        {
            // Captures the current display order and width of every column. Save writes the user
            // settings, so the layout is there on the next run.
            Properties.Settings.Default.ItemsGridSettings = getGridSettings();
            Properties.Settings.Default.Save();
        }
        /// <summary>
        /// Returns one "displayIndex,width,columnIndex" string per column, for example "03,200,5"
        /// for the sixth column shown fourth at 200 pixels.
        /// </summary>
        StringCollection getGridSettings()
        {
            StringCollection cols = new StringCollection();
            int ix = 0;
            // Columns are enumerated in collection order, not display order, so ix matches the
            // Grid.Columns[ix] lookup in loadGridSettings.
            foreach (DataGridViewColumn c in Grid.Columns)
            {
                // DisplayIndex is zero-padded to two digits so that the string sort in
                // loadGridSettings puts entries in display order; "03" sorts before "10", but
                // three-digit indexes would sort out of place.
                cols.Add(String.Format("{0},{1},{2}", c.DisplayIndex.ToString("D2"), c.Width, ix));
                ix++;
            }
            return cols;
        }

        private void mnuReset_Click(object sender, EventArgs e)
        {
            // The saved layout is cleared before GetPage, so the rebind applies nothing and the
            // captured defaults are then put back.
            Properties.Settings.Default.ItemsGridSettings = new StringCollection();
            Properties.Settings.Default.Save();
            GetPage();
            loadGridSettings(defaultGridSettings);
        }

        private void btnSelect_Click(object sender, EventArgs e)
        {            
            // Nothing happens without a loaded page or a selected row. MultiSelect is false and
            // selection is by full row, so at most one row can be selected.
            if (Items == null || Grid.SelectedRows.Count == 0)
                return;
            // Cells[0] is the ItemID column by collection index, so user reordering does not
            // change which value is read. Single throws unless exactly one loaded item has that
            // ID.
            ItemToReturn = Items.Single(s => s.ItemID == Grid.SelectedRows[0].Cells[0].Value.ToString());
            // Setting DialogResult closes the form when it is shown modally. The caller reads
            // ItemToReturn only after OK.
            DialogResult = DialogResult.OK;
        }

        private void btnPrevious_Click_1(object sender, EventArgs e)
        {
            // Steps back one page but never below zero. For example, CurrentRow 20 with PageSize
            // 25 goes to 0.
            if (CurrentRow > 0)
            {
                if (CurrentRow <= PageSize)
                    CurrentRow = 0;
                else
                    CurrentRow = CurrentRow - PageSize;
                GetPage();
            }
        }

        private void btnNext_Click_1(object sender, EventArgs e)
        {
            // Advances only while records remain past this page. For example, 50 + 25 = 75 is not
            // below 60, so the last page stays.
            if (CurrentRow + PageSize < TotalRows)
            {
                CurrentRow = CurrentRow + PageSize;
                GetPage();
            }
        }

        /// <summary>
        /// Disposes the designer container, which owns the binding source, and then the form
        /// itself.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Owns itemBindingSource, the only component created with it, and is disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.DataGridView Grid;
        internal System.Windows.Forms.Button btnSelect;
        internal System.Windows.Forms.Button btnExit;
        /// <summary>
        /// Gives the grid the Item schema at design time; LoadGrid replaces the grid's DataSource
        /// with the Items list at run time.
        /// </summary>
        private System.Windows.Forms.BindingSource itemBindingSource;
        internal System.Windows.Forms.Button btnSearch;

        /// <summary>
        /// Builds the grid with 53 read-only columns, each bound by DataPropertyName to an Item
        /// property; Reorder Level is bound to NewMin. The order in AddRange sets the collection
        /// indexes kept in saved layouts, so inserting or removing a column shifts the saved
        /// entries onto other columns. Previous and Next are wired to btnPrevious_Click_1 and
        /// btnNext_Click_1. The minimum size of 950 by 683 keeps the offsets in ResizedFormHandler
        /// positive.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.Grid = new System.Windows.Forms.DataGridView();
            this.itemIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.itemID2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.itemID3DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.nameDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.descriptionDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.description2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.manufacturerDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.manufacturer2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.locationDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.departmentIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.categoryIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ReorderLevel = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ReorderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.serviceDataGridViewCheckBoxColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.costDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.priceDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Retail_Price = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Rated = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.Returnable = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.Online = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.StreetDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CutOutDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorID2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorID3DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorPartNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorPartNum2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorPartNum3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorDiscount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorDiscount2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.VendorDiscount3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorCostDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorCost2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.vendorCost3DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.UseVendorDiscount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CustomerDisplay1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CustomerDisplay2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Note = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Active = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.preorderDataGridViewCheckBoxColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.preorderDateDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.preorderMinPaymentDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.serialNumberedDataGridViewCheckBoxColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.UsedMax = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.usedCostDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.usedPriceDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.usedPrice2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tradeinPriceDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tradeinPrice2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tradeinPriceCashDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tradeinPriceCash2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.locationCreatedDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dateCreatedDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.itemBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.btnSelect = new System.Windows.Forms.Button();
            this.btnExit = new System.Windows.Forms.Button();
            this.btnSearch = new System.Windows.Forms.Button();
            this.ItemsMenuStrip = new System.Windows.Forms.MenuStrip();
            this.mnuTools = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSaveGrid = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuReset = new System.Windows.Forms.ToolStripMenuItem();
            this.lblRecords = new System.Windows.Forms.Label();
            this.btnPrevious = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.Grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.itemBindingSource)).BeginInit();
            this.ItemsMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // Grid
            // 
            this.Grid.AllowUserToOrderColumns = true;
            this.Grid.AllowUserToResizeRows = false;
            this.Grid.AutoGenerateColumns = false;
            this.Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.Grid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.itemIDDataGridViewTextBoxColumn,
            this.itemID2DataGridViewTextBoxColumn,
            this.itemID3DataGridViewTextBoxColumn,
            this.nameDataGridViewTextBoxColumn,
            this.descriptionDataGridViewTextBoxColumn,
            this.description2DataGridViewTextBoxColumn,
            this.manufacturerDataGridViewTextBoxColumn,
            this.manufacturer2DataGridViewTextBoxColumn,
            this.locationDataGridViewTextBoxColumn,
            this.departmentIDDataGridViewTextBoxColumn,
            this.categoryIDDataGridViewTextBoxColumn,
            this.ReorderLevel,
            this.ReorderQuantity,
            this.serviceDataGridViewCheckBoxColumn,
            this.costDataGridViewTextBoxColumn,
            this.priceDataGridViewTextBoxColumn,
            this.Retail_Price,
            this.Rated,
            this.Returnable,
            this.Online,
            this.StreetDate,
            this.CutOutDate,
            this.vendorIDDataGridViewTextBoxColumn,
            this.vendorID2DataGridViewTextBoxColumn,
            this.vendorID3DataGridViewTextBoxColumn,
            this.VendorPartNum,
            this.VendorPartNum2,
            this.VendorPartNum3,
            this.VendorDiscount,
            this.VendorDiscount2,
            this.VendorDiscount3,
            this.vendorCostDataGridViewTextBoxColumn,
            this.vendorCost2DataGridViewTextBoxColumn,
            this.vendorCost3DataGridViewTextBoxColumn,
            this.UseVendorDiscount,
            this.CustomerDisplay1,
            this.CustomerDisplay2,
            this.Note,
            this.Active,
            this.preorderDataGridViewCheckBoxColumn,
            this.preorderDateDataGridViewTextBoxColumn,
            this.preorderMinPaymentDataGridViewTextBoxColumn,
            this.serialNumberedDataGridViewCheckBoxColumn,
            this.UsedMax,
            this.usedCostDataGridViewTextBoxColumn,
            this.usedPriceDataGridViewTextBoxColumn,
            this.usedPrice2DataGridViewTextBoxColumn,
            this.tradeinPriceDataGridViewTextBoxColumn,
            this.tradeinPrice2DataGridViewTextBoxColumn,
            this.tradeinPriceCashDataGridViewTextBoxColumn,
            this.tradeinPriceCash2DataGridViewTextBoxColumn,
            this.locationCreatedDataGridViewTextBoxColumn,
            this.dateCreatedDataGridViewTextBoxColumn});
            this.Grid.DataSource = this.itemBindingSource;
            this.Grid.Location = new System.Drawing.Point(27, 36);
            this.Grid.Margin = new System.Windows.Forms.Padding(2);
            this.Grid.MultiSelect = false;
            this.Grid.Name = "Grid";
            this.Grid.ReadOnly = true;
            this.Grid.RowTemplate.Height = 24;
            this.Grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.Grid.Size = new System.Drawing.Size(869, 420);
            this.Grid.TabIndex = 0;
            // 
            // itemIDDataGridViewTextBoxColumn
            // 
            this.itemIDDataGridViewTextBoxColumn.DataPropertyName = "ItemID";
            this.itemIDDataGridViewTextBoxColumn.HeaderText = "ItemID";
            this.itemIDDataGridViewTextBoxColumn.Name = "itemIDDataGridViewTextBoxColumn";
            this.itemIDDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // itemID2DataGridViewTextBoxColumn
            // 
            this.itemID2DataGridViewTextBoxColumn.DataPropertyName = "ItemID2";
            this.itemID2DataGridViewTextBoxColumn.HeaderText = "ItemID2";
            this.itemID2DataGridViewTextBoxColumn.Name = "itemID2DataGridViewTextBoxColumn";
            this.itemID2DataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // itemID3DataGridViewTextBoxColumn
            // 
            this.itemID3DataGridViewTextBoxColumn.DataPropertyName = "ItemID3";
            this.itemID3DataGridViewTextBoxColumn.HeaderText = "ItemID3";
            this.itemID3DataGridViewTextBoxColumn.Name = "itemID3DataGridViewTextBoxColumn";
            this.itemID3DataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // nameDataGridViewTextBoxColumn
            // 
            this.nameDataGridViewTextBoxColumn.DataPropertyName = "Name";
            this.nameDataGridViewTextBoxColumn.HeaderText = "Name";
            this.nameDataGridViewTextBoxColumn.Name = "nameDataGridViewTextBoxColumn";
            this.nameDataGridViewTextBoxColumn.ReadOnly = true;
            this.nameDataGridViewTextBoxColumn.Width = 200;
            // 
            // descriptionDataGridViewTextBoxColumn
            // 
            this.descriptionDataGridViewTextBoxColumn.DataPropertyName = "Description";
            this.descriptionDataGridViewTextBoxColumn.HeaderText = "Description";
            this.descriptionDataGridViewTextBoxColumn.Name = "descriptionDataGridViewTextBoxColumn";
            this.descriptionDataGridViewTextBoxColumn.ReadOnly = true;
            this.descriptionDataGridViewTextBoxColumn.Width = 200;
            // 
            // description2DataGridViewTextBoxColumn
            // 
            this.description2DataGridViewTextBoxColumn.DataPropertyName = "Description2";
            this.description2DataGridViewTextBoxColumn.HeaderText = "Description2";
            this.description2DataGridViewTextBoxColumn.Name = "description2DataGridViewTextBoxColumn";
            this.description2DataGridViewTextBoxColumn.ReadOnly = true;
            this.description2DataGridViewTextBoxColumn.Width = 200;
            // 
            // manufacturerDataGridViewTextBoxColumn
            // 
            this.manufacturerDataGridViewTextBoxColumn.DataPropertyName = "Manufacturer";
            this.manufacturerDataGridViewTextBoxColumn.HeaderText = "Manufacturer";
            this.manufacturerDataGridViewTextBoxColumn.Name = "manufacturerDataGridViewTextBoxColumn";
            this.manufacturerDataGridViewTextBoxColumn.ReadOnly = true;
            this.manufacturerDataGridViewTextBoxColumn.Width = 200;
            // 
            // manufacturer2DataGridViewTextBoxColumn
            // 
            this.manufacturer2DataGridViewTextBoxColumn.DataPropertyName = "Manufacturer2";
            this.manufacturer2DataGridViewTextBoxColumn.HeaderText = "Manufacturer2";
            this.manufacturer2DataGridViewTextBoxColumn.Name = "manufacturer2DataGridViewTextBoxColumn";
            this.manufacturer2DataGridViewTextBoxColumn.ReadOnly = true;
            this.manufacturer2DataGridViewTextBoxColumn.Width = 200;
            // 
            // locationDataGridViewTextBoxColumn
            // 
            this.locationDataGridViewTextBoxColumn.DataPropertyName = "Location";
            this.locationDataGridViewTextBoxColumn.HeaderText = "Location";
            this.locationDataGridViewTextBoxColumn.Name = "locationDataGridViewTextBoxColumn";
            this.locationDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // departmentIDDataGridViewTextBoxColumn
            // 
            this.departmentIDDataGridViewTextBoxColumn.DataPropertyName = "DepartmentID";
            this.departmentIDDataGridViewTextBoxColumn.HeaderText = "Dept ID";
            this.departmentIDDataGridViewTextBoxColumn.Name = "departmentIDDataGridViewTextBoxColumn";
            this.departmentIDDataGridViewTextBoxColumn.ReadOnly = true;
            this.departmentIDDataGridViewTextBoxColumn.Width = 75;
            // 
            // categoryIDDataGridViewTextBoxColumn
            // 
            this.categoryIDDataGridViewTextBoxColumn.DataPropertyName = "CategoryID";
            this.categoryIDDataGridViewTextBoxColumn.HeaderText = "Cat ID";
            this.categoryIDDataGridViewTextBoxColumn.Name = "categoryIDDataGridViewTextBoxColumn";
            this.categoryIDDataGridViewTextBoxColumn.ReadOnly = true;
            this.categoryIDDataGridViewTextBoxColumn.Width = 75;
            // 
            // ReorderLevel
            // 
            this.ReorderLevel.DataPropertyName = "NewMin";
            this.ReorderLevel.HeaderText = "Reorder Level";
            this.ReorderLevel.Name = "ReorderLevel";
            this.ReorderLevel.ReadOnly = true;
            // 
            // ReorderQuantity
            // 
            this.ReorderQuantity.DataPropertyName = "ReorderQuantity";
            this.ReorderQuantity.HeaderText = "Reorder Quan";
            this.ReorderQuantity.Name = "ReorderQuantity";
            this.ReorderQuantity.ReadOnly = true;
            // 
            // serviceDataGridViewCheckBoxColumn
            // 
            this.serviceDataGridViewCheckBoxColumn.DataPropertyName = "Service";
            this.serviceDataGridViewCheckBoxColumn.HeaderText = "Service";
            this.serviceDataGridViewCheckBoxColumn.Name = "serviceDataGridViewCheckBoxColumn";
            this.serviceDataGridViewCheckBoxColumn.ReadOnly = true;
            this.serviceDataGridViewCheckBoxColumn.Width = 60;
            // 
            // costDataGridViewTextBoxColumn
            // 
            this.costDataGridViewTextBoxColumn.DataPropertyName = "Cost";
            this.costDataGridViewTextBoxColumn.HeaderText = "Cost";
            this.costDataGridViewTextBoxColumn.Name = "costDataGridViewTextBoxColumn";
            this.costDataGridViewTextBoxColumn.ReadOnly = true;
            this.costDataGridViewTextBoxColumn.Width = 70;
            // 
            // priceDataGridViewTextBoxColumn
            // 
            this.priceDataGridViewTextBoxColumn.DataPropertyName = "Price";
            this.priceDataGridViewTextBoxColumn.HeaderText = "Price";
            this.priceDataGridViewTextBoxColumn.Name = "priceDataGridViewTextBoxColumn";
            this.priceDataGridViewTextBoxColumn.ReadOnly = true;
            this.priceDataGridViewTextBoxColumn.Width = 70;
            // 
            // Retail_Price
            // 
            this.Retail_Price.DataPropertyName = "RetailPrice";
            this.Retail_Price.HeaderText = "Retail Price";
            this.Retail_Price.Name = "Retail_Price";
            this.Retail_Price.ReadOnly = true;
            this.Retail_Price.Width = 90;
            // 
            // Rated
            // 
            this.Rated.DataPropertyName = "Rated";
            this.Rated.HeaderText = "Rated";
            this.Rated.Name = "Rated";
            this.Rated.ReadOnly = true;
            this.Rated.Width = 40;
            // 
            // Returnable
            // 
            this.Returnable.DataPropertyName = "Returnable";
            this.Returnable.HeaderText = "Returnable";
            this.Returnable.Name = "Returnable";
            this.Returnable.ReadOnly = true;
            this.Returnable.Width = 75;
            // 
            // Online
            // 
            this.Online.DataPropertyName = "Online";
            this.Online.HeaderText = "Online";
            this.Online.Name = "Online";
            this.Online.ReadOnly = true;
            this.Online.Width = 40;
            // 
            // StreetDate
            // 
            this.StreetDate.DataPropertyName = "StreetDate";
            this.StreetDate.HeaderText = "StreetDate";
            this.StreetDate.Name = "StreetDate";
            this.StreetDate.ReadOnly = true;
            this.StreetDate.Width = 120;
            // 
            // CutOutDate
            // 
            this.CutOutDate.DataPropertyName = "CutOutDate";
            this.CutOutDate.HeaderText = "CutOutDate";
            this.CutOutDate.Name = "CutOutDate";
            this.CutOutDate.ReadOnly = true;
            this.CutOutDate.Width = 120;
            // 
            // vendorIDDataGridViewTextBoxColumn
            // 
            this.vendorIDDataGridViewTextBoxColumn.DataPropertyName = "VendorID";
            this.vendorIDDataGridViewTextBoxColumn.HeaderText = "Vendor ID";
            this.vendorIDDataGridViewTextBoxColumn.Name = "vendorIDDataGridViewTextBoxColumn";
            this.vendorIDDataGridViewTextBoxColumn.ReadOnly = true;
            this.vendorIDDataGridViewTextBoxColumn.Width = 90;
            // 
            // vendorID2DataGridViewTextBoxColumn
            // 
            this.vendorID2DataGridViewTextBoxColumn.DataPropertyName = "VendorID2";
            this.vendorID2DataGridViewTextBoxColumn.HeaderText = "Vendor ID 2";
            this.vendorID2DataGridViewTextBoxColumn.Name = "vendorID2DataGridViewTextBoxColumn";
            this.vendorID2DataGridViewTextBoxColumn.ReadOnly = true;
            this.vendorID2DataGridViewTextBoxColumn.Width = 90;
            // 
            // vendorID3DataGridViewTextBoxColumn
            // 
            this.vendorID3DataGridViewTextBoxColumn.DataPropertyName = "VendorID3";
            this.vendorID3DataGridViewTextBoxColumn.HeaderText = "Vendor ID 3";
            this.vendorID3DataGridViewTextBoxColumn.Name = "vendorID3DataGridViewTextBoxColumn";
            this.vendorID3DataGridViewTextBoxColumn.ReadOnly = true;
            this.vendorID3DataGridViewTextBoxColumn.Width = 90;
            // 
            // VendorPartNum
            // 
            this.VendorPartNum.DataPropertyName = "VendorPartNum";
            this.VendorPartNum.HeaderText = "Vendor Part #";
            this.VendorPartNum.Name = "VendorPartNum";
            this.VendorPartNum.ReadOnly = true;
            this.VendorPartNum.Width = 110;
            // 
            // VendorPartNum2
            // 
            this.VendorPartNum2.DataPropertyName = "VendorPartNum2";
            this.VendorPartNum2.HeaderText = "Vendor Part #2";
            this.VendorPartNum2.Name = "VendorPartNum2";
            this.VendorPartNum2.ReadOnly = true;
            this.VendorPartNum2.Width = 110;
            // 
            // VendorPartNum3
            // 
            this.VendorPartNum3.DataPropertyName = "VendorPartNum3";
            this.VendorPartNum3.HeaderText = "Vendor Part #3";
            this.VendorPartNum3.Name = "VendorPartNum3";
            this.VendorPartNum3.ReadOnly = true;
            this.VendorPartNum3.Width = 110;
            // 
            // VendorDiscount
            // 
            this.VendorDiscount.DataPropertyName = "VendorDiscount";
            this.VendorDiscount.HeaderText = "VendorDiscount";
            this.VendorDiscount.Name = "VendorDiscount";
            this.VendorDiscount.ReadOnly = true;
            // 
            // VendorDiscount2
            // 
            this.VendorDiscount2.DataPropertyName = "VendorDiscount2";
            this.VendorDiscount2.HeaderText = "VendorDiscount2";
            this.VendorDiscount2.Name = "VendorDiscount2";
            this.VendorDiscount2.ReadOnly = true;
            // 
            // VendorDiscount3
            // 
            this.VendorDiscount3.DataPropertyName = "VendorDiscount3";
            this.VendorDiscount3.HeaderText = "VendorDiscount3";
            this.VendorDiscount3.Name = "VendorDiscount3";
            this.VendorDiscount3.ReadOnly = true;
            // 
            // vendorCostDataGridViewTextBoxColumn
            // 
            this.vendorCostDataGridViewTextBoxColumn.DataPropertyName = "VendorCost";
            this.vendorCostDataGridViewTextBoxColumn.HeaderText = "VendorCost";
            this.vendorCostDataGridViewTextBoxColumn.Name = "vendorCostDataGridViewTextBoxColumn";
            this.vendorCostDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // vendorCost2DataGridViewTextBoxColumn
            // 
            this.vendorCost2DataGridViewTextBoxColumn.DataPropertyName = "VendorCost2";
            this.vendorCost2DataGridViewTextBoxColumn.HeaderText = "VendorCost2";
            this.vendorCost2DataGridViewTextBoxColumn.Name = "vendorCost2DataGridViewTextBoxColumn";
            this.vendorCost2DataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // vendorCost3DataGridViewTextBoxColumn
            // 
            this.vendorCost3DataGridViewTextBoxColumn.DataPropertyName = "VendorCost3";
            this.vendorCost3DataGridViewTextBoxColumn.HeaderText = "VendorCost3";
            this.vendorCost3DataGridViewTextBoxColumn.Name = "vendorCost3DataGridViewTextBoxColumn";
            this.vendorCost3DataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // UseVendorDiscount
            // 
            this.UseVendorDiscount.DataPropertyName = "UseVendorDiscount";
            this.UseVendorDiscount.HeaderText = "Use Vendor Discount";
            this.UseVendorDiscount.Name = "UseVendorDiscount";
            this.UseVendorDiscount.ReadOnly = true;
            this.UseVendorDiscount.Width = 140;
            // 
            // CustomerDisplay1
            // 
            this.CustomerDisplay1.DataPropertyName = "CustomerDisplay1";
            this.CustomerDisplay1.HeaderText = "CustomerDisplay1";
            this.CustomerDisplay1.Name = "CustomerDisplay1";
            this.CustomerDisplay1.ReadOnly = true;
            this.CustomerDisplay1.Width = 200;
            // 
            // CustomerDisplay2
            // 
            this.CustomerDisplay2.DataPropertyName = "CustomerDisplay2";
            this.CustomerDisplay2.HeaderText = "CustomerDisplay2";
            this.CustomerDisplay2.Name = "CustomerDisplay2";
            this.CustomerDisplay2.ReadOnly = true;
            this.CustomerDisplay2.Width = 200;
            // 
            // Note
            // 
            this.Note.DataPropertyName = "Note";
            this.Note.HeaderText = "Note";
            this.Note.Name = "Note";
            this.Note.ReadOnly = true;
            this.Note.Width = 300;
            // 
            // Active
            // 
            this.Active.DataPropertyName = "Active";
            this.Active.HeaderText = "Active";
            this.Active.Name = "Active";
            this.Active.ReadOnly = true;
            this.Active.Width = 60;
            // 
            // preorderDataGridViewCheckBoxColumn
            // 
            this.preorderDataGridViewCheckBoxColumn.DataPropertyName = "Preorder";
            this.preorderDataGridViewCheckBoxColumn.HeaderText = "Preorder";
            this.preorderDataGridViewCheckBoxColumn.Name = "preorderDataGridViewCheckBoxColumn";
            this.preorderDataGridViewCheckBoxColumn.ReadOnly = true;
            this.preorderDataGridViewCheckBoxColumn.Width = 60;
            // 
            // preorderDateDataGridViewTextBoxColumn
            // 
            this.preorderDateDataGridViewTextBoxColumn.DataPropertyName = "PreorderDate";
            this.preorderDateDataGridViewTextBoxColumn.HeaderText = "PreorderDate";
            this.preorderDateDataGridViewTextBoxColumn.Name = "preorderDateDataGridViewTextBoxColumn";
            this.preorderDateDataGridViewTextBoxColumn.ReadOnly = true;
            this.preorderDateDataGridViewTextBoxColumn.Width = 120;
            // 
            // preorderMinPaymentDataGridViewTextBoxColumn
            // 
            this.preorderMinPaymentDataGridViewTextBoxColumn.DataPropertyName = "PreorderMinPayment";
            this.preorderMinPaymentDataGridViewTextBoxColumn.HeaderText = "Preorder Minimum";
            this.preorderMinPaymentDataGridViewTextBoxColumn.Name = "preorderMinPaymentDataGridViewTextBoxColumn";
            this.preorderMinPaymentDataGridViewTextBoxColumn.ReadOnly = true;
            this.preorderMinPaymentDataGridViewTextBoxColumn.Width = 120;
            // 
            // serialNumberedDataGridViewCheckBoxColumn
            // 
            this.serialNumberedDataGridViewCheckBoxColumn.DataPropertyName = "SerialNumbered";
            this.serialNumberedDataGridViewCheckBoxColumn.HeaderText = "Serial Numbered";
            this.serialNumberedDataGridViewCheckBoxColumn.Name = "serialNumberedDataGridViewCheckBoxColumn";
            this.serialNumberedDataGridViewCheckBoxColumn.ReadOnly = true;
            // 
            // UsedMax
            // 
            this.UsedMax.DataPropertyName = "UsedMax";
            this.UsedMax.HeaderText = "UsedMax";
            this.UsedMax.Name = "UsedMax";
            this.UsedMax.ReadOnly = true;
            this.UsedMax.Width = 60;
            // 
            // usedCostDataGridViewTextBoxColumn
            // 
            this.usedCostDataGridViewTextBoxColumn.DataPropertyName = "UsedCost";
            this.usedCostDataGridViewTextBoxColumn.HeaderText = "Used Cost";
            this.usedCostDataGridViewTextBoxColumn.Name = "usedCostDataGridViewTextBoxColumn";
            this.usedCostDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // usedPriceDataGridViewTextBoxColumn
            // 
            this.usedPriceDataGridViewTextBoxColumn.DataPropertyName = "UsedPrice";
            this.usedPriceDataGridViewTextBoxColumn.HeaderText = "Used Price";
            this.usedPriceDataGridViewTextBoxColumn.Name = "usedPriceDataGridViewTextBoxColumn";
            this.usedPriceDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // usedPrice2DataGridViewTextBoxColumn
            // 
            this.usedPrice2DataGridViewTextBoxColumn.DataPropertyName = "UsedPrice2";
            this.usedPrice2DataGridViewTextBoxColumn.HeaderText = "Used Price 2";
            this.usedPrice2DataGridViewTextBoxColumn.Name = "usedPrice2DataGridViewTextBoxColumn";
            this.usedPrice2DataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // tradeinPriceDataGridViewTextBoxColumn
            // 
            this.tradeinPriceDataGridViewTextBoxColumn.DataPropertyName = "TradeinPrice";
            this.tradeinPriceDataGridViewTextBoxColumn.HeaderText = "Tradein Price";
            this.tradeinPriceDataGridViewTextBoxColumn.Name = "tradeinPriceDataGridViewTextBoxColumn";
            this.tradeinPriceDataGridViewTextBoxColumn.ReadOnly = true;
            this.tradeinPriceDataGridViewTextBoxColumn.Width = 120;
            // 
            // tradeinPrice2DataGridViewTextBoxColumn
            // 
            this.tradeinPrice2DataGridViewTextBoxColumn.DataPropertyName = "TradeinPrice2";
            this.tradeinPrice2DataGridViewTextBoxColumn.HeaderText = "Tradein Price 2";
            this.tradeinPrice2DataGridViewTextBoxColumn.Name = "tradeinPrice2DataGridViewTextBoxColumn";
            this.tradeinPrice2DataGridViewTextBoxColumn.ReadOnly = true;
            this.tradeinPrice2DataGridViewTextBoxColumn.Width = 120;
            // 
            // tradeinPriceCashDataGridViewTextBoxColumn
            // 
            this.tradeinPriceCashDataGridViewTextBoxColumn.DataPropertyName = "TradeinPriceCash";
            this.tradeinPriceCashDataGridViewTextBoxColumn.HeaderText = "Tradein Price Cash";
            this.tradeinPriceCashDataGridViewTextBoxColumn.Name = "tradeinPriceCashDataGridViewTextBoxColumn";
            this.tradeinPriceCashDataGridViewTextBoxColumn.ReadOnly = true;
            this.tradeinPriceCashDataGridViewTextBoxColumn.Width = 140;
            // 
            // tradeinPriceCash2DataGridViewTextBoxColumn
            // 
            this.tradeinPriceCash2DataGridViewTextBoxColumn.DataPropertyName = "TradeinPriceCash2";
            this.tradeinPriceCash2DataGridViewTextBoxColumn.HeaderText = "Tradein Price Cash 2";
            this.tradeinPriceCash2DataGridViewTextBoxColumn.Name = "tradeinPriceCash2DataGridViewTextBoxColumn";
            this.tradeinPriceCash2DataGridViewTextBoxColumn.ReadOnly = true;
            this.tradeinPriceCash2DataGridViewTextBoxColumn.Width = 140;
            // 
            // locationCreatedDataGridViewTextBoxColumn
            // 
            this.locationCreatedDataGridViewTextBoxColumn.DataPropertyName = "LocationCreated";
            this.locationCreatedDataGridViewTextBoxColumn.HeaderText = "Location Created";
            this.locationCreatedDataGridViewTextBoxColumn.Name = "locationCreatedDataGridViewTextBoxColumn";
            this.locationCreatedDataGridViewTextBoxColumn.ReadOnly = true;
            this.locationCreatedDataGridViewTextBoxColumn.Width = 150;
            // 
            // dateCreatedDataGridViewTextBoxColumn
            // 
            this.dateCreatedDataGridViewTextBoxColumn.DataPropertyName = "DateCreated";
            this.dateCreatedDataGridViewTextBoxColumn.HeaderText = "Date Created";
            this.dateCreatedDataGridViewTextBoxColumn.Name = "dateCreatedDataGridViewTextBoxColumn";
            this.dateCreatedDataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // itemBindingSource
            // 
            this.itemBindingSource.DataSource = typeof(CorpPOCO.Item);
            // 
            // btnSelect
            // 
            this.btnSelect.Location = new System.Drawing.Point(417, 461);
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Size = new System.Drawing.Size(99, 43);
            this.btnSelect.TabIndex = 29;
            this.btnSelect.Text = "Select";
            this.btnSelect.UseVisualStyleBackColor = true;
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // btnExit
            // 
            this.btnExit.Location = new System.Drawing.Point(797, 590);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(99, 43);
            this.btnExit.TabIndex = 30;
            this.btnExit.Text = "Exit";
            this.btnExit.UseVisualStyleBackColor = true;
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(27, 590);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(99, 43);
            this.btnSearch.TabIndex = 35;
            this.btnSearch.Text = "Search";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // ItemsMenuStrip
            // 
            this.ItemsMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuTools});
            this.ItemsMenuStrip.Location = new System.Drawing.Point(0, 0);
            this.ItemsMenuStrip.Name = "ItemsMenuStrip";
            this.ItemsMenuStrip.Size = new System.Drawing.Size(934, 24);
            this.ItemsMenuStrip.TabIndex = 38;
            this.ItemsMenuStrip.Text = "menuStrip1";
            // 
            // mnuTools
            // 
            this.mnuTools.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSaveGrid,
            this.mnuReset});
            this.mnuTools.Name = "mnuTools";
            this.mnuTools.Size = new System.Drawing.Size(48, 20);
            this.mnuTools.Text = "Tools";
            // 
            // mnuSaveGrid
            // 
            this.mnuSaveGrid.Name = "mnuSaveGrid";
            this.mnuSaveGrid.Size = new System.Drawing.Size(172, 22);
            this.mnuSaveGrid.Text = "Save Grid Settings";
            this.mnuSaveGrid.Click += new System.EventHandler(this.mnuSaveGrid_Click);
            // 
            // mnuReset
            // 
            this.mnuReset.Name = "mnuReset";
            this.mnuReset.Size = new System.Drawing.Size(172, 22);
            this.mnuReset.Text = "Reset Grid Settings";
            this.mnuReset.Click += new System.EventHandler(this.mnuReset_Click);
            // 
            // lblRecords
            // 
            this.lblRecords.AutoSize = true;
            this.lblRecords.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblRecords.Location = new System.Drawing.Point(24, 521);
            this.lblRecords.Name = "lblRecords";
            this.lblRecords.Size = new System.Drawing.Size(59, 16);
            this.lblRecords.TabIndex = 39;
            this.lblRecords.Text = "Record";
            // 
            // btnPrevious
            // 
            this.btnPrevious.Location = new System.Drawing.Point(27, 461);
            this.btnPrevious.Name = "btnPrevious";
            this.btnPrevious.Size = new System.Drawing.Size(99, 43);
            this.btnPrevious.TabIndex = 40;
            this.btnPrevious.Text = "Previous";
            this.btnPrevious.UseVisualStyleBackColor = true;
            this.btnPrevious.Click += new System.EventHandler(this.btnPrevious_Click_1);
            // 
            // btnNext
            // 
            this.btnNext.Location = new System.Drawing.Point(797, 461);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(99, 43);
            this.btnNext.TabIndex = 41;
            this.btnNext.Text = "Next";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click_1);
            // 
            // frmItems
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(934, 647);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.btnPrevious);
            this.Controls.Add(this.lblRecords);
            this.Controls.Add(this.btnSearch);
            this.Controls.Add(this.btnExit);
            this.Controls.Add(this.btnSelect);
            this.Controls.Add(this.Grid);
            this.Controls.Add(this.ItemsMenuStrip);
            this.MainMenuStrip = this.ItemsMenuStrip;
            this.Margin = new System.Windows.Forms.Padding(2);
            this.MinimumSize = new System.Drawing.Size(950, 683);
            this.Name = "frmItems";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Add/Edit Items";
            this.Load += new System.EventHandler(this.frmItems_Load);
            ((System.ComponentModel.ISupportInitialize)(this.Grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.itemBindingSource)).EndInit();
            this.ItemsMenuStrip.ResumeLayout(false);
            this.ItemsMenuStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        /// <summary>
        /// Declared in the grid's collection order. This first column, bound to ItemID, is at index
        /// 0, the index btnSelect_Click reads.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn itemIDDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn itemID2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn itemID3DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn descriptionDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn description2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn manufacturerDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn manufacturer2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn locationDataGridViewTextBoxColumn;
        /// <summary>
        /// Department and category columns show the shorter headers "Dept ID" and "Cat ID" at 75
        /// pixels.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn departmentIDDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn categoryIDDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn ReorderLevel;
        private System.Windows.Forms.DataGridViewTextBoxColumn ReorderQuantity;
        private System.Windows.Forms.DataGridViewCheckBoxColumn serviceDataGridViewCheckBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn costDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn priceDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn Retail_Price;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Rated;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Returnable;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Online;
        private System.Windows.Forms.DataGridViewTextBoxColumn StreetDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn CutOutDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorIDDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorID2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorID3DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorPartNum;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorPartNum2;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorPartNum3;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorDiscount;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorDiscount2;
        private System.Windows.Forms.DataGridViewTextBoxColumn VendorDiscount3;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorCostDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorCost2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn vendorCost3DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn UseVendorDiscount;
        private System.Windows.Forms.DataGridViewTextBoxColumn CustomerDisplay1;
        private System.Windows.Forms.DataGridViewTextBoxColumn CustomerDisplay2;
        private System.Windows.Forms.DataGridViewTextBoxColumn Note;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Active;
        private System.Windows.Forms.DataGridViewCheckBoxColumn preorderDataGridViewCheckBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn preorderDateDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn preorderMinPaymentDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewCheckBoxColumn serialNumberedDataGridViewCheckBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn UsedMax;
        private System.Windows.Forms.DataGridViewTextBoxColumn usedCostDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn usedPriceDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn usedPrice2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tradeinPriceDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tradeinPrice2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tradeinPriceCashDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tradeinPriceCash2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn locationCreatedDataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn dateCreatedDataGridViewTextBoxColumn;
        /// <summary>
        /// Its Tools menu holds the Save and Reset grid-layout items.
        /// </summary>
        private System.Windows.Forms.MenuStrip ItemsMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem mnuTools;
        private System.Windows.Forms.ToolStripMenuItem mnuSaveGrid;
        private System.Windows.Forms.ToolStripMenuItem mnuReset;
        /// <summary>
        /// Shows the record range that GetPage writes; the designer text "Record" is replaced on
        /// the first load.
        /// </summary>
        private System.Windows.Forms.Label lblRecords;
        /// <summary>
        /// Previous and Next share the row with Select and are moved by ResizedFormHandler,
        /// Previous at x 27 and Next 153 pixels in from the right edge.
        /// </summary>
        internal System.Windows.Forms.Button btnPrevious;
        internal System.Windows.Forms.Button btnNext;
        #endregion

    }
}

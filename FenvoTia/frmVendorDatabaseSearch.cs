/*
 * Lets a user search whichever vendor catalogs are installed, page through the matches in a grid,
 * import a chosen row into stock, and compare or copy its supplier prices onto an item already
 * stocked. The constructor probes the catalogs with CheckDatabases, prunes the picker to the
 * installed ones and sets Mode. After that, the picker's change handler keeps Mode in step. Each
 * catalog has a matching set of members: a Search method that builds a fresh filter from a
 * parameters dialog and stores the results, a Display method that binds those results and formats
 * the grid, and a case in the Next, Previous, Import and price-compare handlers that reuses the
 * same stored list and filter. In register mode, an accepted import can set ReturnItem and close
 * the dialog with OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    public partial class frmVendorDatabaseSearch : Form
    {
        /// <summary>
        /// True only when opened from the register. It gates the invoice prompt after an import.
        /// </summary>
        private bool InRegister;
        /// <summary>
        /// Set only when, in register mode, the user agrees to place the imported item on the
        /// invoice.
        /// </summary>
        public ItemWrapper ReturnItem;
        /// <summary>
        /// Each catalog keeps a pair of fields: the result list last bound to the grid, and the
        /// filter that produced it. The filter also carries the paging state (StartRecord,
        /// PageSize, TotalRecords) that Next and Previous reuse. Both fields of a pair stay null
        /// until the first accepted search for that catalog. That is why every paging case tests
        /// the filter for null before touching it.
        /// </summary>
        private List<AMSResults> AMSSearchResults;
        /// <summary>
        /// This filter is replaced by a new AMSFilter on each accepted AMS search. Between
        /// searches, Next and Previous change it in place, altering only StartRecord before they
        /// query again.
        /// </summary>
        private AMSFilter AMSSearch;
        /// <summary>
        /// When Mode is AEC, Import and price compare index this list by grid row number. It must
        /// therefore be the list currently bound to the grid, in the same order.
        /// </summary>
        private List<AECResults> AECSearchResults;
        private AECFilter AECSearch;
        /// <summary>
        /// When Mode is BRE, this list is read the same way. Its rows are the only ones besides
        /// VGPC whose import can fall back from an empty UPC to the SKU.
        /// </summary>
        private List<BREResults> BRESearchResults;
        private BREFilter BRESearch;
        /// <summary>
        /// VGPC rows carry two price sets, the regular columns and the MajorRetailer columns. The
        /// price comparison chooses between them with the store's VGPCUseMajorRetailFeed setting.
        /// </summary>
        private List<VGPCResults> VGPCSearchResults;
        private VGPCFilter VGPCSearch;
        /// <summary>
        /// Superfile rows are matched to stock by UPC alone, both on import and in price
        /// comparison.
        /// </summary>
        private List<SuperfileResults> SuperfileSearchResults;
        private SuperfileFilter SuperfileSearch;
        /// <summary>
        /// The IngramEnt pair uses IngramFilter. Its results come from vdf.SearchIngramENT, so the
        /// type and method names do not follow the mode name exactly.
        /// </summary>
        private List<IngramEntResults> IngramEntSearchResults;
        private IngramFilter IngramEntSearch;
        /// <summary>
        /// Selects which of the six list/filter pairs the Search, Import, paging and price-compare
        /// handlers use. It is set in the constructor from the picker's initial selection, and
        /// afterwards only by dupDatabase_SelectedItemChanged.
        /// </summary>
        private ScreenDatabase Mode;
        /// <summary>
        /// Holds the reference handed in through the constructor's ref argument. It supplies
        /// station and store settings, the logged-in cashier and the screen-switch event, and it is
        /// passed on to the quick import and the item edit dialog.
        /// </summary>
        private clsMenuManager myMenuManager;
        /// <summary>
        /// CheckDatabases fills this once, from the constructor. Nothing later checks again, so the
        /// picker keeps the catalogs that were found when this instance was built.
        /// </summary>
        private VendorDatabaseList DatabasesEnabled;

        /// <summary>
        /// Leaves the screen inert when no vendor catalog is installed.
        /// </summary>
        private void DisableScreen()
        {
            // Only these four buttons are switched off. The picker, the inventory checkbox and the
            // grid are left as they are.
            btnImport.Enabled = false;
            btnSearch.Enabled = false;
            btnPrevious.Enabled = false;
            btnNext.Enabled = false;
        }

        /// <summary>
        /// AEC is the first member, so Mode reads as AEC until a database has been selected.
        /// </summary>
        private enum ScreenDatabase
        {
            /// <summary>
            /// The picker strings map to these members in two switches, one in the constructor and
            /// one in dupDatabase_SelectedItemChanged. Adding a catalog therefore needs a new
            /// member, cases in both of those switches, and a case in each handler that switches on
            /// Mode.
            /// </summary>
            AEC,
            BRE,
            VGPC,
            Superfile,
            IngramEnt,
            AMS
        }

        /// <summary>
        /// Records which vendor catalogs are installed. All flags are false until CheckDatabases
        /// fills them in.
        /// </summary>
        private struct VendorDatabaseList
        {
            /// <summary>
            /// Each flag holds the result of the matching vdf existence call in CheckDatabases.
            /// IngEnt is the flag for the IngramEnt mode and for the picker entry spelled out in
            /// full.
            /// </summary>
            public bool AEC;
            public bool BRE;
            public bool VGPC;
            public bool Superfile;
            public bool IngEnt;
            public bool AMS;

            /// <summary>
            /// True when at least one of the six flags is set. The constructor uses it to choose
            /// between disabling the screen and building the picker.
            /// </summary>
            public bool AnyDatabasesEnabled
            {
                get
                {
                    return AEC || BRE || VGPC || Superfile || IngEnt || AMS;
                }
            }
        }

        /// <summary>
        /// A single instance serves the existence checks, the searches and the paging re-queries.
        /// </summary>
        private VendorDatabaseFunctions vdf = new VendorDatabaseFunctions();
        /// <summary>
        /// btnPriceCompare_Click calls ItemExists on this instance to find which supplier key
        /// matches a stocked item. btnImport_Click creates its own local of the same type instead.
        /// </summary>
        private ItemManagement im = new ItemManagement();

        /// <summary>
        /// cmm is taken by ref, but only its reference is stored, in myMenuManager. RegisterMode
        /// decides whether Exit is shown and whether an import may be handed back through
        /// ReturnItem.
        /// </summary>
        public frmVendorDatabaseSearch(ref clsMenuManager cmm,bool RegisterMode)
        {
            // This must run first, because every later step reads or changes designer controls
            // such as dupDatabase, chkInventoryInfo and the buttons.
            InitializeComponent();
            // This form is hosted as a child control, not as a window of its own. That is why the
            // import dialog sets TopLevel = true before ShowDialog.
            TopLevel = false;
            myMenuManager = cmm;
            // The handler is attached before the no-catalog check, so even a disabled screen
            // completes a screen switch at once through StartSwitch.
            myMenuManager.OnStartSwitch += StartSwitch;
            // This must run before the AnyDatabasesEnabled test and the picker pruning below, both
            // of which read its results.
            CheckDatabases();

            // This is set before the early return, so the checkbox reflects the station default
            // even when no catalog is installed.
            chkInventoryInfo.Checked = cmm.StationSettings.DefaultVendorSearchInventoryInfo;

            // With no catalog installed, the screen is disabled and construction stops here.
            // InRegister stays false, Exit stays hidden, and Mode keeps its default of AEC.
            if (DatabasesEnabled.AnyDatabasesEnabled == false)
            {
                // This message appears during construction, before the form is shown or added to
                // any host.
                MessageBox.Show("You have no searchable vendor databases installed.", "FenvoTia");
                DisableScreen();
                if (RegisterMode == true)
                {
                    // In register mode the form is disposed before the constructor returns.
                    this.Dispose();
                }
                return;
            }

            // The ToolTip is a local. Its only job here is the checkbox hint set up below.
            ToolTip tt = new ToolTip();

            InRegister = RegisterMode;
            btnExit.Visible = RegisterMode;

            // The delays are in milliseconds. The hint appears after one second of hovering, stays
            // for five seconds, and reappears half a second after the pointer moves to another
            // control with a hint. ShowAlways lets it show even when the form is not the active
            // window.
            tt.AutoPopDelay = 5000;
            tt.InitialDelay = 1000;
            tt.ReshowDelay = 500;
            tt.ShowAlways = true;

            // This hint explains the cost of the checkbox. The box's state is copied into each
            // filter's FillInventoryInformation at search time, and that flag also decides whether
            // the three inventory columns are shown.
            tt.SetToolTip(chkInventoryInfo, "Adds inventory information to the grid.  This may slow searches down.");

            // These strings must match the designer's picker entries exactly. Pruning leaves only
            // installed catalogs. At least one remains, because AnyDatabasesEnabled was true, so
            // every SelectedIndex = 0 below has an item to select.
            if (DatabasesEnabled.AMS == false)
            {
                dupDatabase.Items.Remove("AMS");
            }

            if (DatabasesEnabled.AEC == false)
            {
                dupDatabase.Items.Remove("AEC");
            }

            if (DatabasesEnabled.BRE == false)
            {
                dupDatabase.Items.Remove("BRE");
            }

            if (DatabasesEnabled.IngEnt == false)
            {
                // This picker text differs from both the enum member IngramEnt and the flag
                // IngEnt. All three must be kept matched by hand, here, in both picker switches
                // and in the import call's catalog string.
                dupDatabase.Items.Remove("Ingram Entertainment");
            }

            if (DatabasesEnabled.Superfile == false)
            {
                dupDatabase.Items.Remove("Superfile");
            }

            if (DatabasesEnabled.VGPC == false)
            {
                dupDatabase.Items.Remove("VGPC");
            }

            // The station's last-searched database wins; otherwise the store's ImportDatabase1 is
            // used. Either way the named catalog is selected if it is still in the picker, or else
            // the first remaining item. An unrecognised name tries BRE first.
            if (myMenuManager.StationSettings.LastDatabaseSearched != "")
            {
                // Each case checks Contains before it selects, because the remembered catalog may
                // have been pruned above. For example, a LastDatabaseSearched of "VGPC" on a
                // station where VGPC is not installed falls through to SelectedIndex 0, the first
                // entry that survived pruning.
                switch (myMenuManager.StationSettings.LastDatabaseSearched)
                {
                    case "AMS":
                        if (dupDatabase.Items.Contains("AMS"))
                        {
                            dupDatabase.SelectedItem = "AMS";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "BRE":
                        if (dupDatabase.Items.Contains("BRE"))
                        {
                            dupDatabase.SelectedItem = "BRE";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "VGPC":
                        if (dupDatabase.Items.Contains("VGPC"))
                        {
                            dupDatabase.SelectedItem = "VGPC";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "Ingram Entertainment":
                        if (dupDatabase.Items.Contains("Ingram Entertainment"))
                        {
                            dupDatabase.SelectedItem = "Ingram Entertainment";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "AEC":
                        if (dupDatabase.Items.Contains("AEC"))
                        {
                            dupDatabase.SelectedItem = "AEC";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "Superfile":
                        if (dupDatabase.Items.Contains("Superfile"))
                        {
                            dupDatabase.SelectedItem = "Superfile";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    // A non-empty name that matches no case, for example "XYZ", prefers BRE, and
                    // falls back to the first remaining entry when BRE is not installed.
                    default:
                        if (dupDatabase.Items.Contains("BRE"))
                        {
                            dupDatabase.SelectedItem = "BRE";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                }
            }
            else
            {
                // The store's ImportDatabase1 is used only while the station's
                // LastDatabaseSearched is empty. btnSearch_Click saves the picker text into that
                // setting, so after this station's first search the store default no longer
                // applies here.
                switch (myMenuManager.StoreSettings.ImportDatabase1)
                {
                    case "AMS":
                        if (dupDatabase.Items.Contains("AMS"))
                        {
                            dupDatabase.SelectedItem = "AMS";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "BRE":
                        if (dupDatabase.Items.Contains("BRE"))
                        {
                            dupDatabase.SelectedItem = "BRE";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "VGPC":
                        if (dupDatabase.Items.Contains("VGPC"))
                        {
                            dupDatabase.SelectedItem = "VGPC";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "Ingram Entertainment":
                        if (dupDatabase.Items.Contains("Ingram Entertainment"))
                        {
                            dupDatabase.SelectedItem = "Ingram Entertainment";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "AEC":
                        if (dupDatabase.Items.Contains("AEC"))
                        {
                            dupDatabase.SelectedItem = "AEC";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    case "Superfile":
                        if (dupDatabase.Items.Contains("Superfile"))
                        {
                            dupDatabase.SelectedItem = "Superfile";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                    // This also covers an ImportDatabase1 value that names no catalog. Such a
                    // value is handled exactly like an unrecognised station value.
                    default:
                        if (dupDatabase.Items.Contains("BRE"))
                        {
                            dupDatabase.SelectedItem = "BRE";
                        }
                        else
                        {
                            dupDatabase.SelectedIndex = 0;
                        }
                        break;
                }
            }

            // Every branch above selects an item, so SelectedItem is not null here. This mapping
            // must stay in step with dupDatabase_SelectedItemChanged.
            switch (dupDatabase.SelectedItem.ToString())
            {
                // There is no default case. A picker string outside these six would leave Mode at
                // its zero value, AEC.
                case "AMS":

                    Mode = ScreenDatabase.AMS;
                    break;
                case "BRE":

                    Mode = ScreenDatabase.BRE;
                    break;
                case "VGPC":

                    Mode = ScreenDatabase.VGPC;
                    break;
                case "Ingram Entertainment":

                    Mode = ScreenDatabase.IngramEnt;
                    break;
                case "AEC":

                    Mode = ScreenDatabase.AEC;
                    break;
                case "Superfile":

                    Mode = ScreenDatabase.Superfile;
                    break;
            }
        }

        /// <summary>
        /// This screen never holds up a screen switch: it clears the switch and completes it as
        /// soon as the switch starts.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            myMenuManager.ClearSwitch();
            myMenuManager.CompleteSwitch(true);
        }

        /// <summary>
        /// Called after every BRE search and every BRE page move. It reads BRESearch for the label
        /// and BRESearchResults for the rows, so both must already hold the latest query before it
        /// runs.
        /// </summary>
        private void DisplayBREGrid()
        {
            // The range ends at StartRecord + PageSize, capped at TotalRecords. For example,
            // StartRecord 50, PageSize 25 and 60 records show "Record(s) 51 - 60 of 60".
            // StartRecord 0 with 200 records shows "Record(s) 1 - 25 of 200".
            lblPages.Text = "Record(s) " + (BRESearch.StartRecord + 1).ToString() + " - " + (BRESearch.StartRecord + BRESearch.PageSize > BRESearch.TotalRecords ? BRESearch.TotalRecords.ToString() : (BRESearch.StartRecord + BRESearch.PageSize).ToString()) + " of " + BRESearch.TotalRecords.ToString();

            // Binding the list rebuilds the columns from the result's properties. The switch below
            // acts as a whitelist: named columns keep their defaults or are relabelled, and every
            // other column is hidden.
            dgvSearchResults.DataSource = BRESearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    case "CategoryAbbreviation":
                        column.HeaderText = "Category";
                        break;
                    case "CategoryName":
                        column.Visible = false;
                        break;
                    // Title's header is set to its own name, which keeps the default text. Listing
                    // it here is what keeps it out of the default branch, and so keeps it visible.
                    case "Title":
                        column.HeaderText = "Title";
                        break;
                    // Each complete/incomplete pair is labelled 1 and 2. These are the same pairs
                    // the price comparison writes to UsedPrice and UsedPrice2, and to the two
                    // trade-in pairs.
                    case "UsedPriceComplete":
                        column.HeaderText = "Used 1";
                        // The "c" format shows the value as currency in the current culture.
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "UsedPriceIncomplete":
                        column.HeaderText = "Used 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CreditBuyPriceComplete":
                        column.HeaderText = "Credit 1";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CashBuyPriceComplete":
                        column.HeaderText = "Cash 1";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CreditBuyPriceIncomplete":
                        column.HeaderText = "Credit 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CashBuyPriceIncomplete":
                        column.HeaderText = "Cash 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "ExistsInInventory":
                        column.Visible = BRESearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        // Each inventory column is moved to the last display position in turn.
                        // That leaves all three at the right-hand end, in the order the loop meets
                        // them. They are shown only if this search asked for inventory
                        // information.
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = BRESearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = BRESearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    // SKU and UPC have empty cases so they skip the default branch. They keep
                    // their generated headers and stay visible.
                    case "SKU":
                        break;
                    case "UPC":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called after each IngramEnt search or page move. It keeps a wider set of descriptive
        /// columns than the BRE grid, and formats Price and Cost as currency under their property
        /// names.
        /// </summary>
        private void DisplayIngEntGrid()
        {
            // Same range formula as the other grids: the end is capped at TotalRecords.
            lblPages.Text = "Record(s) " + (IngramEntSearch.StartRecord + 1).ToString() + " - " + (IngramEntSearch.StartRecord + IngramEntSearch.PageSize > IngramEntSearch.TotalRecords ? IngramEntSearch.TotalRecords.ToString() : (IngramEntSearch.StartRecord + IngramEntSearch.PageSize).ToString()) + " of " + IngramEntSearch.TotalRecords.ToString();

            // An empty search still binds. With StartRecord 0, PageSize 25 and TotalRecords 0, the
            // label above reads "Record(s) 1 - 0 of 0", because 0 + 25 exceeds 0 and so the end
            // shown is TotalRecords.
            dgvSearchResults.DataSource = IngramEntSearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    case "Price":
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "Cost":
                        column.DefaultCellStyle.Format = "c";
                        break;
                    // PlatGenre is the only IngramEnt column whose header text is rewritten. The
                    // others keep their property names.
                    case "PlatGenre":
                        column.HeaderText = "Platform/Genre";
                        break;
                    case "ExistsInInventory":
                        column.Visible = IngramEntSearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = IngramEntSearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = IngramEntSearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    // The empty cases from SKU to Street make up the visible set, along with the
                    // formatted price columns and the optional inventory columns. Every other
                    // property of the result type is hidden.
                    case "SKU":
                        break;
                    case "UPC":
                        break;
                    case "Category":
                        break;
                    case "Department":
                        break;
                    case "Title":
                        break;
                    case "Preorder":
                        break;
                    case "Street":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called after each Superfile search or page move. It shows the retail and cost prices
        /// plus descriptive fields, and hides every property not named in the switch.
        /// </summary>
        private void DisplaySuperfileGrid()
        {
            // Same range formula as the other grids: the end is capped at TotalRecords.
            lblPages.Text = "Record(s) " + (SuperfileSearch.StartRecord + 1).ToString() + " - " + (SuperfileSearch.StartRecord + SuperfileSearch.PageSize > SuperfileSearch.TotalRecords ? SuperfileSearch.TotalRecords.ToString() : (SuperfileSearch.StartRecord + SuperfileSearch.PageSize).ToString()) + " of " + SuperfileSearch.TotalRecords.ToString();

            // Binding regenerates the columns from the result type. This is why each Display
            // method applies its headers, formats and visibility again after every search or page
            // move, rather than once at start-up.
            dgvSearchResults.DataSource = SuperfileSearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    case "Title":
                        column.HeaderText = "Title";
                        break;
                    case "RetailPrice":
                        column.HeaderText = "Price";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CostPrice":
                        column.HeaderText = "Cost";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "Description1":
                        column.HeaderText = "Desc. 1";
                        break;
                    case "Description2":
                        column.HeaderText = "Desc. 2";
                        break;
                    // StreetDate gets a new header but no format string, so its cells use the
                    // grid's default formatting for the property's type.
                    case "StreetDate":
                        column.HeaderText = "Street Date";
                        break;
                    case "ExistsInInventory":
                        column.Visible = SuperfileSearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = SuperfileSearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = SuperfileSearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    // UPC, Artist, LabelStudioName, Category and Configuration stay under their
                    // generated headers. UPC is also the only key that Superfile import and price
                    // compare use.
                    case "UPC":
                        break;
                    case "Artist":
                        break;
                    case "LabelStudioName":
                        break;
                    case "Category":
                        break;
                    case "Configuration":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called after each AEC search or page move. It keeps one category column, a list price,
        /// the descriptive fields and the optional inventory columns.
        /// </summary>
        private void DisplayAECGrid()
        {
            // Same range formula as the other grids: the end is capped at TotalRecords.
            lblPages.Text = "Record(s) " + (AECSearch.StartRecord + 1).ToString() + " - " + (AECSearch.StartRecord + AECSearch.PageSize > AECSearch.TotalRecords ? AECSearch.TotalRecords.ToString() : (AECSearch.StartRecord + AECSearch.PageSize).ToString()) + " of " + AECSearch.TotalRecords.ToString();

            dgvSearchResults.DataSource = AECSearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    // MusicCat3 is the only category property shown, and it appears under the
                    // header Category. Any other category properties fall to the default branch
                    // and are hidden.
                    case "MusicCat3":
                        column.HeaderText = "Category";
                        break;
                    case "Title":
                        column.HeaderText = "Title";
                        break;
                    // ListPrice is the value btnPriceCompare_Click offers, and on OK saves, as the
                    // stocked item's new price for AEC rows.
                    case "ListPrice":
                        column.HeaderText = "List Price";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "ExistsInInventory":
                        column.Visible = AECSearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = AECSearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = AECSearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    // SKU stays visible for AEC even though the search dialog does not offer it as
                    // a search field. Price compare also falls back to it when the UPC is not
                    // found in stock.
                    case "SKU":
                        break;
                    case "UPC":
                        break;
                    case "Artist":
                        break;
                    case "Label":
                        break;
                    case "Configuration":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called after each AMS search or page move. Its visible set centres on the music fields
        /// and the two price columns.
        /// </summary>
        private void DisplayAMSGrid()
        {
            // Same range formula as the other grids: the end is capped at TotalRecords.
            lblPages.Text = "Record(s) " + (AMSSearch.StartRecord + 1).ToString() + " - " + (AMSSearch.StartRecord + AMSSearch.PageSize > AMSSearch.TotalRecords ? AMSSearch.TotalRecords.ToString() : (AMSSearch.StartRecord + AMSSearch.PageSize).ToString()) + " of " + AMSSearch.TotalRecords.ToString();

            dgvSearchResults.DataSource = AMSSearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    case "Title":
                        column.HeaderText = "Title";
                        break;
                    // MSRP is relabelled List Price. It is also the value the price comparison
                    // offers as the new price for AMS rows.
                    case "MSRP":
                        column.HeaderText = "List Price";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    // Cost is formatted as currency but keeps its property name as the header, and
                    // it plays no part in price comparison.
                    case "Cost":
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "ExistsInInventory":
                        column.Visible = AMSSearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = AMSSearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = AMSSearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    // These empty cases keep UPC, Genre, Artist, Label, Format and Street visible.
                    // AMS rows show no SKU column, which matches the UPC-only lookups for AMS.
                    case "UPC":
                        break;
                    case "Genre":
                        break;
                    case "Artist":
                        break;
                    case "Label":
                        break;
                    case "Format":
                        break;
                    case "Street":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called after each VGPC search or page move. It shows both the regular price columns and
        /// the MajorRetailer columns, since the store setting decides which set the price
        /// comparison uses.
        /// </summary>
        private void DisplayVGPCGrid()
        {
            // Same range formula as the other grids: the end is capped at TotalRecords.
            lblPages.Text = "Record(s) " + (VGPCSearch.StartRecord + 1).ToString() + " - " + (VGPCSearch.StartRecord + VGPCSearch.PageSize > VGPCSearch.TotalRecords ? VGPCSearch.TotalRecords.ToString() : (VGPCSearch.StartRecord + VGPCSearch.PageSize).ToString()) + " of " + VGPCSearch.TotalRecords.ToString();

            dgvSearchResults.DataSource = VGPCSearchResults;
            foreach (DataGridViewColumn column in dgvSearchResults.Columns)
            {
                switch (column.Name)
                {
                    case "CategoryAbbreviation":
                        column.HeaderText = "Category";
                        break;
                    case "CategoryName":
                        column.Visible = false;
                        break;
                    case "Title":
                        column.HeaderText = "Title";
                        break;
                    // NewPrice is the regular new price. It fills the first slot of the price
                    // comparison when VGPCUseMajorRetailFeed is off.
                    case "NewPrice":
                        column.HeaderText = "New";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "ReleaseDate":
                        column.HeaderText = "Released";
                        break;
                    // The three Alt columns are the MajorRetailer values. When
                    // VGPCUseMajorRetailFeed is on, the price comparison uses them in place of the
                    // regular new, used and credit trade-in prices.
                    case "MajorRetailerUsed":
                        column.HeaderText = "Alt Used";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "MajorRetailerNew":
                        column.HeaderText = "Alt New";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "MajorRetailerTrade":
                        column.HeaderText = "Alt Trade";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "UsedPriceComplete":
                        column.HeaderText = "Used 1";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "UsedPriceIncomplete":
                        column.HeaderText = "Used 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CreditBuyPriceComplete":
                        column.HeaderText = "Credit 1";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CashBuyPriceComplete":
                        column.HeaderText = "Cash 1";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CreditBuyPriceIncomplete":
                        column.HeaderText = "Credit 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "CashBuyPriceIncomplete":
                        column.HeaderText = "Cash 2";
                        column.DefaultCellStyle.Format = "c";
                        break;
                    case "ExistsInInventory":
                        column.Visible = VGPCSearch.FillInventoryInformation;
                        column.HeaderText = "In Inventory";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "NewStock":
                        column.Visible = VGPCSearch.FillInventoryInformation;
                        column.HeaderText = "New In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "UsedStock":
                        column.Visible = VGPCSearch.FillInventoryInformation;
                        column.HeaderText = "Used In Stock";
                        column.DisplayIndex = dgvSearchResults.ColumnCount - 1;
                        break;
                    case "SKU":
                        break;
                    case "UPC":
                        break;
                    case "Genre":
                        break;
                    default:
                        column.Visible = false;
                        break;
                }
            }
        }

        /// <summary>
        /// Called once, from the constructor, before anything reads DatabasesEnabled. Each of the
        /// six flags is overwritten by its own existence call.
        /// </summary>
        private void CheckDatabases()
        {
            DatabasesEnabled.AMS = vdf.AMSExists();
            DatabasesEnabled.AEC = vdf.AECExists();
            DatabasesEnabled.BRE = vdf.BREExists();
            DatabasesEnabled.IngEnt = vdf.IngramEntExists();
            DatabasesEnabled.Superfile = vdf.SuperfileExists();
            DatabasesEnabled.VGPC = vdf.VGPCExists();
        }
        private void frmVendorDatabaseSearch_Load(object sender, EventArgs e)
        {
            
        }

        /// <summary>
        /// Imports the selected supplier row into stock through the item edit dialog. In register
        /// mode it can also hand the item back for the open sale.
        /// </summary>
        private void btnImport_Click(object sender, EventArgs e)
        {
            // Only the first selected row is used. With nothing selected, for example right after
            // a picker change cleared the grid, the click ends before any lookup.
            if (dgvSearchResults.SelectedRows.Count == 0) return;

            // Every ScreenDatabase member has a case below, so this initial instance is always
            // replaced by the quick-import result, which may be null.
            ItemWrapper newItem = new ItemWrapper();

            switch (Mode)
            {
                case ScreenDatabase.AEC:

                    // The selected grid row's index is used directly as an index into the result
                    // list, so grid rows must stay in the same order as the list bound to the
                    // grid. Mode, not the grid's data source, decides which list is read. Mode
                    // follows the picker, so the list read is the one for the database shown in
                    // the picker.
                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, AECSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC, "AEC");

                    break;
                case ScreenDatabase.BRE:

                    // BRE rows may have an empty UPC. In that case the SKU becomes the import key.
                    // Only BRE and VGPC fall back this way; the other catalogs always pass the
                    // UPC.
                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UPC != "" ? BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UPC : BRESearchResults[dgvSearchResults.SelectedRows[0].Index].SKU, "BRE");

                    break;
                // As in every case here, the catalog name passed is the picker text, not the enum
                // member name.
                case ScreenDatabase.IngramEnt:

                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, IngramEntSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC, "Ingram Entertainment");

                    break;
                case ScreenDatabase.Superfile:

                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, SuperfileSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC, "Superfile");

                    break;
                case ScreenDatabase.VGPC:

                    // VGPC uses the same key rule as BRE. An empty UPC makes the row's SKU the
                    // import key, and otherwise the UPC is used even if a SKU exists.
                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC != "" ? VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC : VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].SKU, "VGPC");

                    break;
                case ScreenDatabase.AMS:

                    // AMS rows always import by UPC, matching the UPC-only lookup in the price
                    // comparison.
                    newItem = QuickImportUtility.QuickImportItemFromSpecificDB(myMenuManager, AMSSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC, "AMS");

                    break;
            }

            // A null result from the quick import ends the click silently.
            if (newItem != null)
            {
                ItemManagement im = new ItemManagement();

                // An item that already scans in inventory is not imported again. The edit dialog
                // is never opened for it.
                if (im.ScanCount(newItem.ItemID) > 0)
                {
                    MessageBox.Show("This item is already in your inventory", "FenvoTia");
                    return;
                }

                // These objects exist only to build the three choice lists passed to the edit
                // dialog just below.
                VendorManagement vm = new VendorManagement();
                CategoryManagement cm = new CategoryManagement();
                DepartmentManagement dm = new DepartmentManagement();

                // These lists supply the vendor, category and department choices in the edit
                // dialog.
                List<VendorWrapper> lstVends = vm.GetAllVendors(myMenuManager.StationSettings.ShowVendorsbyDescription);
                List<CategoryWrapper> lstCategories = cm.GetAllCategorys(myMenuManager.StationSettings.ShowCategoriesbyDescription);
                List<DepartmentWrapper> lstDep = dm.GetAllDepartments(myMenuManager.StationSettings.ShowDepartmentbyDescription);

                // Shown as a top-level modal dialog, because this screen itself is not top-level.
                frmInventoryEdit form = new frmInventoryEdit(ref myMenuManager, newItem, lstCategories, lstDep, lstVends, true, myMenuManager.ManageItems)
                {
                    TopLevel = true,
                    FormBorderStyle = FormBorderStyle.FixedDialog,
                    StartPosition = FormStartPosition.CenterParent,
                    Text = "Import Item",
                    ControlBox = false
                };

                // ShowDialog blocks until the edit dialog closes. Its DialogResult is then read
                // from the form's property, which holds the same value ShowDialog returns.
                form.ShowDialog();

                // Only in register mode, and only after the edit dialog returns OK, is the user
                // offered to add the item to the sale. Setting DialogResult closes this form when
                // it was shown modally, and the caller reads ReturnItem.
                if (form.DialogResult == DialogResult.OK && InRegister == true)
                {
                    // Answering No leaves ReturnItem unset and this form's DialogResult unchanged,
                    // so the screen stays open for further searches.
                    if(MessageBox.Show("Do you want to place this item on the invoice?", "Import Complete", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        ReturnItem = newItem;
                        this.DialogResult = DialogResult.OK;
                    }
                }
            }
        }

        /// <summary>
        /// Runs the parameter dialog and search for whichever catalog Mode names.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            switch (Mode)
            {
                case ScreenDatabase.AMS:

                    SearchAMS();
                    break;
                case ScreenDatabase.AEC:

                    SearchAEC();
                    break;
                case ScreenDatabase.BRE:

                    SearchBRE();
                    break;
                case ScreenDatabase.IngramEnt:

                    SearchIngramEnt();
                    break;
                case ScreenDatabase.Superfile:

                    SearchSuperfile();
                    break;
                case ScreenDatabase.VGPC:

                    SearchVGPC();
                    break;
            }

            // The station settings are saved only when the checkbox or the catalog differs from
            // them, so repeat searches write nothing. They are saved even if the parameters dialog
            // was cancelled.
            if (chkInventoryInfo.Checked != myMenuManager.StationSettings.DefaultVendorSearchInventoryInfo
                || dupDatabase.Text != myMenuManager.StationSettings.LastDatabaseSearched)
            {
                // Both values are written together, even if only one of them differed. The saved
                // database is the picker text, which is why the constructor's LastDatabaseSearched
                // cases compare against the picker strings.
                myMenuManager.StationSettings.DefaultVendorSearchInventoryInfo = chkInventoryInfo.Checked;
                myMenuManager.StationSettings.LastDatabaseSearched = dupDatabase.Text;
                // The in-memory settings are updated before saving. The comparison above therefore
                // reads them as equal on the next search, and nothing is saved again until the
                // checkbox or the picker changes.
                myMenuManager.StationSettings.SaveOrUpdate();
            }
        }

        /// <summary>
        /// Each search builds its criteria from a parameters dialog. Cancelling that dialog leaves
        /// the previous results and filter untouched.
        /// </summary>
        private void SearchVGPC()
        {
            // The order of this list fixes which SearchStrings index each filter property reads
            // after the dialog closes. Each Search method relies on the dialog returning one entry
            // per field in this order.
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("SKU");
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Category");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("Category");

            // Both lists are handed to the dialog. Nothing after this line runs until the user
            // closes it.
            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                // A new filter is built for every search, so neither the criteria nor the paging
                // position of the previous search carries over.
                VGPCSearch = new VGPCFilter();
                // SearchStrings positions follow the order of possibleSearchFields: 0 SKU, 1 UPC,
                // 2 Title, 3 Category. Reordering or adding a field means renumbering these reads.
                // The Category text is matched against CategoryAbbreviation.
                VGPCSearch.CategoryAbbreviation = fvd.SearchStrings[3];
                VGPCSearch.SKU = fvd.SearchStrings[0];
                VGPCSearch.Title = fvd.SearchStrings[2];
                VGPCSearch.UPC = fvd.SearchStrings[1];

                // SortBy must equal one of the possibleSortFields strings exactly. Any other value
                // leaves the filter's default SortField in place.
                switch (fvd.SortBy)
                {
                    case "UPC":
                        VGPCSearch.SortField = VGPCFilter.VGPCSortBy.UPC;
                        break;
                    case "Title":
                        VGPCSearch.SortField = VGPCFilter.VGPCSortBy.Title;
                        break;
                    case "Category":
                        VGPCSearch.SortField = VGPCFilter.VGPCSortBy.CategoryAbbreviation;
                        break;
                }

                // The checkbox is copied into the filter only here. Ticking it later does not
                // change Next or Previous on this search, which reuse the filter with its original
                // flag, so the inventory columns stay as they were until a new search.
                VGPCSearch.FillInventoryInformation = chkInventoryInfo.Checked;
                // The filter is passed by ref. Afterwards VGPCSearch holds whatever the search
                // left in it, and the paging label reads TotalRecords and StartRecord from that.
                VGPCSearchResults = vdf.SearchVGPC(ref VGPCSearch);

                // Display runs only on OK. It reads the filter the search returned, so the label
                // and the inventory column visibility match this query.
                DisplayVGPCGrid();
            }
        }

        /// <summary>
        /// Superfile offers seven search fields but only three sort choices. SuperD Category can be
        /// searched but not sorted.
        /// </summary>
        private void SearchSuperfile()
        {
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("Artist");
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Category");
            possibleSearchFields.Add("Label");
            possibleSearchFields.Add("Config");
            possibleSearchFields.Add("SuperD Category");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("Artist");

            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                // A new filter discards the paging position of any earlier Superfile search, so
                // Next and Previous start again from this search.
                SuperfileSearch = new SuperfileFilter();
                // Indexes follow the search list: 0 Artist, 1 UPC, 2 Title, 3 Category, 4 Label, 5
                // Config, 6 SuperD Category. Label text goes to LabelStudio.
                SuperfileSearch.Artist = fvd.SearchStrings[0];
                SuperfileSearch.LabelStudio = fvd.SearchStrings[4];
                SuperfileSearch.UPC = fvd.SearchStrings[1];
                SuperfileSearch.Title = fvd.SearchStrings[2];
                SuperfileSearch.Category = fvd.SearchStrings[3];
                SuperfileSearch.Config = fvd.SearchStrings[5];
                SuperfileSearch.SuperDCategory = fvd.SearchStrings[6];

                // Only the three listed sort names have cases. For example, SortBy "Artist"
                // selects SuperfileSortBy.Artist, and anything else keeps the filter's own
                // default.
                switch (fvd.SortBy)
                {
                    case "UPC":
                        SuperfileSearch.SortField = SuperfileFilter.SuperfileSortBy.UPC;
                        break;
                    case "Title":
                        SuperfileSearch.SortField = SuperfileFilter.SuperfileSortBy.Title;
                        break;
                    case "Artist":
                        SuperfileSearch.SortField = SuperfileFilter.SuperfileSortBy.Artist;
                        break;
                }

                // This is taken from the checkbox at search time. It controls both the inventory
                // data requested and whether DisplaySuperfileGrid shows the three inventory
                // columns.
                SuperfileSearch.FillInventoryInformation = chkInventoryInfo.Checked;

                // Passed by ref. The grid's paging label reads TotalRecords from the filter the
                // search leaves behind.
                SuperfileSearchResults = vdf.SearchSuperfile(ref SuperfileSearch);

                DisplaySuperfileGrid();
            }
        }

        /// <summary>
        /// IngramEnt is the only catalog here that can sort by Department, making four sort
        /// choices. Department and Category can be both searched and sorted.
        /// </summary>
        private void SearchIngramEnt()
        {
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("SKU");
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Category");
            possibleSearchFields.Add("Publisher");
            possibleSearchFields.Add("Department");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("Category");
            possibleSortFields.Add("Department");

            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                // IngramFilter is the filter type for the IngramEnt mode. A new one per search
                // resets paging for this catalog.
                IngramEntSearch = new IngramFilter();
                // Indexes follow the search list: 0 SKU, 1 UPC, 2 Title, 3 Category, 4 Publisher,
                // 5 Department.
                IngramEntSearch.Publisher = fvd.SearchStrings[4];
                IngramEntSearch.SKU = fvd.SearchStrings[0];
                IngramEntSearch.UPC = fvd.SearchStrings[1];
                IngramEntSearch.Title = fvd.SearchStrings[2];
                IngramEntSearch.Category = fvd.SearchStrings[3];
                IngramEntSearch.Department = fvd.SearchStrings[5];

                // Each sort name maps to the IngEntSortBy member of the same name. An unrecognised
                // value leaves the filter's default.
                switch (fvd.SortBy)
                {
                    case "UPC":
                        IngramEntSearch.SortField = IngramFilter.IngEntSortBy.UPC;
                        break;
                    case "Title":
                        IngramEntSearch.SortField = IngramFilter.IngEntSortBy.Title;
                        break;
                    case "Category":
                        IngramEntSearch.SortField = IngramFilter.IngEntSortBy.Category;
                        break;
                    case "Department":
                        IngramEntSearch.SortField = IngramFilter.IngEntSortBy.Department;
                        break;
                }

                // The flag comes from the checkbox at search time. DisplayIngEntGrid reads it back
                // from the filter to show or hide the inventory columns.
                IngramEntSearch.FillInventoryInformation = chkInventoryInfo.Checked;
                // Passed by ref. The grid's paging label reads TotalRecords from the filter the
                // search leaves behind.
                IngramEntSearchResults = vdf.SearchIngramENT(ref IngramEntSearch);

                DisplayIngEntGrid();
            }
        }

        /// <summary>
        /// Offers the same search fields and sort choices as SearchVGPC, applied to a BREFilter.
        /// The Category text again goes to CategoryAbbreviation.
        /// </summary>
        private void SearchBRE()
        {
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("SKU");
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Category");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("Category");

            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                // A new filter per search, so a BRE search never inherits the previous BRE paging
                // position.
                BRESearch = new BREFilter();
                // Indexes follow the search list: 0 SKU, 1 UPC, 2 Title, 3 Category.
                BRESearch.CategoryAbbreviation = fvd.SearchStrings[3];
                BRESearch.SKU = fvd.SearchStrings[0];
                BRESearch.Title = fvd.SearchStrings[2];
                BRESearch.UPC = fvd.SearchStrings[1];
                switch (fvd.SortBy)
                {
                    case "UPC":
                        BRESearch.SortField = BREFilter.BRESortBy.UPC;
                        break;
                    case "Title":
                        BRESearch.SortField = BREFilter.BRESortBy.Title;
                        break;
                    case "Category":
                        BRESearch.SortField = BREFilter.BRESortBy.CategoryAbbreviation;
                        break;
                }

                // Copied at search time. A later change to the checkbox takes effect only with the
                // next BRE search, not on paging.
                BRESearch.FillInventoryInformation = chkInventoryInfo.Checked;

                // Passed by ref. The grid's paging label reads TotalRecords from the filter the
                // search leaves behind.
                BRESearchResults = vdf.SearchBRE(ref BRESearch);

                DisplayBREGrid();
            }
        }

        /// <summary>
        /// AMS offers no SKU in either list. This matches the import and price-compare paths, which
        /// use only the UPC for AMS rows.
        /// </summary>
        private void SearchAMS()
        {
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Artist");
            possibleSearchFields.Add("Genre");
            possibleSearchFields.Add("Format");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("Artist");

            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                // A new AMSFilter per search. StartRecord begins at whatever the filter starts
                // with, not at the previous AMS page.
                AMSSearch = new AMSFilter();
                // Indexes follow the search list: 0 UPC, 1 Title, 2 Artist, 3 Genre, 4 Format.
                AMSSearch.UPC = fvd.SearchStrings[0];
                AMSSearch.Title = fvd.SearchStrings[1];
                AMSSearch.Artist = fvd.SearchStrings[2];
                AMSSearch.Genre = fvd.SearchStrings[3];
                AMSSearch.Format = fvd.SearchStrings[4];

                switch (fvd.SortBy)
                {
                    case "UPC":
                        AMSSearch.SortField = AMSFilter.AMSSortBy.UPC;
                        break;
                    case "Title":
                        AMSSearch.SortField = AMSFilter.AMSSortBy.Title;
                        break;
                    case "Artist":
                        AMSSearch.SortField = AMSFilter.AMSSortBy.Artist;
                        break;
                }

                // Copied at search time. DisplayAMSGrid reads it from the filter to decide whether
                // the inventory columns show.
                AMSSearch.FillInventoryInformation = chkInventoryInfo.Checked;

                // Passed by ref. The grid's paging label reads TotalRecords from the filter the
                // search leaves behind.
                AMSSearchResults = vdf.SearchAMS(ref AMSSearch);

                DisplayAMSGrid();
            }
        }

        /// <summary>
        /// AEC searching offers Artist and Configuration. Rows from it import by UPC alone, while
        /// price comparison also tries the SKU.
        /// </summary>
        private void SearchAEC()
        {
            List<string> possibleSearchFields = new List<string>();
            possibleSearchFields.Add("UPC");
            possibleSearchFields.Add("Title");
            possibleSearchFields.Add("Artist");
            possibleSearchFields.Add("Category");
            possibleSearchFields.Add("Configuration");

            List<string> possibleSortFields = new List<string>();
            possibleSortFields.Add("UPC");
            possibleSortFields.Add("Title");
            possibleSortFields.Add("SKU");
            possibleSortFields.Add("Artist");

            frmVendorDatabaseSearchParameters fvd = new frmVendorDatabaseSearchParameters(possibleSearchFields, possibleSortFields);
            fvd.ShowDialog();

            if (fvd.DialogResult == DialogResult.OK)
            {
                AECSearch = new AECFilter();
                // Indexes follow the search list: 0 UPC, 1 Title, 2 Artist, 3 Category, 4
                // Configuration. SKU is offered for sorting only, not for searching.
                AECSearch.UPC = fvd.SearchStrings[0];
                AECSearch.Title = fvd.SearchStrings[1];
                AECSearch.Artist = fvd.SearchStrings[2];
                AECSearch.Category = fvd.SearchStrings[3];
                AECSearch.Configuration = fvd.SearchStrings[4];

                // Four sort names, including SKU, each map to the AECSortBy member of the same
                // name. Any other value keeps the filter's default.
                switch (fvd.SortBy)
                {
                    case "UPC":
                        AECSearch.SortField = AECFilter.AECSortBy.UPC;
                        break;
                    case "Title":
                        AECSearch.SortField = AECFilter.AECSortBy.Title;
                        break;
                    case "Artist":
                        AECSearch.SortField = AECFilter.AECSortBy.Artist;
                        break;
                    case "SKU":
                        AECSearch.SortField = AECFilter.AECSortBy.SKU;
                        break;
                }

                // Copied at search time. Paging through this AEC search keeps the value it had
                // when the search ran.
                AECSearch.FillInventoryInformation = chkInventoryInfo.Checked;

                // Passed by ref. The grid's paging label reads TotalRecords from the filter the
                // search leaves behind.
                AECSearchResults = vdf.SearchAEC(ref AECSearch);

                DisplayAECGrid();
            }
        }

        /// <summary>
        /// Changing the picker changes Mode and clears the grid. It does not run a search, so the
        /// grid stays empty until the next search.
        /// </summary>
        private void dupDatabase_SelectedItemChanged(object sender, EventArgs e)
        {
            // Clearing the data source first leaves no rows from the previous catalog to select.
            // Import and price compare, which index the list chosen by the new Mode, then stop at
            // their empty-selection check until a new search fills the grid.
            dgvSearchResults.DataSource = null;
            // These cases must match the constructor's picker-to-Mode switch and the pruned picker
            // strings. A string with no case leaves Mode unchanged, although the grid has already
            // been cleared.
            switch (dupDatabase.SelectedItem.ToString())
            {
                case "AMS":
                    Mode = ScreenDatabase.AMS;
                    break;
                case "BRE":
                    Mode = ScreenDatabase.BRE;
                    break;
                case "VGPC":
                    Mode = ScreenDatabase.VGPC;
                    break;
                case "Ingram Entertainment":
                    Mode = ScreenDatabase.IngramEnt;
                    break;
                case "AEC":
                    Mode = ScreenDatabase.AEC;
                    break;
                case "Superfile":
                    Mode = ScreenDatabase.Superfile;
                    break;
            }
        }

        /// <summary>
        /// Moves forward one page by re-running the stored filter. The result list and the grid are
        /// replaced by the new page, not appended to.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            // Paging works on the filter left by the last search in the current mode, not on
            // whatever the grid happens to show.
            switch (Mode)
            {
                case ScreenDatabase.AEC:
                    // Next moves only while records remain past the current page. For example,
                    // with 60 records and a page size of 25: from StartRecord 25, 60 > 50, so
                    // StartRecord becomes 50. From 50, 60 > 75 fails and nothing happens. The same
                    // filter is reused, so the criteria do not change.
                    if (AECSearch != null && AECSearch.TotalRecords > AECSearch.PageSize + AECSearch.StartRecord)
                    {
                        AECSearch.StartRecord = AECSearch.StartRecord + AECSearch.PageSize;
                        AECSearchResults = vdf.SearchAEC(ref AECSearch);
                        DisplayAECGrid();
                    }
                    break;
                case ScreenDatabase.AMS:
                    // A null filter means there has been no accepted AMS search since this form
                    // opened. Otherwise, with 26 records and page size 25, one Next from 0 moves
                    // to 25 and the label reads "Record(s) 26 - 26 of 26".
                    if (AMSSearch != null && AMSSearch.TotalRecords > AMSSearch.PageSize + AMSSearch.StartRecord)
                    {
                        AMSSearch.StartRecord = AMSSearch.StartRecord + AMSSearch.PageSize;
                        AMSSearchResults = vdf.SearchAMS(ref AMSSearch);
                        DisplayAMSGrid();
                    }
                    break;
                case ScreenDatabase.BRE:
                    // The same end test as the other cases. Once StartRecord + PageSize reaches
                    // TotalRecords, Next stops changing StartRecord or querying.
                    if (BRESearch != null && BRESearch.TotalRecords > BRESearch.PageSize + BRESearch.StartRecord)
                    {
                        BRESearch.StartRecord = BRESearch.StartRecord + BRESearch.PageSize;
                        BRESearchResults = vdf.SearchBRE(ref BRESearch);
                        DisplayBREGrid();
                    }
                    break;
                case ScreenDatabase.IngramEnt:
                    // IngramEnt pages through vdf.SearchIngramENT with the same filter, so the
                    // criteria and sort stay those of the last accepted search.
                    if (IngramEntSearch != null && IngramEntSearch.TotalRecords > IngramEntSearch.PageSize + IngramEntSearch.StartRecord)
                    {
                        IngramEntSearch.StartRecord = IngramEntSearch.StartRecord + IngramEntSearch.PageSize;
                        IngramEntSearchResults = vdf.SearchIngramENT(ref IngramEntSearch);
                        DisplayIngEntGrid();
                    }
                    break;
                case ScreenDatabase.Superfile:
                    // Superfile pages the same way. The blank line before the break has no effect.
                    if (SuperfileSearch != null && SuperfileSearch.TotalRecords > SuperfileSearch.PageSize + SuperfileSearch.StartRecord)
                    {
                        SuperfileSearch.StartRecord = SuperfileSearch.StartRecord + SuperfileSearch.PageSize;
                        SuperfileSearchResults = vdf.SearchSuperfile(ref SuperfileSearch);
                        DisplaySuperfileGrid();
                    }

                    break;
                case ScreenDatabase.VGPC:
                    // VGPC pages the same way, and DisplayVGPCGrid rebuilds the regular and
                    // MajorRetailer price columns for each new page.
                    if (VGPCSearch != null && VGPCSearch.TotalRecords > VGPCSearch.PageSize + VGPCSearch.StartRecord)
                    {
                        VGPCSearch.StartRecord = VGPCSearch.StartRecord + VGPCSearch.PageSize;
                        VGPCSearchResults = vdf.SearchVGPC(ref VGPCSearch);
                        DisplayVGPCGrid();
                    }
                    break;
            }
        }

        /// <summary>
        /// Unlike Next, which refuses to move past the end, Previous only checks that the last
        /// search found records, so it always queries again when there are any.
        /// </summary>
        private void btnPrevious_Click(object sender, EventArgs e)
        {
            switch (Mode)
            {
                case ScreenDatabase.AEC:
                    // Does nothing when the last search found no records.
                    if (AECSearch != null && AECSearch.TotalRecords > 0)
                    {
                        // Steps back one page and clamps at 0. For example, StartRecord 10 with
                        // page size 25 gives -15, which becomes 0. On the first page it still
                        // re-runs the query from record 0.
                        AECSearch.StartRecord = AECSearch.StartRecord - AECSearch.PageSize;
                        if (AECSearch.StartRecord < 0) AECSearch.StartRecord = 0;
                        AECSearchResults = vdf.SearchAEC(ref AECSearch);
                        DisplayAECGrid();
                    }
                    break;
                case ScreenDatabase.AMS:
                    // A null filter, meaning no accepted AMS search yet, makes the click do
                    // nothing.
                    if (AMSSearch != null && AMSSearch.TotalRecords > 0)
                    {
                        AMSSearch.StartRecord = AMSSearch.StartRecord - AMSSearch.PageSize;
                        if (AMSSearch.StartRecord < 0) AMSSearch.StartRecord = 0;
                        AMSSearchResults = vdf.SearchAMS(ref AMSSearch);
                        DisplayAMSGrid();
                    }
                    break;
                case ScreenDatabase.BRE:
                    // BRE steps back and clamps the same way. For example, StartRecord 50 with
                    // page size 25 moves to 25.
                    if (BRESearch != null && BRESearch.TotalRecords > 0)
                    {
                        BRESearch.StartRecord = BRESearch.StartRecord - BRESearch.PageSize;
                        if (BRESearch.StartRecord < 0) BRESearch.StartRecord = 0;
                        BRESearchResults = vdf.SearchBRE(ref BRESearch);
                        DisplayBREGrid();
                    }
                    break;
                case ScreenDatabase.IngramEnt:
                    // IngramEnt steps back through vdf.SearchIngramENT, as Next does.
                    if (IngramEntSearch != null && IngramEntSearch.TotalRecords > 0)
                    {
                        IngramEntSearch.StartRecord = IngramEntSearch.StartRecord - IngramEntSearch.PageSize;
                        if (IngramEntSearch.StartRecord < 0) IngramEntSearch.StartRecord = 0;
                        IngramEntSearchResults = vdf.SearchIngramENT(ref IngramEntSearch);
                        DisplayIngEntGrid();
                    }
                    break;
                case ScreenDatabase.Superfile:
                    // Superfile steps back and clamps at 0, like every other case here.
                    if (SuperfileSearch != null && SuperfileSearch.TotalRecords > 0)
                    {
                        SuperfileSearch.StartRecord = SuperfileSearch.StartRecord - SuperfileSearch.PageSize;
                        if (SuperfileSearch.StartRecord < 0) SuperfileSearch.StartRecord = 0;
                        SuperfileSearchResults = vdf.SearchSuperfile(ref SuperfileSearch);
                        DisplaySuperfileGrid();
                    }
                    break;
                case ScreenDatabase.VGPC:
                    // VGPC steps back and clamps at 0. The grid and label are rebuilt from the
                    // filter the query returns.
                    if (VGPCSearch != null && VGPCSearch.TotalRecords > 0)
                    {
                        VGPCSearch.StartRecord = VGPCSearch.StartRecord - VGPCSearch.PageSize;
                        if (VGPCSearch.StartRecord < 0) VGPCSearch.StartRecord = 0;
                        VGPCSearchResults = vdf.SearchVGPC(ref VGPCSearch);
                        DisplayVGPCGrid();
                    }
                    break;
            }
        }

        private void chkInventoryInfo_CheckedChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Compares a stocked item's prices with the selected supplier row. If the dialog returns
        /// OK, the supplier's prices are copied onto the stocked item and saved.
        /// </summary>
        private void btnPriceCompare_Click(object sender, EventArgs e)
        {
            // As in Import, only the first selected row is used, and an empty grid ends the click
            // before any lookup.
            if (dgvSearchResults.SelectedRows.Count == 0) return;

            string upc;
            string title;
            List<string> incomingPrices = new List<string>();
            List<string> outgoingPrices = new List<string>();

            ItemWrapper myItem;
            // The employee wrapper is built from LoggedInCashier when the button is pressed, so
            // the permission flag follows whoever is logged in at that moment.
            EmployeeWrapper myEmployee = new EmployeeWrapper(myMenuManager.LoggedInCashier);
            // Administrators and staff with UpdateItems get true here. The flag is handed to the
            // comparison dialog, and prices are written back only when that dialog returns OK.
            bool updateItems = myEmployee.PermissionList.Administrator || myEmployee.PermissionList.UpdateItems;

            // Each case finds the stocked item, fills the two seven-slot price lists and shows the
            // comparison dialog. On OK it saves only the prices that catalog supplies.
            switch (Mode)
            {
                case ScreenDatabase.AEC:

                    upc = AECSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    // An AEC item is looked up by UPC first and then by SKU. The key that matched
                    // becomes upc, which is used both to load the stocked item and as the code
                    // passed to the dialog.
                    if (im.ItemExists(upc) == false)
                    {
                        upc = AECSearchResults[dgvSearchResults.SelectedRows[0].Index].SKU;
                        if (im.ItemExists(upc) == false)
                        {
                            MessageBox.Show("This item is not in your inventory", "FenvoTia");
                            return;
                        }
                        else
                        {
                            myItem = new ItemWrapper(upc);
                        }
                    }
                    else
                    {
                        myItem = new ItemWrapper(upc);
                    }
                    // The dialog is titled with the stocked item's name, not the supplier's title.
                    title = myItem.ItemName;
                    // The stocked item's seven prices always go in this order: new, used, used 2,
                    // trade-in, trade-in 2, cash trade-in, cash trade-in 2. outgoingPrices must
                    // fill the same seven slots, using "N/A" where the supplier has no matching
                    // price, because the two lists line up by position. A null UsedPrice is shown
                    // as zero.
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));

                    // For an AEC row with ListPrice 19.99 against a stocked NewPrice of 24.99, the
                    // first slot pairs the two in the culture's currency format. Slots two to
                    // seven pair each stocked price with "N/A".
                    outgoingPrices.Add(AECSearchResults[dgvSearchResults.SelectedRows[0].Index].ListPrice.ToString("C"));
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");

                    frmVendorDatabasePriceComparison aecForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    aecForm.ShowDialog();

                    if (aecForm.DialogResult == DialogResult.OK)
                    {
                        // Only NewPrice is replaced, taking the supplier's ListPrice. All other
                        // stocked prices stay as they were.
                        myItem.NewPrice = AECSearchResults[dgvSearchResults.SelectedRows[0].Index].ListPrice;
                        myItem.SaveOrUpdate();
                    }
                    break;
                case ScreenDatabase.AMS:
                    // AMS items are matched by UPC only, with no SKU fallback.
                    upc = AMSSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    if (im.ItemExists(upc) == false)
                    {
                        MessageBox.Show("This item is not in your inventory", "FenvoTia");
                        return;
                    }
                    // The item is loaded only after ItemExists confirms the UPC, so upc here
                    // always names a stocked item.
                    myItem = new ItemWrapper(upc);
                    title = myItem.ItemName;
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));

                    // MSRP, shown in the grid as List Price, fills the first slot. The six "N/A"
                    // entries keep the lists aligned.
                    outgoingPrices.Add(AMSSearchResults[dgvSearchResults.SelectedRows[0].Index].MSRP.ToString("C"));
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");

                    frmVendorDatabasePriceComparison amsForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    amsForm.ShowDialog();

                    if (amsForm.DialogResult == DialogResult.OK)
                    {
                        // Only NewPrice changes, taking the AMS MSRP.
                        myItem.NewPrice = AMSSearchResults[dgvSearchResults.SelectedRows[0].Index].MSRP;
                        myItem.SaveOrUpdate();
                    }
                    break;
                case ScreenDatabase.BRE:

                    // Unlike import, which switches to the SKU only when the UPC is empty, this
                    // switches whenever the UPC is not found in stock.
                    upc = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    if (im.ItemExists(upc) == false)
                    {
                        upc = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].SKU;
                        if (im.ItemExists(upc) == false)
                        {
                            MessageBox.Show("This item is not in your inventory", "FenvoTia");
                            return;
                        }
                        else
                        {
                            myItem = new ItemWrapper(upc);
                        }
                    }
                    else
                    {
                        myItem = new ItemWrapper(upc);
                    }
                    title = myItem.ItemName;
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));

                    // BRE supplies no new price, so slot one is "N/A". On OK, NewPrice is left
                    // alone and the other six prices are overwritten.
                    outgoingPrices.Add("N/A");
                    // Complete prices fill the first slot of each pair and incomplete prices the
                    // second. For example, UsedPriceComplete sits beside the stocked UsedPrice,
                    // and UsedPriceIncomplete beside UsedPrice2.
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceComplete.ToString("C"));
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete.ToString("C"));
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceComplete.ToString("C"));
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete.ToString("C"));
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete.ToString("C"));
                    outgoingPrices.Add(BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete.ToString("C"));

                    frmVendorDatabasePriceComparison breForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    breForm.ShowDialog();

                    if (breForm.DialogResult == DialogResult.OK)
                    {
                        // Each assignment matches the slot shown in the dialog. UsedPrice is
                        // nullable on the item, so a supplier value also replaces a stocked price
                        // that was missing.
                        myItem.UsedPrice = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceComplete;
                        myItem.UsedPrice2 = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete;
                        myItem.TradeinPrice = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceComplete;
                        myItem.TradeinPrice2 = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete;
                        myItem.TradeinPriceCash = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete;
                        myItem.TradeinPriceCash2 = BRESearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete;
                        myItem.SaveOrUpdate();
                    }
                    break;
                case ScreenDatabase.IngramEnt:

                    // Matching tries the UPC first, then the SKU, as for AEC.
                    upc = IngramEntSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    if (im.ItemExists(upc) == false)
                    {
                        upc = IngramEntSearchResults[dgvSearchResults.SelectedRows[0].Index].SKU;
                        if (im.ItemExists(upc) == false)
                        {
                            MessageBox.Show("This item is not in your inventory", "FenvoTia");
                            return;
                        }
                        else
                        {
                            myItem = new ItemWrapper(upc);
                        }
                    }
                    else
                    {
                        myItem = new ItemWrapper(upc);
                    }
                    title = myItem.ItemName;
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));

                    // Price fills the first slot. Cost, which is shown in the grid, is not
                    // offered.
                    outgoingPrices.Add(IngramEntSearchResults[dgvSearchResults.SelectedRows[0].Index].Price.ToString("C"));
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");

                    frmVendorDatabasePriceComparison ingEntForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    ingEntForm.ShowDialog();

                    if (ingEntForm.DialogResult == DialogResult.OK)
                    {
                        // Only NewPrice changes, taking the Ingram Entertainment Price column.
                        myItem.NewPrice = IngramEntSearchResults[dgvSearchResults.SelectedRows[0].Index].Price;
                        myItem.SaveOrUpdate();
                    }
                    break;
                case ScreenDatabase.Superfile:

                    // Superfile items are matched by UPC only, with no SKU fallback.
                    upc = SuperfileSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    if (im.ItemExists(upc) == false)
                    {
                        MessageBox.Show("This item is not in your inventory", "FenvoTia");
                        return;
                    }
                    // Loaded by UPC only after the existence check has passed.
                    myItem = new ItemWrapper(upc);
                    title = myItem.ItemName;
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));

                    // RetailPrice fills the first slot. CostPrice appears in the grid only.
                    outgoingPrices.Add(SuperfileSearchResults[dgvSearchResults.SelectedRows[0].Index].RetailPrice.ToString("C"));
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");
                    outgoingPrices.Add("N/A");

                    frmVendorDatabasePriceComparison superfileForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    superfileForm.ShowDialog();

                    if (superfileForm.DialogResult == DialogResult.OK)
                    {
                        // Only NewPrice changes, taking the Superfile RetailPrice.
                        myItem.NewPrice = SuperfileSearchResults[dgvSearchResults.SelectedRows[0].Index].RetailPrice;
                        myItem.SaveOrUpdate();
                    }
                    break;
                case ScreenDatabase.VGPC:
                    // Matching tries the UPC first, then the SKU.
                    upc = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UPC;
                    if (im.ItemExists(upc) == false)
                    {
                        upc = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].SKU;
                        if (im.ItemExists(upc) == false)
                        {
                            MessageBox.Show("This item is not in your inventory", "FenvoTia");
                            return;
                        }
                        else
                        {
                            myItem = new ItemWrapper(upc);
                        }
                    }
                    else
                    {
                        myItem = new ItemWrapper(upc);
                    }
                    title = myItem.ItemName;
                    incomingPrices.Add(myItem.NewPrice.ToString("C"));
                    incomingPrices.Add((myItem.UsedPrice ?? 0).ToString("C"));
                    incomingPrices.Add(myItem.UsedPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPrice2.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash.ToString("C"));
                    incomingPrices.Add(myItem.TradeinPriceCash2.ToString("C"));
                    // With the major retail feed setting on, the new, used and credit trade-in
                    // slots take the MajorRetailer values. Used 2, credit 2 and both cash slots
                    // come from the regular columns either way.
                    if (myMenuManager.StoreSettings.VGPCUseMajorRetailFeed == true)
                    {
                        // For example, with the feed setting on, a row with MajorRetailerNew 30.00
                        // and NewPrice 28.00 offers 30.00 as the new price. With the setting off,
                        // it offers 28.00.
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerNew.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerUsed.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerTrade.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete.ToString("C"));
                    }
                    else
                    {
                        // With the feed setting off, all seven slots come from the regular
                        // columns, in the same order as the stocked prices.
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].NewPrice.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceComplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceComplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete.ToString("C"));
                        outgoingPrices.Add(VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete.ToString("C"));
                    }

                    frmVendorDatabasePriceComparison vgpcForm = new frmVendorDatabasePriceComparison(upc, title, incomingPrices, outgoingPrices, updateItems);
                    vgpcForm.ShowDialog();

                    if (vgpcForm.DialogResult == DialogResult.OK)
                    {
                        // This must test the same setting as the display branch above, so the
                        // prices saved are the ones the user saw and accepted.
                        if (myMenuManager.StoreSettings.VGPCUseMajorRetailFeed == true)
                        {
                            myItem.NewPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerNew;
                            myItem.UsedPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerUsed;
                            myItem.UsedPrice2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete;
                            myItem.TradeinPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].MajorRetailerTrade;
                            myItem.TradeinPrice2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete;
                            myItem.TradeinPriceCash = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete;
                            myItem.TradeinPriceCash2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete;
                        }
                        else
                        {
                            myItem.NewPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].NewPrice;
                            myItem.UsedPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceComplete;
                            myItem.UsedPrice2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].UsedPriceIncomplete;
                            myItem.TradeinPrice = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceComplete;
                            myItem.TradeinPrice2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CreditBuyPriceIncomplete;
                            myItem.TradeinPriceCash = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceComplete;
                            myItem.TradeinPriceCash2 = VGPCSearchResults[dgvSearchResults.SelectedRows[0].Index].CashBuyPriceIncomplete;
                        }
                        // A single save covers whichever seven prices the chosen branch assigned.
                        myItem.SaveOrUpdate();
                    }
                    break;
            }
        }

        /// <summary>
        /// The Exit button is visible only in register mode. Cancel closes the modally shown form
        /// without setting ReturnItem.
        /// </summary>
        private void btnExit_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void dgvSearchResults_DoubleClick(object sender, EventArgs e)
        {
            // Double-clicking behaves exactly like Import, including its empty-selection check.
            btnImport.PerformClick();
        }
    }
}

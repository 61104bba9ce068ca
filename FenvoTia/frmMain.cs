/*
 * Builds the back office's main window. Its title names the store, station and cashier. A
 * fill-docked panel is handed to the menu manager as its Host, and each menu item asks the manager
 * to switch to a named screen. Top-level items go on the strip and the rest go under Tools. The
 * dashboard is requested when the window is first shown, so Host is already set when that first
 * switch starts.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// The back office's one window: a menu of the screens and the panel in which the menu manager
    /// shows the current screen.
    /// </summary>
    public class frmMain : Form
    {
        private clsMenuManager myMenuManager;
        private MenuStrip mnuMain;
        private Panel pnlScreen;

        public frmMain(clsMenuManager cmm)
        {
            myMenuManager = cmm;
            Text = "FenvoTia - Store " + cmm.StationSettings.Store_ID + ", Station " + cmm.StationSettings.Station_ID + ", Cashier " + cmm.LoggedInCashier;
            Size = new Size(1250, 760);
            StartPosition = FormStartPosition.CenterScreen;

            pnlScreen = new Panel() { Dock = DockStyle.Fill, Name = "pnlScreen" };
            // Flow layout wraps the many top-level items onto more rows when the window is too
            // narrow for one row.
            mnuMain = new MenuStrip() { Name = "mnuMain", LayoutStyle = ToolStripLayoutStyle.Flow };
            AddScreen("&Dashboard", "frmDashboard");
            AddScreen("&Inventory Lookup", "frmInventoryLookup");
            AddScreen("&Vendor Catalogs", "frmVendorDatabaseSearch");
            AddScreen("Vendor &Returns", "frmVendorReturnList");
            AddScreen("&Physical Inventory", "frmPhysicalManagement");
            AddScreen("&Gift Cards", "frmGiftCards");
            AddScreen("New &Bundle", "frmBundleEdit");
            AddScreen("Item Grid &Layout", "frmItemGridLayout");
            AddScreen("Dashboard La&yout", "frmDashboardLayout");
            ToolStripMenuItem tools = new ToolStripMenuItem("&Tools") { Name = "mnuTools" };
            // Tools is added here, so it follows Dashboard Layout on the strip, and AddScreen
            // fills its drop-down afterwards.
            mnuMain.Items.Add(tools);
            AddScreen("&BRE Price Guide", "frmBRE", tools);
            AddScreen("&STL Catalog", "frmSTL", tools);
            AddScreen("&VGPC Price Guide", "frmVGPC", tools);
            AddScreen("VGPC &Alternate Feed", "frmVGPCAlt", tools);
            AddScreen("&E-Commerce Orders", "frmEcommerceMenu", tools);
            AddScreen("Store &Transfers", "frmStoreTransfers", tools);
            AddScreen("&LeadsOnline Export", "frmExportLeadsOnline", tools);
            // The panel is added before the menu, so the menu, which docks to the top, is laid out
            // first. The fill panel then takes only the space below it.
            Controls.Add(pnlScreen);
            Controls.Add(mnuMain);
            MainMenuStrip = mnuMain;
            // Host must be set before the Shown handler below runs its first StartSwitch.
            myMenuManager.Host = pnlScreen;
            Shown += (s, e) => myMenuManager.StartSwitch("frmDashboard");
        }

        /// <summary>
        /// A null Parent puts the item on the main strip. The ampersand in Caption marks its Alt
        /// access key.
        /// </summary>
        private void AddScreen(string Caption, string FormName, ToolStripMenuItem Parent = null)
        {
            // The item is named from its form, so "frmBRE" gives "mnufrmBRE". FormName is also
            // captured by the Click handler as the screen to switch to.
            ToolStripMenuItem item = new ToolStripMenuItem(Caption) { Name = "mnu" + FormName };
            item.Click += (s, e) => myMenuManager.StartSwitch(FormName);
            (Parent == null ? mnuMain.Items : Parent.DropDownItems).Add(item);
        }
    }
}

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using StoreClasses;
using FenvoTia.DashboardWidgets;

namespace FenvoTia
{
    /// <summary>
    /// Holds what every screen shares (settings, licence, cashier) and hosts the current screen in
    /// the main window's panel. Screens change through a handshake: the menu asks for a screen
    /// (PendingForm, OnStartSwitch), the current screen agrees (ClearSwitch, CompleteSwitch(true))
    /// or refuses (CompleteSwitch(false)); a screen can also go straight to another by setting
    /// PendingForm and completing.
    /// </summary>
    public class clsMenuManager
    {
        public delegate void StartSwitchHandler(object sender, EventArgs e);
        /// <summary>
        /// Raised when the menu asks for another screen; the screens subscribe when they are made
        /// and are removed together by ClearSwitch.
        /// </summary>
        public event StartSwitchHandler OnStartSwitch;

        public string PendingForm { get; set; }
        public string LoggedInCashier;
        public StationWrapper StationSettings;
        public StoreWrapper StoreSettings;
        public FenvoTia.StoreSettings CurrentStoreSettings;
        public eposl.License mLicense;
        /// <summary>
        /// True when the screens are opened only to look items up, not to change them.
        /// </summary>
        public bool ManageItems;
        public List<WidgetTypes> DashboardWidgets { get; set; }

        /// <summary>
        /// The panel the current screen fills.
        /// </summary>
        public Control Host;
        public Form CurrentForm { get; private set; }

        /// <summary>
        /// Set while OnStartSwitch is being raised; once one handler has completed or refused the
        /// switch, the handlers still in the invocation list (screens that stayed subscribed, such
        /// as dialogs) change nothing.
        /// </summary>
        private bool raising;
        private bool answered;

        public clsMenuManager()
        {
            DashboardWidgets = new List<WidgetTypes>();
        }

        /// <summary>
        /// Asks the current screen to give way to the screen named FormName.
        /// </summary>
        public void StartSwitch(string FormName)
        {
            PendingForm = FormName;
            StartSwitchHandler handlers = OnStartSwitch;
            if (handlers == null)
            {
                CompleteSwitch(true);
                return;
            }
            raising = true;
            answered = false;
            try
            {
                handlers(this, EventArgs.Empty);
            }
            finally
            {
                raising = false;
            }
        }

        /// <summary>
        /// Detaches every screen from OnStartSwitch; the screen that agrees calls it before
        /// CompleteSwitch(true). PendingForm stays as it is.
        /// </summary>
        public void ClearSwitch()
        {
            if (raising && answered)
                return;
            OnStartSwitch = null;
        }

        /// <summary>
        /// With true, closes the current screen and shows the one named by PendingForm in the host
        /// panel; with false, leaves the current screen and forgets the request.
        /// </summary>
        public void CompleteSwitch(bool proceed)
        {
            if (raising)
            {
                if (answered)
                    return;
                answered = true;
            }
            string name = PendingForm;
            PendingForm = null;
            if (!proceed || string.IsNullOrEmpty(name))
                return;

            if (CurrentForm != null && !CurrentForm.IsDisposed)
                CurrentForm.Dispose();
            CurrentForm = null;
            if (Host != null)
            {
                foreach (Control c in new List<Control>(ToControls(Host.Controls)))
                {
                    if (c is Form)
                        c.Dispose();
                }
            }
            Form f = CreateForm(name);
            if (f == null)
                return;
            CurrentForm = f;
            f.TopLevel = false;
            f.FormBorderStyle = FormBorderStyle.None;
            f.Parent = Host;
            f.Dock = DockStyle.Fill;
            f.Show();
        }

        private static IEnumerable<Control> ToControls(Control.ControlCollection cc)
        {
            foreach (Control c in cc)
                yield return c;
        }

        /// <summary>
        /// Makes the screen named by a menu entry or a PendingForm value.
        /// </summary>
        private Form CreateForm(string name)
        {
            clsMenuManager cmm = this;
            switch (name)
            {
                case "frmInventoryLookup":
                    return new frmInventoryLookup(ref cmm);
                case "frmVendorDatabaseSearch":
                    return new frmVendorDatabaseSearch(ref cmm, false);
                case "frmVendorReturnList":
                    return new frmVendorReturnList(ref cmm);
                case "frmPhysicalManagement":
                    return new frmPhysicalManagement(ref cmm);
                case "frmGiftCards":
                    return new frmGiftCards(ref cmm, false);
                case "frmBundleEdit":
                    frmBundleEdit bundle = new frmBundleEdit(ref cmm, new Bundle(), true);
                    bundle.BundleFinished += (s, e) => StartSwitch("frmDashboard");
                    return bundle;
                case "frmDashboard":
                    return new frmDashboard(ref cmm);
                case "frmItemGridLayout":
                    return new frmItemGridLayout(ref cmm);
                case "frmDashboardLayout":
                    return new frmDashboardLayout(ref cmm);
                case "frmBRE":
                    return new VBForms.frmBRE(CurrentStoreSettings.DatabaseServer, mLicense);
                case "frmSTL":
                    return new VBForms.frmSTL(CurrentStoreSettings.DatabaseServer, mLicense);
                case "frmVGPC":
                    return new VBForms.frmVGPC(CurrentStoreSettings.DatabaseServer, mLicense);
                case "frmVGPCAlt":
                    return new VBForms.frmVGPC(CurrentStoreSettings.DatabaseServer, mLicense, true);
                case "frmEcommerceMenu":
                    return new VBForms.frmEcommerceMenu(StationSettings.CorpIP, StationSettings.CorpPort.ToString(), StationSettings.StoreIP, StationSettings.StorePort.ToString(), StationSettings.CertificateLocation, StationSettings.EnterpriseUsername, StationSettings.EnterprisePassword, CurrentStoreSettings.DatabaseServer);
                case "frmStoreTransfers":
                    return new VBForms.frmStoreTransfers(StationSettings.CorpIP, StationSettings.CorpPort.ToString(), StationSettings.StoreIP, StationSettings.StorePort.ToString(), StationSettings.CertificateLocation, StationSettings.EnterpriseUsername, StationSettings.EnterprisePassword, CurrentStoreSettings.DatabaseServer);
                case "frmExportLeadsOnline":
                    return new VBForms.frmExportLeadsOnline(CurrentStoreSettings.DatabaseServer);
                default:
                    return null;
            }
        }
    }
}

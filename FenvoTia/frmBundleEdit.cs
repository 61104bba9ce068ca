/*
 * Lets the user build or edit a bundle: a list of inventory items with quantities, whose new and
 * used prices are summed into calculated totals and can be replaced by override prices. The
 * constructor fills the category and department lists. If the bundle's item already exists, it
 * loads that bundle and its items; otherwise it sets defaults. The items live in a BindingList
 * that ShowGrid binds to the grid. Items come in from the lookup dialog or from scanning an ID and
 * pressing Enter, and both paths go through AddItem. Save copies the controls into the bundle and
 * calls SaveOrUpdate. Save and Cancel both raise BundleFinished and then dispose the form, which
 * is not top-level and so must sit inside a host container.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;

namespace FenvoTia
{
    public partial class frmBundleEdit : Form
    {
        /// <summary>
        /// The grid's data source and the one source for the totals and the saved item list. Grid
        /// row indexes match list indexes, and delete depends on that.
        /// </summary>
        private BindingList<BundleItem> CurrentItems;
        private bool NewBundle;
        /// <summary>
        /// Replaced by the freshly fetched bundle when editing; Save writes every field back into
        /// this object.
        /// </summary>
        private Bundle currentBundle;
        private clsMenuManager myMenuManager;
        /// <summary>
        /// The wrapper objects themselves are the combo items, so Save casts SelectedItem back to
        /// read the ID.
        /// </summary>
        private List<CategoryWrapper> Categories;
        private List<DepartmentWrapper> Departments;

        /// <summary>
        /// Raised with a null sender on both Save and Cancel, just before the form disposes itself,
        /// so a listener cannot tell which button was used.
        /// </summary>
        public event BundleFinishedHandler BundleFinished;

        public delegate void BundleFinishedHandler(object sender, EventArgs e);

        public frmBundleEdit(ref clsMenuManager cmm, Bundle cb, bool pNew)
        {
            InitializeComponent();
            myMenuManager = cmm;
            TopLevel = false;

            //Setup Categories
            var categoryManager = new CategoryManagement();
            Categories = categoryManager.GetAllCategorys(myMenuManager.StationSettings.ShowCategoriesbyDescription);
            cboCategory.Items.AddRange(Categories.ToArray());

            //Setup Departments
            var departmentManager = new DepartmentManagement();
            Departments = departmentManager.GetAllDepartments(myMenuManager.StationSettings.ShowDepartmentbyDescription);
            cboDepartment.Items.AddRange(Departments.ToArray());

            //Populate controls if needed
            currentBundle = cb;
            NewBundle = pNew;
            var im = new ItemManagement();

            // The edit path runs only when the bundle's item ID exists as an item; a non-null
            // bundle with an unknown ID gets the blank-form defaults.
            if (cb != null && im.ItemExists(cb.BundleItemID))
            {
                var t = new ItemWrapper(cb.BundleItemID, null);
                // First throws if no category matches the item's category ID; the match ignores
                // case.
                cboCategory.SelectedItem = Categories.First(z => t.CategoryID.Equals(z.CategoryID, StringComparison.CurrentCultureIgnoreCase));
                cboDepartment.SelectedItem = Departments.First(z => t.DepartmentID.Equals(z.DepartmentID, StringComparison.CurrentCultureIgnoreCase));

                var bm = new BundleManagement();
                // Reloads the bundle by ID so its Items list is filled, instead of trusting the
                // object the caller passed.
                currentBundle = bm.FetchBundleWithItems(currentBundle.BundleItemID);
                CurrentItems = new BindingList<BundleItem>();
                currentBundle.Items.ForEach(z => CurrentItems.Add(z));

                txtBundleItemID.Text = t.ItemID;
                txtDescription.Text = t.ItemDesc1;
                txtBundleName.Text = t.ItemName;
                chkTax1.Checked = t.Tax1;
                chkTax2.Checked = t.Tax2;
                chkTax3.Checked = t.Tax3;
                numCalculatedPrice.Value = CurrentItems.Sum(z => z.Quantity * z.PricePerNew);
                numCalculatedUsed.Value = CurrentItems.Sum(z => z.Quantity * z.PricePerUsed);
                numOverridePrice.Value = t.KitOverride ?? 0;
                numOverrideUsed.Value = t.UsedPrice ?? 0;
                // The override counts as on only when the stored new override is above zero; a
                // null override becomes 0 and leaves the box unchecked.
                chkOverride.Checked = (t.KitOverride ?? 0) > 0;
                numOverridePrice.Enabled = chkOverride.Checked;
                numOverrideUsed.Enabled = chkOverride.Checked;
                // The ID is locked for edits, and Save reads this Enabled flag to skip its
                // duplicate-ID check.
                txtBundleItemID.Enabled = false; //Disable for edit
            }
            else
            {
                CurrentItems = new BindingList<BundleItem>();
                // New bundles default to the first category and department in the loaded lists.
                cboCategory.SelectedIndex = 0;
                cboDepartment.SelectedIndex = 0;
                numOverridePrice.Enabled = chkOverride.Checked;
                numOverrideUsed.Enabled = chkOverride.Checked;
                chkTax1.Checked = true;
            }

            // Runs after both paths, so a generated ID replaces whatever the ID box held.
            if (NewBundle && myMenuManager.StationSettings.AutoGenItemNumbers)
            {
                txtBundleItemID.Text = im.GenerateRandomUPC();
            }

            ShowGrid();
        }

        private void ShowGrid()
        {
            // Only the five columns named below stay visible; any other BundleItem property falls
            // into the default case and is hidden, and only Quantity stays editable.
            dgvBundleItems.DataSource = CurrentItems;
            foreach (DataGridViewColumn col in dgvBundleItems.Columns)
            {
                switch (col.Name)
                {
                    case "ItemID":
                        col.HeaderText = "Item ID";
                        col.ReadOnly = true;
                        break;

                    case "Quantity":
                        col.HeaderText = "Quantity";
                        break;

                    case "PricePerNew":
                        col.HeaderText = "New Price";
                        col.DefaultCellStyle.Format = "c";
                        col.ReadOnly = true;
                        break;

                    case "PricePerUsed":
                        col.HeaderText = "Used Price";
                        col.DefaultCellStyle.Format = "c";
                        col.ReadOnly = true;
                        break;

                    case "ItemName":
                        col.HeaderText = "Item Name";
                        col.ReadOnly = true;
                        break;

                    default:
                        col.Visible = false;
                        break;
                }
            }
            dgvBundleItems.Invalidate();
            // A total is shown only when it is strictly below the control's 50000 maximum. For
            // example, 3 × 20000 = 60000 leaves the previous value on screen.
            if (CurrentItems.Sum(z => z.PricePerNew * z.Quantity) < numCalculatedPrice.Maximum)
            {
                numCalculatedPrice.Value = CurrentItems.Sum(z => z.PricePerNew * z.Quantity);
            }

            if (CurrentItems.Sum(z => z.PricePerUsed * z.Quantity) < numCalculatedUsed.Maximum)
            {
                numCalculatedUsed.Value = CurrentItems.Sum(z => z.PricePerUsed * z.Quantity);
            }
        }

        /// <summary>
        /// Checks run in order, and the first failure shows its message and stops the save.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (txtBundleItemID.Text == "")
            {
                MessageBox.Show("You must enter a bundle item ID", "Error");
                return;
            }

            if (txtBundleName.Text == "")
            {
                MessageBox.Show("You must enter a bundle name", "Error");
                return;
            }

            // Both combos are DropDownList, so empty Text means nothing is selected.
            if (cboCategory.Text == "")
            {
                MessageBox.Show("You must select a category", "Error");
                return;
            }

            if (cboDepartment.Text == "")
            {
                MessageBox.Show("You must select a department", "Error");
                return;
            }

            var im = new ItemManagement();
            // Duplicate IDs are checked only while the ID box is enabled, which means new bundles;
            // edits keep their existing ID.
            if (txtBundleItemID.Enabled && im.ItemExists(txtBundleItemID.Text.Trim()))
            {
                MessageBox.Show("This item already exists", "Error");
                return;
            }
            currentBundle.BundleDescription = txtDescription.Text.Trim();
            // The bundle's item list is rebuilt from the grid's list, so removed rows drop out.
            currentBundle.Items = new List<BundleItem>();
            currentBundle.Items.AddRange(CurrentItems);
            currentBundle.BundleItemID = txtBundleItemID.Text.Trim();
            currentBundle.BundleItemName = txtBundleName.Text.Trim();
            currentBundle.CategoryID = (cboCategory.SelectedItem as CategoryWrapper).CategoryID;
            currentBundle.DepartmentID = (cboDepartment.SelectedItem as DepartmentWrapper).DepartmentID;
            // With the override unchecked, both overrides are saved as 0, whatever the boxes show.
            currentBundle.OverridePrice = chkOverride.Checked ? numOverridePrice.Value : 0;
            currentBundle.OverrideUsed = chkOverride.Checked ? numOverrideUsed.Value : 0;
            currentBundle.Tax1 = chkTax1.Checked;
            currentBundle.Tax2 = chkTax2.Checked;
            currentBundle.Tax3 = chkTax3.Checked;
            currentBundle.SaveOrUpdate();
            if (BundleFinished != null) BundleFinished(null, new EventArgs());
            Dispose();
        }

        private void chkOverride_CheckedChanged(object sender, EventArgs e)
        {
            numOverridePrice.Enabled = chkOverride.Checked;
            numOverrideUsed.Enabled = chkOverride.Checked;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (BundleFinished != null) BundleFinished(null, new EventArgs());
            Dispose();
        }

        /// <summary>
        /// Scheduler and used-item options are hidden in the lookup, and an item is added only when
        /// the dialog returns OK.
        /// </summary>
        private void btnLookup_Click(object sender, EventArgs e)
        {
            var frmInventory = new frmInventoryLookup(ref myMenuManager, myMenuManager.ManageItems);
            frmInventory.HideScheduler();
            frmInventory.HideUsed();
            frmInventory.ShowDialog();
            if (frmInventory.DialogResult == DialogResult.OK)
            {
                AddItem(frmInventory.SelectedItem);
            }
        }

        private void AddItem(ItemWrapper iw)
        {
            // These three system IDs are refused, compared without regard to case.
            if (iw.ItemID.Equals("GC", StringComparison.CurrentCultureIgnoreCase)
                || iw.ItemID.Equals("SO-PRO", StringComparison.CurrentCultureIgnoreCase)
                || iw.ItemID.Equals("non_inventory", StringComparison.CurrentCultureIgnoreCase))
            {
                MessageBox.Show("System items cannot be part of bundles", "Error");
                return;
            }
            // A new row starts at quantity 1 with Used false, and its used price is 0 when the
            // item has none.
            var t = new BundleItem { BundleItemID = currentBundle.BundleItemID, ItemID = iw.ItemID, PricePerNew = iw.NewPrice, PricePerUsed = iw.UsedPrice ?? 0, Quantity = 1, Used = false, ItemName = iw.ItemName };
            CurrentItems.Add(t);
            ShowGrid();
        }

        private void txtScanItemID_TextChanged(object sender, EventArgs e)
        {
        }

        private void txtScanItemID_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Only Enter (character 13) triggers a scan; other keys type normally.
            if (e.KeyChar == 13) //Return key
            {
                var itemID = txtScanItemID.Text.Trim();
                if (itemID == "") return;
                // A matching prefix is stripped before lookup. With prefix "N", "N1234" becomes
                // "1234". Both checks test the original text, so if both prefixes match, the used
                // prefix wins because its check runs second.
                if (myMenuManager.StoreSettings.NewPrefixEnabled && txtScanItemID.Text.Trim().StartsWith(myMenuManager.StoreSettings.NewPrefix, StringComparison.CurrentCultureIgnoreCase))
                {
                    itemID = txtScanItemID.Text.Trim().Substring(myMenuManager.StoreSettings.NewPrefix.Length);
                }
                if (myMenuManager.StoreSettings.UsedPrefixEnabled && txtScanItemID.Text.Trim().StartsWith(myMenuManager.StoreSettings.UsedPrefix, StringComparison.CurrentCultureIgnoreCase))
                {
                    itemID = txtScanItemID.Text.Trim().Substring(myMenuManager.StoreSettings.UsedPrefix.Length);
                }

                var im = new ItemManagement();
                var iList = im.ScanItem(itemID, false, false);
                // Only a single match is added and then the box is cleared; zero or several
                // matches leave the text in place for correction.
                if (iList.Count == 1)
                {
                    AddItem(iList.First());
                    txtScanItemID.Text = "";
                }
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // MultiSelect is off, so at most one cell is selected, and its row is removed from the
            // bound list.
            if (dgvBundleItems.SelectedCells.Count == 0) return;
            CurrentItems.RemoveAt(dgvBundleItems.SelectedCells[0].RowIndex);
            ShowGrid();
        }

        private void dgvBundleItems_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Only Quantity is checked. "0" fails the minimum and "abc" fails the numeric parse;
            // either way the cell keeps focus and CancelEdit restores the old value.
            if (dgvBundleItems.Columns[e.ColumnIndex].Name == "Quantity") //Validate amounts
            {
                Int32 tInt;
                if (Int32.TryParse(e.FormattedValue.ToString(), out tInt))
                {
                    if (tInt < 1)
                    {
                        MessageBox.Show("The minimum quantity is 1", "Data Entry Error");
                        e.Cancel = true;
                        dgvBundleItems.CancelEdit();
                        return;
                    }
                }
                else
                {
                    MessageBox.Show("Quantities must be numeric", "Data Entry Error");
                    e.Cancel = true;
                    dgvBundleItems.CancelEdit();
                }
            }
        }

        /// <summary>
        /// Recalculates both totals after a committed edit, using the same below-maximum guard as
        /// ShowGrid.
        /// </summary>
        private void dgvBundleItems_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (CurrentItems.Sum(z => z.PricePerNew * z.Quantity) < numCalculatedPrice.Maximum)
            {
                numCalculatedPrice.Value = CurrentItems.Sum(z => z.PricePerNew * z.Quantity);
            }

            if (CurrentItems.Sum(z => z.PricePerUsed * z.Quantity) < numCalculatedUsed.Maximum)
            {
                numCalculatedUsed.Value = CurrentItems.Sum(z => z.PricePerUsed * z.Quantity);
            }
        }
    }
}

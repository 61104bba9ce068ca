/*
 * Shows vendor returns in a grid that can be filtered by status and vendor, and lets the user
 * create, edit or print a return. The constructor loads every return into fullpos. ApplyFilters
 * copies fullpos, narrows the copy into filteredreturns, rebuilds bindingrets and rebinds the grid
 * through DisplayGrid. New and Edit open a frmVendorReturnEdit in this form's parent and hide this
 * form; its EditFinished event reloads the data and reapplies the filters. StartSwitch answers the
 * menu manager's switch request, prompting only while an edit form is open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using StoreClasses;
using Clients;

namespace FenvoTia
{
    //This object will implement the VendorReturn List form.
    public partial class frmVendorReturnList : Form
    {
        /// <summary>
        /// Collects the report text. btnViewReport_Click resets it before CreateReport appends each
        /// line through PrintToPrinterOrFile.
        /// </summary>
        private string ReportString;
        private clsMenuManager myMenuManager;
        /// <summary>
        /// Holds the edit form while one is open and is null otherwise. StartSwitch uses this to
        /// decide whether to ask before switching.
        /// </summary>
        frmVendorReturnEdit fvre;
        /// <summary>
        /// fullpos holds every loaded return, filteredreturns holds the subset that passes both
        /// filters, and bindingrets is the list bound to the grid.
        /// </summary>
        private List<StoreClasses.VendorReturnWrapper> filteredreturns;
        private SortableBindingList<StoreClasses.VendorReturnWrapper> bindingrets;
        private List<StoreClasses.VendorReturnWrapper> fullpos;
        private List<StoreClasses.VendorWrapper> vws;

        public frmVendorReturnList(ref clsMenuManager cmm)
        {
            InitializeComponent();

            
            // Not top-level, so the form can sit inside another control instead of opening as its
            // own window.
            this.TopLevel = false;

            //Get the menu manager.
            myMenuManager = cmm;
            
            bindingrets = new SortableBindingList<StoreClasses.VendorReturnWrapper>();
            StoreClasses.VendorReturnManager vrm = new StoreClasses.VendorReturnManager();
            this.fullpos = vrm.GetVendorReturns();

            // ApplyFilters replaces bindingrets on the next line, so this first fill never reaches
            // the grid by itself.
            fullpos.ForEach(z => { bindingrets.Add(z); });
            // This runs before the combo boxes have items. The status text is empty, so no status
            // case matches, and the vendor index is -1, so the vendor step is skipped as described
            // in ApplyFilters.
            ApplyFilters();
            myMenuManager.OnStartSwitch += StartSwitch;

            StoreClasses.VendorManagement vm = new StoreClasses.VendorManagement();
            vws = vm.GetAllVendors(myMenuManager.StationSettings.ShowVendorsbyDescription);
            // "Any" must stay at index 0 because ApplyFilters treats index 0 as no vendor filter.
            cboVendorFilter.Items.Add("Any");
            cboVendorFilter.Items.AddRange(vws.ToArray());
            // Setting SelectedIndex raises SelectedIndexChanged, and each handler runs
            // ApplyFilters. The grid therefore reflects the default "Any"/"Any" choices before
            // DisplayGrid runs here.
            cboVendorFilter.SelectedIndex = 0;
            cboStatus.SelectedIndex = 0;

            DisplayGrid();
        }

        /// <summary>
        /// Rebuilds the visible list from scratch each time, so filters never stack across calls.
        /// The status combo text maps to the stored letter "O" or "C". Any other text, including
        /// "Any" or an empty string, leaves the list unchanged.
        /// </summary>
        private void ApplyFilters()
        {
            this.filteredreturns = new List<StoreClasses.VendorReturnWrapper>();
            this.filteredreturns.AddRange(this.fullpos);

            //Status
            switch (cboStatus.Text.ToUpper())
            {
                case "ANY":
                    {
                        break;
                    }
                case "OPEN":
                    {
                        this.filteredreturns = this.filteredreturns.Where(z => z.Status.Equals("O", StringComparison.CurrentCultureIgnoreCase)).ToList();
                        break;
                    }
                case "CLOSED":
                    {
                        this.filteredreturns = this.filteredreturns.Where(z => z.Status.Equals("C", StringComparison.CurrentCultureIgnoreCase)).ToList();
                        break;
                    }
            }

            //Vendor
            try
            {
                // Index -1 (nothing selected) also passes this test. SelectedItem is then null and
                // reading VendorNumber throws once the list has at least one row. The empty catch
                // keeps the list as it was.
                if (cboVendorFilter.SelectedIndex != 0)
                {
                    this.filteredreturns = this.filteredreturns.Where(z => z.VendorID.Equals((cboVendorFilter.SelectedItem as StoreClasses.VendorWrapper).VendorNumber)).ToList();
                }
            }
            catch { }

            // A new binding list is bound rather than the old one being changed in place.
            this.bindingrets = new SortableBindingList<StoreClasses.VendorReturnWrapper>();
            filteredreturns.ForEach(z => { bindingrets.Add(z); });
            DisplayGrid();
        }

        /// <summary>
        /// Returns at most charcount leading characters; for example, ("Widget", 3) gives "Wid" and
        /// ("Ab", 5) gives "Ab". A null input or a negative count throws, and the catch turns that
        /// into "".
        /// </summary>
        private string GetLeftSubstring(string inputstring, int charcount)
        {
            //this method will chop of characters after the specific position
            try
            {
                if (inputstring.Length <= charcount)
                {
                    return inputstring;
                }
                return inputstring.Substring(0, charcount);
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Only appends the text and a newline to ReportString. Writing the file is left to
        /// btnViewReport_Click.
        /// </summary>
        void PrintToPrinterOrFile(string temp)
        {
            ReportString = ReportString + temp + Environment.NewLine;
        }

        /// <summary>
        /// Columns named in the switch get a header, and any other column is hidden. Cost is shown
        /// with the "c" currency format.
        /// </summary>
        void DisplayGrid() 
        {
            dgvPOList.DataSource = bindingrets;
            dgvPOList.ReadOnly = true;
            foreach (DataGridViewColumn column in dgvPOList.Columns)
            {
                switch (column.Name)
                {
                    case "VendorReturnID":
                        {
                            column.HeaderText = "Return #";
                            break;
                        }
                    case "Reference":
                        {
                            column.HeaderText = "Ref";
                            break;
                        }
                    case "VendorID":
                        {
                            column.HeaderText = "Vendor #";
                            break;
                        }
                    case "Cost":
                        {
                            column.HeaderText = "Cost Ordered";
                            column.DefaultCellStyle.Format = "c";
                            break;
                        }
                    case "DateCreated":
                        {
                            column.HeaderText = "Date";
                            break;
                        }
                    case "Status":
                        {
                            column.HeaderText = "Status";
                            break;
                        }
                    default:
                        {
                            column.Visible = false;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// With no edit form open, the switch is cleared and allowed at once. Otherwise the user
        /// chooses: Yes disposes the edit form and allows the switch, and No reports false to the
        /// menu manager.
        /// </summary>
        private void StartSwitch(object sender, EventArgs e)
        {
            if (fvre == null)
            {
                myMenuManager.ClearSwitch();
                myMenuManager.CompleteSwitch(true);
                return;
            }
            if (System.Windows.Forms.MessageBox.Show("Discard changes to vendor return in progress?", "Discard Changes", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                fvre.Dispose();
                myMenuManager.ClearSwitch();
                myMenuManager.CompleteSwitch(true);
            }
            else
            {
                myMenuManager.CompleteSwitch(false);
            }
        }

        /// <summary>
        /// Starts a return numbered by NextVendorReturnNumber, with status "O" and zero costs, and
        /// opens it with the flag true. The grid is refreshed later through Fvre_EditFinished.
        /// </summary>
        private void btnNewPO_Click(object sender, EventArgs e)
        {
            StoreClasses.VendorReturnManager vrm = new StoreClasses.VendorReturnManager();
            StoreClasses.VendorReturnWrapper po = new StoreClasses.VendorReturnWrapper()
            {
                DateCreated = DateTime.Now,
                Instructions = "",
                LastModified = DateTime.Now,
                VendorReturnID = vrm.NextVendorReturnNumber(),
                Status = "O",
                Cost = 0m,
                CostAccepted = 0m
            };

            fvre = new frmVendorReturnEdit(po, ref myMenuManager, true);
            fvre.StartPosition = FormStartPosition.CenterParent;
            fvre.TopLevel = false;
            // Sharing this form's parent lets the edit form fill the same area while this list is
            // hidden.
            fvre.Parent = this.Parent;
            fvre.EditFinished += Fvre_EditFinished;
            this.Hide();
            fvre.Show();
            fvre.Dock = DockStyle.Fill;
            
        }

        /// <summary>
        /// Requires a selected row and refuses returns whose status is "C". The edit form gets a
        /// new wrapper built from the return ID, not the object shown in the grid.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            //assign a temp po for edit
            if (dgvPOList.SelectedRows.Count == 0)
            {
                return;
            }
            // The grid is bound to bindingrets, so the selected row's Index is used as the
            // position in that list.
            if (bindingrets[dgvPOList.SelectedRows[0].Index].Status == "C")
            {
                System.Windows.Forms.MessageBox.Show("This vendor return has been closed and cannot be edited", "Vendor Return Closed");
                return;
            }
            StoreClasses.VendorReturnWrapper po = new VendorReturnWrapper(bindingrets[dgvPOList.SelectedRows[0].Index].VendorReturnID);

            fvre = new frmVendorReturnEdit(po, ref myMenuManager, false);
            fvre.StartPosition = FormStartPosition.CenterParent;
            fvre.TopLevel = false;
            fvre.Parent = this.Parent;
            fvre.EditFinished += Fvre_EditFinished;
            fvre.Show();
            this.Hide();
            fvre.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Runs when the edit form finishes. It reloads every return so new or changed returns
        /// appear, reapplies the current filters, and clears fvre so StartSwitch stops prompting.
        /// </summary>
        void Fvre_EditFinished(object sender, EventArgs e)
        {
            this.Show();
            VendorReturnManager vrm = new VendorReturnManager();
            this.fullpos = vrm.GetVendorReturns();
            this.bindingrets.Clear();
            this.ApplyFilters();
            dgvPOList.Refresh();
            fvre = null;
        }

        private void dgvPOList_DoubleClick(object sender, EventArgs e)
        {
            // A double-click acts like Edit only while the Edit button is enabled.
            if (btnEdit.Enabled)
            {
                btnEdit.PerformClick();
            }
        }

        /// <summary>
        /// Builds the report in this order: a title, return and vendor details, non-empty ship-from
        /// lines, two fixed-width lines per item, and then the totals.
        /// </summary>
        private void CreateReport(StoreClasses.VendorReturnWrapper CurrentReturn)
        {
            //creates a string object to print to file or printer. This string gets called later. The string is a representation of all the items on the return.
            //populate the vendor information

            StoreClasses.VendorWrapper vendor = new StoreClasses.VendorWrapper(CurrentReturn.VendorID, false);
            //print the vendor information
            PrintToPrinterOrFile(new string(' ', 33) + "Vendor Return" + Environment.NewLine);
            PrintToPrinterOrFile("Return #: " + CurrentReturn.VendorReturnID + "           " + "Date/Time: " + CurrentReturn.DateCreated);
            PrintToPrinterOrFile("Return Reference #: " + CurrentReturn.Reference);
            PrintToPrinterOrFile(" ");
            PrintToPrinterOrFile("Vendor Number: " + CurrentReturn.VendorID);
            PrintToPrinterOrFile(vendor.FirstName + " " + vendor.LastName);
            PrintToPrinterOrFile(vendor.Company);
            if (vendor.Phone != "")
            {
                PrintToPrinterOrFile("Phone: " + vendor.Phone);
            }
            PrintToPrinterOrFile(" ");
            PrintToPrinterOrFile("Ship Via: " + CurrentReturn.ShipVia);
            PrintToPrinterOrFile("Shipped From: ");
            if (CurrentReturn.ShipTo1 != "")
            {
                PrintToPrinterOrFile("          " + CurrentReturn.ShipTo1);
            }
            if (CurrentReturn.ShipTo2 != "")
            {
                PrintToPrinterOrFile("          " + CurrentReturn.ShipTo2);
            }
            if (CurrentReturn.ShipTo3 != "")
            {
                PrintToPrinterOrFile("          " + CurrentReturn.ShipTo3);
            }
            if (CurrentReturn.ShipTo4 != "")
            {
                PrintToPrinterOrFile("          " + CurrentReturn.ShipTo4);
            }
            if (CurrentReturn.ShipTo5 != "")
            {
                PrintToPrinterOrFile("          " + CurrentReturn.ShipTo5);
            }

            PrintToPrinterOrFile(" ");
            PrintToPrinterOrFile("#   Item Name                      Description               Used       Quantity");
            PrintToPrinterOrFile("    Item Number               Part #                  Cost Per    Extended");
            PrintToPrinterOrFile("--------------------------------------------------------------------------------");
            int counter = 1;

            string sline;
            string snextitem;
            foreach (StoreClasses.VendorReturnItem item in CurrentReturn.Items)
            {
                sline = "";
                snextitem = counter.ToString();
                // Each field is padded to a fixed width. The counter takes 4 columns, the name up
                // to 30 characters in 31, the description up to 25 in 26, and Used in 11. For
                // example, counter 12 becomes "12" plus two spaces.
                sline = sline + snextitem + new string(' ', 4 - snextitem.Length);
                snextitem = GetLeftSubstring(item.Name, 30);
                sline = sline + snextitem + new string(' ', 31 - snextitem.Length);
                snextitem = GetLeftSubstring(item.Description, 25);
                sline = sline + snextitem + new string(' ', 26 - snextitem.Length);
                snextitem = item.Used ? "Yes" : "No";
                sline = sline + snextitem + new string(' ', 11 - snextitem.Length);
                snextitem = item.QuantityReturned.ToString();
                sline = sline + snextitem;
                PrintToPrinterOrFile(sline);

                //now write the second line
                sline = "    ";

                snextitem = GetLeftSubstring(item.ItemID, 25);
                sline = sline + snextitem + new string(' ', 26 - snextitem.Length);

                // Loads the item to find a part number for this return's vendor. Its three vendor
                // slots are checked in order, so a later match overrides an earlier one. The
                // chosen value is stored on the return item.
                StoreClasses.ItemWrapper iw = new StoreClasses.ItemWrapper(item.ItemID, null);
                if (iw.VendorNumber == vendor.VendorNumber && iw.VendorPartNumber1 != null && iw.VendorPartNumber1 != "")
                {
                    item.VendorPartNumber = iw.VendorPartNumber1;
                }
                if (iw.VendorNumber2 == vendor.VendorNumber && iw.VendorPartNumber2 != null && iw.VendorPartNumber2 != "")
                {
                    item.VendorPartNumber = iw.VendorPartNumber2;
                }
                if (iw.VendorNumber3 == vendor.VendorNumber && iw.VendorPartNumber3 != null && iw.VendorPartNumber3 != "")
                {
                    item.VendorPartNumber = iw.VendorPartNumber3;
                }
                // Falls back to the item ID when no vendor part number is set, cut to 23
                // characters in a 24-column field.
                snextitem = GetLeftSubstring((item.VendorPartNumber != null && item.VendorPartNumber != "") ? item.VendorPartNumber : item.ItemID, 23);
                sline = sline + snextitem + new string(' ', 24 - snextitem.Length);

                // The unit cost is written in currency format padded to 12 columns. The extended
                // value is CostPer times QuantityReturned; for example, 4.50 times 3 gives 13.50.
                snextitem = item.CostPer.ToString("C");
                sline = sline + snextitem + new string(' ', 12 - snextitem.Length);

                snextitem = (item.CostPer * item.QuantityReturned).ToString("C");
                sline = sline + snextitem;
                PrintToPrinterOrFile(sline);

                counter++;
            }
            PrintToPrinterOrFile("--------------------------------------------------------------------------------");

            PrintToPrinterOrFile(" ");
            // The total uses the return's stored Cost, not the sum of the extended lines. The item
            // total adds QuantityReturned over all items.
            PrintToPrinterOrFile(new string(' ', 54) + "Total Cost: " + CurrentReturn.Cost.ToString("C"));
            PrintToPrinterOrFile(new string(' ', 54) + "Total # Items: " + (CurrentReturn.Items.Sum(z => z.QuantityReturned)));
        }

        /// <summary>
        /// ReportString is cleared first so each report starts empty. Full-row selection means any
        /// selected cell implies a selected row for SelectedRows[0].
        /// </summary>
        private void btnViewReport_Click(object sender, EventArgs e)
        {
            ReportString = "";
            if (dgvPOList.SelectedCells.Count == 0)
            {
                return;
            }
            CreateReport(new VendorReturnWrapper(bindingrets[dgvPOList.SelectedRows[0].Index].VendorReturnID));
            // The name is built as PictureDirectory + "Ret_" + ID + ".txt", so ID 42 gives
            // "Ret_42.txt" joined directly to the directory string. The directory setting
            // therefore needs its trailing separator.
            System.IO.File.WriteAllText(myMenuManager.StationSettings.PictureDirectory + "Ret_" + bindingrets[dgvPOList.SelectedRows[0].Index].VendorReturnID.ToString() + ".txt", ReportString);
            // Opens the written file with the program associated with .txt files.
            System.Diagnostics.Process.Start(myMenuManager.StationSettings.PictureDirectory + "Ret_" + bindingrets[dgvPOList.SelectedRows[0].Index].VendorReturnID.ToString() + ".txt");
        }

        /// <summary>
        /// Each status change refilters from fullpos.
        /// </summary>
        private void cboStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            ApplyFilters();
        }

        /// <summary>
        /// Each vendor change refilters from fullpos.
        /// </summary>
        private void cboVendorFilter_SelectedIndexChanged(object sender, EventArgs e)
        {
            ApplyFilters();
        }

    }
}

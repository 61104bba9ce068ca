/*
 * Runs a stock count in stages. InitiatePhysicalInventory clears any earlier count, stores the
 * chosen categories and departments and marks the count in progress. ProcessCipherlab and
 * ExecuteSpreadsheetImportUpdate then add or set per-item counts in PhysicalInventoryScans, and
 * GetDiscrepancyReport and ExportToCSV compare those counts with stock. CompletePhysicalInventory
 * or CancelPhysicalInventory ends the count. The items counted are the non-service Inventory rows
 * whose category and department were both chosen, as ItemsInScope computes them. The InProgress
 * setting is the only state that tells callers a count is under way, and the other methods here do
 * not check it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// A physical inventory (stock count): the categories and departments being counted
    /// (PhysicalInventoryCategories/Departments), the counts so far (PhysicalInventoryScans), and
    /// whether a count is under way (PhysicalInventorySettings "InProgress").
    /// </summary>
    public class PhysicalInventory
    {
        /// <summary>
        /// How ExecuteSpreadsheetImportUpdate applies the SpreadsheetImport rows: Replace sets the
        /// counted quantities, Add adds to what was counted so far.
        /// </summary>
        public enum SpreadsheetImportMode { Replace, Add }

        /// <summary>
        /// Key of the PhysicalInventorySettings row; SetInProgress writes it and CheckInProgress
        /// reads it, so both depend on this one text.
        /// </summary>
        private const string InProgressParameter = "InProgress";

        /// <summary>
        /// True only when the row exists and holds exactly "True", the text SetInProgress writes
        /// for true; a missing row or "False" both read as no count under way.
        /// </summary>
        public bool CheckInProgress()
        {
            var s = EntityUtility.getEntities().PhysicalInventorySettings.FirstOrDefault(z => z.Parameter == InProgressParameter);
            return s != null && s.Value == "True";
        }

        /// <summary>
        /// Starts a count of the items in these categories and departments; earlier counts are
        /// dropped.
        /// </summary>
        public bool InitiatePhysicalInventory(List<CategoryWrapper> Categories, List<DepartmentWrapper> Departments)
        {
            try
            {
                // Every change goes through this one context and a single SaveChanges, so if
                // anything throws, nothing is saved and the method returns false.
                var db = EntityUtility.getEntities();
                // Clear runs first, so categories, departments and counts from an earlier count
                // never mix with the new ones.
                Clear(db);
                foreach (var c in Categories) db.PhysicalInventoryCategories.Add(new PhysicalInventoryCategory { CategoryID = c.CategoryID });
                foreach (var d in Departments) db.PhysicalInventoryDepartments.Add(new PhysicalInventoryDepartment { DepartmentID = d.DepartmentID });
                SetInProgress(db, true);
                db.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }

        public List<CategoryWrapper> GetCategories()
        {
            var db = EntityUtility.getEntities();
            // A left join: a selected category with no Categories row still appears, with a null
            // Description.
            return (from p in db.PhysicalInventoryCategories
                    join c in db.Categories on p.CategoryID equals c.Cat_ID into cs
                    from c in cs.DefaultIfEmpty()
                    orderby p.CategoryID
                    select new CategoryWrapper { CategoryID = p.CategoryID, Description = c.Description }).ToList();
        }

        public List<DepartmentWrapper> GetDepartments()
        {
            var db = EntityUtility.getEntities();
            // Same left join as GetCategories, but the rows are first materialised as anonymous
            // objects and DepartmentWrapper is then built in memory.
            return (from p in db.PhysicalInventoryDepartments
                    join d in db.Departments on p.DepartmentID equals d.Dept_ID into ds
                    from d in ds.DefaultIfEmpty()
                    orderby p.DepartmentID
                    select new { p.DepartmentID, d.Description }).ToList().Select(z => new DepartmentWrapper { DepartmentID = z.DepartmentID, Description = z.Description }).ToList();
        }

        /// <summary>
        /// Adds the counts read from the Cipherlab terminal. Returns "" when every record was
        /// taken, else one line per record whose item is not in inventory.
        /// </summary>
        public string ProcessCipherlab(List<CipherlabItems> Items)
        {
            var db = EntityUtility.getEntities();
            StringBuilder errors = new StringBuilder();
            foreach (var ci in Items)
            {
                // Matched ignoring case, and the count goes to the item's stored ItemNum, so
                // records for "abc1" and "ABC1" add to the same count.
                Inventory inv = db.Inventories.FirstOrDefault(z => z.ItemNum.ToUpper() == ci.ItemID.ToUpper());
                if (inv == null)
                {
                    // For an unknown item X9 with quantity 2 marked used, this adds the line "Item
                    // not found: X9 (2 used)".
                    errors.AppendLine("Item not found: " + ci.ItemID + " (" + ci.Quantity + (ci.Used ? " used" : " new") + ")");
                    continue;
                }
                // Scan returns the item's existing count row or a new one starting at 0, so the
                // first record for an item begins from 0.
                PhysicalInventoryScan scan = Scan(db, inv.ItemNum);
                // Adds to what is there: a used record of 2 on an item with UsedScanned 3 leaves
                // 5.
                if (ci.Used) scan.UsedScanned += ci.Quantity;
                else scan.NewScanned += ci.Quantity;
                // Saved after each record, so if a later record throws, the counts already added
                // stay saved.
                db.SaveChanges();
            }
            return errors.ToString();
        }

        /// <summary>
        /// Applies the counts loaded into SpreadsheetImport (ItemID, NewQuantityActual,
        /// UsedQuantityActual). Returns false on any error.
        /// </summary>
        public bool ExecuteSpreadsheetImportUpdate(SpreadsheetImportMode Mode)
        {
            try
            {
                var db = EntityUtility.getEntities();
                // Reads the SpreadsheetImport table with raw SQL; its column names must match
                // SpreadsheetRow's properties for the values to be filled in.
                var rows = db.Database.SqlQuery<SpreadsheetRow>("select ItemID, NewQuantityActual, UsedQuantityActual from SpreadsheetImport").ToList();
                foreach (var r in rows)
                {
                    Inventory inv = db.Inventories.FirstOrDefault(z => z.ItemNum.ToUpper() == r.ItemID.ToUpper());
                    // Rows whose item is not in Inventory are skipped without a message, unlike
                    // ProcessCipherlab.
                    if (inv == null) continue;
                    PhysicalInventoryScan scan = Scan(db, inv.ItemNum);
                    // With 4 new already counted and a row holding 3, Replace leaves 3 and Add
                    // leaves 7; a null cell counts as 0 in both modes, so under Replace a null
                    // clears the count.
                    if (Mode == SpreadsheetImportMode.Replace)
                    {
                        scan.NewScanned = r.NewQuantityActual ?? 0;
                        scan.UsedScanned = r.UsedQuantityActual ?? 0;
                    }
                    else
                    {
                        scan.NewScanned += r.NewQuantityActual ?? 0;
                        scan.UsedScanned += r.UsedQuantityActual ?? 0;
                    }
                    // Saved per row, so a failure partway through returns false with the earlier
                    // rows already saved.
                    db.SaveChanges();
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Target type of the SqlQuery above; the quantities are nullable so that empty cells read
        /// as null.
        /// </summary>
        private class SpreadsheetRow
        {
            public string ItemID { get; set; }
            public double? NewQuantityActual { get; set; }
            public double? UsedQuantityActual { get; set; }
        }

        /// <summary>
        /// The report of counted against stocked quantities for every item being counted: the
        /// company lines, then one line per item with a difference, sorted by item or grouped by
        /// category.
        /// </summary>
        public string GetDiscrepancyReport(bool ByCategory, List<string> CompanyInfo)
        {
            StringBuilder sb = new StringBuilder();
            // Null or empty company lines are skipped, so no blank header lines are printed.
            foreach (string line in CompanyInfo.Where(z => !string.IsNullOrEmpty(z))) sb.AppendLine(line);
            sb.AppendLine("Physical Inventory Discrepancy Report " + DateTime.Now.ToString());
            sb.AppendLine();
            // Item is padded to 20 characters and name to 30, both left-aligned, and each number
            // is right-aligned in 8; the data rows use the same format so they line up under these
            // headings.
            sb.AppendLine(string.Format("{0,-20} {1,-30} {2,8} {3,8} {4,8} {5,8} {6,8} {7,8}", "Item", "Name", "New", "Counted", "Diff", "Used", "Counted", "Diff"));
            // Items whose new and used differences are both 0 are left out, so a count that
            // matches stock exactly prints only the headings.
            var scans = GetScans().Where(z => z.NewDifference != 0 || z.UsedDifference != 0);
            // Without ByCategory every row falls into one group keyed "", so the loop runs once
            // and prints no category line; with it, items without a category fall under "", which
            // sorts first.
            var groups = ByCategory ? scans.GroupBy(z => z.Category.CategoryID ?? "").OrderBy(g => g.Key) : scans.GroupBy(z => "");
            foreach (var g in groups)
            {
                if (ByCategory) sb.AppendLine("Category: " + g.Key);
                foreach (var s in g.OrderBy(z => z.ItemID))
                {
                    sb.AppendLine(string.Format("{0,-20} {1,-30} {2,8} {3,8} {4,8} {5,8} {6,8} {7,8}", s.ItemID, s.Name, s.NewInStock, s.NewScanned, s.NewDifference, s.UsedInStock, s.UsedScanned, s.UsedDifference));
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Every item being counted as CSV: ItemID, Name, NewInStock, NewScanned, UsedInStock,
        /// UsedScanned.
        /// </summary>
        public string ExportToCSV()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("ItemID,Name,NewInStock,NewScanned,UsedInStock,UsedScanned");
            // Every in-scope item is written, including items never counted, which show 0 counted.
            foreach (var s in GetScans().OrderBy(z => z.ItemID))
            {
                // Only ItemID and Name are quoted; the four counts are written as plain numbers.
                sb.AppendLine(string.Join(",", Csv(s.ItemID), Csv(s.Name), s.NewInStock, s.NewScanned, s.UsedInStock, s.UsedScanned));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Wraps a value in double quotes and doubles any quote inside it: He said "hi" becomes "He
        /// said ""hi""", and null becomes "".
        /// </summary>
        private static string Csv(string value)
        {
            return "\"" + (value ?? "").Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// Ends the count without changing stock.
        /// </summary>
        public bool CancelPhysicalInventory()
        {
            try
            {
                var db = EntityUtility.getEntities();
                // Removes the selections and counts and marks the count as ended; Inventory stock
                // is left unchanged.
                Clear(db);
                SetInProgress(db, false);
                db.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Sets the stock of every item being counted to the counted quantities (0 where nothing
        /// was counted) and ends the count.
        /// </summary>
        public bool CompletePhysicalInventory()
        {
            try
            {
                var db = EntityUtility.getEntities();
                // Counts are loaded into memory once and looked up per item, not queried per item.
                var scans = db.PhysicalInventoryScans.ToList();
                foreach (Inventory inv in ItemsInScope(db).ToList())
                {
                    var scan = scans.FirstOrDefault(z => z.ItemNum == inv.ItemNum);
                    // An in-scope item with no scan row is set to 0 new and 0 used; scan rows for
                    // items outside the scope are removed by Clear without touching stock.
                    inv.In_Stock = scan == null ? 0 : scan.NewScanned;
                    inv.Used_In_Stock = scan == null ? 0 : scan.UsedScanned;
                }
                Clear(db);
                SetInProgress(db, false);
                // One SaveChanges writes the stock changes, the clearing and the flag together, so
                // a failure saves none of them and returns false.
                db.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// An item is in scope only if it is not a service and both its Cat_ID and Dept_ID were
        /// selected, so an empty category or department selection leaves no items in scope.
        /// </summary>
        private static IQueryable<Inventory> ItemsInScope(esc_v20Entities1 db)
        {
            return db.Inventories.Where(z => !z.IsService && db.PhysicalInventoryCategories.Any(c => c.CategoryID == z.Cat_ID) && db.PhysicalInventoryDepartments.Any(d => d.DepartmentID == z.Dept_ID));
        }

        private List<InventoryScan> GetScans()
        {
            var db = EntityUtility.getEntities();
            var scans = db.PhysicalInventoryScans.ToList();
            return ItemsInScope(db).ToList().Select(z =>
            {
                // An in-scope item that was never counted gets counts of 0.
                var scan = scans.FirstOrDefault(y => y.ItemNum == z.ItemNum);
                // The int casts drop fractions, so a stock of 2.7 shows as 2 in both the report
                // and the CSV export.
                return new InventoryScan
                {
                    ItemID = z.ItemNum,
                    Name = z.ItemName,
                    Description = z.ItemDesc1,
                    Category = new CategoryWrapper { CategoryID = z.Cat_ID },
                    Department = new DepartmentWrapper { DepartmentID = z.Dept_ID },
                    NewInStock = (int)z.In_Stock,
                    UsedInStock = (int)(z.Used_In_Stock ?? 0),
                    NewScanned = scan == null ? 0 : (int)scan.NewScanned,
                    UsedScanned = scan == null ? 0 : (int)scan.UsedScanned
                };
            }).ToList();
        }

        private static PhysicalInventoryScan Scan(esc_v20Entities1 db, string ItemNum)
        {
            // Find also returns an entity added to this context but not yet saved, so repeated
            // calls for one item reuse the same row instead of adding a duplicate.
            PhysicalInventoryScan scan = db.PhysicalInventoryScans.Find(ItemNum);
            if (scan == null)
            {
                scan = new PhysicalInventoryScan { ItemNum = ItemNum };
                db.PhysicalInventoryScans.Add(scan);
            }
            return scan;
        }

        private static void Clear(esc_v20Entities1 db)
        {
            // Only marks the rows of all three tables for deletion; nothing is removed until the
            // caller calls SaveChanges.
            db.PhysicalInventoryCategories.RemoveRange(db.PhysicalInventoryCategories.ToList());
            db.PhysicalInventoryDepartments.RemoveRange(db.PhysicalInventoryDepartments.ToList());
            db.PhysicalInventoryScans.RemoveRange(db.PhysicalInventoryScans.ToList());
        }

        private static void SetInProgress(esc_v20Entities1 db, bool InProgress)
        {
            var s = db.PhysicalInventorySettings.Find(InProgressParameter);
            if (s == null)
            {
                s = new PhysicalInventorySetting { Parameter = InProgressParameter };
                db.PhysicalInventorySettings.Add(s);
            }
            // bool.ToString gives "True" or "False", the exact text CheckInProgress compares
            // against.
            s.Value = InProgress.ToString();
        }
    }
}

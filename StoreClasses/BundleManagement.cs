/*
 * BundleManagement reads and removes bundles, which are inventory rows flagged as kits plus their
 * kit_index component rows. DeleteBundle removes the component rows and turns the inventory row
 * into an inactive non-kit, keeping the row itself. GetAllBundles lists active kits without
 * components, while FetchBundleWithItems loads one kit and joins its kit_index rows to inventory
 * to fill Items. Every method catches all exceptions and signals failure through false or null
 * instead.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class BundleManagement
    {
        /// <summary>
        /// Deletes a bundle.
        /// </summary>
        public bool DeleteBundle(string BundleItemID)
        {
            try
            {
                esc_v20Entities1 db = EntityUtility.getEntities();
                // The component rows are removed outright, while the inventory row below stays in
                // the table.
                db.Database.ExecuteSqlCommand("delete from kit_index where kit_id = @p0", BundleItemID);
                // Clearing both active and iskit hides the item from GetAllBundles and
                // FetchBundleWithItems, which require both flags. A later Bundle.SaveOrUpdate with
                // the same ID sets both back on.
                db.Database.ExecuteSqlCommand("update inventory set active = 0, iskit = 0 where itemnum = @p0", BundleItemID);
                return true;
            }
            catch 
            {
                // Any database error is reported only as false.
                return false;
            }
        }

        /// <summary>
        /// Gets all the bundles.
        /// </summary>
        public List<Bundle> GetAllBundles()
        {
            try
            {
                // Items is left null here, so callers that need components must use
                // FetchBundleWithItems.
                var query = from z in EntityUtility.getEntities().Inventories where z.IsKit && z.Active == true select new Bundle() 
                { 
                    BundleItemID = z.ItemNum, 
                    BundleItemName = z.ItemName,
                    CategoryID = z.Cat_ID,
                    DepartmentID = z.Dept_ID,
                    OverridePrice = (z.Kit_Override ?? 0),
                    Tax1 = z.Tax_1,
                    Tax2 = z.Tax_2,
                    Tax3 = z.Tax_3,
                    BundleDescription = z.ItemDesc1,
                    OverrideUsed = z.Used_Price ?? 0
                };

                // Returns an empty list when no active kits exist, while null means the query
                // threw.
                return query.ToList<Bundle>();
            }
            catch 
            {
                return null;
            }
        }

        /// <summary>
        /// Fetches a bundle with all items attached
        /// </summary>
        public Bundle FetchBundleWithItems(string BundleID)
        {
            try
            {
                var entities = EntityUtility.getEntities();
                // The bundle itself is matched ignoring case, but the kit_index join below
                // compares Kit_ID to the argument with ==.
                var query = from z in entities.Inventories where z.ItemNum.Equals(BundleID, StringComparison.CurrentCultureIgnoreCase) && z.IsKit == true && z.Active == true select new Bundle()
                {
                    // OverridePrice is filled from Kit_Override, as in GetAllBundles.
                    BundleItemID = z.ItemNum,
                    BundleItemName = z.ItemName,
                    CategoryID = z.Cat_ID,
                    DepartmentID = z.Dept_ID,
                    OverridePrice = z.Kit_Override ?? 0,
                    Tax1 = z.Tax_1,
                    Tax2 = z.Tax_2,
                    Tax3 = z.Tax_3,
                    BundleDescription = z.ItemDesc1,                    
                    OverrideUsed = z.Used_Price ?? 0
                };

                //first one since there's only ever one record
                Bundle tempBundle = query.First();

                // The inner join keeps only components whose ItemNum exists in inventory, and it
                // does not filter on the component's active flag.
                tempBundle.Items = (from KitIndex in entities.Kit_Index
                                                join inv in entities.Inventories on KitIndex.ItemNum equals inv.ItemNum
                                                where KitIndex.Kit_ID == BundleID
                                                select new BundleItem()
                                                {
                                                    // Uses the argument as passed, not the stored
                                                    // ItemNum, so its casing follows the caller.
                                                    BundleItemID = BundleID,
                                                    ItemID = inv.ItemNum,
                                                    PricePerNew = inv.Price,
                                                    PricePerUsed = inv.Used_Price ?? 0,
                                                    Quantity = (int)KitIndex.Quantity,
                                                    Used = false,
                                                    ItemName = inv.ItemName                                                    
                                                }).ToList<BundleItem>();

                return tempBundle;
            }
            catch
            {
                // First throws when no active kit matches the ID, and that case ends up here as
                // null, the same as any other error.
                return null;
            }
        }
    }
}

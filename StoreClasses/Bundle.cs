/*
 * Bundle holds the header of a kit item (name, description, override prices, tax flags, department
 * and category) together with its component list, and SaveOrUpdate writes both to the store. The
 * header is saved as an inventory item through ItemWrapper: an existing item is loaded and
 * updated, and a missing one is created with default values. After that, every kit_index row for
 * the bundle ID is deleted and one row is inserted for each entry in Items, so the stored
 * components always match the list. BundleManagement reads these same rows back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class Bundle
    {
        public string BundleItemID { get; set; }
        public string BundleItemName { get; set; }
        public string BundleDescription { get; set; }
        /// <summary>
        /// Saved to the item's KitOverride and read back from Kit_Override, defaulting to 0 when
        /// that column is null.
        /// </summary>
        public decimal OverridePrice { get; set; }
        /// <summary>
        /// Saved to the item's UsedPrice and read back from Used_Price, defaulting to 0 when that
        /// column is null.
        /// </summary>
        public decimal OverrideUsed { get; set; }
        public bool Tax1 { get; set; }
        public bool Tax2 { get; set; }
        public bool Tax3 { get; set; }
        public string DepartmentID { get; set; }
        public string CategoryID { get; set; }

        /// <summary>
        /// Must be set before SaveOrUpdate is called; if it is null, the loop throws, the exception
        /// is caught, and the method returns false.
        /// </summary>
        public List<BundleItem> Items;

        /// <summary>
        /// Saves or updates this bundle
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                // This context is used only for the kit_index delete and inserts, while the item
                // header goes through ItemWrapper.SaveOrUpdate.
                esc_v20Entities1 entities = EntityUtility.getEntities();
                ItemManagement im = new ItemManagement();

                // Chooses between updating the stored item and building a new one; both branches
                // then rewrite the kit rows in the same way.
                if (im.ItemExists(BundleItemID))
                {
                    // Loading by ID means any field not assigned below keeps its stored value.
                    ItemWrapper item = new ItemWrapper(BundleItemID);

                    item.Tax1 = Tax1;
                    item.Tax2 = Tax2;
                    item.Tax3 = Tax3;
                    item.CategoryID = CategoryID;
                    item.DepartmentID = DepartmentID;
                    item.ItemName = BundleItemName;
                    item.ItemDesc1 = BundleDescription;
                    item.KitOverride = OverridePrice;
                    item.UsedPrice = OverrideUsed;
                    // These are the flags that GetAllBundles and FetchBundleWithItems filter on
                    // and that DeleteBundle clears, so saving sets them back on.
                    item.Kit = true;
                    item.Active = true;
                    item.SaveOrUpdate();

                    // Clearing first makes the save a replacement rather than an append. For
                    // example, a bundle stored as A×2 and B×1 and then saved with A×3 ends up with
                    // a single row A×3 instead of three rows.
                    entities.Database.ExecuteSqlCommand("delete from kit_index where kit_id = @p0", BundleItemID);

                    foreach (BundleItem bi in Items)
                    {
                        Kit_Index ki = new Kit_Index();
                        ki.Discount = 0;
                        ki.ItemNum = bi.ItemID;
                        ki.Kit_ID = this.BundleItemID;
                        ki.Quantity = bi.Quantity;
                        // This is the same fixed store ID that the create branch gives the new
                        // item.
                        ki.Store_ID = "1001";

                        // Marking the entry Added makes SaveChanges insert it, and calling
                        // SaveChanges inside the loop commits each row on its own.
                        entities.Entry<Kit_Index>(ki).State = System.Data.Entity.EntityState.Added;
                        entities.SaveChanges();
                    }
                }
                else
                {
                    // Every field not taken from the bundle gets an empty string, zero or false,
                    // except Active, Kit and LocalOnly, which are true, and the three dates, which
                    // are set to now.
                    ItemWrapper iw = new ItemWrapper()
                    {
                        ItemID = BundleItemID,
                        ItemID2 = "",
                        ItemID3 = "",
                        Active = true,
                        AgeRestricted = false,
                        Amazon = false,
                        ASIN = "",
                        Autofill = false,
                        BonusPoints = 0,
                        CaseCost = 0,
                        CaseQuantity = 0,
                        CustomScripts = false,
                        DateEntered = DateTime.Now,
                        DiscountCard = false,
                        DisplayPole1 = "",
                        DisplayPole2 = "",
                        Internet = false,
                        IsRental = false,
                        ItemDesc1 = BundleDescription,
                        ItemDesc2 = "",
                        LabelStudioName = "",
                        LastDateSold = DateTime.Now,
                        LocalOnly = true,
                        Location = "",
                        LockPrices = false,
                        Manufacturer = "",
                        MinAge = 0,
                        Modifier = false,
                        NewCost = 0,
                        NewInStock = 0,
                        NewMax = 0,
                        NewPrice = 0,
                        Notes = "",
                        PreorderDeposit = 0,
                        PreorderItem = false,
                        PriorityCode = "",
                        ReorderLevel = 0,
                        ReorderQuantity = 0,
                        RetailPrice = 0,
                        Schedule = false,
                        SerialNumbered = false,
                        ServiceItem = false,
                        StoreID = "1001",
                        StreetDate = DateTime.Now,
                        TPOSDisplayName = "",
                        TradeinPrice = 0,
                        TradeinPrice2 = 0,
                        TradeinPriceCash = 0,
                        TradeinPriceCash2 = 0,
                        UsedCost = 0,
                        UsedDiscount = 0,
                        UsedInStock = 0,
                        UsedMax = 0,
                        UsedMin = 0,
                        UsedPrice2 = 0,
                        Weight = 0,
                        Tax1 = this.Tax1,
                        Tax2 = this.Tax2,
                        Tax3 = this.Tax3,
                        CategoryID = this.CategoryID,
                        DepartmentID = this.DepartmentID,
                        ItemName = this.BundleItemName,
                        KitOverride = this.OverridePrice,
                        UsedPrice = this.OverrideUsed,
                        DiscountLevelAEnabled = false,
                        DiscountLevelAPercent = 0,
                        DiscountLevelBEnabled = false,
                        DiscountLevelBPercent = 0,
                        DiscountLevelCEnabled = false,
                        DiscountLevelCPercent = 0,
                        DiscountLevelDEnabled = false,
                        DiscountLevelDPercent = 0,
                        DiscountLevelEEnabled = false,
                        DiscountLevelEPercent = 0,
                        Kit = true
                    };

                    iw.SaveOrUpdate();

                    // Also runs on create, clearing any kit_index rows already filed under this ID
                    // before the new set is inserted.
                    entities.Database.ExecuteSqlCommand("delete from kit_index where kit_id = @p0", BundleItemID);

                    foreach (BundleItem bi in Items)
                    {
                        Kit_Index ki = new Kit_Index();
                        ki.Discount = 0;
                        ki.ItemNum = bi.ItemID;
                        ki.Kit_ID = this.BundleItemID;
                        ki.Quantity = bi.Quantity;
                        ki.Store_ID = "1001";

                        entities.Entry<Kit_Index>(ki).State = System.Data.Entity.EntityState.Added;
                        entities.SaveChanges();
                    }

                }
                // This is reached only after the item and every kit row have been written.
                return true;
            }
            catch (Exception)
            {
                // Any failure in the item save, the delete or an insert is reported only as false,
                // with no detail about which step failed.
                return false;
            }
        }
    }
}

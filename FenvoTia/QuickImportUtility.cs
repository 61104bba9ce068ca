/*
 * Builds a new item prefilled from store and station settings, then asks an importer to fill it in
 * from a named source, returning the result or null. QuickImportItem tries the three sources named
 * in store settings in order and stops at the first non-null result. QuickImportItemFromSpecificDB
 * tries only the source it is given. Both build the starting item with GenerateNewItemWrapper and
 * then call ImportFromDatabase. ImportFromDatabase maps a source name to a QuickImporter call and
 * turns any exception into null.
 */
#pragma warning disable CS0108, CS0162, CS0219, CS0414, CS1030, CS1587, CS1591, CS1573, IDE1006

using StoreClasses;

namespace FenvoTia
{
    /// <summary>
    /// Provides a set of functions for importing items from pre-defined databases
    /// </summary>
    public static class QuickImportUtility
    {
        /// <summary>
        /// Attempts to import the specified itemid from each of the databases defined in settings
        /// </summary>
        /// <param name="myMenuManager"></param>
        /// <param name="ItemToImport">Item to Import</param>
        /// <returns>A populated nulls or null object</returns>
        public static ItemWrapper QuickImportItem(clsMenuManager myMenuManager, string ItemToImport)
        {
            ItemWrapper NewItem;
            ItemWrapper ReturnedItem;

            // The starting item is built once, and the same instance is passed to every source
            // attempt below rather than a fresh one per source.
            NewItem = GenerateNewItemWrapper(myMenuManager);
            // Sources are tried in the order ImportDatabase1, ImportDatabase2, ImportDatabase3. A
            // setting that is null or matches no case label yields null, so the next setting is
            // tried.
            ReturnedItem = ImportFromDatabase(ItemToImport, NewItem, myMenuManager.StoreSettings.ImportDatabase1, myMenuManager);

            if (ReturnedItem == null)
                ReturnedItem = ImportFromDatabase(ItemToImport, NewItem, myMenuManager.StoreSettings.ImportDatabase2, myMenuManager);

            if (ReturnedItem == null)
                ReturnedItem = ImportFromDatabase(ItemToImport, NewItem, myMenuManager.StoreSettings.ImportDatabase3, myMenuManager);

            // Both branches return the same value: the first non-null result, or null when all
            // three attempts fail.
            if (ReturnedItem == null)
                return null;

            return ReturnedItem;
        }

        /// <summary>
        /// Attempts to import the specified itemid from the specified database
        /// </summary>
        /// <param name="myMenuManager"></param>
        /// <param name="ItemToImport">Item to Import</param>
        /// <param name="Database">Database to import from</param>
        /// <returns>A populated nulls or null object</returns>
        public static ItemWrapper QuickImportItemFromSpecificDB(clsMenuManager myMenuManager, string ItemToImport, string Database)
        {
            ItemWrapper NewItem;
            ItemWrapper ReturnedItem;

            NewItem = GenerateNewItemWrapper(myMenuManager);
            // Database must match one of the exact labels in ImportFromDatabase; any other value
            // returns null without calling an importer.
            ReturnedItem = ImportFromDatabase(ItemToImport, NewItem, Database, myMenuManager);

            if (ReturnedItem == null)
                return null;

            return ReturnedItem;
        }

        /// <summary>
        /// Routes the request to the QuickImporter method for the named source. It passes the
        /// current store's database server plus whichever category, department or credential
        /// settings that source takes. Unknown names and any exception both give null, so callers
        /// cannot tell a failed lookup from an error.
        /// </summary>
        private static ItemWrapper ImportFromDatabase(string itemID, ItemWrapper BaseItem, string Database, clsMenuManager myMenuManager)
        {
            try
            {
                // String switch matching is exact and case-sensitive, so "ams" does not match
                // "AMS".
                switch (Database)
                {
                    case "AMS":
                        // This case passes the AEC category and department settings, the same
                        // values the "AEC" case passes.
                        return QuickImporter.GetFromAMS(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.AECCats, myMenuManager.StoreSettings.AECDepts);
                    case "BRE":
                        return QuickImporter.GetFromBRE(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.ImportBRECats);
                    case "VGPC":
                        // This case also receives the BRE category setting, together with the
                        // major-retail-feed flag from store settings.
                        return QuickImporter.GetFromVGPC(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.VGPCUseMajorRetailFeed, myMenuManager.StoreSettings.ImportBRECats);
                    case "Ingram Entertainment":
                        return QuickImporter.GetFromIngent(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.ImpIngramCats, myMenuManager.StoreSettings.ImpIngramDepts);
                    case "content@Ingram":
                        return QuickImporter.GetFromCWS(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer);
                    case "STL":
                        return QuickImporter.GetFromSTL(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer);
                    case "AEC":
                        return QuickImporter.GetFromAEC(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.AECCats, myMenuManager.StoreSettings.AECDepts);
                    case "Superfile":
                        return QuickImporter.GetFromSuperfile(itemID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer, myMenuManager.StoreSettings.SuperfileCats, myMenuManager.StoreSettings.SuperfileDepts);
                    case "Amazon":
                        // Argument order differs here: the item comes after the four store
                        // credential and marketplace values, not second.
                        return QuickImporter.GetFromAmazonMWS(itemID, myMenuManager.StoreSettings.AmazonAccessKeyID, myMenuManager.StoreSettings.AmazonSecretKeyID, myMenuManager.StoreSettings.AmazonMerchantID, myMenuManager.StoreSettings.AmazonMarketplaceID, BaseItem, myMenuManager.CurrentStoreSettings.DatabaseServer);
                }
                // Reached when no label matches, including when Database is null.
                return null;
            }
            catch
            {
                // Catches every exception type, so a failing importer call surfaces only as a null
                // result.
                return null;
            }
        }


        /// <summary>
        /// Creates the starting item that importers fill in. It is always active, with discount
        /// levels A to E enabled at the store's rates. Station defaults apply only when UseDefaults
        /// is set, and most fields there also need their own flag.
        /// </summary>
        private static ItemWrapper GenerateNewItemWrapper(clsMenuManager myMenuManager)
        {
            ItemManagement mgr = new ItemManagement();
            ItemWrapper NewItem = new ItemWrapper();



            // When auto-generation is off, ItemID keeps whatever value ItemWrapper gives it on
            // construction.
            if (myMenuManager.StationSettings.AutoGenItemNumbers)
                NewItem.ItemID = mgr.GenerateRandomUPC();

            NewItem.Active = true;

            // UsedPrice, UsedMax and Weight start at zero, so they have known values even when the
            // station defaults below do not override them.
            NewItem.UsedPrice = 0;
            // Autofill is on when either the trade-in or the used auto-generation store setting is
            // on.
            NewItem.Autofill = myMenuManager.StoreSettings.AutoGenTradein || myMenuManager.StoreSettings.AutoGenUsed;
            NewItem.UsedMax = 0;
            NewItem.UsedInStock = 0;
            NewItem.Weight = 0;
            NewItem.DiscountLevelAEnabled = true;
            // Each store discount value is cast to decimal to fit the item's percent fields; the
            // same pattern repeats for levels B to E.
            NewItem.DiscountLevelAPercent = (decimal)myMenuManager.StoreSettings.DiscountA;
            NewItem.DiscountLevelBEnabled = true;
            NewItem.DiscountLevelBPercent = (decimal)myMenuManager.StoreSettings.DiscountB;
            NewItem.DiscountLevelCEnabled = true;
            NewItem.DiscountLevelCPercent = (decimal)myMenuManager.StoreSettings.DiscountC;
            NewItem.DiscountLevelDEnabled = true;
            NewItem.DiscountLevelDPercent = (decimal)myMenuManager.StoreSettings.DiscountD;
            NewItem.DiscountLevelEEnabled = true;
            NewItem.DiscountLevelEPercent = (decimal)myMenuManager.StoreSettings.DiscountE;

            // Master switch: when it is false, none of the station defaults below are applied,
            // including the tax, internet and service-item values.
            if (myMenuManager.StationSettings.UseDefaults)
            {
                if (myMenuManager.StationSettings.UseDefaultCategory)
                    NewItem.CategoryID = myMenuManager.StationSettings.DefCat_ID;

                if (myMenuManager.StationSettings.UseDefaultCost)
                    NewItem.NewCost = (decimal)myMenuManager.StationSettings.DefCost;

                if (myMenuManager.StationSettings.UseDefaultDepartment)
                    NewItem.DepartmentID = myMenuManager.StationSettings.DefDept_ID;

                if (myMenuManager.StationSettings.UseDefaultManufacturer)
                    NewItem.Manufacturer = myMenuManager.StationSettings.DefManufacturer;

                if (myMenuManager.StationSettings.UseDefaultPrice)
                    NewItem.NewPrice = (decimal)myMenuManager.StationSettings.DefPrice;

                if (myMenuManager.StationSettings.UseDefaultRetailPrice)
                    NewItem.RetailPrice = (decimal)myMenuManager.StationSettings.DefRetail_Price;

                if (myMenuManager.StationSettings.UseDefaultVendor1)
                    NewItem.VendorNumber = myMenuManager.StationSettings.DefVendor_Number;

                if (myMenuManager.StationSettings.UseDefaultVendor2)
                    NewItem.VendorNumber2 = myMenuManager.StationSettings.DefVendor_Number2;

                if (myMenuManager.StationSettings.UseDefaultVendor3)
                    NewItem.VendorNumber3 = myMenuManager.StationSettings.DefVendor_Number3;

                if (myMenuManager.StationSettings.UseDefLocation)
                    NewItem.Location = myMenuManager.StationSettings.DefLocation;

                // Overrides the zero set earlier only when its flag is on; Weight below follows
                // the same rule.
                if (myMenuManager.StationSettings.UseDefUsedMax)
                    NewItem.UsedMax = (double)myMenuManager.StationSettings.DefUsedMax;

                if (myMenuManager.StationSettings.UseDefWeight)
                    NewItem.Weight = (double)myMenuManager.StationSettings.DefWeight;

                // These five values are copied whenever UseDefaults is on, without a per-field
                // flag, unlike their neighbours.
                NewItem.Tax1 = myMenuManager.StationSettings.DefTax1;
                NewItem.Internet = myMenuManager.StationSettings.DefInternet;
                NewItem.Amazon = myMenuManager.StationSettings.DefAmazon;
                NewItem.Tax2 = myMenuManager.StationSettings.DefTax2;
                NewItem.Tax3 = myMenuManager.StationSettings.DefTax3;

                if (myMenuManager.StationSettings.UseDefReorderLevel)
                    NewItem.ReorderLevel = myMenuManager.StationSettings.DefReorderLevel;

                if (myMenuManager.StationSettings.UseDefReorderQuantity)
                    NewItem.ReorderQuantity = myMenuManager.StationSettings.DefReorderQuantity;

                if (myMenuManager.StationSettings.UseDefItemDesc1)
                    NewItem.ItemDesc1 = myMenuManager.StationSettings.DefDescription1;

                if (myMenuManager.StationSettings.UseDefItemDesc2)
                    NewItem.ItemDesc2 = myMenuManager.StationSettings.DefDescription2;

                if (myMenuManager.StationSettings.UseDefNotes)
                    NewItem.Notes = myMenuManager.StationSettings.DefNotes;

                // Overrides the zero UsedPrice set earlier; UsedPrice2 and the trade-in prices
                // have no earlier baseline in this method.
                if (myMenuManager.StationSettings.UseDefUsed1)
                    NewItem.UsedPrice = myMenuManager.StationSettings.DefUsed1;

                if (myMenuManager.StationSettings.UseDefUsed2)
                    NewItem.UsedPrice2 = myMenuManager.StationSettings.DefUsed2;

                if (myMenuManager.StationSettings.UseDefTrade1)
                    NewItem.TradeinPrice = myMenuManager.StationSettings.DefTrade1;

                if (myMenuManager.StationSettings.UseDefTrade2)
                    NewItem.TradeinPrice2 = myMenuManager.StationSettings.DefTrade2;

                if (myMenuManager.StationSettings.UseDefTradeCash1)
                    NewItem.TradeinPriceCash = myMenuManager.StationSettings.DefTradeCash1;

                if (myMenuManager.StationSettings.UseDefTradeCash2)
                    NewItem.TradeinPriceCash2 = myMenuManager.StationSettings.DefTradeCash2;

                if (myMenuManager.StationSettings.UseBonusPoints)
                    NewItem.BonusPoints = myMenuManager.StationSettings.DefBonusPoints;

                // One flag both sets the minimum age and marks the item age-restricted; when it is
                // off, neither field is touched.
                if (myMenuManager.StationSettings.DefEnforceMinAge)
                {
                    NewItem.MinAge = myMenuManager.StationSettings.DefMinAge;
                    NewItem.AgeRestricted = true;
                }

                // Like the tax fields, this is copied without its own flag whenever UseDefaults is
                // on.
                NewItem.ServiceItem = myMenuManager.StationSettings.DefServiceItem;

            }
            return NewItem;
        }

    }
}

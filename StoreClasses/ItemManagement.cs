/*
 * Queries and exports inventory items through one database context that the constructor opens and
 * the instance methods share. Scans match a code against the primary item number and, when asked,
 * the alternate number and ISBN columns, ignoring case. Filtered searches turn an ItemFilter into
 * a composed IQueryable: date bounds are first rounded to whole days, quick-search words or exact
 * criteria narrow the query, sales and activity lookups run as separate queries, and sorting comes
 * last. When activity filtering is on, items with recent activity are dropped in memory after the
 * query runs. GetItems supplies ID lists to the paging and wrapper methods, while two near-copies
 * of its pipeline return lightweight rows or write a tab-delimited file. Most methods catch any
 * exception and report it as null, -1, an empty string or false.
 */
using StoreClasses.Models;
using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    // Handles getting item and/or a list of items
    public class ItemManagement
    {
        public static string UntrackedItemID = "Non_Inventory";
        /// <summary>
        /// The single context that every instance method queries; it is also passed to each
        /// ItemWrapper built here, so those wrappers receive the same context object.
        /// </summary>
        private esc_v20Entities1 db; // database connection

        #region Constructor
        // Basic constructor
        public ItemManagement()
        {
            // The context is obtained once here and never replaced, so every later call on this
            // instance works through it.
            db = EntityUtility.getEntities(); // connect
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Counts inventory rows whose ItemNum equals ItemID under the current culture ignoring
        /// case, so "abc" matches "ABC". ScanID2 adds AltItemNum and ScanID3 adds ISBN as further
        /// alternatives; because they combine with OR, a row counts once even when several columns
        /// match. Both flags default to false, which gives a primary-number-only count.
        /// </summary>
        public int ScanCount(String ItemID, bool ScanID2 = false, bool ScanID3 = false)
        {
            try
            {
                return db.Inventories.Where(z => z.ItemNum.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase) || (ScanID2 && z.AltItemNum.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase)) || (ScanID3 && z.ISBN.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase))).Count();
            }
            catch
            {
                // Any exception, including one raised while the provider handles the query, yields
                // -1, which callers can tell apart from a real count of zero.
                return -1;
            }
        }
        // Scans an item by its ID (optionally also ID2 and ID3), returning a list of the matching items
        public List<ItemWrapper> ScanItem(String ItemID, bool ScanID2, bool ScanID3)
        {
            try
            {
                // Only the matching ItemNum strings are pulled into memory by the first ToList;
                // each ItemWrapper is then built from one ID and the shared context, outside the
                // database query. Example: scanning "abc" with ScanID2 set matches a row whose
                // ItemNum is "ABC" and another whose AltItemNum is "abc", giving two wrappers.
                return db.Inventories.Where(z=>z.ItemNum.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase) || (ScanID2 && z.AltItemNum.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase)) || (ScanID3 && z.ISBN.Equals(ItemID, StringComparison.CurrentCultureIgnoreCase))).Select(z=>z.ItemNum).ToList().Select(z=> new ItemWrapper(z,db)).ToList();
            }
            catch
            {
                // Null rather than an empty list marks failure, so callers must check for null
                // before iterating; an empty list means the query ran and nothing matched.
                return null;
            }
        }

        /// <summary>
        /// Builds a 12-digit code from a fixed leading 4, two random five-digit blocks and a check
        /// digit from GetCheckDigit, then retries until no inventory item already uses it as its
        /// ItemNum.
        /// </summary>
        public String GenerateRandomUPC()
        {
            try
            {
                // A new Random is created on every call, and each retry creates another.
                var rand = new Random();
                // The upper bound of Next is exclusive, so each block is 1 through 99998; PadLeft
                // widens short values, so 42 becomes "00042" and every block is exactly five
                // characters.
                String random = rand.Next(1, 99999).ToString().PadLeft(5, '0');
                String random2 = rand.Next(1, 99999).ToString().PadLeft(5, '0');
                // With blocks "00042" and "12345" the body is "40004212345", eleven digits.
                String upc = "4" + random + random2;
                // For that body the reversed digits 5,4,3,2,1,2,4,0,0,0,4 weigh to 59, so the
                // check digit is 1 and the code becomes "400042123451".
                upc += GetCheckDigit(upc).ToString();
                // The collision test compares ItemNum exactly; on a hit the method calls itself
                // for fresh blocks, and if that inner call fails its "" is passed straight back.
                if (db.Inventories.Count(z => z.ItemNum == upc) > 0)
                    return GenerateRandomUPC();
                return upc;
            }
            catch
            {
                // An empty string signals failure, for example when the database lookup throws;
                // callers should treat "" as no code generated.
                return "";
            }
        }

        /// <summary>
        /// Computes a modulo-10 check digit by weighting digits from the right: the rightmost input
        /// digit gets weight 3, the next weight 1, alternating; the result is what brings the
        /// weighted sum up to the next multiple of ten, always 0 through 9. For "12": reversed "21"
        /// gives 2*3 + 1 = 7, so the digit is 3.
        /// </summary>
        public static int GetCheckDigit(String code)
        {
            int sum = 0;
            // Reversing first makes each weight depend on distance from the right end, where the
            // check digit is appended, so inputs of any length are weighted the same way.
            char[] inARR = code.Reverse().ToArray();

            for (int i = 0; i < inARR.Length; i++)
            {
                // char.GetNumericValue returns a double, cast to int here; for '0' through '9'
                // that is the digit itself.
                var tmp = (int)char.GetNumericValue(inARR[i]);
                // Even indexes after reversal, the rightmost digit and every second one to its
                // left, are tripled; odd indexes count once.
                sum += (i % 2 == 0) ? tmp * 3 : tmp;
            }
            // A sum already divisible by ten gives 0 instead of 10, keeping the result one digit:
            // a sum of 30 returns 0, while 59 returns 1.
            if (sum % 10 != 0)
                return 10 - (sum % 10);
            return 0;

        }

        /// <summary>
        /// Existence check that uppercases both sides so case does not matter; unlike the scan
        /// methods it has no try/catch, so database errors reach the caller.
        /// </summary>
        public bool ItemExists(String itemnum)
        {
            return db.Inventories.Count(z => z.ItemNum.ToUpper() == itemnum.ToUpper()) > 0;
        }

        // Gives a list of every item in the db, with all of its fields
        public List<ItemWrapper> GetAllItems()
        {
            // Projects every Inventory row straight into an ItemWrapper inside the query, so only
            // the listed columns are read; ScanItem and the paged methods instead build each
            // wrapper from an ID and the context.
            try
            {
                List<ItemWrapper> retwrap = new List<ItemWrapper>();
                // Nullable CaseCost and CaseQuantity fall back to 0 and the reorder values are
                // cast to int; ItemNum, AltItemNum and ISBN map to ItemID, ItemID2 and ItemID3,
                // and Cost, Price and In_Stock feed the New-prefixed properties.
                retwrap.AddRange(db.Inventories.OrderBy(z => z.ItemNum).Select(z => new ItemWrapper()
                {
                    DepartmentID = z.Dept_ID,
                    ItemDesc1 = z.ItemDesc1,
                    Active = z.Active,
                    AgeRestricted = z.AgeRestricted,
                    Amazon = z.Amazon,
                    ASIN = z.ASIN,
                    Autofill = z.EnableAutofill,
                    BonusPoints = z.Num_Bonus_Points,
                    CaseCost = z.CaseCost ?? 0,
                    CaseQuantity = z.CaseQuantity ?? 0,
                    CategoryID = z.Cat_ID,
                    CustomScripts = z.ScriptMark,
                    CutoutDate = z.CutOut_Date,
                    DateEntered = z.DateEntered,
                    DiscountCard = z.IsDiscountCard,
                    DisplayPole1 = z.InvFld1,
                    DisplayPole2 = z.InvFld2,
                    GraphicFile = z.Graphicfile,
                    Internet = z.Internet,
                    IsRental = z.IsRental,
                    ItemDesc2 = z.ItemDesc2,
                    ItemID = z.ItemNum,
                    ItemID2 = z.AltItemNum,
                    ItemID3 = z.ISBN,
                    ItemName = z.ItemName,
                    Kit = z.IsKit,
                    KitOverride = z.Kit_Override,
                    LabelStudioName = z.Label_Studio_Name,
                    LastDateSold = z.LastDateSold,
                    LocalOnly = z.LocalOnly,
                    Location = z.Location,
                    LockPrices = z.LockPrices,
                    Manufacturer = z.Manufacturer,
                    MinAge = z.MinAge,
                    Modifier = z.IsModifier,
                    NewCost = z.Cost,
                    NewInStock = z.In_Stock,
                    NewMax = z.NewMax,
                    NewPrice = z.Price,
                    Notes = z.Notes,
                    PreorderDate = z.Preorder_Date,
                    PreorderDeposit = z.PreorderMinPayment,
                    PreorderItem = z.Preorder,
                    PriorityCode = z.Priority_Code,
                    ReorderLevel = (int)z.Reorder_Level,
                    ReorderQuantity = (int)z.Reorder_Quantity,
                    RetailPrice = z.Retail_Price,
                    SerialNumbered = z.Use_Serial_Numbers,
                    ServiceItem = z.IsService,
                    StoreID = z.Store_ID,
                    StreetDate = z.Streetdate,
                    Tax1 = z.Tax_1,
                    Tax2 = z.Tax_2,
                    Tax3 = z.Tax_3,
                    TPOSDisplayName = z.TPOSDisplayName,
                    TradeinPrice = z.Tradein_Price,
                    TradeinPrice2 = z.Tradein_Price_2,
                    TradeinPriceCash = z.Tradein_Price_Cash,
                    TradeinPriceCash2 = z.Tradein_Price_Cash_2,
                    UsedCost = z.Used_Cost,
                    UsedDiscount = z.Used_Disc,
                    UsedInStock = z.Used_In_Stock,
                    UsedMax = z.Used_Max,
                    UsedMin = z.UsedMin,
                    UsedPrice = z.Used_Price,
                    UsedPrice2 = z.Used_Price_2,
                    UseVendorDiscount1 = z.UseVendorDisc1,
                    UseVendorDiscount2 = z.UseVendorDisc2,
                    UseVendorDiscount3 = z.UseVendorDisc3,
                    VendorCategory1 = z.Vendor_Cat1,
                    VendorCategory2 = z.Vendor_Cat2,
                    VendorCategory3 = z.Vendor_Cat3,
                    VendorCost1 = z.Vendor_Cost,
                    VendorCost2 = z.Vendor_Cost2,
                    VendorCost3 = z.Vendor_Cost3,
                    VendorDiscount1 = z.Vendor_Disc1,
                    VendorDiscount2 = z.Vendor_Disc2,
                    VendorDiscount3 = z.Vendor_Disc3,
                    VendorNumber = z.Vendor_Number,
                    VendorNumber2 = z.Vendor_Number2,
                    VendorNumber3 = z.Vendor_Number3,
                    VendorPartNumber1 = z.Vendor_Part_Num,
                    VendorPartNumber2 = z.Vendor_Part_Num2,
                    VendorPartNumber3 = z.Vendor_Part_Num3,
                    VendorRetail1 = z.Vendor_Retail1,
                    VendorRetail2 = z.Vendor_Retail2,
                    VendorRetail3 = z.Vendor_Retail3,
                    Weight = z.Weight
                }));
                // The in-memory OrderBy re-sorts by ItemID, which holds ItemNum, so the returned
                // order is decided by the .NET default string comparison rather than by the
                // database ordering applied in the query.
                retwrap = retwrap.OrderBy(z => z.ItemID).ToList();
                return retwrap;
            }
            catch (Exception)
            {
                // Null on any failure, the same convention as the other list methods.
                return null;
            }

        }

        // Takes an ItemFilter and filters the database, returning a List<string> of ItemIDs (called IDList, because that's what this function is mainly used for)
        public List<String> GetItems(ItemFilter filter)
        {
            try
            {
                // Date bounds are rounded to whole days before any query is built: start values
                // drop to midnight and end values move to 23:59:59 of their own day, so a range
                // whose start and end fall on the same day covers that whole day. Re-running this
                // on an already rounded filter leaves the values unchanged, since 23:59:59 maps
                // back to itself.
                if (filter.ActivitySinceDate.HasValue)
                    filter.ActivitySinceDate = filter.ActivitySinceDate.Value.Date;
                if (filter.SoldBetweenStart.HasValue)
                    filter.SoldBetweenStart = filter.SoldBetweenStart.Value.Date;
                // Example: an end of 3:15 PM becomes midnight of that day, plus one day, minus one
                // second, which is 23:59:59 of the same day; a timestamp with fractions past
                // 23:59:59 falls outside the range.
                if (filter.SoldBetweenEnd.HasValue)
                    filter.SoldBetweenEnd = filter.SoldBetweenEnd.Value.Date.AddDays(1).AddSeconds(-1);
                if (filter.StreetDateStart.HasValue)
                    filter.StreetDateStart = filter.StreetDateStart.Value.Date;
                if (filter.StreetDateEnd.HasValue)
                    filter.StreetDateEnd = filter.StreetDateEnd.Value.Date.AddDays(1).AddSeconds(-1);

                IQueryable<Inventory> ExistingItems; //Starting point is all entities

                // The self-comparison predicate only turns the table into a query that each later
                // Where narrows; nothing runs against the database until the ItemNum projection is
                // read with ToList, apart from the sales and activity lookups, which run at once.
                ExistingItems = db.Inventories.Where(z => z.ItemNum == z.ItemNum);
                // Stays empty unless the ActivitySince block fills it; its IDs are removed from
                // the result list after the query has run, not inside the SQL.
                List<String> StringsToRemove = new List<string>(); // Used later, to further optimize the file processes i run
                // Checked before the quick-search split, so the scheduling restriction applies in
                // quick-search mode and exact mode alike.
                if (filter.GetOnlyForScheduling)
                    ExistingItems = ExistingItems.Where(z => z.Schedule == true);
                
                // Quick-search mode skips every exact criterion and the reorder, date, sales,
                // activity and stock-level filters; only scheduling, the physical-inventory
                // restriction and the sort still apply. With inPhysicalInventory set, an item
                // survives only if its Cat_ID appears among the physical-inventory categories and
                // its Dept_ID among the physical-inventory departments, both required.
                if (filter.QuickSearch)
                {
                    // Here, we want to reduce the ExistingItems Query based off of each individual word in the QuickSearchString.
                    // Each word must match the ID/ID2/ID3 exactly or be contained in the Name/Description
                    // This allows us to search items by multiple keywords
                    String[] QueryStrings = filter.QuickSearchString.Split(' ');
                    // Each word adds its own Where, and chained Where calls combine with AND, so
                    // every word must match on the same item: for "blue mug", an item named "Blue
                    // Coffee Mug" passes both words while "Blue Plate" fails on "MUG".
                    foreach (String quicksearchstring in QueryStrings)
                    {
                        // Within one word the columns combine with OR: the three IDs must equal
                        // the word after uppercasing, while the name and first description only
                        // need to contain it. A null QuickSearchString makes Split throw, which
                        // the catch turns into a null result.
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.AltItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ISBN.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ItemName.ToUpper().Contains(quicksearchstring.ToUpper()) ||
                       z.ItemDesc1.ToUpper().Contains(quicksearchstring.ToUpper()));
                    }

                    // In this section, we keep only items whose category and department are in the physical inventory
                    if (filter.inPhysicalInventory)
                    {
                        // First is Category filtering
                        ExistingItems = ExistingItems.Where(z => db.PhysicalInventoryCategories.Count(y => y.CategoryID.Equals(z.Cat_ID, StringComparison.CurrentCultureIgnoreCase)) > 0);
                        // Then Department Filtering
                        ExistingItems = ExistingItems.Where(z => db.PhysicalInventoryDepartments.Count(y => y.DepartmentID.Equals(z.Dept_ID, StringComparison.CurrentCultureIgnoreCase)) > 0);
                    }
                }
                else
                {
                    
                    // ***** Begin exact searches
                    if (filter.inPhysicalInventory)
                    {
                        // First is Category filtering
                        ExistingItems = ExistingItems.Where(z => db.PhysicalInventoryCategories.Count(y => y.CategoryID.Equals(z.Cat_ID, StringComparison.CurrentCultureIgnoreCase)) > 0);
                        // Then Department Filtering
                        ExistingItems = ExistingItems.Where(z => db.PhysicalInventoryDepartments.Count(y => y.DepartmentID.Equals(z.Dept_ID, StringComparison.CurrentCultureIgnoreCase)) > 0);
                    }
                    // Individual item criteria is searched for now, QuickSearch is not involved
                    if (filter.CategoryID != ""  && filter.CategoryID != null)
                        ExistingItems = ExistingItems.Where(z=>z.Cat_ID.ToUpper() == filter.CategoryID.ToUpper());
                    // Text criteria are skipped when null or empty, and each one that is set adds
                    // another AND. IDs, category and department must match whole after
                    // uppercasing, while descriptions, name and manufacturer only need to contain
                    // the text. The physical-inventory check just above works as in quick-search
                    // mode.
                    if (filter.DepartmentID != "" && filter.DepartmentID != null)
                        ExistingItems = ExistingItems.Where(z => z.Dept_ID.ToUpper() == filter.DepartmentID.ToUpper());
                    // Substring match: a filter of "mug" matches ItemDesc1 "Coffee Mug" because
                    // both sides are uppercased before Contains.
                    if(filter.ItemDesc1 != "" && filter.ItemDesc1 != null)
                    ExistingItems = ExistingItems.Where(z => z.ItemDesc1.ToUpper().Contains(filter.ItemDesc1.ToUpper()));

                    if (filter.ItemDesc2 != "" && filter.ItemDesc2 != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemDesc2.ToUpper().Contains(filter.ItemDesc2.ToUpper()));

                    // Whole-value match: a filter of "AB1" does not match ItemNum "AB12".
                    if (filter.ItemID != "" && filter.ItemID != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == filter.ItemID.ToUpper());

                    if (filter.ItemID2 != "" && filter.ItemID2 != null)
                        ExistingItems = ExistingItems.Where(z => z.AltItemNum.ToUpper() == filter.ItemID2.ToUpper());

                    if (filter.ItemID3 != "" && filter.ItemID3 != null)
                        ExistingItems = ExistingItems.Where(z => z.ISBN.ToUpper() == filter.ItemID3.ToUpper());

                    if (filter.ItemName != "" && filter.ItemName != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemName.ToUpper().Contains(filter.ItemName.ToUpper()));

                    if (filter.Manufacturer != "" && filter.Manufacturer != null)
                        ExistingItems = ExistingItems.Where(z => z.Manufacturer.ToUpper().Contains(filter.Manufacturer.ToUpper()));

                    // One vendor number matches any of the three vendor slots. In the flags after
                    // it, ShowOnlyActive and ShowOnlyPreorder narrow only when true, while
                    // ShowRentals works the other way round, excluding rental items whenever it is
                    // false.
                    if (filter.VendorNumber != "" && filter.VendorNumber != null)
                        ExistingItems = ExistingItems.Where(z => z.Vendor_Number.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number2.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number3.ToUpper() == filter.VendorNumber.ToUpper());
                    //ShowOnlyActive
                    if (filter.ShowOnlyActive)
                        ExistingItems = ExistingItems.Where(z => z.Active);

                    // ShowOnlyPreorder
                    if (filter.ShowOnlyPreorder)
                        ExistingItems = ExistingItems.Where(z => z.Preorder);

                    // ShowRentals
                    if (!filter.ShowRentals)
                        ExistingItems = ExistingItems.Where(z => !z.IsRental);
                
                    // BelowReorderLevel
                    if (filter.BelowReorderLevel)
                    {
                        // ConsiderUsed counts used stock toward the reorder test. With
                        // Reorder_Level 5, In_Stock 3 and Used_In_Stock 4, the item is below its
                        // reorder level without ConsiderUsed (5 > 3) but not with it (5 > 7
                        // fails).
                        if (filter.ConsiderUsed)
                            ExistingItems = ExistingItems.Where(z => z.Reorder_Level > (z.In_Stock + z.Used_In_Stock));
                        else
                            ExistingItems = ExistingItems.Where(z => z.Reorder_Level > z.In_Stock);
                    }

                    // StreetDateBetween
                    if (filter.StreetDateBetween)
                        ExistingItems = ExistingItems.Where(z => z.Streetdate >= filter.StreetDateStart && z.Streetdate <= filter.StreetDateEnd);

                    // SoldBetween
                    if (filter.SoldBetween)
                    {
                        // Sold items come from a separate query run at once by ToList: invoices
                        // with status C, compared after uppercasing so "c" also counts, and a
                        // DateTime inside the rounded bounds are joined to their itemized lines by
                        // Invoice_Number. Each line yields one ItemNum, so the list can hold
                        // repeats. The StreetDateBetween test just above uses the same rounded
                        // start and end.
                        List<String> itemsold = db.Invoice_Totals.Where(z => z.DateTime >= filter.SoldBetweenStart && z.DateTime <= filter.SoldBetweenEnd && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number
                        // The in-memory list becomes a set of values inside the inventory query,
                        // so this restriction still runs in the database; a longer sales period
                        // sends a longer list with the query.
                        ExistingItems = ExistingItems.Where(z => itemsold.Contains(z.ItemNum));

                    }
                    // ActivitySince
                    if (filter.ActivitySince)
                    {
                        // Activity filtering works by exclusion: it collects every item with
                        // activity on or after ActivitySinceDate and later removes those IDs,
                        // leaving items with no such activity. This first source is completed
                        // invoices joined to their lines.
                        List<String> disallowed = db.Invoice_Totals.Where(z => z.DateTime >= filter.ActivitySinceDate && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number

                        // Purchase orders dated on or after the date add their detail lines'
                        // items, matched on PO_Number; no status is checked for them.
                        disallowed.AddRange(db.PO_Summary.Where(z => z.DateTime >= filter.ActivitySinceDate).Join(
                           db.PO_Details, // Table to join to
                           c => c.PO_Number, // key selector for first query
                           cm => cm.PO_Number, // key selector for second query
                           (c, cm) => cm.ItemNum).ToList()); // Joined tables on who shares the same PO Number

                        // Inventory_In rows dated on or after the date add their items directly.
                        disallowed.AddRange(db.Inventory_In.Where(z => z.DateTime >= filter.ActivitySinceDate).Select(z => z.ItemNum).ToList());
                        // Distinct removes repeats gathered from the three sources; removal would
                        // give the same result with them, but each later Contains check scans a
                        // shorter list.
                        disallowed = disallowed.Distinct().ToList();
                        // Replaces the empty list created at the top; nothing is removed yet,
                        // because removal waits until the query results are in memory.
                        StringsToRemove = disallowed;
                    }

                    // StockLevel-based entries:
                    switch(filter.stocklevel)
                    {
                        // AnyStockLevel leaves stock unrestricted; the other cases test new stock
                        // (In_Stock), used stock (Used_In_Stock) or both, where in stock means
                        // greater than zero.
                        case ItemFilter.StockLevel.AnyStockLevel: break; //No extra query
                        case ItemFilter.StockLevel.InStockBoth: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 && z.Used_In_Stock > 0); break;
                        // Either: new 0 with used 2 passes, new 0 with used 0 does not.
                        case ItemFilter.StockLevel.InStockEither: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 || z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockNew: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockUsed: ExistingItems = ExistingItems.Where(z => z.Used_In_Stock > 0); break;
                        // Out of stock needs both counts at or below zero, so negative counts also
                        // count as out of stock; a stocklevel value with no case here adds no
                        // stock condition.
                        case ItemFilter.StockLevel.OutOfStock: ExistingItems = ExistingItems.Where(z => z.In_Stock <= 0 && z.Used_In_Stock <= 0); break;
                    }
                }

                // Finally, sort:
                switch (filter.SortByField)
                {
                    // SortAscDesc equal to 0 sorts ascending and any other value descending. The
                    // sort is applied after all filters and before the ID projection, so the order
                    // carries into the returned list; a SortByField value without a case here adds
                    // no ordering.
                    case ItemFilter.SortBy.DepartmentID:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Dept_ID) : ExistingItems.OrderByDescending(z => z.Dept_ID); break;
                    case ItemFilter.SortBy.Description:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemDesc1) : ExistingItems.OrderByDescending(z => z.ItemDesc1); break;
                    case ItemFilter.SortBy.ItemID:
                        // ItemNum sorts as text, so "A10" comes before "A9" in ascending order.
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemNum) : ExistingItems.OrderByDescending(z => z.ItemNum); break;
                    case ItemFilter.SortBy.ItemName:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemName) : ExistingItems.OrderByDescending(z => z.ItemName); break;
                    case ItemFilter.SortBy.LastDateSold:
                        // LastDateSold can be null; where null values fall in the order is left to
                        // the database.
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.LastDateSold) : ExistingItems.OrderByDescending(z => z.LastDateSold); break;
                    case ItemFilter.SortBy.NewPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Price) : ExistingItems.OrderByDescending(z => z.Price); break;
                    case ItemFilter.SortBy.UsedPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Used_Price) : ExistingItems.OrderByDescending(z => z.Used_Price); break;
                }
                // That should be the last time we edit ExistingItems, we can take the ItemID since it's distinct
                List<String> retStr = ExistingItems.Select(z => z.ItemNum).ToList();
                // RemoveAll drops the ActivitySince IDs after the query ran, so the returned list,
                // and the counts the paging methods take from it, reflect the exclusion.
                // Comparison is exact, case included.
                retStr.RemoveAll(z => StringsToRemove.Contains(z));
                return retStr;
            }
            catch (Exception)
            {
                // Null signals any failure, such as a null QuickSearchString or a database error;
                // GetItemsPaged and GetFilteredItems pass this null on.
                return null;
            }
        }
        
        // Gets a List<ItemSimple> of items in the barcode queue
        public List<ItemSimple> GetBarcodeQueueItemSimple()
        {
            try
            {
                // Inner join of the label print queue to inventory on ItemNum: a queue entry whose
                // ItemNum has no inventory row is dropped, and the queue's New_Quantity and
                // Used_Quantity, cast to int, become the ItemSimple quantities rather than the
                // stock counts. One ItemSimple is produced per queue row, so an item queued twice
                // appears twice.
                return db.LabelsToPrints.Join(
                db.Inventories, // Table to join to
                c => c.ItemNum, // key for first query, the label queue
                cm => cm.ItemNum, // key for second query, all Inventory entries
                (c, cm) => new ItemSimple()
                {
                    Category = cm.Cat_ID,
                    Department = cm.Dept_ID,
                    Description = cm.ItemDesc1,
                    Description2 = cm.ItemDesc2,
                    ItemID = cm.ItemNum,
                    Name = cm.ItemName,
                    NewQuantity = (int)c.New_Quantity,
                    UsedQuantity = (int)c.Used_Quantity
                }).ToList();
            }
            catch
            {
                // Null on failure, the same convention as the other list methods.
                return null;
            }
        }

        /// <summary>
        /// Writes items matching the filter to FileName as tab-separated text: a header row of the
        /// requested field names, then one row per item with columns in the order of fields. It
        /// repeats the date rounding and filters of GetItems, but has no scheduling,
        /// physical-inventory or reorder-level filter; items excluded by ActivitySince are skipped
        /// while writing.
        /// </summary>
        public bool WriteItemsTabDelimited(ItemFilter filter, String FileName, List<String> fields)
        {
            try
            {
                // Same whole-day rounding as GetItems, so a filter already used there gives the
                // same bounds here.
                if (filter.ActivitySinceDate.HasValue)
                    filter.ActivitySinceDate = filter.ActivitySinceDate.Value.Date;
                if (filter.SoldBetweenStart.HasValue)
                    filter.SoldBetweenStart = filter.SoldBetweenStart.Value.Date;
                if (filter.SoldBetweenEnd.HasValue)
                    filter.SoldBetweenEnd = filter.SoldBetweenEnd.Value.Date.AddDays(1).AddSeconds(-1);
                if (filter.StreetDateStart.HasValue)
                    filter.StreetDateStart = filter.StreetDateStart.Value.Date;
                if (filter.StreetDateEnd.HasValue)
                    filter.StreetDateEnd = filter.StreetDateEnd.Value.Date.AddDays(1).AddSeconds(-1);

                List<String> StringsToRemove = new List<string>();
                IQueryable<Inventory> ExistingItems; //Starting point is all entities
                
                ExistingItems = db.Inventories.Where(z => z.ItemNum == z.ItemNum);

                // In quick-search mode only the per-word match and the sort apply here, since this
                // method has no scheduling or physical-inventory checks.
                if (filter.QuickSearch)
                {
                    // Here, we want to reduce the ExistingItems Query based off of each individual word in the QuickSearchString.
                    // Each word must match the ID/ID2/ID3 exactly or be contained in the Name/Description
                    // This allows us to search items by multiple keywords
                    String[] QueryStrings = filter.QuickSearchString.Split(' ');
                    foreach (String quicksearchstring in QueryStrings)
                    {
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.AltItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ISBN.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ItemName.ToUpper().Contains(quicksearchstring.ToUpper()) ||
                       z.ItemDesc1.ToUpper().Contains(quicksearchstring.ToUpper()));
                    }
                }
                else
                {
                    // Exact criteria follow the same null-or-empty skip and matching rules as in
                    // GetItems.
                    if (filter.CategoryID != "" && filter.CategoryID != null)
                        ExistingItems = ExistingItems.Where(z => z.Cat_ID.ToUpper() == filter.CategoryID.ToUpper());
                    if (filter.DepartmentID != "" && filter.DepartmentID != null)
                        ExistingItems = ExistingItems.Where(z => z.Dept_ID.ToUpper() == filter.DepartmentID.ToUpper());
                    if (filter.ItemDesc1 != "" && filter.ItemDesc1 != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemDesc1.ToUpper().Contains(filter.ItemDesc1.ToUpper()));

                    if (filter.ItemDesc2 != "" && filter.ItemDesc2 != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemDesc2.ToUpper().Contains(filter.ItemDesc2.ToUpper()));

                    if (filter.ItemID != "" && filter.ItemID != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == filter.ItemID.ToUpper());

                    if (filter.ItemID2 != "" && filter.ItemID2 != null)
                        ExistingItems = ExistingItems.Where(z => z.AltItemNum.ToUpper() == filter.ItemID2.ToUpper());

                    if (filter.ItemID3 != "" && filter.ItemID3 != null)
                        ExistingItems = ExistingItems.Where(z => z.ISBN.ToUpper() == filter.ItemID3.ToUpper());

                    if (filter.ItemName != "" && filter.ItemName != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemName.ToUpper().Contains(filter.ItemName.ToUpper()));

                    if (filter.Manufacturer != "" && filter.Manufacturer != null)
                        ExistingItems = ExistingItems.Where(z => z.Manufacturer.ToUpper().Contains(filter.Manufacturer.ToUpper()));

                    if (filter.VendorNumber != "" && filter.VendorNumber != null)
                        ExistingItems = ExistingItems.Where(z => z.Vendor_Number.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number2.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number3.ToUpper() == filter.VendorNumber.ToUpper());
                    //ShowOnlyActive
                    if (filter.ShowOnlyActive)
                        ExistingItems = ExistingItems.Where(z => z.Active);

                    // ShowOnlyPreorder
                    if (filter.ShowOnlyPreorder)
                        ExistingItems = ExistingItems.Where(z => z.Preorder);

                    // ShowRentals
                    if (!filter.ShowRentals)
                        ExistingItems = ExistingItems.Where(z => !z.IsRental);

                    // StreetDateBetween
                    if (filter.StreetDateBetween)
                        ExistingItems = ExistingItems.Where(z => z.Streetdate >= filter.StreetDateStart && z.Streetdate <= filter.StreetDateEnd);

                    // SoldBetween
                    if (filter.SoldBetween)
                    {
                        List<String> itemsold = db.Invoice_Totals.Where(z => z.DateTime >= filter.SoldBetweenStart && z.DateTime <= filter.SoldBetweenEnd && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number
                        // As in GetItems, the sold IDs are matched inside the inventory query.
                        ExistingItems = ExistingItems.Where(z => itemsold.Contains(z.ItemNum));

                    }
                    // ActivitySince
                    if (filter.ActivitySince)
                    {
                        // Same three activity sources as GetItems; these IDs are skipped row by
                        // row while the file is written below.
                        List<String> disallowed = db.Invoice_Totals.Where(z => z.DateTime >= filter.ActivitySinceDate && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number

                        disallowed.AddRange(db.PO_Summary.Where(z => z.DateTime >= filter.ActivitySinceDate).Join(
                           db.PO_Details, // Table to join to
                           c => c.PO_Number, // key selector for first query
                           cm => cm.PO_Number, // key selector for second query
                           (c, cm) => cm.ItemNum).ToList()); // Joined tables on who shares the same PO Number

                        disallowed.AddRange(db.Inventory_In.Where(z => z.DateTime >= filter.ActivitySinceDate).Select(z => z.ItemNum).ToList());
                        disallowed = disallowed.Distinct().ToList();
                        StringsToRemove = disallowed;
                    }

                    // StockLevel-based entries:
                    switch (filter.stocklevel)
                    {
                        case ItemFilter.StockLevel.AnyStockLevel: break; //No extra query
                        case ItemFilter.StockLevel.InStockBoth: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 && z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockEither: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 || z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockNew: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockUsed: ExistingItems = ExistingItems.Where(z => z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.OutOfStock: ExistingItems = ExistingItems.Where(z => z.In_Stock <= 0 && z.Used_In_Stock <= 0); break;
                    }
                }

                // Finally, sort:
                switch (filter.SortByField)
                {
                    // Same sort rules as GetItems; the file rows follow this order.
                    case ItemFilter.SortBy.DepartmentID:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Dept_ID) : ExistingItems.OrderByDescending(z => z.Dept_ID); break;
                    case ItemFilter.SortBy.Description:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemDesc1) : ExistingItems.OrderByDescending(z => z.ItemDesc1); break;
                    case ItemFilter.SortBy.ItemID:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemNum) : ExistingItems.OrderByDescending(z => z.ItemNum); break;
                    case ItemFilter.SortBy.ItemName:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemName) : ExistingItems.OrderByDescending(z => z.ItemName); break;
                    case ItemFilter.SortBy.LastDateSold:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.LastDateSold) : ExistingItems.OrderByDescending(z => z.LastDateSold); break;
                    case ItemFilter.SortBy.NewPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Price) : ExistingItems.OrderByDescending(z => z.Price); break;
                    case ItemFilter.SortBy.UsedPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Used_Price) : ExistingItems.OrderByDescending(z => z.Used_Price); break;
                }
                // StreamWriter creates FileName or overwrites an existing file; the using block
                // closes it even when an exception leaves the loop, and rows already written
                // remain in the file.
                using (var file = new System.IO.StreamWriter(FileName))
                {
                    // First, we write header
                    foreach (String str in fields)
                        file.Write(str + "\t");
                    // Each header name is followed by a tab, so the header line, like every data
                    // line, ends with a trailing tab before the line break.
                    file.Write(Environment.NewLine);
                    // Enumerating the query runs it here and reads rows one at a time while they
                    // are written, instead of first building a list.
                    foreach (Inventory a in ExistingItems)
                    {
                        // Skips IDs collected by ActivitySince, using an exact, case-sensitive
                        // search of that list for each row.
                        if (!StringsToRemove.Contains(a.ItemNum))
                        {
                            foreach (String str in fields)
                            {
                                // Field names are matched exactly and case-sensitively; each case
                                // writes its value plus a tab, so the column count and order match
                                // the header whatever fields contains.
                                switch (str)
                                {
                                    case "ItemID": file.Write(a.ItemNum + "\t"); break;
                                    case "ItemID2": file.Write(a.AltItemNum + "\t"); break;
                                    case "ItemID3": file.Write(a.ISBN + "\t"); break;
                                    case "ItemName": file.Write(a.ItemName + "\t"); break;
                                    case "ItemDesc1": file.Write(a.ItemDesc1 + "\t"); break;
                                    case "ItemDesc2": file.Write(a.ItemDesc2 + "\t"); break;
                                    case "Manufacturer": file.Write(a.Manufacturer + "\t"); break;
                                    case "DepartmentID": file.Write(a.Dept_ID + "\t"); break;
                                    case "CategoryID": file.Write(a.Cat_ID + "\t"); break;
                                    // Format "C" writes the amount as currency under the current
                                    // culture, so the symbol, separators and decimals depend on
                                    // the machine running the export.
                                    case "NewCost": file.Write(a.Cost.ToString("C") + "\t"); break;
                                    case "NewPrice": file.Write(a.Price.ToString("C") + "\t"); break;
                                    case "RetailPrice": file.Write(a.Retail_Price.ToString("C") + "\t"); break;
                                    case "NewInStock": file.Write(a.In_Stock.ToString() + "\t"); break;
                                    case "ReorderLevel": file.Write(a.Reorder_Level.ToString() + "\t"); break;
                                    case "ReorderQuantity": file.Write(a.Reorder_Quantity.ToString() + "\t"); break;
                                    // These two are nullable, and a nullable with no value prints
                                    // as an empty string, leaving an empty column.
                                    case "CaseQuantity": file.Write(a.CaseQuantity.ToString()+"\t"); break;
                                    case "CaseCost": file.Write(a.CaseCost.ToString()+"\t"); break;
                                    case "Tax1": file.Write(a.Tax_1.ToString() + "\t"); break;
                                    case "Tax2": file.Write(a.Tax_2.ToString() + "\t"); break;
                                    case "Tax3": file.Write(a.Tax_3.ToString() + "\t"); break;
                                    // Null strings become empty columns through ?? "" before
                                    // writing.
                                    case "VendorNumber": file.Write((a.Vendor_Number ?? "").ToString() + "\t"); break;
                                    case "VendorNumber2": file.Write((a.Vendor_Number2 ?? "").ToString() + "\t"); break;
                                    case "VendorNumber3": file.Write((a.Vendor_Number3 ?? "").ToString() + "\t"); break;
                                    case "VendorPartNumber1": file.Write((a.Vendor_Part_Num ?? "").ToString() + "\t"); break;
                                    case "VendorPartNumber2": file.Write((a.Vendor_Part_Num2 ?? "").ToString() + "\t"); break;
                                    case "VendorPartNumber3": file.Write((a.Vendor_Part_Num3 ?? "").ToString() + "\t"); break;
                                    // Missing vendor costs are written as a zero currency amount
                                    // rather than left empty.
                                    case "VendorCost1": file.Write((a.Vendor_Cost ?? 0m).ToString("C") + "\t"); break;
                                    case "VendorCost2": file.Write((a.Vendor_Cost2 ?? 0m).ToString("C") + "\t"); break;
                                    case "VendorCost3": file.Write((a.Vendor_Cost3 ?? 0m).ToString("C") + "\t"); break;
                                    case "Kit": file.Write(a.IsKit.ToString() + "\t"); break;
                                    case "Modifier": file.Write(a.IsModifier.ToString() + "\t"); break;
                                    // Only the exact field name "KitOverrider" selects this
                                    // column; any other spelling falls to the default case.
                                    case "KitOverrider": file.Write((a.Kit_Override ?? 0m).ToString("C") + "\t"); break;
                                    case "SerialNumbered": file.Write(a.Use_Serial_Numbers.ToString() + "\t"); break;

                                    case "BonusPoints": file.Write(a.Num_Bonus_Points.ToString() + "\t"); break;

                                    case "IsRental": file.Write(a.IsRental.ToString() + "\t"); break;
                                    case "Location": file.Write((a.Location ?? "").ToString() + "\t"); break;
                                    case "GraphicFile": file.Write((a.Graphicfile ?? "").ToString() + "\t"); break;
                                    case "StreetDate": file.Write(a.Streetdate.ToString() + "\t"); break;
                                    case "Internet": file.Write(a.Internet.ToString() + "\t"); break;

                                    // Discounts are floats printed with plain ToString, and
                                    // missing values are written as 0.
                                    case "VendorDiscount1": file.Write((a.Vendor_Disc1 ?? 0f).ToString() + "\t"); break;
                                    case "VendorDiscount2": file.Write((a.Vendor_Disc2 ?? 0f).ToString() + "\t"); break;
                                    case "VendorDiscount3": file.Write((a.Vendor_Disc3 ?? 0f).ToString() + "\t"); break;
                                    case "VendorRetail1": file.Write((a.Vendor_Retail1 ?? 0m).ToString("C") + "\t"); break;
                                    case "VendorRetail2": file.Write((a.Vendor_Retail2 ?? 0m).ToString("C") + "\t"); break;
                                    case "VendorRetail3": file.Write((a.Vendor_Retail3 ?? 0m).ToString("C") + "\t"); break;
                                    case "VendorCategory1": file.Write((a.Vendor_Cat1 ?? "").ToString() + "\t"); break;
                                    case "VendorCategory2": file.Write((a.Vendor_Cat2 ?? "").ToString() + "\t"); break;
                                    case "VendorCategory3": file.Write((a.Vendor_Cat3 ?? "").ToString() + "\t"); break;
                                    case "UseVendorDiscount1": file.Write(a.UseVendorDisc1.ToString() + "\t"); break;
                                    case "UseVendorDiscount2": file.Write(a.UseVendorDisc2.ToString() + "\t"); break;
                                    case "UseVendorDiscount3": file.Write(a.UseVendorDisc3.ToString() + "\t"); break;

                                    case "UsedInStock": file.Write(a.Used_In_Stock.ToString() + "\t"); break;
                                    // Used cost and price default to zero before currency
                                    // formatting, as do UsedDiscount and UsedMax in plain number
                                    // form below.
                                    case "UsedCost": file.Write((a.Used_Cost ?? 0).ToString("C") + "\t"); break;
                                    case "UsedPrice": file.Write((a.Used_Price ?? 0).ToString("C") + "\t"); break;
                                    case "UsedDiscount": file.Write((a.Used_Disc ?? 0f).ToString() + "\t"); break;
                                    case "UsedMax": file.Write((a.Used_Max ?? 0).ToString() + "\t"); break;
                                    case "CutoutDate": file.Write((a.CutOut_Date ?? System.DateTime.MaxValue).ToString() + "\t"); break;
                                    case "PriorityCode": file.Write((a.Priority_Code ?? "").ToString() + "\t"); break;
                                    case "DisplayPole1": file.Write((a.InvFld1 ?? "").ToString() + "\t"); break;
                                    case "DisplayPole2": file.Write((a.InvFld2 ?? "").ToString() + "\t"); break;
                                    case "DateEntered": file.Write((a.DateEntered ?? System.DateTime.Now).ToString() + "\t"); break;
                                    case "LastDateSold": file.Write((a.LastDateSold ?? System.DateTime.Now).ToString() + "\t"); break;
                                    case "ServiceItem": file.Write(a.IsService.ToString() + "\t"); break;
                                    case "Active": file.Write(a.Active.ToString() + "\t"); break;
                                    case "TradeinPrice": file.Write(a.Tradein_Price.ToString("C") + "\t"); break;
                                    case "TradeinPrice2": file.Write(a.Tradein_Price_2.ToString("C") + "\t"); break;
                                    case "UsedPrice2": file.Write(a.Used_Price_2.ToString("C") + "\t"); break;
                                    case "TradeinPriceCash": file.Write(a.Tradein_Price_Cash.ToString("C") + "\t"); break;
                                    case "TradeinPriceCash2": file.Write(a.Tradein_Price_Cash_2.ToString("C") + "\t"); break;

                                    case "PreorderDate": file.Write((a.Preorder_Date ?? System.DateTime.MinValue).ToString() + "\t"); break;
                                    case "LabelStudioName": file.Write((a.Label_Studio_Name ?? "").ToString() + "\t"); break;
                                    case "DiscountCard": file.Write(a.IsDiscountCard.ToString() + "\t"); break;
                                    case "CustomScripts": file.Write(a.ScriptMark.ToString() + "\t"); break;
                                    case "PreorderItem": file.Write(a.Preorder.ToString() + "\t"); break;
                                    case "PreorderDeposit": file.Write(a.PreorderMinPayment.ToString("C") + "\t"); break;
                                    case "LockPrices": file.Write(a.LockPrices.ToString() + "\t"); break;
                                    case "Autofill": file.Write(a.EnableAutofill.ToString() + "\t"); break;
                                    case "Notes": file.Write((a.Notes ?? "").ToString() + "\t"); break;
                                    case "LocalOnly": file.Write(a.LocalOnly.ToString() + "\t"); break;
                                    case "Weight": file.Write((a.Weight ?? 0).ToString() + "\t"); break;
                                    // NewMax and UsedMin write only the separator, keeping an
                                    // empty column so later columns stay aligned with the header.
                                    case "NewMax": file.Write("\t"); break;
                                    case "UsedMin": file.Write("\t"); break;
                                    case "ASIN": file.Write((a.ASIN ?? "").ToString() + "\t"); break;
                                    case "Amazon": file.Write(a.Amazon.ToString() + "\t"); break;
                                    case "AgeRestricted": file.Write(a.AgeRestricted.ToString() + "\t"); break;
                                    case "MinAge": file.Write(a.MinAge.ToString() + "\t"); break;
                                    case "TPOSDisplayName": file.Write((a.TPOSDisplayName ?? "").ToString() + "\t"); break;

                                    // An unrecognized field name is written as its own value, so a
                                    // misspelled field shows its name in every row of that column.
                                    default: file.Write(str + "\t"); break;
                                }
                            }
                            // One line break per written item; skipped items produce no line at
                            // all.
                            file.Write(Environment.NewLine);
                        }
                    }
                    // Close flushes the buffered text to the file before the using block disposes
                    // the writer.
                    file.Close();
                }
                // True only after every row has been written.
                return true;
            }
            catch (Exception)
            {
                // Any exception, from the query or from the file system, returns false; a partly
                // written file may remain.
                return false;
            }
        }
    
    /// <summary>
    /// Runs the filter pipeline again and projects the results into ItemSimple rows holding ID,
    /// name, descriptions, category, department and stock counts, with In_Stock cast to int and a
    /// null Used_In_Stock read as 0. Unlike GetItems it has no physical-inventory or reorder-level
    /// filter, and the scheduling restriction applies only in exact mode.
    /// </summary>
    public List<ItemSimple> GetSimpleItemsFiltered(ItemFilter filter)
        {
            try
            {
                // Same whole-day rounding of the date bounds as GetItems.
                if (filter.ActivitySinceDate.HasValue)
                    filter.ActivitySinceDate = filter.ActivitySinceDate.Value.Date;
                if (filter.SoldBetweenStart.HasValue)
                    filter.SoldBetweenStart = filter.SoldBetweenStart.Value.Date;
                if (filter.SoldBetweenEnd.HasValue)
                    filter.SoldBetweenEnd = filter.SoldBetweenEnd.Value.Date.AddDays(1).AddSeconds(-1);
                if (filter.StreetDateStart.HasValue)
                    filter.StreetDateStart = filter.StreetDateStart.Value.Date;
                if (filter.StreetDateEnd.HasValue)
                    filter.StreetDateEnd = filter.StreetDateEnd.Value.Date.AddDays(1).AddSeconds(-1);

                IQueryable<Inventory> ExistingItems; //Starting point is all entities

                ExistingItems = db.Inventories.Where(z => z.ItemNum == z.ItemNum);
                // Filled only by ActivitySince; its IDs are removed from the projected list at the
                // end.
                List<String> StringsToRemove = new List<string>(); // Used later, to further optimize the file processes i run

                // Quick search here applies only the per-word match before sorting.
                if (filter.QuickSearch)
                {
                    // Here, we want to reduce the ExistingItems Query based off of each individual word in the QuickSearchString.
                    // Each word must match the ID/ID2/ID3 exactly or be contained in the Name/Description
                    // This allows us to search items by multiple keywords
                    String[] QueryStrings = filter.QuickSearchString.Split(' ');
                    foreach (String quicksearchstring in QueryStrings)
                    {
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.AltItemNum.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ISBN.ToUpper() == quicksearchstring.ToUpper() ||
                       z.ItemName.ToUpper().Contains(quicksearchstring.ToUpper()) ||
                       z.ItemDesc1.ToUpper().Contains(quicksearchstring.ToUpper()));
                    }
                }
                else
                {
                    // ***** Begin exact searches
                    if (filter.CategoryID != "" && filter.CategoryID != null)
                        ExistingItems = ExistingItems.Where(z => z.Cat_ID.ToUpper() == filter.CategoryID.ToUpper());
                    if (filter.DepartmentID != "" && filter.DepartmentID != null)
                        ExistingItems = ExistingItems.Where(z => z.Dept_ID.ToUpper() == filter.DepartmentID.ToUpper());
                    if (filter.ItemDesc1 != "" && filter.ItemDesc1 != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemDesc1.ToUpper().Contains(filter.ItemDesc1.ToUpper()));

                    if (filter.ItemDesc2 != "" && filter.ItemDesc2 != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemDesc2.ToUpper().Contains(filter.ItemDesc2.ToUpper()));

                    if (filter.ItemID != "" && filter.ItemID != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemNum.ToUpper() == filter.ItemID.ToUpper());

                    if (filter.ItemID2 != "" && filter.ItemID2 != null)
                        ExistingItems = ExistingItems.Where(z => z.AltItemNum.ToUpper() == filter.ItemID2.ToUpper());

                    if (filter.ItemID3 != "" && filter.ItemID3 != null)
                        ExistingItems = ExistingItems.Where(z => z.ISBN.ToUpper() == filter.ItemID3.ToUpper());

                    if (filter.ItemName != "" && filter.ItemName != null)
                        ExistingItems = ExistingItems.Where(z => z.ItemName.ToUpper().Contains(filter.ItemName.ToUpper()));

                    if (filter.Manufacturer != "" && filter.Manufacturer != null)
                        ExistingItems = ExistingItems.Where(z => z.Manufacturer.ToUpper().Contains(filter.Manufacturer.ToUpper()));

                    if (filter.VendorNumber != "" && filter.VendorNumber != null)
                        ExistingItems = ExistingItems.Where(z => z.Vendor_Number.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number2.ToUpper() == filter.VendorNumber.ToUpper() ||
                       z.Vendor_Number3.ToUpper() == filter.VendorNumber.ToUpper());
                    //ShowOnlyActive
                    if (filter.ShowOnlyActive)
                        ExistingItems = ExistingItems.Where(z => z.Active);

                    // ShowOnlyPreorder
                    if (filter.ShowOnlyPreorder)
                        ExistingItems = ExistingItems.Where(z => z.Preorder);

                    // ShowRentals
                    if (!filter.ShowRentals)
                        ExistingItems = ExistingItems.Where(z => !z.IsRental);

                    // Here the scheduling restriction sits inside exact mode, so a quick search
                    // returns unscheduled items too.
                    if (filter.GetOnlyForScheduling)
                        ExistingItems = ExistingItems.Where(z => z.Schedule == true);

                    // StreetDateBetween
                    if (filter.StreetDateBetween)
                        ExistingItems = ExistingItems.Where(z => z.Streetdate >= filter.StreetDateStart && z.Streetdate <= filter.StreetDateEnd);

                    // SoldBetween
                    if (filter.SoldBetween)
                    {
                        // Sales lookup as in GetItems, run at once and matched inside the
                        // inventory query.
                        List<String> itemsold = db.Invoice_Totals.Where(z => z.DateTime >= filter.SoldBetweenStart && z.DateTime <= filter.SoldBetweenEnd && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number
                        ExistingItems = ExistingItems.Where(z => itemsold.Contains(z.ItemNum));

                    }
                    // ActivitySince
                    if (filter.ActivitySince)
                    {
                        // Same activity sources as GetItems, gathered for removal after the
                        // projection.
                        List<String> disallowed = db.Invoice_Totals.Where(z => z.DateTime >= filter.ActivitySinceDate && z.Status.ToUpper() == "C").Join(
                            db.Invoice_Itemized, // Table to join to
                            c => c.Invoice_Number, // key selector for first query
                            cm => cm.Invoice_Number, // key selector for second query
                            (c, cm) => cm.ItemNum).ToList(); // Joined tables on who shares the same Invoice Number

                        disallowed.AddRange(db.PO_Summary.Where(z => z.DateTime >= filter.ActivitySinceDate).Join(
                           db.PO_Details, // Table to join to
                           c => c.PO_Number, // key selector for first query
                           cm => cm.PO_Number, // key selector for second query
                           (c, cm) => cm.ItemNum).ToList()); // Joined tables on who shares the same PO Number

                        disallowed.AddRange(db.Inventory_In.Where(z => z.DateTime >= filter.ActivitySinceDate).Select(z => z.ItemNum).ToList());
                        disallowed = disallowed.Distinct().ToList();
                        StringsToRemove = disallowed;
                    }

                    // StockLevel-based entries:
                    switch (filter.stocklevel)
                    {
                        case ItemFilter.StockLevel.AnyStockLevel: break; //No extra query
                        case ItemFilter.StockLevel.InStockBoth: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 && z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockEither: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0 || z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockNew: ExistingItems = ExistingItems.Where(z => z.In_Stock > 0); break;
                        case ItemFilter.StockLevel.InStockUsed: ExistingItems = ExistingItems.Where(z => z.Used_In_Stock > 0); break;
                        case ItemFilter.StockLevel.OutOfStock: ExistingItems = ExistingItems.Where(z => z.In_Stock <= 0 && z.Used_In_Stock <= 0); break;
                    }
                }

                // Finally, sort:
                switch (filter.SortByField)
                {
                    // Same sort rules as GetItems; the projected list keeps this order.
                    case ItemFilter.SortBy.DepartmentID:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Dept_ID) : ExistingItems.OrderByDescending(z => z.Dept_ID); break;
                    case ItemFilter.SortBy.Description:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemDesc1) : ExistingItems.OrderByDescending(z => z.ItemDesc1); break;
                    case ItemFilter.SortBy.ItemID:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemNum) : ExistingItems.OrderByDescending(z => z.ItemNum); break;
                    case ItemFilter.SortBy.ItemName:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.ItemName) : ExistingItems.OrderByDescending(z => z.ItemName); break;
                    case ItemFilter.SortBy.LastDateSold:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.LastDateSold) : ExistingItems.OrderByDescending(z => z.LastDateSold); break;
                    case ItemFilter.SortBy.NewPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Price) : ExistingItems.OrderByDescending(z => z.Price); break;
                    case ItemFilter.SortBy.UsedPrice:
                        ExistingItems = filter.SortAscDesc == 0 ? ExistingItems.OrderBy(z => z.Used_Price) : ExistingItems.OrderByDescending(z => z.Used_Price); break;
                }

                // That should be the last time we edit ExistingItems, we can use ItemSimple for less lag
                List<ItemSimple> ret = ExistingItems.Select(z=> new ItemSimple()
                {
                    ItemID = z.ItemNum,
                    NewQuantity = (int)z.In_Stock,
                    UsedQuantity = (int)(z.Used_In_Stock ?? 0),
                    Category = z.Cat_ID,
                    Department = z.Dept_ID,
                    Description = z.ItemDesc1,
                    Description2 = z.ItemDesc2,
                    Name = z.ItemName
                }).ToList();

                // Activity exclusion compares each row's ItemID exactly against the collected IDs,
                // after the query has run and the rows are in memory.
                ret.RemoveAll((z) => StringsToRemove.Contains(z.ItemID));
                return ret;
            }
            catch (Exception)
            {
                // Null on any failure.
                return null;
            }
        }

        /// <summary>
        /// Runs GetItems, reports in count how many IDs matched, and wraps only the requested page;
        /// count is taken after the ActivitySince removal and before paging.
        /// </summary>
        public List<ItemWrapper> GetItemsPaged(ItemFilter filter, out int count)
        {
            var IDList = GetItems(filter);
            // Null from GetItems means failure; an empty list still takes this branch and yields
            // count 0 with an empty page.
            if (IDList != null)
            {
                count = IDList.Count;
                // Skip then Take: with StartRecord 20 and PageSize 10 the wrappers are built for
                // the 21st through 30th IDs; a StartRecord past the end gives an empty list while
                // count still holds the full total.
                return IDList.Skip(filter.StartRecord).Take(filter.PageSize).Select(z => new ItemWrapper(z,db)).ToList();
            }
            // A failed search gives count -1 with a null list, so -1 tells failure apart from a
            // filter that matched nothing.
            count = -1;
            return null;
        }

        /// <summary>
        /// Same as the other overload but also hands back the full ordered ID list, so later pages
        /// can be wrapped from it without searching again; IDList is null when the search fails.
        /// </summary>
        public List<ItemWrapper> GetItemsPaged(ItemFilter filter, out int count, out List<String> IDList)
        {
            IDList = GetItems(filter);
            if (IDList != null)
            {
                
                count = IDList.Count;
                return IDList.Skip(filter.StartRecord).Take(filter.PageSize).Select(z => new ItemWrapper(z,db)).ToList();
            }
            count = -1;
            return null;
        }

        /// <summary>
        /// Wraps every matching ID without paging, one ItemWrapper per ID built with the shared
        /// context; a null from GetItems comes back as null.
        /// </summary>
        public List<ItemWrapper> GetFilteredItems(ItemFilter filter)
        {
            var IDList = GetItems(filter);
            if (IDList != null)
            {
                return IDList.Select(z => new ItemWrapper(z,db)).ToList();
            }
            return null;
        }
        #endregion
    }
}

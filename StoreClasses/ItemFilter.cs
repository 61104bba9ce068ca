/*
 * Holds search, sort and paging criteria for an item lookup as plain public fields with no
 * behaviour of its own. It is marked Serializable, and each bool switch sits beside the values it
 * goes with, such as nullable start and end dates.
 */
using System;
using System.Collections.Generic;

namespace StoreClasses
{
    [Serializable]
    public class ItemFilter
    {
        public bool QuickSearch;
        public string QuickSearchString;
        public string ItemID;
        public string ItemID2;
        public string ItemID3;
        public string ItemName;
        public string ItemDesc1;
        public string ItemDesc2;
        /// <summary>
        /// A new filter sorts by ItemID in ascending order, 50 records to a page, starting from
        /// StartRecord 0.
        /// </summary>
        public SortBy SortByField = SortBy.ItemID;
        /// <summary>
        /// Left unset, this is AnyStockLevel, the first member of the enum.
        /// </summary>
        public StockLevel stocklevel;
        public bool ShowRentals;
        public bool ShowOnlyActive;
        public bool ShowOnlyPreorder;
        public string VendorNumber;
        public string DepartmentID;
        public string CategoryID;
        public string Manufacturer;
        public bool GetOnlyForScheduling;
        public bool StreetDateBetween;
        public DateTime? StreetDateStart;
        public DateTime? StreetDateEnd;
        public bool SoldBetween;
        public DateTime? SoldBetweenStart;
        public DateTime? SoldBetweenEnd;
        public bool ActivitySince;
        public bool BelowReorderLevel;
        public bool ConsiderUsed;
        public bool inPhysicalInventory;
        public DateTime? ActivitySinceDate;
        public int PageSize = 50;
        public SortOrder SortAscDesc = SortOrder.Ascending;
        public int StartRecord;
        /// <summary>
        /// This stays null until assigned; its type matches the list that
        /// Promotion.GetDiscountCardPromotions returns.
        /// </summary>
        public List<int> DiscountCardPromos;

        /// <summary>
        /// Members are numbered from 0 in declaration order, so inserting one renumbers every
        /// member after it.
        /// </summary>
        public enum SortBy
        {
            ItemName, ItemID, LastDateSold, DepartmentID,
            Description, NewPrice, UsedPrice
        }

        public enum StockLevel
        {
            AnyStockLevel,
            InStockNew,
            InStockUsed,
            InStockBoth,
            InStockEither,
            OutOfStock
        }

        public enum SortOrder
        {
            Ascending,
            Descending
        }
    }
}

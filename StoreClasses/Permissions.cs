/*
 * Groups permission flags in a mutable value struct, so each assignment copies every field. A
 * default instance has every bool false and PriceChangeLimit null.
 */
using System.ComponentModel.DataAnnotations;

namespace StoreClasses
{
    public struct Permissions
    {
        public bool PriceChanges;
        /// <summary>
        /// Nullable, so a null limit stays distinct from a limit of 0.
        /// </summary>
        public double? PriceChangeLimit;
        public bool Deletion;
        public bool AllowExit;
        public bool OpenDrawer;

        //Activity Permissions
        public bool VoidPast;
        public bool Reports;
        public bool DDR;
        //Inventory Management Permissions
        public bool EnterSetup;
        public bool AddItems;
        public bool UpdateItems;
        public bool ManageVendors;
        public bool ManageDepts;
        //Item Control Permissions
        public bool ViewInventory;
        public bool ChangeQuan;
        public bool ChangeCost;
        public bool InstantPOs;
        public bool PurchaseOrders;
        public bool VendorReturns;
        public bool PrintBarcodes;
        public bool PhysInv;
        //Consumer Permissions
        public bool AddCust;
        public bool EditCust;
        public bool Transactions;
        public bool BonusPoints;
        public bool GiftCardBalance;

        /// <summary>
        /// Stored as its own flag: nothing in this struct sets it from the other fields or links it
        /// to them.
        /// </summary>
        public bool Administrator;
    }
}

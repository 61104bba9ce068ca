/*
 * Records one inventory-received entry: the public fields are copied into a new Inventory_In
 * entity, which is inserted with a single SaveChanges call.
 */
using System;

namespace StoreClasses
{
    public class InventoryInWrapper
    {
        /// <summary>
        /// Context created with the wrapper and used for the insert.
        /// </summary>
        private Models.esc_v20Entities1 db = EntityUtility.getEntities();
        public string ItemNum;
        public int Quantity;
        public decimal CostPer;
        public DateTime DateTimeOrdered;
        public string VendorNumber;
        public bool Used;
        public string StationID;
        public string CashierID;
        /// <summary>
        /// Adds this entry to Inventory_In in the DB.
        /// </summary>
        /// <param name="ServerName">Server name (not used)</param>
        /// <returns>Returns true if it saves; false if it fails.</returns>
        public bool SaveOrUpdate(string ServerName)
        {
            try
            {
                // Always builds a new row, so repeated calls add duplicate rows. Store_ID is a
                // fixed constant.
                Models.Inventory_In entity = new Models.Inventory_In();
                entity.ItemNum = ItemNum;
                entity.Quantity = Quantity;
                entity.Station_ID = StationID;
                entity.Store_ID = "1001";
                entity.Used = Used;
                entity.Vendor_Number = VendorNumber;
                entity.CostPer = CostPer;
                entity.DateTime = DateTimeOrdered;
                entity.Cashier_ID = CashierID;
                db.Inventory_In.Attach(entity);
                // After Attach, the Added state makes SaveChanges insert the row. Any exception
                // returns false.
                db.Entry(entity).State = System.Data.Entity.EntityState.Added;
                db.SaveChanges();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}

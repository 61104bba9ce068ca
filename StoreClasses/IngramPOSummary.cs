/*
 * Loads an Ingram purchase order, meaning its summary row and its item rows, from the entity
 * context into one in-memory object, and writes it back. The constructor copies the summary
 * columns into the properties and turns each matching item row into an IngramPOItem in Items.
 * SaveOrUpdate writes the properties back inside one database transaction: it updates or inserts
 * the summary, deletes every stored item row for the PO number, then inserts the current Items
 * list. Both steps use the same context, which is created when the object is built.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class IngramPOSummary
    {
        #region Properties
        public int PONumber { get; set; }
        public string FileName { get; set; }
        public string StoreSAN { get; set; }
        public DateTime? CreationDate { get; set; }
        public bool BOCDFlag { get; set; }
        public DateTime? BOCancelDate { get; set; }
        public string BO_Code { get; set; }
        public bool Double_DC { get; set; }
        public bool DNSBFlag { get; set; }
        public DateTime? DNSBDate { get; set; }
        public string BillTo { get; set; }
        public string ShipTo { get; set; }
        public string POType { get; set; }
        public string OrderType { get; set; }
        public string WarehouseCode { get; set; }
        public string BOHold { get; set; }
        public bool Greenlight { get; set; }
        public bool DCPairs { get; set; }
        public string Shipping { get; set; }
        public string ShipToPassword { get; set; }
        public string CustCommInfo { get; set; }
        public string SpecialHandling { get; set; }
        public int? TotalLineItems { get; set; }
        public bool DropShipFlag { get; set; }
        public bool BillToFlag { get; set; }
        public string StoreID { get; set; }
        public List<IngramPOItem> Items { get; set; }
        #endregion

        #region CTOR
        /// <summary>
        /// Created by the field initializer before the constructor body runs, and kept for the life
        /// of the object, so loading and saving share one context.
        /// </summary>
        private StoreClasses.Models.esc_v20Entities1 db =   EntityUtility.getEntities();
        public IngramPOSummary(int mPONumber)
        {
            // When no summary row matches, the other properties keep their defaults (PONumber takes
            // the requested number), and the item rows for the number are still loaded below.
            PONumber = mPONumber;
            // Count() and First() run as two separate queries on the same filter. If several
            // summary rows share the number, First takes whichever row the query returns first,
            // because no ordering is given.
            if(db.Ingram_PO_Summary.Where(z=> z.PO_Number== mPONumber).Count()>0)
            { 
                var x = db.Ingram_PO_Summary.Where(z=> z.PO_Number==mPONumber).First();
                PONumber = x.PO_Number;
                FileName = x.File_Name;
                StoreSAN = x.Store_SAN;
                CreationDate = x.Creation_Date;
                BOCDFlag = x.BOCD_Flag;
                BOCancelDate = x.BO_Cancel_Date;
                BO_Code = x.BO_Code;
                Double_DC = x.Double_DC;
                DNSBFlag = x.DNSB_Flag;
                DNSBDate = x.DNSB_Date;
                BillTo = x.Bill_To;
                ShipTo = x.Ship_To;
                POType = x.PO_Type;
                OrderType = x.Order_Type;
                WarehouseCode = x.Warehouse_Code;
                BOHold = x.BO_Hold;
                Greenlight = x.Greenlight;
                DCPairs = x.DC_Pairs;
                Shipping = x.Shipping;
                ShipToPassword = x.Ship_To_Password;
                CustCommInfo = x.Cust_Comm_Info;
                SpecialHandling = x.Special_Handling;
                TotalLineItems = x.Total_LineItems;
                DropShipFlag = x.Drop_Ship_Flag;
                BillToFlag = x.Bill_To_Flag;
                StoreID = x.Store_ID;
            }
            // Items is always a new list, even when the summary row is missing, so callers never
            // see null here.
            Items = new List<IngramPOItem>();
            // The query is deferred and only runs when the foreach enumerates it. If no rows
            // match, Items stays empty.
            var Try = db.Ingram_PO_Items.Where(z=> z.PO_Number==mPONumber);
            foreach (var x in Try)
            {
                IngramPOItem y = new IngramPOItem();
                y.ItemNum = x.ItemNum;
                y.LineItem = x.LineItem;
                y.PONumber = x.PO_Number;
                y.Price = x.Price;
                y.QuanOrdered = x.Quan_Ordered;
                y.StoreID = x.Store_ID;
                Items.Add(y);
            } 
            
        }
        #endregion

        #region DB Methods

        /// <summary>
        /// Returns true only after the commit succeeds, and false on any exception. The caller gets
        /// no detail about what failed.
        /// </summary>
        public bool SaveOrUpdate()
        {
            DbContextTransaction tx = null;
            try
            {
                // Everything until Commit, including the raw delete, runs in this one transaction.
                tx = db.Database.BeginTransaction();
                #region Ingram_PO_Summary

                // Update or insert is decided by whether any summary row already has PONumber.
                // Both branches copy the same set of properties to the columns.
                if (db.Ingram_PO_Summary.Where(z => z.PO_Number == PONumber).Count() > 0)
                {
                    var x =  db.Ingram_PO_Summary.Where(z => z.PO_Number == PONumber).First();
                    x.PO_Number = PONumber;
                    x.Bill_To = BillTo;
                    x.Bill_To_Flag = BillToFlag;
                    x.BOCD_Flag = BOCDFlag;
                    x.BO_Cancel_Date = BOCancelDate;
                    x.BO_Code = BO_Code;
                    x.BO_Hold = BOHold;
                    x.Creation_Date = CreationDate;
                    x.Cust_Comm_Info = CustCommInfo;
                    x.DC_Pairs = DCPairs;
                    x.DNSB_Date = DNSBDate;
                    x.DNSB_Flag = DNSBFlag;
                    x.Double_DC = Double_DC;
                    x.Drop_Ship_Flag = DropShipFlag;
                    x.File_Name = FileName;
                    x.Greenlight = Greenlight;
                    x.Order_Type = OrderType;
                    x.PO_Type = POType;
                    x.Shipping = Shipping;
                    x.Ship_To = ShipTo;
                    x.Ship_To_Password = ShipToPassword;
                    x.Special_Handling = SpecialHandling;
                    x.Store_SAN = StoreSAN;
                    x.Warehouse_Code = WarehouseCode;
                    x.Total_LineItems = TotalLineItems;
                    x.Store_ID = StoreID;
                    // Marking the entry Modified makes SaveChanges write every mapped column of
                    // the row, not only those whose values changed.
                    db.Entry<Ingram_PO_Summary>(x).State = EntityState.Modified;
                    db.SaveChanges();
                }
                else
                {
                    Ingram_PO_Summary x = new Ingram_PO_Summary();
                    x.PO_Number = PONumber;
                    x.Bill_To = BillTo;
                    x.Bill_To_Flag = BillToFlag;
                    x.BOCD_Flag = BOCDFlag;
                    x.BO_Cancel_Date = BOCancelDate;
                    x.BO_Code = BO_Code;
                    x.BO_Hold = BOHold;
                    x.Creation_Date = CreationDate;
                    x.Cust_Comm_Info = CustCommInfo;
                    x.DC_Pairs = DCPairs;
                    x.DNSB_Date = DNSBDate;
                    x.DNSB_Flag = DNSBFlag;
                    x.Double_DC = Double_DC;
                    x.Drop_Ship_Flag = DropShipFlag;
                    x.File_Name = FileName;
                    x.Greenlight = Greenlight;
                    x.Order_Type = OrderType;
                    x.PO_Type = POType;
                    x.Shipping = Shipping;
                    x.Ship_To = ShipTo;
                    x.Ship_To_Password = ShipToPassword;
                    x.Special_Handling = SpecialHandling;
                    x.Store_SAN = StoreSAN;
                    x.Warehouse_Code = WarehouseCode;
                    x.Total_LineItems = TotalLineItems;
                    x.Store_ID = StoreID;
                    db.Ingram_PO_Summary.Add(x);
                    db.Entry<Ingram_PO_Summary>(x).State = EntityState.Added;
                    // The summary is written here inside the transaction opened above, so a later
                    // failure rolls it back together with the items.
                    db.SaveChanges();
                }

                #endregion

                #region Ingram_Po_Items

                // Items are replaced, not merged: all rows for this PO are deleted by direct SQL,
                // which runs at once inside the transaction, outside the SaveChanges below.
                db.Database.ExecuteSqlCommand("delete from ingram_po_items where po_number = {0}", PONumber.ToString());
                // Each row takes its values, PO number included, from the item's own fields rather
                // than from this summary's PONumber.
                foreach (var x in Items)
                {
                    Ingram_PO_Items y = new Ingram_PO_Items { ItemNum = x.ItemNum, LineItem = x.LineItem, PO_Number = x.PONumber, Price = x.Price, Quan_Ordered = x.QuanOrdered, Store_ID = x.StoreID };
                    db.Ingram_PO_Items.Add(y);
                }

                // A single SaveChanges inserts all the new item rows. With an empty Items list
                // nothing is inserted, so after the delete the PO has no item rows.
                db.SaveChanges();

                #endregion

                // Commit is reached only if the summary write, the delete and the item insert all
                // succeeded.
                tx.Commit();
                return true;
            }
            catch (Exception)
            {
                // The exception is swallowed. The transaction is disposed in finally without a
                // commit, which rolls back the summary write and the item delete together.
                return false;
            }
            finally
            {
                // tx stays null if BeginTransaction itself threw, so it is only disposed when it
                // was actually opened.
                if (tx != null)
                    tx.Dispose();
            }
        }
        #endregion
    }
}

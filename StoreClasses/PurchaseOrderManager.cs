/*
 * Reads purchase orders and their line items from an Entity Framework context and maps them into
 * wrapper and ItemSimple objects for callers. GetPurchaseOrders lists order headers, NextPONumber
 * proposes the next order number, and DeletePO removes an order's detail rows unless any item has
 * already been received. GetOrderedQuantities and GetReceivedQuantities share one pattern: join
 * the order's detail rows to inventory, optionally keep only rows last received on a given day,
 * sort by one of four keys, and split each row's quantity into new or used. All methods query
 * through the single context field held by the instance.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Entity;
using System.Linq;
using StoreClasses.Models;
using Microsoft.SqlServer.Server;
using StoreClasses;


namespace StoreClasses
{
    /// <summary>
    /// Each instance holds its own context reference, so the same manager is used for both reads
    /// and the delete that calls SaveChanges; objects returned are plain wrappers, not tracked
    /// entities.
    /// </summary>
    public class PurchaseOrderManager
    {
        /// <summary>
        /// Chooses the orderby key in the two quantity queries; ReceivedDate sorts by the detail
        /// row's last received date, while the other three sort by inventory columns.
        /// </summary>
        public enum POSortBy { Name, Description, ItemID, ReceivedDate }
        /// <summary>
        /// Every method of this instance queries through this one context, so the context lives as
        /// long as the manager does.
        /// </summary>
        esc_v20Entities1 db = EntityUtility.getEntities();


        /// <summary>
        /// Projects every PO_Summary row into a PurchaseOrderWrapper, with no filter and no
        /// ordering, so the list follows whatever order the query returns.
        /// </summary>
        public List<PurchaseOrderWrapper> GetPurchaseOrders()
        {
            // Nullable dates fall back to the current time and nullable cost totals fall back to
            // 0, so the wrapper's dates and costs are never null; an order with no due date
            // therefore shows as due now.
            return (from z in db.PO_Summary select new PurchaseOrderWrapper() {
                PurchaseOrderID = z.PO_Number,
                OrderDate = z.DateTime ?? DateTime.Now,
                DueDate = z.Due_Date ?? DateTime.Now,
                Instructions = z.Instructions,
                LastModified = z.Last_Modified ?? DateTime.Now,
                Reference = z.Reference,
                ShipTo1 = z.ShipTo_1,
                ShipTo2 = z.ShipTo_2,
                ShipTo3 = z.ShipTo_3,
                ShipTo4 = z.ShipTo_4,
                ShipTo5 = z.ShipTo_5,
                ShipVia = z.Ship_Via,
                Status = z.Status,
                Terms = z.Terms,
                Cost = z.Total_Cost ?? 0,
                CostReceived = z.Total_Cost_Received ?? 0,
                 VendorID  = z.Vendor_Number,
            }).ToList();
           
        }

        /// <summary>
        /// Proposes an order number one above the highest in PO_Summary, or 1 when there is none.
        /// </summary>
        public int NextPONumber()
        {
            try
            {
                // Example: if the largest PO_Number is 1041 this returns 1042; gaps left by
                // deleted numbers are not reused because only the maximum is read.
                return db.PO_Summary.Max(z => z.PO_Number) + 1;
            }
            catch
            {
                // Max over an empty table cannot produce an int and throws, so an empty PO_Summary
                // lands here and numbering starts at 1; any other query failure also yields 1.
                return 1;
            }
        }
        /// <summary>
        /// Returns true when the detail rows were deleted and saved, and false when any item is
        /// partly received or when loading or saving fails.
        /// </summary>
        public bool DeletePO(int PONumber)
        {
            // The wrapper built from the order number supplies the Items list used for the
            // received check below; the deletion itself goes through this manager's context.
            PurchaseOrderWrapper wrap = new PurchaseOrderWrapper(PONumber);
            // Any item with QuantityReceived above 0 blocks the whole delete, so an order with
            // even one unit received keeps all its lines.
            if (wrap.Items.Where(z => z.QuantityReceived > 0).Count() > 0) return false;
            try
            {    
                // ToList materializes the matching rows first so their entity states can be
                // changed while looping; only PO_Details rows for this number are marked here.
                foreach (StoreClasses.Models.PO_Details detail in db.PO_Details.Where(z => z.PO_Number == PONumber).ToList())
                {
                    // Setting the state to Deleted queues a delete that runs only when SaveChanges
                    // is called below.
                    db.Entry(detail).State = EntityState.Deleted;
                }
                 // One SaveChanges sends all the queued deletes together; if the order has no
                 // detail rows nothing is deleted and the method still returns true.
                 db.SaveChanges();
                return true;
            }
            catch
            {
                // Exceptions from the query or the save are swallowed and reported only as false.
                return false;
            }
        }

        /// <summary>
        /// Lists the items on one order with the ordered quantity split by the Used flag; an empty
        /// list means no matching rows, while null means the query threw.
        /// </summary>
        public List<ItemSimple> GetOrderedQuantities(int PONumber, POSortBy sortby, DateTime? FilterDate)
        {
            try
            {
                List<ItemSimple> lst = new List<ItemSimple>();
                // A FilterDate keeps only detail rows whose LastDateReceived falls on the same
                // calendar day; without it every detail row of the order is returned.
                if (FilterDate != null)
                {
                    // The four cases cover every POSortBy value and differ only in the orderby
                    // key; a value outside the enum matches no case and an empty list is returned.
                    switch (sortby)
                    {
                        case POSortBy.Description:
                            // TruncateTime drops the time of day on both sides, so a filter at
                            // 14:30 matches rows received at 09:00 on that same day; rows whose
                            // LastDateReceived is null never equal the filter and are left out.
                            // The inner join also drops detail rows with no matching Inventory
                            // row.
                            IQueryable<ItemSimple> queryD = from PODetails in db.PO_Details
                                                            join Inv in db.Inventories
                                                            on PODetails.ItemNum equals Inv.ItemNum
                                                            orderby Inv.ItemDesc1
                                                            where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                            select new ItemSimple()
                                                            {
                                                                // Descriptive fields come from Inventory and the
                                                                // quantities from the detail row; example:
                                                                // Quan_Ordered 12 with Used false gives NewQuantity
                                                                // 12 and UsedQuantity 0, with Used true gives 0 and
                                                                // 12.
                                                                ItemID = Inv.ItemNum,
                                                                Category = Inv.Cat_ID,
                                                                Department = Inv.Dept_ID,
                                                                Description = Inv.ItemDesc1,
                                                                Description2 = Inv.ItemDesc2,
                                                                Name = Inv.ItemName,
                                                               NewQuantity = PODetails.Used ? 0 : (int )PODetails.Quan_Ordered,
                                                               UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                                                              };
                            // ToList runs the query against the database here, so any database
                            // error surfaces inside the try and becomes a null result.
                            lst.AddRange(queryD.ToList());
                            break;
                        case POSortBy.ItemID:
                            // Same filtered query sorted by inventory item number.
                            IQueryable<ItemSimple> queryItemID = from PODetails in db.PO_Details
                                                                 join Inv in db.Inventories
                                                                 on PODetails.ItemNum equals Inv.ItemNum
                                                                 orderby Inv.ItemNum
                                                                 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                              select new ItemSimple()
                            {
                                // A null Quan_Ordered becomes 0 in whichever of the two quantities
                                // applies, so a line with no ordered quantity contributes 0 to
                                // both.
                                ItemID = Inv.ItemNum,
                                Category = Inv.Cat_ID,
                                Department = Inv.Dept_ID,
                                Description = Inv.ItemDesc1,
                                Description2 = Inv.ItemDesc2,
                                Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                            };
                            lst.AddRange(queryItemID.ToList());
                            break;
                        case POSortBy.Name:
                            // Same filtered query sorted by inventory item name.
                            IQueryable<ItemSimple> queryName = from PODetails in db.PO_Details
                                                               join Inv in db.Inventories
                                                               on PODetails.ItemNum equals Inv.ItemNum
                                                               orderby Inv.ItemName
                                                               where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                select new ItemSimple()
                                                              {
                                                                  ItemID = Inv.ItemNum,
                                                                  Category = Inv.Cat_ID,
                                                                  Department = Inv.Dept_ID,
                                                                  Description = Inv.ItemDesc1,
                                                                  Description2 = Inv.ItemDesc2,
                                                                  Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                            };
                            lst.AddRange(queryName.ToList());
                            break;
                        case POSortBy.ReceivedDate:
                            // Under the date filter every row is from one day, so sorting by
                            // LastDateReceived orders the rows by time of day.
                            IQueryable<ItemSimple> queryDate = from PODetails in db.PO_Details
                                                               join Inv in db.Inventories
                                                               on PODetails.ItemNum equals Inv.ItemNum
                                                               orderby PODetails.LastDateReceived
                                                               where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                               select new ItemSimple()
                                                               {
                                                                   ItemID = Inv.ItemNum,
                                                                   Category = Inv.Cat_ID,
                                                                   Department = Inv.Dept_ID,
                                                                   Description = Inv.ItemDesc1,
                                                                   Description2 = Inv.ItemDesc2,
                                                                   Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                            };
                            lst.AddRange(queryDate.ToList());
                            break;
                    }
                    // Returning here keeps the unfiltered switch below from adding the order's
                    // other rows to the filtered list.
                    return lst;
                }
                // Unfiltered path: the same four sort options, with only the order number in the
                // where clause, so every detail row joined to inventory is returned.
                switch (sortby)
                {
                    case POSortBy.Description:
                        // Sorts by the first inventory description.
                        IQueryable<ItemSimple> queryD = from PODetails in db.PO_Details
                                                        join Inv in db.Inventories
                                                        on PODetails.ItemNum equals Inv.ItemNum
                                                        orderby Inv.ItemDesc1
                                                        where PODetails.PO_Number == PONumber
                                                        select new ItemSimple()
                                                        {
                                                            // Exactly one of NewQuantity and UsedQuantity
                                                            // carries the ordered amount and the other is 0, so
                                                            // their sum is the line's ordered quantity.
                                                            ItemID = Inv.ItemNum,
                                                            Category = Inv.Cat_ID,
                                                            Department = Inv.Dept_ID,
                                                            Description = Inv.ItemDesc1,
                                                            Description2 = Inv.ItemDesc2,
                                                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                        };
                        lst.AddRange(queryD.ToList());
                        break;
                    case POSortBy.ItemID:
                        // Sorts by inventory item number.
                        IQueryable<ItemSimple> queryItemID = from PODetails in db.PO_Details
                                                             join Inv in db.Inventories
                                                             on PODetails.ItemNum equals Inv.ItemNum
                                                             orderby Inv.ItemNum
                                                             where PODetails.PO_Number == PONumber
                                                          select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                        };
                        lst.AddRange(queryItemID.ToList());
                        break;
                    case POSortBy.Name:
                        // Sorts by inventory item name.
                        IQueryable<ItemSimple> queryName = from PODetails in db.PO_Details
                                                           join Inv in db.Inventories
                                                           on PODetails.ItemNum equals Inv.ItemNum
                                                           orderby Inv.ItemName
                                                           where PODetails.PO_Number == PONumber
                                                          select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                        };
                        lst.AddRange(queryName.ToList());
                        break;
                    case POSortBy.ReceivedDate:
                        // Sorts by the detail row's LastDateReceived across all days, so lines
                        // with different receipt days are ordered chronologically.
                        IQueryable<ItemSimple> queryDate = from PODetails in db.PO_Details
                                                              join Inv in db.Inventories
                                                              on PODetails.ItemNum equals Inv.ItemNum
                                                              orderby PODetails.LastDateReceived
                                                              where PODetails.PO_Number == PONumber
                                                           select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Ordered ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Ordered ?? 0) : 0,
                        };
                        lst.AddRange(queryDate.ToList());
                        break;
                }
                // The list may be empty when the order has no detail rows or none join to
                // inventory.
                return lst;
            }
            catch
            {
                // Any failure returns null rather than an empty list, so callers must check for
                // null before using the result.
                return null;
            }
        }


        /// <summary>
        /// Mirrors GetOrderedQuantities with the same filter, join, sort options and
        /// null-on-failure result, but the quantities are taken from Quan_Received instead of
        /// Quan_Ordered.
        /// </summary>
        public List<ItemSimple> GetReceivedQuantities(int PONumber, POSortBy sortby, DateTime? FilterDate)
        {
            try
            {
                List<ItemSimple> lst = new List<ItemSimple>();
                // With a FilterDate only rows last received on that calendar day are kept;
                // otherwise all detail rows of the order are returned.
                if (FilterDate != null)
                {
                    switch (sortby)
                    {
                        case POSortBy.Description:
                            // Same-day match through TruncateTime on both sides, inner join to
                            // Inventory, sorted by the first description.
                            IQueryable<ItemSimple> queryD = from PODetails in db.PO_Details
                                                            join Inv in db.Inventories
                                                            on PODetails.ItemNum equals Inv.ItemNum
                                                            orderby Inv.ItemDesc1
                                                            where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                           select new ItemSimple()
                                                            {
                                                                // Example: Quan_Received 5 with Used false gives
                                                                // NewQuantity 5 and UsedQuantity 0; with Used true
                                                                // gives 0 and 5; a null Quan_Received gives 0 in
                                                                // both.
                                                                ItemID = Inv.ItemNum,
                                                                Category = Inv.Cat_ID,
                                                                Department = Inv.Dept_ID,
                                                                Description = Inv.ItemDesc1,
                                                                Description2 = Inv.ItemDesc2,
                                                                Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                            };
                            lst.AddRange(queryD.ToList());
                            break;
                        case POSortBy.ItemID:
                            // Same filtered received-quantity query sorted by inventory item
                            // number.
                            IQueryable<ItemSimple> queryItemID = from PODetails in db.PO_Details
                                                                 join Inv in db.Inventories
                                                                 on PODetails.ItemNum equals Inv.ItemNum
                                                                 orderby Inv.ItemNum
                                                                 where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                              select new ItemSimple()
                            {
                                ItemID = Inv.ItemNum,
                                Category = Inv.Cat_ID,
                                Department = Inv.Dept_ID,
                                Description = Inv.ItemDesc1,
                                Description2 = Inv.ItemDesc2,
                                Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                            };
                            lst.AddRange(queryItemID.ToList());
                            break;
                        case POSortBy.Name:
                            // Same filtered received-quantity query sorted by inventory item name.
                            IQueryable<ItemSimple> queryName = from PODetails in db.PO_Details
                                                               join Inv in db.Inventories
                                                               on PODetails.ItemNum equals Inv.ItemNum
                                                               orderby Inv.ItemName
                                                               where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                              select new ItemSimple()
                            {
                                ItemID = Inv.ItemNum,
                                Category = Inv.Cat_ID,
                                Department = Inv.Dept_ID,
                                Description = Inv.ItemDesc1,
                                Description2 = Inv.ItemDesc2,
                                Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                            };
                            lst.AddRange(queryName.ToList());
                            break;
                        case POSortBy.ReceivedDate:
                            // With every row on one day, sorting by LastDateReceived orders the
                            // receipts by time of day.
                            IQueryable<ItemSimple> queryDate = from PODetails in db.PO_Details
                                                               join Inv in db.Inventories
                                                               on PODetails.ItemNum equals Inv.ItemNum
                                                               orderby PODetails.LastDateReceived
                                                               where PODetails.PO_Number == PONumber && DbFunctions.TruncateTime(PODetails.LastDateReceived) == DbFunctions.TruncateTime(FilterDate.Value)
                                                               select new ItemSimple()
                                                               {
                                                                   ItemID = Inv.ItemNum,
                                                                   Category = Inv.Cat_ID,
                                                                   Department = Inv.Dept_ID,
                                                                   Description = Inv.ItemDesc1,
                                                                   Description2 = Inv.ItemDesc2,
                                                                   Name = Inv.ItemName,
                                NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                                UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                            };
                            lst.AddRange(queryDate.ToList());
                            break;
                    }
                    // Returning here keeps the filtered result separate from the unfiltered query
                    // below.
                    return lst;
                }
                // Unfiltered path: all detail rows of the order joined to inventory, sorted by the
                // chosen key; an enum value outside the four cases gives an empty list.
                switch (sortby)
                {
                    case POSortBy.Description:
                        // Sorts by the first inventory description.
                        IQueryable<ItemSimple> queryD = from PODetails in db.PO_Details
                                                        join Inv in db.Inventories
                                                        on PODetails.ItemNum equals Inv.ItemNum
                                                        orderby Inv.ItemDesc1
                                                        where PODetails.PO_Number == PONumber
                                                      select new ItemSimple()
                        {
                            // The received amount lands in exactly one of the two quantities
                            // according to the Used flag, so their sum is the line's received
                            // quantity.
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                        };
                        lst.AddRange(queryD.ToList());
                        break;
                    case POSortBy.ItemID:
                        // Sorts by inventory item number.
                        IQueryable<ItemSimple> queryItemID = from PODetails in db.PO_Details
                                                             join Inv in db.Inventories
                                                             on PODetails.ItemNum equals Inv.ItemNum
                                                             orderby Inv.ItemNum
                                                             where PODetails.PO_Number == PONumber 
                                                          select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                        };
                        lst.AddRange(queryItemID.ToList());
                        break;
                    case POSortBy.Name:
                        // Sorts by inventory item name.
                        IQueryable<ItemSimple> queryName = from PODetails in db.PO_Details
                                                           join Inv in db.Inventories
                                                           on PODetails.ItemNum equals Inv.ItemNum
                                                           orderby Inv.ItemName
                                                           where PODetails.PO_Number == PONumber
                                                         select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                        };
                        lst.AddRange(queryName.ToList());
                        break;
                    case POSortBy.ReceivedDate:
                        // Sorts by LastDateReceived across all days; rows never received have a
                        // null date and still appear because no date filter applies here.
                        IQueryable<ItemSimple> queryDate = from PODetails in db.PO_Details
                                                           join Inv in db.Inventories
                                                           on PODetails.ItemNum equals Inv.ItemNum
                                                           orderby PODetails.LastDateReceived
                                                           where PODetails.PO_Number == PONumber
                                                          select new ItemSimple()
                        {
                            ItemID = Inv.ItemNum,
                            Category = Inv.Cat_ID,
                            Department = Inv.Dept_ID,
                            Description = Inv.ItemDesc1,
                            Description2 = Inv.ItemDesc2,
                            Name = Inv.ItemName,
                            NewQuantity = PODetails.Used ? 0 : (int)(PODetails.Quan_Received ?? 0),
                            UsedQuantity = PODetails.Used ? (int)(PODetails.Quan_Received ?? 0) : 0,
                        };
                        lst.AddRange(queryDate.ToList());
                        break;
                }
                // An empty list means the order has no detail rows that join to inventory.
                return lst;
            }
            catch (Exception)
            {
                // Every exception, including a failure to reach the database, becomes null,
                // matching GetOrderedQuantities.
                return null;
            }
        }
    }
}

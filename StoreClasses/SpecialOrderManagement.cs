/*
 * Reads special orders from the entity context and returns them as SpecialOrderWrapper lists, with
 * the item's new and used stock counts attached. The first four methods share one pattern: an
 * inner join of SpecialOrders to Inventories on ItemNum, a where clause built on Status "O", an
 * identical projection, and ToList. GetSpecialOrders instead adds optional filters from a
 * SpecialOrderFilter to an unjoined query, then fills the stock counts with separate lookups per
 * row. All methods are static and no state is kept between calls.
 */
using StoreClasses.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// Holds only static query methods; each one gets its context from EntityUtility.getEntities,
    /// and the class keeps no fields.
    /// </summary>
    public class SpecialOrderManagement
    {
        /// <summary>
        /// Returns status "O" orders whose item has any stock, new or used, regardless of whether
        /// the order itself is for a used copy. Example: an order with Used true, for an item with
        /// In_Stock 2 and Used_In_Stock 0, is returned here but not by
        /// GetOpenSpecialOrdersStockBased(true).
        /// </summary>
        public static List<SpecialOrderWrapper> GetOpenSpecialOrdersInStockAnyCondition()
        {
            var entities = EntityUtility.getEntities();
            // An inner join, so an order whose ItemNum has no Inventory row is dropped here, while
            // GetSpecialOrders keeps such orders.
            var results = from specialorders in entities.SpecialOrders
                          join items in entities.Inventories on specialorders.ItemNum equals items.ItemNum
                          where specialorders.Status == "O" && (items.In_Stock > 0 || items.Used_In_Stock > 0)
                          select new SpecialOrderWrapper {

                              // The projection renames columns, for example CustNum to CustomerID,
                              // Quan to QuantityOrdered and DateTime to SpecialOrderDate. The same
                              // mapping is repeated in every method, so a new column must be added
                              // to each copy. Used_In_Stock is nullable and becomes 0 in
                              // UsedQuantity, while In_Stock is copied as is.
                              ActualFillDate = specialorders.ActualFillDate,
                              AmountPaid = specialorders.AmountPaid,
                              Used = specialorders.Used,
                              CustomerID = specialorders.CustNum,
                              InvoiceNumberOrdered = specialorders.InvNumOrdered,
                              InvoiceNumberPaidInFull = specialorders.InvNumPIF,
                              ItemID = specialorders.ItemNum,
                              Preorder = specialorders.Preorder,
                              PurchaseOrderID = specialorders.PO_Number,
                              QuantityOrdered = specialorders.Quan,
                              ScheduledFillDate = specialorders.ScheduledFillDate,
                              SpecialOrderDate = specialorders.DateTime,
                              SpecialOrderID = specialorders.SpecialOrderID,
                              Status = specialorders.Status,
                              TotalPrice = specialorders.TotalPrice,
                              ItemName = items.ItemName,
                              NewQuantity = items.In_Stock,
                              UsedQuantity = items.Used_In_Stock ?? 0
                          };

            // ToList runs the query against the database here, so callers receive materialized
            // rows rather than a deferred query.
            return results.ToList();
        }

        /// <summary>
        /// Uses the same join and projection without any stock condition, so open orders for items
        /// with zero stock are included as well.
        /// </summary>
        public static List<SpecialOrderWrapper> GetOpenSpecialOrders()
        {
            var entities = EntityUtility.getEntities();
            var results = from specialorders in entities.SpecialOrders
                          join items in entities.Inventories on specialorders.ItemNum equals items.ItemNum
                          where specialorders.Status == "O"
                          select new SpecialOrderWrapper {

                              ActualFillDate = specialorders.ActualFillDate,
                              AmountPaid = specialorders.AmountPaid,
                              Used = specialorders.Used,
                              CustomerID = specialorders.CustNum,
                              InvoiceNumberOrdered = specialorders.InvNumOrdered,
                              InvoiceNumberPaidInFull = specialorders.InvNumPIF,
                              ItemID = specialorders.ItemNum,
                              Preorder = specialorders.Preorder,
                              PurchaseOrderID = specialorders.PO_Number,
                              QuantityOrdered = specialorders.Quan,
                              ScheduledFillDate = specialorders.ScheduledFillDate,
                              SpecialOrderDate = specialorders.DateTime,
                              SpecialOrderID = specialorders.SpecialOrderID,
                              Status = specialorders.Status,
                              TotalPrice = specialorders.TotalPrice,
                              ItemName = items.ItemName,
                              NewQuantity = items.In_Stock,
                              UsedQuantity = items.Used_In_Stock ?? 0
                          };
            return results.ToList();
        }

        /// <summary>
        /// Narrows the open orders to one customer. The match on CustNum is written as a
        /// case-insensitive comparison under the current culture, while GetSpecialOrders compares
        /// CustNum with plain ==.
        /// </summary>
        public static List<SpecialOrderWrapper> GetOpenSpecialOrdersForCustomer(string CustomerID)
        { 
            var entities = EntityUtility.getEntities();
            var results = from specialorders in entities.SpecialOrders
                          join items in entities.Inventories on specialorders.ItemNum equals items.ItemNum
                          where specialorders.Status == "O" && specialorders.CustNum.Equals(CustomerID, StringComparison.CurrentCultureIgnoreCase)
                          select new SpecialOrderWrapper
                          {

                              ActualFillDate = specialorders.ActualFillDate,
                              AmountPaid = specialorders.AmountPaid,
                              Used = specialorders.Used,
                              CustomerID = specialorders.CustNum,
                              InvoiceNumberOrdered = specialorders.InvNumOrdered,
                              InvoiceNumberPaidInFull = specialorders.InvNumPIF,
                              ItemID = specialorders.ItemNum,
                              Preorder = specialorders.Preorder,
                              PurchaseOrderID = specialorders.PO_Number,
                              QuantityOrdered = specialorders.Quan,
                              ScheduledFillDate = specialorders.ScheduledFillDate,
                              SpecialOrderDate = specialorders.DateTime,
                              SpecialOrderID = specialorders.SpecialOrderID,
                              Status = specialorders.Status,
                              TotalPrice = specialorders.TotalPrice,
                              ItemName = items.ItemName,
                              NewQuantity = items.In_Stock,
                              UsedQuantity = items.Used_In_Stock ?? 0
                          };
            return results.ToList();
        }

        /// <summary>
        /// Splits open orders by whether stock of the order's own condition is on hand. An order
        /// with Used false needs In_Stock above 0, and an order with Used true needs Used_In_Stock
        /// above 0. InStock true returns the orders that pass this test and false returns those
        /// that fail it. Example: an order with Used false, In_Stock 0 and Used_In_Stock 5 fails,
        /// so it appears only in the false result.
        /// </summary>
        public static List<SpecialOrderWrapper> GetOpenSpecialOrdersStockBased(bool InStock)
        {
            var entities = EntityUtility.getEntities();


            if (InStock)
            {
                // Each stock column is paired with the order's Used flag, so stock of the other
                // condition never makes an order count as in stock.
                var results = from specialorders in entities.SpecialOrders
                         join items in entities.Inventories on specialorders.ItemNum equals items.ItemNum
                         where specialorders.Status == "O" && 
                                ((items.In_Stock > 0 && !specialorders.Used) ||
                                (items.Used_In_Stock > 0 && specialorders.Used))
                         select new SpecialOrderWrapper
                         {
                             ActualFillDate = specialorders.ActualFillDate,
                             AmountPaid = specialorders.AmountPaid,
                             Used = specialorders.Used,
                             CustomerID = specialorders.CustNum,
                             InvoiceNumberOrdered = specialorders.InvNumOrdered,
                             InvoiceNumberPaidInFull = specialorders.InvNumPIF,
                             ItemID = specialorders.ItemNum,
                             Preorder = specialorders.Preorder,
                             PurchaseOrderID = specialorders.PO_Number,
                             QuantityOrdered = specialorders.Quan,
                             ScheduledFillDate = specialorders.ScheduledFillDate,
                             SpecialOrderDate = specialorders.DateTime,
                             SpecialOrderID = specialorders.SpecialOrderID,
                             Status = specialorders.Status,
                             TotalPrice = specialorders.TotalPrice,
                             ItemName = items.ItemName,
                             NewQuantity = items.In_Stock,
                             UsedQuantity = items.Used_In_Stock ?? 0
                         };
                return results.ToList();
            }
            else 
            {
                // This branch negates the condition of the InStock branch, so both must be changed
                // together to keep the two results consistent.
                var results = from specialorders in entities.SpecialOrders
                        join items in entities.Inventories on specialorders.ItemNum equals items.ItemNum
                        where specialorders.Status == "O" &&
                        !((items.In_Stock > 0 && !specialorders.Used) ||
                        (items.Used_In_Stock > 0 && specialorders.Used))
                        select new SpecialOrderWrapper
                        {
                            ActualFillDate = specialorders.ActualFillDate,
                            AmountPaid = specialorders.AmountPaid,
                            Used = specialorders.Used,
                            CustomerID = specialorders.CustNum,
                            InvoiceNumberOrdered = specialorders.InvNumOrdered,
                            InvoiceNumberPaidInFull = specialorders.InvNumPIF,
                            ItemID = specialorders.ItemNum,
                            Preorder = specialorders.Preorder,
                            PurchaseOrderID = specialorders.PO_Number,
                            QuantityOrdered = specialorders.Quan,
                            ScheduledFillDate = specialorders.ScheduledFillDate,
                            SpecialOrderDate = specialorders.DateTime,
                            SpecialOrderID = specialorders.SpecialOrderID,
                            Status = specialorders.Status,
                            TotalPrice = specialorders.TotalPrice,
                            ItemName = items.ItemName,
                            NewQuantity = items.In_Stock,
                            UsedQuantity = items.Used_In_Stock ?? 0
                        };
                return results.ToList();
            }
        }

        /// <summary>
        /// Builds a query from the fields of Filter, applying each one only when it is set. A
        /// string field is skipped when it equals "", and a nullable field is skipped when it has
        /// no value. Set filters combine with AND: CustomerID "C1" and Status "O", with the rest
        /// unset, yields the status "O" orders of customer C1. No join is made, so orders without
        /// an Inventory row are returned too.
        /// </summary>
        public static List<SpecialOrderWrapper> GetSpecialOrders(SpecialOrderFilter Filter)
        {
            var db = EntityUtility.getEntities();
            List<SpecialOrderWrapper> toreturn = new List<SpecialOrderWrapper>();
            // The where true clause only gives a starting IQueryable that each filter below wraps
            // by reassignment; no query runs until ToList further down.
            var order = from z in db.SpecialOrders
                        where true
                        select z;

            // Each reassignment adds another where clause to the previous query. Because every
            // clause is an AND, the order in which they are added does not change the result.
            if (Filter.CustomerID != "") order = from z in order
                                                 where z.CustNum == Filter.CustomerID
                                                 select z;
            if (Filter.ItemID != "") order = from z in order
                                             where z.ItemNum == Filter.ItemID
                                             select z;
            // Preorder and Used are compared only after HasValue is checked, so an unset filter
            // never narrows the query.
            if (Filter.Preorder.HasValue) order = from z in order
                                                  where z.Preorder == Filter.Preorder
                                                  select z;
            if (Filter.Status != "") order = from z in order
                                             where z.Status == Filter.Status
                                             select z;
            if (Filter.Used.HasValue) order = from z in order
                                              where z.Used == Filter.Used
                                              select z;

            // The projection leaves the stock counts at their defaults for the two passes below to
            // fill. ItemName is not set anywhere in this method.
            var results = (from z in order
                          select new SpecialOrderWrapper
                          {
                              ActualFillDate = z.ActualFillDate,
                              AmountPaid = z.AmountPaid,
                              Used = z.Used,
                              CustomerID = z.CustNum,
                              InvoiceNumberOrdered = z.InvNumOrdered,
                              InvoiceNumberPaidInFull = z.InvNumPIF,
                              ItemID = z.ItemNum,
                              Preorder = z.Preorder,
                              PurchaseOrderID = z.PO_Number,
                              QuantityOrdered = z.Quan,
                              ScheduledFillDate = z.ScheduledFillDate,
                              SpecialOrderDate = z.DateTime,
                              SpecialOrderID = z.SpecialOrderID,
                              Status = z.Status,
                              TotalPrice = z.TotalPrice
                          }).ToList();
            results.ForEach(z =>
            {
                // Runs one Inventory query per result row, and a second pass below runs another,
                // so N orders cost 2N extra round trips. An order whose ItemID has no Inventory row
                // gets a count of 0.
                z.NewQuantity = db.Inventories.Where(y => y.ItemNum == z.ItemID).Select(y => y.In_Stock).FirstOrDefault();
            });
            results.ForEach(z => {
                // FirstOrDefault yields null both when no Inventory row matches and when the row's
                // Used_In_Stock is null, and ?? 0 turns either case into 0.
                z.UsedQuantity = db.Inventories.Where(y => y.ItemNum == z.ItemID).Select(y => y.Used_In_Stock).FirstOrDefault() ?? 0;
            });
            // The list is returned fully populated, with both count passes already run against the
            // database.
            return results;
        }
    }
}

/*
 * Carries a purchase order as plain properties. The parameterless constructor gives an empty
 * order. The PONumber constructor reads the PO_Summary header and the PO_Details lines through one
 * context and copies them in, replacing a null date with the current time and a null total with 0.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// A purchase order: its PO_Summary header and, when loaded by number, its PO_Details lines.
    /// </summary>
    public class PurchaseOrderWrapper
    {
        public int PurchaseOrderID { get; set; }
        public DateTime OrderDate { get; set; }
        public DateTime DueDate { get; set; }
        public DateTime LastModified { get; set; }
        public string Instructions { get; set; }
        public string Reference { get; set; }
        public string ShipTo1 { get; set; }
        public string ShipTo2 { get; set; }
        public string ShipTo3 { get; set; }
        public string ShipTo4 { get; set; }
        public string ShipTo5 { get; set; }
        public string ShipVia { get; set; }
        public string Status { get; set; }
        public string Terms { get; set; }
        public string VendorID { get; set; }
        public decimal Cost { get; set; }
        public decimal CostReceived { get; set; }
        public List<PurchaseOrderItem> Items { get; set; }

        /// <summary>
        /// Items starts as an empty list, so callers can add to it or enumerate it without a null
        /// check.
        /// </summary>
        public PurchaseOrderWrapper()
        {
            Items = new List<PurchaseOrderItem>();
        }

        /// <summary>
        /// Loads the order's header (when there is one) and its lines. Missing dates read as now and
        /// missing totals as 0, as in PurchaseOrderManager.GetPurchaseOrders.
        /// </summary>
        public PurchaseOrderWrapper(int PONumber) : this()
        {
            var db = EntityUtility.getEntities();
            // Set even when no header row exists, so the wrapper always reports the requested
            // number.
            PurchaseOrderID = PONumber;
            var z = db.PO_Summary.FirstOrDefault(y => y.PO_Number == PONumber);
            // With no header row, the header properties keep their defaults: DateTime.MinValue
            // dates, null strings and 0 totals. The lines are still loaded.
            if (z != null)
            {
                // A missing date becomes the time of loading, so two loads of the same order can
                // show different dates.
                OrderDate = z.DateTime ?? DateTime.Now;
                DueDate = z.Due_Date ?? DateTime.Now;
                LastModified = z.Last_Modified ?? DateTime.Now;
                Instructions = z.Instructions;
                Reference = z.Reference;
                ShipTo1 = z.ShipTo_1;
                ShipTo2 = z.ShipTo_2;
                ShipTo3 = z.ShipTo_3;
                ShipTo4 = z.ShipTo_4;
                ShipTo5 = z.ShipTo_5;
                ShipVia = z.Ship_Via;
                Status = z.Status;
                Terms = z.Terms;
                VendorID = z.Vendor_Number;
                Cost = z.Total_Cost ?? 0;
                CostReceived = z.Total_Cost_Received ?? 0;
            }
            // Lines come back ordered by LineNum. ToList runs the query first, so the mapping into
            // PurchaseOrderItem happens in memory, with null ordered or received quantities read
            // as 0.
            Items = db.PO_Details.Where(y => y.PO_Number == PONumber).OrderBy(y => y.LineNum).ToList().Select(y => new PurchaseOrderItem()
            {
                ItemID = y.ItemNum,
                LineNumber = y.LineNum,
                Used = y.Used,
                CostPer = y.CostPer,
                QuantityOrdered = y.Quan_Ordered ?? 0,
                QuantityReceived = y.Quan_Received ?? 0,
                VendorPartNumber = y.Vendor_Part_Number,
                LastDateReceived = y.LastDateReceived
            }).ToList();
        }
    }

    /// <summary>
    /// One line of a purchase order (a PO_Details row).
    /// </summary>
    public class PurchaseOrderItem
    {
        public string ItemID { get; set; }
        public int LineNumber { get; set; }
        public bool Used { get; set; }
        public decimal CostPer { get; set; }
        public double QuantityOrdered { get; set; }
        public double QuantityReceived { get; set; }
        public string VendorPartNumber { get; set; }
        public DateTime LastDateReceived { get; set; }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// A return to a vendor: its Ret_Summary header and, when loaded by number, its Ret_Details
    /// lines with the items' names.
    /// </summary>
    public class VendorReturnWrapper
    {
        public int VendorReturnID { get; set; }
        public DateTime DateCreated { get; set; }
        public DateTime DateReturned { get; set; }
        public DateTime LastModified { get; set; }
        public string Instructions { get; set; }
        public string Reference { get; set; }
        public string ShipTo1 { get; set; }
        public string ShipTo2 { get; set; }
        public string ShipTo3 { get; set; }
        public string ShipTo4 { get; set; }
        public string ShipTo5 { get; set; }
        public string ShipVia { get; set; }
        /// <summary>
        /// "O" open, "C" closed.
        /// </summary>
        public string Status { get; set; }
        public string Terms { get; set; }
        public string VendorID { get; set; }
        public decimal Cost { get; set; }
        public decimal CostAccepted { get; set; }
        public List<VendorReturnItem> Items { get; set; }

        public VendorReturnWrapper()
        {
            Items = new List<VendorReturnItem>();
        }

        /// <summary>
        /// Loads the return's header and lines. Missing dates read as now and missing totals as 0,
        /// as in VendorReturnManager.GetVendorReturns.
        /// </summary>
        public VendorReturnWrapper(int VendorReturnID) : this()
        {
            var db = EntityUtility.getEntities();
            this.VendorReturnID = VendorReturnID;
            var z = db.Ret_Summary.FirstOrDefault(y => y.Ret_Number == VendorReturnID);
            if (z != null)
            {
                DateCreated = z.DateTime ?? DateTime.Now;
                DateReturned = z.Ret_Date ?? DateTime.Now;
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
                CostAccepted = z.Total_Cost_Accepted ?? 0;
            }
            Items = (from d in db.Ret_Details
                     join i in db.Inventories on d.ItemNum equals i.ItemNum into inv
                     from i in inv.DefaultIfEmpty()
                     where d.Ret_Number == VendorReturnID
                     orderby d.LineNum
                     select new { d, i.ItemName, i.ItemDesc1 }).ToList().Select(y => new VendorReturnItem()
                     {
                         ItemID = y.d.ItemNum,
                         Name = y.ItemName,
                         Description = y.ItemDesc1,
                         VendorPartNumber = y.d.Vendor_Part_Number,
                         Used = y.d.Used,
                         QuantityReturned = (decimal)(y.d.Quan_Returned ?? 0),
                         QuantityAccepted = (decimal)(y.d.Quan_Accepted ?? 0),
                         CostPer = y.d.CostPer
                     }).ToList();
        }
    }

    /// <summary>
    /// One line of a vendor return (a Ret_Details row).
    /// </summary>
    public class VendorReturnItem
    {
        public string ItemID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string VendorPartNumber { get; set; }
        public bool Used { get; set; }
        public decimal QuantityReturned { get; set; }
        /// <summary>
        /// How many the vendor has accepted; a return with any accepted line cannot be deleted.
        /// </summary>
        public decimal QuantityAccepted { get; set; }
        public decimal CostPer { get; set; }
    }
}

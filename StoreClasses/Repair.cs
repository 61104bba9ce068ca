/*
 * Holds a repair job in memory, derives a status label and estimated tax from its fields and
 * parts, and writes it back through Entity Framework. The tax methods read each part's tax flags
 * through ItemWrapper and take the rates from the StoreWrapper they are given. SaveOrUpdate copies
 * the scalar fields onto a Models.Repair row and then replaces that repair's part rows.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using StoreClasses.Models;
using System.Data.Entity;

namespace StoreClasses
{
    public class Repair
    {
        /// <summary>
        /// Taken once per Repair instance, so every query, delete and SaveChanges in SaveOrUpdate
        /// runs through this one context.
        /// </summary>
        private esc_v20Entities1 db = EntityUtility.getEntities();

        public int RepairID { get; set; }
        public string CustomerID { get; set; }
        public decimal? Estimate { get; set; }
        public decimal? Deposit { get; set; }
        public string Status;
        public string StatusDisplay
        {
            get 
            {
                // Only "C", "D" and "E" have their own labels; any other code, including null or
                // lowercase, shows as "Finalized".
                switch (Status)
                {
                    case "C": return "Canceled";
                    case "D": return "Deposit";
                    case "E": return "Estimate";
                    default:  return "Finalized";
                }
            }
        }
        public decimal? FinalPrice { get; set; }
        public string TechnicianID { get; set; }
        public DateTime DateInitiated { get; set; }
        public DateTime? LastModified { get; set; }
        public DateTime? DateOfEstimate { get; set; }
        public DateTime? DateFinalized { get; set; }
        public int? DepositInvoiceNumber { get; set; }
        public int? FinalizationInvoiceNumber { get; set; }
        public string SerialNumber { get; set; }
        public string Description { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }

        public List<RepairItem> Items;
        public List<RepairNotes> Notes;

        /// <summary>
        /// Returns empty when Items is null or no part carries a tax flag, and the rate as a
        /// percent when exactly one of the three flags appears across all parts; otherwise it
        /// returns "(Various)", even when a single part carries two flags. Example: only Tax1 set
        /// and TaxRates[0] of 0.0825 gives 8.25, shown as "(8.25%)".
        /// </summary>
        public string EstimateTaxRateString(StoreWrapper Settings)
        {
            if (Items == null) return "";

            List<ItemWrapper> items = Items.Select(z => new ItemWrapper(z.ItemID, null)).ToList();

            bool a = items.Any(z => z.Tax1);
            bool b = items.Any(z => z.Tax2);
            bool c = items.Any(z => z.Tax3);

            if (!(a || b || c)) return "";

            if (a && !b && !c)
                return "(" + (Math.Round(Settings.TaxRates[0] * 100, 3)).ToString() + "%)";

            if (!a && b && !c)
                return "(" + (Math.Round(Settings.TaxRates[1] * 100, 3)).ToString() + "%)";

            if (!a && !b && c)
                return "(" + (Math.Round(Settings.TaxRates[2] * 100, 3)).ToString() + "%)";

            return "(Various)";
        }

        /// <summary>
        /// Each tax on each part is rounded to cents before it is added, so the total can be a cent
        /// or two off the tax on the summed prices. Returns null both when Items is null and when
        /// anything in the loop throws.
        /// </summary>
        public decimal? GetEstimatedTax(StoreWrapper Settings)
        {
            try
            {
                if (Items == null) return null;

                decimal t = 0;
                foreach (RepairItem ii in Items)
                {
                    ItemWrapper i = new ItemWrapper(ii.ItemID, null);

                    // Math.Round on decimal rounds halves to even, so adding .0049 first rounds up
                    // any remainder above a hundredth of a cent: 10.00 at 0.0825 is 0.825, which
                    // gives 0.82 in the branch below but 0.8299, hence 0.83, here.
                    if (Settings.RoundUpTax)
                    {
                        if (i.Tax1) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[0] + (decimal).0049, 2);
                        if (i.Tax2) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[1] + (decimal).0049, 2);
                        if (i.Tax3) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[2] + (decimal).0049, 2);
                    }
                    else
                    {
                        if (i.Tax1) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[0], 2);
                        if (i.Tax2) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[1], 2);
                        if (i.Tax3) t += Math.Round(ii.Price * (decimal)Settings.TaxRates[2], 2);
                    }
                }

                return t;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Inserts or updates the repair row and then, when Items is set, replaces its parts; it
        /// returns false on any exception and never writes Notes. The repair row is committed by
        /// its own SaveChanges first, so false can follow a saved repair row whose old parts are
        /// still in place.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                bool updated = false;

                // A RepairID of 0 or less, or one with no matching row, falls through to the
                // insert below, and the new row keeps that RepairID.
                if (RepairID > 0)
                {
                    if (db.Repairs.Any(z => z.RepairID == RepairID))
                    {
                        Models.Repair I = db.Repairs.First(z => z.RepairID == RepairID);

                        I.CustNum = CustomerID;
                        I.DateFinalized = DateFinalized;
                        I.DateInitiated = DateInitiated;
                        I.DateOfEstimate = DateOfEstimate;
                        I.Deposit = Deposit;
                        I.DepositInvoiceNumber = DepositInvoiceNumber;
                        I.Description = Description;
                        I.EstimatedCost = Estimate;
                        I.FinalCost = FinalPrice;
                        I.FinalizationInvoiceNumber = FinalizationInvoiceNumber;
                        I.First_Name = FirstName;
                        I.LastModified = LastModified;
                        I.Last_Name = LastName;
                        I.SerialNumber = SerialNumber;
                        I.Status = Status;
                        I.TechnicianID = TechnicianID;

                        db.Entry(I).State = EntityState.Modified;

                        db.SaveChanges();

                        updated = true;
                    }
                }

                if (!updated)
                {
                    Models.Repair i2 = new Models.Repair();

                    i2.RepairID = RepairID;
                    i2.CustNum = CustomerID;
                    i2.DateFinalized = DateFinalized;
                    i2.DateInitiated = DateInitiated;
                    i2.DateOfEstimate = DateOfEstimate;
                    i2.Deposit = Deposit;
                    i2.DepositInvoiceNumber = DepositInvoiceNumber;
                    i2.Description = Description;
                    i2.EstimatedCost = Estimate;
                    i2.FinalCost = FinalPrice;
                    i2.FinalizationInvoiceNumber = FinalizationInvoiceNumber;
                    i2.First_Name = FirstName;
                    i2.LastModified = LastModified;
                    i2.Last_Name = LastName;
                    i2.SerialNumber = SerialNumber;
                    i2.Status = Status;
                    i2.TechnicianID = TechnicianID;

                    db.Entry(i2).State = EntityState.Added;

                    db.SaveChanges();

                    // Read back after SaveChanges so a key assigned by the store on insert reaches
                    // this object and the part rows below.
                    RepairID = i2.RepairID;
                }

                // Null Items leaves stored parts untouched, while an empty list deletes them all.
                if (Items != null)
                {
                    // Parts are replaced wholesale: the delete is saved with the inserts, so a
                    // failed SaveChanges keeps the stored parts.
                    db.Repair_Items.RemoveRange(db.Repair_Items.Where(z => z.RepairID == RepairID));

                    foreach (RepairItem item in Items)
                    {
                        Repair_Items ri = new Repair_Items();

                        ri.ItemName = item.ItemName;
                        ri.RepairID = RepairID;
                        ri.ItemNum = item.ItemID;
                        ri.Price = item.Price;
                        ri.Quantity = item.Quantity;
                        ri.Used = item.Used;

                        db.Entry(ri).State = EntityState.Added;
                    }

                    db.SaveChanges();
                }

                return true;
            }
            catch (Exception) { return false; }
        }
    }
    
    /// <summary>
    /// One part line of a repair; SaveOrUpdate writes ItemID to the row's ItemNum and uses the
    /// parent's RepairID instead of this one.
    /// </summary>
    public class RepairItem
    {
        public int RepairID { get; set; }
        public string ItemID { get; set; }
        public string ItemName { get; set; }
        public decimal Price { get; set; }
        public int Quantity { get; set; }
        public bool Used { get; set; }
    }

    public class RepairNotes
    {
        public int NoteID { get; set; }
        public int RepairID { get; set; }
        public string Notes { get; set; }
        public DateTime NoteDateTime { get; set; }
    }
}

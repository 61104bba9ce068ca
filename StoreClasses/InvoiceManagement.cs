/*
 * Reads, voids and adjusts completed store invoices held in the Invoice_Totals and
 * Invoice_Itemized tables, mapping rows into InvoiceWrapper and InvoiceItemWrapper objects. Static
 * methods each open their own context from EntityUtility.getEntities, while
 * GetCustomerCompleteInvoices, GetItems and GetTotals share the per-instance db field. Payment
 * methods are stored as two-letter codes and are turned into long names on the way out by
 * ConvertAbbrToLongTender. CheckBeforeVoidInvoice reports whether a void is allowed, but
 * VoidInvoice does not call it, so callers must run the check first for its rules to apply. Errors
 * are caught and reported through return values such as false, null, -1 or empty objects rather
 * than exceptions.
 */
using StoreClasses.Models;
using StoreClasses;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// Static members need no instance; creating an instance also creates the db context field that
    /// the instance query methods use.
    /// </summary>
    public class InvoiceManagement
    {
        /// <summary>
        /// Matching ignores case because the input is upper-cased first, so "gift" gives "GC". Any
        /// unrecognised name falls to "ST", the same code as "SPLIT". A null argument throws,
        /// because ToUpper is called on it directly.
        /// </summary>
        public static string ConvertLongTenderToAbbr(string LongTender)
        {
            switch (LongTender.ToUpper())
            {
                case "CASH":
                    return "CA";
                case "CHECK":
                    return "CH";
                case "CREDIT":
                    return "CC";
                case "SPLIT":
                    return "ST";
                case "NA":
                    return "NA";
                case "GIFT":
                    return "GC";
                case "ACCOUNT":
                    return "OA";
                case "PREPAID":
                    return "PP";
                default:
                    return "ST";
            }
        }
        /// <summary>
        /// Returns one page of completed invoices, newest first, and reports through TotalRecords
        /// how many invoices match across all pages. Filter fields are combined with AND, and a
        /// null field adds no condition. StartRecord is a zero-based count of rows to skip: for
        /// example, StartRecord 20 and PageSize 10 return the 21st to 30th matching invoices. On
        /// any exception TotalRecords is -1 and the result is null.
        /// </summary>
        public static List<InvoiceWrapper> GetFilteredCompletedInvoices(InvoiceFilter Filter, int StartRecord, int PageSize, out int TotalRecords)
        {
            try
            {
                List<InvoiceWrapper> toReturn = new List<InvoiceWrapper>();

                esc_v20Entities1 db = EntityUtility.getEntities();

                // The query is composed lazily and only runs at Count and at the foreach, so every
                // added Where becomes part of one SQL query.
                var InvoicesRequested = db.Invoice_Totals.Where(z => z.Status == "C");
                
                if(Filter.CashAmount != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.CA_Amount == Filter.CashAmount);
                }
                if(Filter.CheckAmount != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.CH_Amount == Filter.CheckAmount);
                }
                if(Filter.CreditAmount != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.CC_Amount == Filter.CreditAmount);
                }
                // An empty CustomerID counts as no filter, just like null. CashierID and StationID
                // follow the same rule.
                if(Filter.CustomerID != null && Filter.CustomerID != "")
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.CustNum == Filter.CustomerID);
                }
                if(Filter.GiftCardAmount != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.GC_Amount == Filter.GiftCardAmount);
                }
                if(Filter.GrandTotal != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.Grand_Total == Filter.GrandTotal);
                }
                if(Filter.InvoiceID != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.Invoice_Number == Filter.InvoiceID);
                }
                if(Filter.CashierID != null && Filter.CashierID != "")
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.Cashier_ID == Filter.CashierID);
                }
                // Both date bounds are strict, so an invoice stamped exactly at StartDate or
                // EndDate is excluded.
                if(Filter.StartDate != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.DateTime > Filter.StartDate);
                }
                if(Filter.EndDate != null)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.DateTime < Filter.EndDate);
                }
                if(Filter.StationID != null && Filter.StationID != "")
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.Station_ID.Equals(Filter.StationID, StringComparison.CurrentCultureIgnoreCase));
                }
                // An invoice counts as discounted when its invoice-level Discount is non-zero or
                // when any of its itemized lines has a non-zero LineDisc.
                if(Filter.DiscountedInvoicesOnly != null && Filter.DiscountedInvoicesOnly == true)
                {
                    InvoicesRequested = InvoicesRequested.Where(z => z.Discount != 0 || db.Invoice_Itemized.Any(y => y.Invoice_Number == z.Invoice_Number && y.LineDisc != 0));
                }
                // The count is taken before Skip and Take, so it covers every page and not just
                // the page returned.
                TotalRecords = InvoicesRequested.Count();

                // Entity Framework needs an ordering before Skip. Ordering by date descending also
                // keeps page boundaries consistent between calls.
                InvoicesRequested = InvoicesRequested.OrderByDescending(z => z.DateTime).Skip(StartRecord).Take(PageSize);

                foreach(var inv in InvoicesRequested)
                {
                    toReturn.Add(new InvoiceWrapper()
                    {
                        AccountAmount = inv.OA_Amount,
                        AccountBalanceDue = inv.Acct_Balance_Due,
                        AmountPaid = inv.Amt_Tendered,
                        CashAmount = inv.CA_Amount,
                        Change = inv.Amt_Change,
                        CheckAmount = inv.CH_Amount,
                        CheckNumber = inv.CheckNum,
                        Cost = inv.Total_Cost,
                        CreditAmount = inv.CC_Amount,
                        CustomerID = inv.CustNum,
                        Discount = inv.Discount,
                        EmployeeID = inv.Cashier_ID,
                        GiftAmount = inv.GC_Amount,
                        GrandTotal = inv.Grand_Total,
                        HasInvoiceNotes = inv.InvoiceNotesUsed,
                        InvoiceID = inv.Invoice_Number,
                        NonTaxedSales = inv.NonTaxed_Sales ?? 0,
                        OldBalance = inv.Old_Balance ?? 0,
                        PaymentMethod = inv.Payment_Method,
                        PrepayAmount = inv.PP_Amount,
                        PromosApplied = inv.PromotionsApplied,
                        SalesPerson = inv.Salesperson,
                        StationID = inv.Station_ID,
                        Status = inv.Status,
                        TaxedSales = inv.Taxed_Sales,
                        TaxExemptSales = inv.Tax_Exempt_Sales,
                        SubTotal = inv.Total_Price,
                        TotalTax1 = inv.Total_Tax1,
                        TotalTax2 = inv.Total_Tax2,
                        TotalTax3 = inv.Total_Tax3,
                        TransactionDate = inv.DateTime ?? DateTime.Now
                    });
                }
                // This runs after the rows are in memory, so the wrappers carry long names such as
                // "Cash" instead of the stored codes.
                toReturn.ForEach(z => { z.PaymentMethod = ConvertAbbrToLongTender(z.PaymentMethod); });
                return toReturn;

            }
            catch(Exception)
            {
                // A value of -1 lets callers tell a failure apart from a genuine count of zero.
                TotalRecords = -1;
                return null;
            }
        }
        /// <summary>
        /// Reverse of ConvertLongTenderToAbbr. Unknown codes, and a null code, display as
        /// "Split".
        /// </summary>
        public static string ConvertAbbrToLongTender(string Abbr)
        {
            // A round trip through both converters gives a title-case name: "cash" becomes "CA"
            // and then "Cash". "NA" maps to itself in both directions.
            switch ((Abbr ?? "").ToUpper())
            {
                case "CA":
                    return "Cash";
                case "CH":
                    return "Check";
                case "CC":
                    return "Credit";
                case "ST":
                    return "Split";
                case "NA":
                    return "NA";
                case "GC":
                    return "Gift";
                case "OA":
                    return "Account";
                case "PP":
                    return "Prepaid";
                default:
                    return "Split";
            }
        }
        /// <summary>
        /// Sets the account balance due on the first invoice whose number matches. It returns false
        /// if no invoice matches, because First throws, or if saving fails. The fully-paid date is
        /// stamped only when the balance actually changes to zero: 25.00 to 0 stamps it, but 0 to 0
        /// keeps the existing date. Setting a non-zero balance leaves any earlier paid date in
        /// place.
        /// </summary>
        public static bool SetInvoiceBalanceDue(int InvoiceID, decimal NewBalanceDue)
        {
            try
            {
                esc_v20Entities1 dbs = EntityUtility.getEntities();
                var invoiceTotals = dbs.Invoice_Totals.First(z => z.Invoice_Number == InvoiceID);
                if (NewBalanceDue != invoiceTotals.Acct_Balance_Due && NewBalanceDue == 0)
                {
                    invoiceTotals.Acct_FullyPaid_Date = DateTime.Now;
                }
                invoiceTotals.Acct_Balance_Due = NewBalanceDue;
                // Marking the entity Modified makes SaveChanges write all of its columns, not only
                // the ones changed here.
                dbs.Entry(invoiceTotals).State = System.Data.Entity.EntityState.Modified;
                dbs.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// One context per instance, created when the object is constructed and shared by
        /// GetCustomerCompleteInvoices, GetItems and GetTotals.
        /// </summary>
        private esc_v20Entities1 db = EntityUtility.getEntities();

        /// <summary>
        /// Returns every completed invoice for the customer, with no ordering or paging. The status
        /// test upper-cases the column, so "c" matches as well as "C". On any error, including a
        /// null cw, an empty list comes back, which looks the same as a customer with no invoices.
        /// </summary>
        public List<InvoiceWrapper> GetCustomerCompleteInvoices(CustomerWrapper cw)
        {
            try
            {
                List<InvoiceWrapper> ToReturn;
                ToReturn = db.Invoice_Totals.Where(z => z.CustNum == cw.CustomerID && z.Status.ToUpper() =="C")
                                .Select(it => new InvoiceWrapper()
                                {
                                    AccountBalanceDue = it.Acct_Balance_Due,
                                    Change = it.Amt_Change,
                                    AmountPaid = it.Amt_Tendered,
                                    CashAmount = it.CA_Amount,
                                    EmployeeID = it.Cashier_ID,
                                    CheckAmount = it.CH_Amount,
                                    CheckNumber = it.CheckNum,
                                    CreditAmount = it.CC_Amount,
                                    CustomerID = it.CustNum,
                                    Discount = it.Discount,
                                    GiftAmount = it.GC_Amount,
                                    GrandTotal = it.Grand_Total,
                                    HasInvoiceNotes = it.InvoiceNotesUsed,
                                    InvoiceID = it.Invoice_Number,
                                    NonTaxedSales = it.NonTaxed_Sales ?? 0,
                                    OldBalance = it.Old_Balance ?? 0,
                                    AccountAmount = it.OA_Amount,
                                    PaymentMethod = it.Payment_Method,
                                    PrepayAmount = it.PP_Amount,
                                    PromosApplied = it.PromotionsApplied,
                                    SalesPerson = it.Salesperson,
                                    StationID = it.Station_ID,
                                    Status = it.Status,
                                    TaxedSales = it.Taxed_Sales,
                                    TaxExemptSales = it.Tax_Exempt_Sales,
                                    Cost = it.Total_Cost,
                                    SubTotal = it.Total_Price,
                                    TotalTax1 = it.Total_Tax1,
                                    TotalTax2 = it.Total_Tax2,
                                    TotalTax3 = it.Total_Tax3,
                                    TransactionDate = it.DateTime ?? DateTime.Now
                                }).ToList();
                // LINQ to Entities cannot translate a custom static method into SQL, so the
                // code-to-name conversion runs here, after ToList has loaded the rows.
                foreach(InvoiceWrapper iw in ToReturn)
                {
                    iw.PaymentMethod = ConvertAbbrToLongTender(iw.PaymentMethod);
                }
                return ToReturn;
            }
            catch
            {
                return new List<InvoiceWrapper>();
            }
        }
        /// <summary>
        /// Runs three checks in order and stops at the first failure, returning false with a
        /// user-facing Message. On success Message is empty and the result is true.
        /// </summary>
        public static bool CheckBeforeVoidInvoice(int InvoiceNumber, out string Message)
        {
            esc_v20Entities1 db = EntityUtility.getEntities();
            Message = "";
            //Ensure no SO deposits have actually been paid
            if(db.SpecialOrders.Any(z=>z.InvNumOrdered == InvoiceNumber && z.InvNumPIF != null && z.InvNumPIF.Value > 0))
            {
                // A special order placed on this invoice whose InvNumPIF is positive was paid in
                // full on another invoice. VoidInvoice resets InvNumPIF to 0, which this test
                // treats as not picked up.
                Message = "A special order deposit was made on this invoice for an item that has been picked up";
                return false;
            }
            else if(new InvoiceWrapper(InvoiceNumber).TransactionDate < DateTime.Now.Date)
            {
                // The comparison is against midnight at the start of today. An invoice from 23:50
                // yesterday is refused, while one from 00:05 today passes.
                Message = "This transaction is older than the current day and cannot be voided.";
                return false;
            }
            else
            {
                // The check treats a void as lowering each card's balance by its transaction
                // amount. For example, a balance of 10.00 with a 15.00 transaction would end at
                // -5.00, so the void is refused. Transactions whose card ID equals the "Mercury"
                // literal, compared without regard to case, are skipped without loading a
                // GiftCard.
                var GiftTransactions = GiftTransactionManagement.GetGiftTransactionsForInvoiceNumber(InvoiceNumber);
                foreach(GiftTransaction gt in GiftTransactions)
                {
                    if (!gt.GiftCardID.Equals("Mercury", StringComparison.CurrentCultureIgnoreCase) && new GiftCard(gt.GiftCardID).Balance - gt.Amount < 0)
                    {
                        Message = "Voiding this transaction would take a gift card's balance below 0";
                        return false;
                    }
                }
                // This is also reached when the invoice has no gift transactions.
                return true;
            }
        }
        /// <summary>
        /// Reverses a sale through a fixed sequence of raw SQL statements. Each ExecuteSqlCommand
        /// commits on its own, so if a later statement throws, earlier changes stay in place and
        /// the method returns false. Several statements depend on running before others, as noted
        /// below.
        /// </summary>
        public static bool VoidInvoice(int InvoiceNumber, bool AverageCostUsed, bool AverageCostNew)
        {
            try
            {
                esc_v20Entities1 dbs = EntityUtility.getEntities();
                // The customer ID loaded here is used only by the bonus-points statement at the
                // end.
                InvoiceWrapper ivw = new InvoiceWrapper(InvoiceNumber);
                // Puts quantities back into new-item stock for lines that are neither used items
                // nor services.
                string SQLToRun = "update inventory set In_Stock = In_Stock + quantity from Inventory " +
                                   "join Invoice_Itemized on Inventory.ItemNum = Invoice_Itemized.Itemnum where used_item = 0 and Invoice_Number = " + InvoiceNumber.ToString() +
                                   " and IsService = 0";
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                if (AverageCostUsed)
                {
                    // This is a weighted average of the current used cost and the voided lines'
                    // cost. For example, 4 in stock at 10.00 plus a quantity of 2 at 7.00 gives
                    // (40 + 14) / 6 = 9.00. The condition that the total is above zero avoids
                    // division by zero. This must run before the used stock update below;
                    // otherwise the quantity would be counted twice in the divisor.
                    SQLToRun = "update inventory set used_cost = (used_in_stock * used_cost + quantity * costper) / (used_in_stock + quantity) " +
                                       " from Inventory join Invoice_Itemized on Inventory.ItemNum = Invoice_Itemized.Itemnum where trade_in = 1 " +
                                       " and Invoice_Number = " + InvoiceNumber.ToString() + " and IsService = 0 " +
                                       " and (used_in_stock + quantity) > 0";
                    dbs.Database.ExecuteSqlCommand(SQLToRun);
                }


                // Used-item lines go back into used stock, separately from new stock.
                SQLToRun = "update inventory set used_In_Stock = used_In_Stock + quantity from Inventory " +
                                   "join Invoice_Itemized on Inventory.ItemNum = Invoice_Itemized.Itemnum where used_item = 1 and Invoice_Number = " + InvoiceNumber.ToString() +
                                   " and IsService = 0";
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // This must run before the next statement zeroes OA_Amount; otherwise the amount
                // subtracted from the customer's account balance would be 0.
                SQLToRun = "update Customer set Acct_Balance = Acct_Balance - (select oa_amount from Invoice_Totals where Invoice_Number = " + InvoiceNumber.ToString() +
                           ") where CustNum = (select CustNum from Invoice_Totals where Invoice_Number = " + InvoiceNumber.ToString() + ")";
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // Only the status and the tender amounts are cleared. Totals, taxes and cost are
                // left as they were.
                SQLToRun = "update Invoice_Totals set Status = 'V', CA_Amount = 0, CH_Amount = 0, CC_Amount = 0, OA_Amount = 0, GC_Amount = 0, PP_Amount = 0 where Invoice_Number = " +
                                            InvoiceNumber.ToString();
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // For open special orders linked by SO_Num, the amount paid is reduced by the
                // price of each "SO-PRO" deposit line on this invoice.
                SQLToRun = "update SpecialOrders set AmountPaid = AmountPaid - PricePer from SpecialOrders " +
                           "join Invoice_Itemized on SpecialOrders.SpecialOrderID = Invoice_Itemized.SO_Num " +
                           "where Invoice_Number = '" + InvoiceNumber.ToString() + "' and invoice_itemized.ItemNum = 'SO-PRO' " +
                           "and status = 'O'";
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // Orders that were paid in full on this invoice go back to status 'O' with
                // InvNumPIF set to 0.
                SQLToRun = "update SpecialOrders set Status = 'O', InvNumPIF = 0 where InvNumPIF = " + InvoiceNumber.ToString();
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // This runs after the reopen step, so an order both placed and paid in full on
                // this invoice ends up with status 'C'.
                SQLToRun = "update SpecialOrders set Status = 'C' where InvNumOrdered = " + InvoiceNumber.ToString();
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // Discount cards recorded against this invoice are deleted outright.
                SQLToRun = "delete from discountcards where invoice_number = " + InvoiceNumber.ToString();
                dbs.Database.ExecuteSqlCommand(SQLToRun);

                // Points removed = round(round(Total_Price × (1 − d), 2) + round(trade-in sum × (1
                // − d), 2) − round(SO-PRO and GC sum × (1 − d), 2), 0), where d is Discount and a
                // null Discount counts as 0. For example, Total_Price 100.00, d 0.10, no trade-ins
                // and 20.00 of GC lines gives 90.00 − 18.00 = 72 points. Only customers flagged as
                // bonus plan members are changed.
                SQLToRun = "update customer set Bonus_Points = Bonus_Points - (select Round(Round((Total_Price * (1 - coalesce(Discount, 0))),2) + Round((coalesce((select SUM(priceper * quantity)" +
                           " from Invoice_Itemized where Invoice_Number = it.Invoice_Number and Trade_In = 1),0) * (1 - coalesce(Discount, 0))),2) - " +
                           "Round((coalesce((select SUM(priceper * quantity) from Invoice_Itemized " +
                           "where Invoice_Number = it.Invoice_Number and (itemnum = 'SO-PRO' or itemnum = 'GC')),0) * (1 - coalesce(Discount, 0))),2),0) " +
                           " from invoice_totals as it where invoice_number = '" + InvoiceNumber.ToString() + "') " +
                           " where custnum = @custnum and bonus_plan_member = 1";

                // A null CustomerID is sent as DBNull. Since custnum = NULL matches no row in SQL,
                // no points change in that case.
                dbs.Database.ExecuteSqlCommand(SQLToRun, new SqlParameter("@custnum", (object)ivw.CustomerID ?? DBNull.Value));
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Returns the invoice's lines in the order the database gives them, with no explicit
        /// ordering. AsEnumerable moves the projection into memory, so the null-coalescing and
        /// ToString calls run as ordinary C#. Any failure returns an empty list, which looks the
        /// same as an invoice with no lines.
        /// </summary>
        public List<InvoiceItemWrapper> GetItems(int InvoiceToRetrieve)
        {
            try
            {
                List<InvoiceItemWrapper> ToReturn = new List<InvoiceItemWrapper>();
                ToReturn = db.Invoice_Itemized.Where(z => z.Invoice_Number == InvoiceToRetrieve).AsEnumerable()
                           .Select(z => new InvoiceItemWrapper()
                           {
                               CashTrade = z.CashTrade ?? false,
                               ChangedCost = z.ChangedCost,
                               ChangedPrice = z.ChangedPrice,
                               Condition = z.Condition,
                               Cost = z.CostPer,
                               DiffItemName = z.DiffItemName,
                               InvoiceID = z.Invoice_Number,
                               ItemID = z.ItemNum,
                               KitItemID = z.Kit_ItemNum,
                               LineDiscount = z.LineDisc ?? 0,
                               LineNumber = z.LineNum,
                               PrepayAmount = z.PrepayAmount,
                               Price = z.PricePer,
                               PromotionID = z.Promotion_ID.ToString() ?? "",
                               Quantity = (decimal)z.Quantity,
                               SerialNumber = z.Serial_Num,
                               SpecialOrderID = z.SO_Num,
                               Tax1 = z.Tax1Per,
                               Tax2 = z.Tax2Per,
                               Tax3 = z.Tax3Per,
                               TaxExempt = z.TaxExempt,
                               TradeIn = z.Trade_In,
                               Used = z.Used_Item
                           }).ToList();
                return ToReturn;
            }
            catch (Exception)
            {
                return new List<InvoiceItemWrapper>();
            }
        }
        public InvoiceWrapper GetTotals(int InvoiceToRetrieve)
        {
            try
            {
                // First throws when no invoice matches, and the catch below then returns a blank
                // InvoiceWrapper instead of null.
                Invoice_Totals Invoice_To_Use = db.Invoice_Totals.First(z => z.Invoice_Number == InvoiceToRetrieve);
                InvoiceWrapper ToReturn = new InvoiceWrapper()
                {
                    AccountBalanceDue = Invoice_To_Use.Acct_Balance_Due,
                    Change = Invoice_To_Use.Amt_Change,
                    AmountPaid = Invoice_To_Use.Amt_Tendered,
                    CashAmount = Invoice_To_Use.CA_Amount,
                    EmployeeID = Invoice_To_Use.Cashier_ID,
                    CheckAmount = Invoice_To_Use.CH_Amount,
                    CheckNumber = Invoice_To_Use.CheckNum,
                    CreditAmount = Invoice_To_Use.CC_Amount,
                    CustomerID = Invoice_To_Use.CustNum,
                    Discount = Invoice_To_Use.Discount,
                    GiftAmount = Invoice_To_Use.GC_Amount,
                    GrandTotal = Invoice_To_Use.Grand_Total,
                    HasInvoiceNotes = Invoice_To_Use.InvoiceNotesUsed,
                    InvoiceID = Invoice_To_Use.Invoice_Number,
                    NonTaxedSales = Invoice_To_Use.NonTaxed_Sales ?? 0,
                    OldBalance = Invoice_To_Use.Old_Balance ?? 0,
                    AccountAmount = Invoice_To_Use.OA_Amount,
                    PaymentMethod = ConvertAbbrToLongTender(Invoice_To_Use.Payment_Method),
                    PrepayAmount = Invoice_To_Use.PP_Amount,
                    PromosApplied = Invoice_To_Use.PromotionsApplied,
                    SalesPerson = Invoice_To_Use.Salesperson,
                    StationID = Invoice_To_Use.Station_ID,
                    Status = Invoice_To_Use.Status,
                    TaxedSales = Invoice_To_Use.Taxed_Sales,
                    TaxExemptSales = Invoice_To_Use.Tax_Exempt_Sales,
                    Cost = Invoice_To_Use.Total_Cost,
                    SubTotal = Invoice_To_Use.Total_Price,
                    TotalTax1 = Invoice_To_Use.Total_Tax1,
                    TotalTax2 = Invoice_To_Use.Total_Tax2,
                    TotalTax3 = Invoice_To_Use.Total_Tax3,
                    TransactionDate = Invoice_To_Use.DateTime ?? DateTime.Now
                };

                // A null transaction date becomes the current time here, the same fallback the
                // list methods use.
                return ToReturn;
            }
            catch
            {
                return new InvoiceWrapper();
            }
        }

        
    }
}

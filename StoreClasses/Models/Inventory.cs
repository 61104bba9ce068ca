/*
 * Holds one stocked item's record: identifiers, pricing, stock levels, tax and discount flags, up
 * to three vendor sources, used and trade-in pricing, and sync values. The constructor starts the
 * three related collections empty and Schedule false, so promotions and discount cards can be
 * added to a new item straight away. The class is partial and holds no logic, so any rules on
 * these values live in the code that reads them.
 */
using System;
using System.Collections.Generic;

namespace StoreClasses.Models
{
    public partial class Inventory
    {
        public Inventory()
        {
            this.Schedule = false;
            // Each collection starts empty rather than null, so callers can Add or enumerate
            // without a null check. A HashSet drops an element that is equal, by the element
            // type's equality, to one it already holds.
            DiscountCardPromos = new HashSet<DiscountCardPromo>();
            PromotionItems = new HashSet<PromotionItem>();
            DiscountCards = new HashSet<DiscountCard>();
        }

        public string ItemNum { get; set; }
        public string AltItemNum { get; set; }
        public string ItemName { get; set; }
        public string ItemDesc1 { get; set; }
        public string ItemDesc2 { get; set; }
        public string Manufacturer { get; set; }
        public string Store_ID { get; set; }
        public string Dept_ID { get; set; }
        public string Cat_ID { get; set; }
        /// <summary>
        /// Money fields use decimal while the stock counts below use double, so quantities can be
        /// fractional, such as 2.5, while prices avoid binary rounding.
        /// </summary>
        public decimal Cost { get; set; }
        public decimal Price { get; set; }
        public decimal Retail_Price { get; set; }
        public double In_Stock { get; set; }
        public double Reorder_Level { get; set; }
        public double Reorder_Quantity { get; set; }
        /// <summary>
        /// Nullable fields read as null when no value was stored, while the plain value fields
        /// around them read 0 or false. Reading .Value on a null one throws, so test HasValue
        /// before arithmetic.
        /// </summary>
        public Nullable<int> CaseQuantity { get; set; }
        public Nullable<decimal> CaseCost { get; set; }
        public bool Tax_1 { get; set; }
        public bool Tax_2 { get; set; }
        public bool Tax_3 { get; set; }
        /// <summary>
        /// These are five nullable float discount slots, A to E. Multiplying a float by the decimal
        /// prices does not compile without a cast.
        /// </summary>
        public Nullable<float> Disc_A { get; set; }
        public Nullable<float> Disc_B { get; set; }
        public Nullable<float> Disc_C { get; set; }
        public Nullable<float> Disc_D { get; set; }
        public Nullable<float> Disc_E { get; set; }
        public string Disc_Enabled { get; set; }
        /// <summary>
        /// This begins the three vendor sets. The number, part number and cost fields have no
        /// suffix for the first vendor and 2 or 3 for the others, while the disc, retail, cat and
        /// UseVendorDisc fields below number all three from 1 to 3.
        /// </summary>
        public string Vendor_Number { get; set; }
        public string Vendor_Number2 { get; set; }
        public string Vendor_Number3 { get; set; }
        public string Vendor_Part_Num { get; set; }
        public string Vendor_Part_Num2 { get; set; }
        public string Vendor_Part_Num3 { get; set; }
        public Nullable<decimal> Vendor_Cost { get; set; }
        public Nullable<decimal> Vendor_Cost2 { get; set; }
        public Nullable<decimal> Vendor_Cost3 { get; set; }
        public bool IsKit { get; set; }
        public bool IsModifier { get; set; }
        public Nullable<decimal> Kit_Override { get; set; }
        public int Inv_Num_Barcode_Labels { get; set; }
        public bool Use_Serial_Numbers { get; set; }
        public int Num_Bonus_Points { get; set; }
        public bool IsRental { get; set; }
        public bool Use_Bulk_Pricing { get; set; }
        public bool Print_Ticket { get; set; }
        public bool Print_Voucher { get; set; }
        public int Num_Days_Valid { get; set; }
        public bool Enable_OnSale { get; set; }
        public bool IsMatrixItem { get; set; }
        public string Location { get; set; }
        public bool AutoWeigh { get; set; }
        public Nullable<int> numBoxes { get; set; }
        public string Graphicfile { get; set; }
        public bool Dirty { get; set; }
        public string ISBN { get; set; }
        public bool Rated { get; set; }
        public Nullable<System.DateTime> Streetdate { get; set; }
        public bool Returnable { get; set; }
        public bool Internet { get; set; }
        public Nullable<float> Vendor_Disc1 { get; set; }
        public Nullable<float> Vendor_Disc2 { get; set; }
        public Nullable<float> Vendor_Disc3 { get; set; }
        public Nullable<decimal> Vendor_Retail1 { get; set; }
        public Nullable<decimal> Vendor_Retail2 { get; set; }
        public Nullable<decimal> Vendor_Retail3 { get; set; }
        public string Vendor_Cat1 { get; set; }
        public string Vendor_Cat2 { get; set; }
        public string Vendor_Cat3 { get; set; }
        public bool UseVendorDisc1 { get; set; }
        public bool UseVendorDisc2 { get; set; }
        public bool UseVendorDisc3 { get; set; }
        /// <summary>
        /// The used-stock values are nullable here, but Used_Price_2 further down is a plain
        /// decimal that reads 0 when unset.
        /// </summary>
        public Nullable<double> Used_In_Stock { get; set; }
        public Nullable<decimal> Used_Cost { get; set; }
        public Nullable<decimal> Used_Price { get; set; }
        public Nullable<float> Used_Disc { get; set; }
        public Nullable<double> Used_Max { get; set; }
        public Nullable<System.DateTime> CutOut_Date { get; set; }
        public string Priority_Code { get; set; }
        public string InvFld1 { get; set; }
        public string InvFld2 { get; set; }
        public string InvFld3 { get; set; }
        public string InvFld4 { get; set; }
        public string InvFld5 { get; set; }
        public Nullable<System.DateTime> DateEntered { get; set; }
        public Nullable<System.DateTime> LastDateSold { get; set; }
        public bool IsService { get; set; }
        public bool Active { get; set; }
        public decimal Tradein_Price { get; set; }
        public decimal Tradein_Price_2 { get; set; }
        public decimal Used_Price_2 { get; set; }
        public decimal Tradein_Price_Cash { get; set; }
        public decimal Tradein_Price_Cash_2 { get; set; }
        public Nullable<System.DateTime> Preorder_Date { get; set; }
        public string Label_Studio_Name { get; set; }
        public bool IsDiscountCard { get; set; }
        public bool ScriptMark { get; set; }
        public bool Preorder { get; set; }
        public decimal PreorderMinPayment { get; set; }
        public bool LockPrices { get; set; }
        public bool EnableAutofill { get; set; }
        public string Notes { get; set; }
        public bool LocalOnly { get; set; }
        public Nullable<double> Weight { get; set; }
        /// <summary>
        /// The four synced values match the types of In_Stock (double) and Cost (decimal), and
        /// because they are non-nullable they read 0 until set.
        /// </summary>
        public double SyncedNewQuantity { get; set; }
        public decimal SyncedNewCost { get; set; }
        public double SyncedUsedQuantity { get; set; }
        public decimal SyncedUsedCost { get; set; }
        public bool SyncError { get; set; }
        public int NewMax { get; set; }
        public int UsedMin { get; set; }
        public string ASIN { get; set; }
        public bool Amazon { get; set; }
        public bool AgeRestricted { get; set; }
        public int MinAge { get; set; }
        public string TPOSDisplayName { get; set; }
        public bool Schedule { get; set; }

        /// <summary>
        /// These navigation collections are virtual, so a derived type may override them.
        /// DiscountCards has the same element type as the collection Invoice_Totals holds.
        /// </summary>
        public virtual ICollection<DiscountCardPromo> DiscountCardPromos { get; set; }
        public virtual ICollection<PromotionItem> PromotionItems { get; set; }
        public virtual ICollection<DiscountCard> DiscountCards { get; set; }
    }
}

using System;
using System.Collections.Generic;

namespace StoreClasses.Models
{
    public partial class Setup
    {
        /// <summary>
        /// The collections start empty so that callers can add to them at once without a null check
        /// before Entity Framework loads them.
        /// </summary>
        public Setup()
        {
            this.Setup_Expanded = new HashSet<Setup_Expanded>();
            this.Station_Expanded = new HashSet<Station_Expanded>();
            Stations = new HashSet<Station>();
        }

        // Store ID
        public string Store_ID { get; set; }
        // Company Info
        public string Company_Info_1 { get; set; }
        public string Company_Info_2 { get; set; }
        public string Company_Info_3 { get; set; }
        public string Company_Info_4 { get; set; }
        public string Company_Info_5 { get; set; }
        // CC Stuff
        public string CC_Processing { get; set; }
        // Discounts
        public string EditionPass { get; set; }
        /// <summary>
        /// Discount_A to Discount_E line up by letter with Disc_A to Disc_E on Inventory. Both are
        /// float, so they can pick up small rounding errors when they meet decimal prices.
        /// </summary>
        public Nullable<float> Discount_A { get; set; }
        public Nullable<float> Discount_B { get; set; }
        public Nullable<float> Discount_C { get; set; }
        public Nullable<float> Discount_D { get; set; }
        public Nullable<float> Discount_E { get; set; }
        public string Admin_Pass { get; set; }
        public string Admin_Swipe { get; set; }
        public string BCE_Compatible { get; set; }
        public Nullable<float> Non_Inv_Cost_Perc { get; set; }
        public bool Use_Cost_Perc { get; set; }
        // QuickBooks
        public string QB_Directory_Name { get; set; }
        public string QB_Customer_Name { get; set; }
        public string QB_Tax_Agency_Name { get; set; }
        public string QB_Tax_Agency_Account { get; set; }
        public string QB_Undeposited_Funds_Name { get; set; }
        public string QB_Sales_Income_Name { get; set; }
        public string QB_Tax2_Agency_Name { get; set; }
        public string QB_Tax2_Agency_Account { get; set; }
        public string QB_Tax3_Agency_Name { get; set; }
        public string QB_Tax3_Agency_Account { get; set; }
        public Nullable<float> Version { get; set; }
        public Nullable<float> QB_Version { get; set; }
        // Invoice Notes
        public string Invoice_Notes_1 { get; set; }
        public string Invoice_Notes_2 { get; set; }
        public string Invoice_Notes_3 { get; set; }
        public string Invoice_Notes_4 { get; set; }
        public string Invoice_Notes_5 { get; set; }
        public string Invoice_Notes_6 { get; set; }
        public string Invoice_Notes_7 { get; set; }
        public string Invoice_Notes_8 { get; set; }
        public string Invoice_Notes_9 { get; set; }
        public string Invoice_Notes_10 { get; set; }
        // TS
        public bool TSDept { get; set; }
        // CC
        public bool CCTip { get; set; }
        // TS
        public bool TSMods { get; set; }
        // Auto Tip
        public Nullable<int> Auto_Tip_Size { get; set; }
        public Nullable<float> Auto_Tip_Perc { get; set; }
        public Nullable<int> Auto_Tip_Enabled { get; set; }
        // Print Kit/Mod Items
        public bool Print_Kit_Items { get; set; }
        public bool Print_Mod_Items { get; set; }
        // Check Validation
        public Nullable<int> CheckValidation { get; set; }
        // combine same lines
        public bool Line_Combine { get; set; }
        // Print Barcodes on PO
        public bool PO_Print_Barcodes { get; set; }
        // Internet Mailing
        public string InetEMail { get; set; }
        // Receipt doesn't equal transaction
        public bool Receipt_Equals { get; set; }
        // Average Cost recalc
        public bool Average_Cost { get; set; }
        // Highest barcode type handled by certain printers
        public Nullable<int> DPT { get; set; }
        // Max Account Balance
        public bool Use_Max_Balance { get; set; }
        // Print Account Balance on Receipt
        public bool Print_Acct_Balance { get; set; }
        // Print Amount Saved on Receipt
        public bool Print_Amt_Saved { get; set; }
        // Lookup by Last Price
        public bool Last_Price_Lookup { get; set; }
        // Logo Stuff
        public Nullable<int> Logo_Type { get; set; }
        public string Logo_Loc { get; set; }
        // Added in 3.6.1, essentially how much to deduct on each receipt because
        // of the scrolling 'tear-off-here' area which serves no purpose for
        // laser printers.
        public Nullable<float> Scale_Tear { get; set; }
        // Must be bool for IDE access now, since vb6 bool==-1 and C# bool==1
        public bool TS_Use_Decimal { get; set; }
        // TS always rounds to nearest nickel
        public bool Round_Nearest_Nickel { get; set; }
        // Default sorting in PO Mgr: 1=poNum, 2=whoEnteredIt
        public Nullable<int> POOrder { get; set; }
        public bool Use_Barcode_Scale { get; set; }
        public bool Dirty { get; set; }
        /// <summary>
        /// CostMarkUpPerc is a float, unlike the decimal prices on Inventory, so any price worked
        /// out from it must be rounded to currency on purpose.
        /// </summary>
        public Nullable<float> CostMarkUpPerc { get; set; }
        public string BarcodeType { get; set; }
        public string BCPrinterType { get; set; }
        public string LastUPCGen { get; set; }
        public string LastEANGen { get; set; }
        public string LastUserBCGen { get; set; }
        public Nullable<int> System_LIG { get; set; }
        public string SSReporterNumber { get; set; }
        public string SSUserName { get; set; }
        public string SSPassword { get; set; }
        public string Spare1 { get; set; }
        public string Spare2 { get; set; }
        public string Spare3 { get; set; }
        public string Spare4 { get; set; }
        public string Spare5 { get; set; }
        /// <summary>
        /// Store_ID is a string and StoreID is an int; the two are separate fields and must not be
        /// confused when keys are matched.
        /// </summary>
        public int StoreID { get; set; }
    
        /// <summary>
        /// These child collections hold store-level and station-level parameters and the stations
        /// of this store.
        /// </summary>
        public virtual ICollection<Setup_Expanded> Setup_Expanded { get; set; }
        public virtual ICollection<Station_Expanded> Station_Expanded { get; set; }
        public virtual ICollection<Station> Stations { get; set; }
    }
}

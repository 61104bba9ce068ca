/*
 * Holds one register station's settings: device ports, printers, prompts, receipt and logo
 * options, and default values whose names match Inventory fields. It keeps a reference back to its
 * Setup.
 */
using System;

namespace StoreClasses.Models
{
    public partial class Station
    {
        /// <summary>
        /// Station_ID and Store_ID identify the station. Setup.Stations holds the other side of the
        /// Setup reference at the end of this class.
        /// </summary>
        public string Station_ID { get; set; }
        public string Store_ID { get; set; }
        public int CSO { get; set; }
        public int DSO { get; set; }
        public int ISO { get; set; }
        public int VSO { get; set; }
        public string CDL { get; set; }
        public string PDL { get; set; }
        public Nullable<int> Pole_Type { get; set; }
        /// <summary>
        /// Port settings are free strings and are not checked here.
        /// </summary>
        public string Scale_Port { get; set; }
        public string Ticket_Port { get; set; }
        public string Voucher_Port { get; set; }
        public string BCB_Port { get; set; }
        public string SCP_700_Port { get; set; }
        public string Epson_Cutter_Port { get; set; }
        /// <summary>
        /// Printer_Type and Receipt_Format are plain ints, so an unset station reads 0 for both.
        /// </summary>
        public int Printer_Type { get; set; }
        public string Printer_Port { get; set; }
        public bool Show_Cust_Display { get; set; }
        public bool Show_Toolbar { get; set; }
        public string API { get; set; }
        public int Receipt_Format { get; set; }
        public bool Deadbeat_Control { get; set; }
        public bool Prompt_Amt_Tend { get; set; }
        public bool Prompt_Table { get; set; }
        public bool Prompt_ID { get; set; }
        public bool Prompt_Salesperson { get; set; }
        /// <summary>
        /// Logo_Type and Logo_Loc have the same names and types as the fields on Setup.
        /// </summary>
        public Nullable<int> Logo_Type { get; set; }
        public string Logo_Loc { get; set; }
        public string Order_Dest { get; set; }
        public bool Stock_Prompt { get; set; }
        public Nullable<int> numReceiptCopies { get; set; }
        public bool Dirty { get; set; }
        public string ReceiptPrinter { get; set; }
        public string ReportPrinter { get; set; }
        public string BarcodePrinter { get; set; }
        /// <summary>
        /// The Def fields share names with Inventory fields. However, DefCost, DefPrice and
        /// DefRetail_Price are nullable while Inventory's Cost, Price and Retail_Price are not, so
        /// copying from one to the other needs a fallback for null.
        /// </summary>
        public string DefDept_ID { get; set; }
        public string DefCat_ID { get; set; }
        public string DefManufacturer { get; set; }
        public Nullable<decimal> DefCost { get; set; }
        public Nullable<decimal> DefPrice { get; set; }
        public Nullable<decimal> DefRetail_Price { get; set; }
        public string DefVendor_Number { get; set; }
        public string DefVendor_Number2 { get; set; }
        public string DefVendor_Number3 { get; set; }
        public Nullable<decimal> DefVendor_Cost { get; set; }
        public Nullable<decimal> DefVendor_Cost2 { get; set; }
        public Nullable<decimal> DefVendor_Cost3 { get; set; }
        public bool DefTax1 { get; set; }
        public bool DefTax2 { get; set; }
        public bool DefTax3 { get; set; }
        public string Spare1 { get; set; }
        public string Spare2 { get; set; }
        public string Spare3 { get; set; }
        public string Spare4 { get; set; }
        public string Spare5 { get; set; }
        public string Host_Name { get; set; }
        public string Tablet_Host_Name { get; set; }
        /// <summary>
        /// ActiveRegister is an int, not a bool, and reads 0 when unset.
        /// </summary>
        public int ActiveRegister { get; set; }
    
        public virtual Setup Setup { get; set; }
    }
}

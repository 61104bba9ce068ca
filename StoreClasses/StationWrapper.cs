/*
 * Loads one point-of-sale station's settings into a flat set of public fields and writes them
 * back. Settings come from two sources: a single Station row with fixed columns, and
 * Station_Expanded rows that hold parameter/value string pairs for that station. The constructor
 * that takes a station id reads both. It parses each expanded value by the field's type and uses a
 * per-field default when the parameter is absent, and label designs can fall back to
 * GetLabelDesign, which reads the shared Setup_Expanded table. SaveOrUpdate goes the other way: it
 * updates or inserts the Station row, then stages one SaveOrUpdateExpanded call per expanded
 * setting before a final commit. Both directions share the one context held in db.
 */
using StoreClasses.Models;
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.EntityClient;
using System.Data.Entity.Core.Objects;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.Validation;
using System.Linq;
using System.Security.Cryptography;

namespace StoreClasses
{
    /// <summary>
    /// Callers load a station with the two-argument constructor, edit the public fields, then call
    /// SaveOrUpdate. Field names often differ from the column or parameter they map to, as noted at
    /// each field.
    /// </summary>
    public class StationWrapper
    {
        /// <summary>
        /// One context per wrapper, obtained when the object is created and kept for its lifetime;
        /// the load and every later save go through this same context.
        /// </summary>
        esc_v20Entities1 db = EntityUtility.getEntities();
        /// <summary>
        /// Leaves every field at its type default: null strings and lists, false and zero. Before
        /// SaveOrUpdate is called on such an object, LabelFields and CustomerLabelFields must be
        /// set to lists. Otherwise the join loops throw, and the save returns false after the
        /// Station row has already been committed.
        /// </summary>
        public StationWrapper()
        {

        }
        /// <summary>
        /// Builds the wrapper from stored data for StationID, matching it case-insensitively in
        /// both tables. Expanded values are read first, then Station columns. An int.Parse or
        /// decimal.Parse on a non-numeric stored value throws out of the constructor. A missing
        /// Station row also throws, because sWorking is then null when its columns are read.
        /// </summary>
        public StationWrapper(string server, string StationID)
        {
            
            // FirstOrDefault gives null when no station matches. The expanded reads below still
            // run, and the failure only shows at the first access to sWorking further down.
            Station sWorking = db.Stations.FirstOrDefault(z => z.Station_ID.ToUpper() == StationID.ToUpper());
            // All expanded rows for the station are fetched once into memory. Each setting below
            // is then found in this list with Exists and First, both comparing Parameter
            // case-insensitively. If a parameter occurs twice, First takes the earlier one in list
            // order.
            List<Station_Expanded> temp = db.Station_Expanded.Where(z => z.Station_Number.ToUpper() == StationID.ToUpper()).ToList();
            // Boolean settings follow one rule. A stored value of TRUE or 1, in any case, gives
            // true, and any other stored value gives false. An absent parameter gives the default
            // after the last colon, false here. For example, "True", as written by bool.ToString
            // in SaveOrUpdate, reads back as true, while "yes" reads as false.
            BarcodeOnReceipts = temp.Exists(z => z.Parameter.ToUpper() == "BARCODE") ? (temp.First(z => z.Parameter.ToUpper() == "BARCODE").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "BARCODE").Value.ToUpper() == "1" ? true : false)) : false;
            // String settings are copied as stored when present and become an empty string when
            // absent.
            BarcodeCommand = temp.Exists(z => z.Parameter.ToUpper() == "BARCODECOMMAND") ? (temp.First(z => z.Parameter.ToUpper() == "BARCODECOMMAND").Value) : "";
            // Integer settings go through int.Parse, so a present but empty or non-numeric value
            // throws; an absent parameter gives 0.
            CL8000ComPort = temp.Exists(z => z.Parameter.ToUpper() == "CL8000COMPORT") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "CL8000COMPORT").Value) : 0;
            CL8000Speed = temp.Exists(z => z.Parameter.ToUpper() == "CL8000SPEED") ? (temp.First(z => z.Parameter.ToUpper() == "CL8000SPEED").Value) : "";
            UseReceiptCutter = temp.Exists(z => z.Parameter.ToUpper() == "CUTTER") ? (temp.First(z => z.Parameter.ToUpper() == "CUTTER").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "CUTTER").Value.ToUpper() == "1" ? true : false)) : false;
            CutterCommand = temp.Exists(z => z.Parameter.ToUpper() == "CUTTERCOMMAND") ? (temp.First(z => z.Parameter.ToUpper() == "CUTTERCOMMAND").Value) : "";
            DefAmazon = temp.Exists(z => z.Parameter.ToUpper() == "DEFAMAZON") ? (temp.First(z => z.Parameter.ToUpper() == "DEFAMAZON").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "DEFAMAZON").Value.ToUpper() == "1" ? true : false)) : false;
            DefInternet = temp.Exists(z => z.Parameter.ToUpper() == "DEFINTERNET") ? (temp.First(z => z.Parameter.ToUpper() == "DEFINTERNET").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "DEFINTERNET").Value.ToUpper() == "1" ? true : false)) : false;
            DefLocation = temp.Exists(z => z.Parameter.ToUpper() == "DEFLOCATION") ? (temp.First(z => z.Parameter.ToUpper() == "DEFLOCATION").Value) : "";
            DefUsedMax = temp.Exists(z => z.Parameter.ToUpper() == "DEFUSEDMAX") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFUSEDMAX").Value) : 0;
            DefWeight = temp.Exists(z => z.Parameter.ToUpper() == "DEFWEIGHT") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFWEIGHT").Value) : 0;
            DrawerCommand = temp.Exists(z => z.Parameter.ToUpper() == "DRAWERCOMMAND") ? (temp.First(z => z.Parameter.ToUpper() == "DRAWERCOMMAND").Value) : "";
            EMVDeviceName = temp.Exists(z => z.Parameter.ToUpper() == "EMVDEVICENAME") ? (temp.First(z => z.Parameter.ToUpper() == "EMVDEVICENAME").Value) : "";
            LabelXOffset = temp.Exists(z => z.Parameter.ToUpper() == "LABELXOFFSET") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "LABELXOFFSET").Value) : 0;
            LabelYOffset = temp.Exists(z => z.Parameter.ToUpper() == "LABELYOFFSET") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "LABELYOFFSET").Value) : 0;
            LogoCommand = temp.Exists(z => z.Parameter.ToUpper() == "LOGOCOMMAND") ? (temp.First(z => z.Parameter.ToUpper() == "LOGOCOMMAND").Value) : "";
            // Unlike the other integer settings, this one defaults to 1 when the parameter is
            // absent.
            numReceiptCopiesCC = temp.Exists(z => z.Parameter.ToUpper() == "NUMRECEIPTCOPIESCC") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "NUMRECEIPTCOPIESCC").Value) : 1;
            PDCXDeviceName = temp.Exists(z => z.Parameter.ToUpper() == "PDCXDEVICENAME") ? (temp.First(z => z.Parameter.ToUpper() == "PDCXDEVICENAME").Value) : "";
            PinPadPort = temp.Exists(z => z.Parameter.ToUpper() == "PINPADPORT") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "PINPADPORT").Value) : 0;
            PrintLogo = temp.Exists(z => z.Parameter.ToUpper() == "PRINTLOGO") ? (temp.First(z => z.Parameter.ToUpper() == "PRINTLOGO").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "PRINTLOGO").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultCategory = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTCATEGORY") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTCATEGORY").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTCATEGORY").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultCost = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTCOST") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTCOST").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTCOST").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultDepartment = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTDEPARTMENT") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTDEPARTMENT").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTDEPARTMENT").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultItemNumberType = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTITEMNUMBERTYPE") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTITEMNUMBERTYPE").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTITEMNUMBERTYPE").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultManufacturer = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTMANUFACTURER") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTMANUFACTURER").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTMANUFACTURER").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultPrice = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTPRICE") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTPRICE").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTPRICE").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultRetailPrice = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTRETAILPRICE") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTRETAILPRICE").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTRETAILPRICE").Value.ToUpper() == "1" ? true : false)) : false;
            // The only boolean setting here whose absent default is true. A stored value other
            // than TRUE or 1 still gives false.
            UseDefaults = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTS") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTS").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTS").Value.ToUpper() == "1" ? true : false)) : true;
            UseDefaultVendor1 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR1") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR1").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR1").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultVendor2 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR2") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR2").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR2").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefaultVendor3 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR3") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR3").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFAULTVENDOR3").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefLocation = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFLOCATION") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFLOCATION").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFLOCATION").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefUsedMax = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFUSEDMAX") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSEDMAX").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSEDMAX").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefWeight = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFWEIGHT") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFWEIGHT").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFWEIGHT").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefReorderLevel = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFREORDERLEVEL") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFREORDERLEVEL").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFREORDERLEVEL").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefReorderQuantity = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFREORDERQUANTITY") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFREORDERQUANTITY").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFREORDERQUANTITY").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefItemDesc1 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFITEMDESC1") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFITEMDESC1").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFITEMDESC1").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefItemDesc2 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFITEMDESC2") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFITEMDESC2").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFITEMDESC2").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefNotes = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFNOTES") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFNOTES").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFNOTES").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefUsed1 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFUSED1") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSED1").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSED1").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefUsed2 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFUSED2") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSED2").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFUSED2").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefTrade1 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFTRADE1") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADE1").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADE1").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefTrade2 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFTRADE2") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADE2").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADE2").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefTradeCash1 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFTRADECASH1") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADECASH1").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADECASH1").Value.ToUpper() == "1" ? true : false)) : false;
            UseDefTradeCash2 = temp.Exists(z => z.Parameter.ToUpper() == "USEDEFTRADECASH2") ? (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADECASH2").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEDEFTRADECASH2").Value.ToUpper() == "1" ? true : false)) : false;
            UseBonusPoints = temp.Exists(z => z.Parameter.ToUpper() == "USEBONUSPOINTS") ? (temp.First(z => z.Parameter.ToUpper() == "USEBONUSPOINTS").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "USEBONUSPOINTS").Value.ToUpper() == "1" ? true : false)) : false;
            DefServiceItem = temp.Exists(z => z.Parameter.ToUpper() == "DEFSERVICEITEM") ? (temp.First(z => z.Parameter.ToUpper() == "DEFSERVICEITEM").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "DEFSERVICEITEM").Value.ToUpper() == "1" ? true : false)) : false;
            DefEnforceMinAge = temp.Exists(z => z.Parameter.ToUpper() == "DEFENFORCEMINAGE") ? (temp.First(z => z.Parameter.ToUpper() == "DEFENFORCEMINAGE").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "DEFENFORCEMINAGE").Value.ToUpper() == "1" ? true : false)) : false;
            DefReorderLevel = temp.Exists(z => z.Parameter.ToUpper() == "DEFREORDERLEVEL") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFREORDERLEVEL").Value) : 0;
            DefReorderQuantity = temp.Exists(z => z.Parameter.ToUpper() == "DEFREORDERQUANTITY") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFREORDERQUANTITY").Value) : 0;
            DefDescription1 = temp.Exists(z => z.Parameter.ToUpper() == "DEFDESCRIPTION1") ? (temp.First(z => z.Parameter.ToUpper() == "DEFDESCRIPTION1").Value) : "";
            DefDescription2 = temp.Exists(z => z.Parameter.ToUpper() == "DEFDESCRIPTION2") ? (temp.First(z => z.Parameter.ToUpper() == "DEFDESCRIPTION2").Value) : "";
            DefNotes = temp.Exists(z => z.Parameter.ToUpper() == "DEFNOTES") ? (temp.First(z => z.Parameter.ToUpper() == "DEFNOTES").Value) : "";
            // Decimal settings use decimal.Parse with the current culture. SaveOrUpdate writes
            // them with decimal.ToString under the same rule, so a value such as 2.50 round-trips
            // as long as the culture is the same at save and at load.
            DefUsed1 = temp.Exists(z => z.Parameter.ToUpper() == "DEFUSED1") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFUSED1").Value) : 0;
            DefUsed2 = temp.Exists(z => z.Parameter.ToUpper() == "DEFUSED2") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFUSED2").Value) : 0;
            DefTrade1 = temp.Exists(z => z.Parameter.ToUpper() == "DEFTRADE1") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFTRADE1").Value) : 0;
            DefTrade2 = temp.Exists(z => z.Parameter.ToUpper() == "DEFTRADE2") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFTRADE2").Value) : 0;
            DefTradeCash1 = temp.Exists(z => z.Parameter.ToUpper() == "DEFTRADECASH1") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFTRADECASH1").Value) : 0;
            DefTradeCash2 = temp.Exists(z => z.Parameter.ToUpper() == "DEFTRADECASH2") ? decimal.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFTRADECASH2").Value) : 0;
            DefBonusPoints = temp.Exists(z => z.Parameter.ToUpper() == "DEFBONUSPOINTS") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFBONUSPOINTS").Value) : 0;
            DefMinAge = temp.Exists(z => z.Parameter.ToUpper() == "DEFMINAGE") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "DEFMINAGE").Value) : 0;
            DefaultVendorSearchInventoryInfo = temp.Exists(z => z.Parameter.ToUpper() == "DEFAULTVENDORSEARCHINVENTORYINFO") ? (temp.First(z => z.Parameter.ToUpper() == "DEFAULTVENDORSEARCHINVENTORYINFO").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "DEFAULTVENDORSEARCHINVENTORYINFO").Value.ToUpper() == "1" ? true : false)) : false;
            EnterprisePassword = temp.Exists(z => z.Parameter.ToUpper() == "ENTERPRISEPASSWORD") ? (temp.First(z => z.Parameter.ToUpper() == "ENTERPRISEPASSWORD").Value) : "";
            EnterpriseUsername = temp.Exists(z => z.Parameter.ToUpper() == "ENTERPRISEUSERNAME") ? (temp.First(z => z.Parameter.ToUpper() == "ENTERPRISEUSERNAME").Value) : "";
            StorePort = temp.Exists(z => z.Parameter.ToUpper() == "STOREPORT") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "STOREPORT").Value) : 0;
            StoreIP = temp.Exists(z => z.Parameter.ToUpper() == "STOREIP") ? (temp.First(z => z.Parameter.ToUpper() == "STOREIP").Value) : "";
            CorpIP = temp.Exists(z => z.Parameter.ToUpper() == "CORPIP") ? (temp.First(z => z.Parameter.ToUpper() == "CORPIP").Value) : "";
            // With no LABELDESIGN parameter, the design name comes from the shared label-printer
            // settings through GetLabelDesign, not from this station's rows.
            LabelDesign = temp.Exists(z => z.Parameter.ToUpper() == "LABELDESIGN") ? (temp.First(z => z.Parameter.ToUpper() == "LABELDESIGN").Value) : GetLabelDesign(server);
            // Stored as one semicolon-separated string; when absent it falls back to a fixed list
            // of ten field names. For example, "STORE;PRICE" gives the two entries STORE and
            // PRICE. Empty segments are kept, so "A;;B" gives three entries, the middle one empty.
            LabelFields = temp.Exists(z => z.Parameter.ToUpper() == "LABELFIELDS") ? temp.First(z => z.Parameter.ToUpper() == "LABELFIELDS").Value.Split(';').ToList() : "STORE;NAME;RETAIL;BARCODE;DESCRIPTION;DEPARTMENT;CATEGORY;PARTNUMBER;PRICE;NEWPRICE".Split(';').ToList();
            // Uses the same printer-derived fallback as LabelDesign, so with neither parameter
            // stored the two designs start out equal.
            CustomerLabelDesign = temp.Exists(z => z.Parameter.ToUpper() == "CUSTOMERLABELDESIGN") ? (temp.First(z => z.Parameter.ToUpper() == "CUSTOMERLABELDESIGN").Value) : GetLabelDesign(server);
            // The fallback splits an empty string, which gives a list holding one empty string
            // rather than an empty list. SaveOrUpdate joins that back to an empty string.
            CustomerLabelFields = temp.Exists(z => z.Parameter.ToUpper() == "CUSTOMERLABELFIELDS") ? temp.First(z => z.Parameter.ToUpper() == "CUSTOMERLABELFIELDS").Value.Split(';').ToList() : "".Split(';').ToList();
            CorpPort = temp.Exists(z => z.Parameter.ToUpper() == "CORPPORT") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "CORPPORT").Value) : 0;
            ReceiptFontSize = temp.Exists(z => z.Parameter.ToUpper() == "RECEIPTFONTSIZE") ? int.Parse(temp.First(z => z.Parameter.ToUpper() == "RECEIPTFONTSIZE").Value) : 8;
            CertificateLocation = temp.Exists(z => z.Parameter.ToUpper() == "CERTIFICATELOCATION") ? (temp.First(z => z.Parameter.ToUpper() == "CERTIFICATELOCATION").Value) : "";
            LastDatabaseSearched = temp.Exists(z => z.Parameter.ToUpper() == "LASTDATABASESEARCHED") ? (temp.First(z => z.Parameter.ToUpper() == "LASTDATABASESEARCHED").Value) : "";
            // When absent, the directory is a fixed subfolder path under the user's personal
            // documents folder, ending in a backslash.
            PictureDirectory = temp.Exists(z => z.Parameter.ToUpper() == "PICTUREDIRECTORY") ? (temp.First(z => z.Parameter.ToUpper() == "PICTUREDIRECTORY").Value) : System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\FenvoTia\\Pictures\\";
            AutoGenItemNumbers = temp.Exists(z => z.Parameter.ToUpper() == "AUTOGENITEMNUMBERS") ? (temp.First(z => z.Parameter.ToUpper() == "AUTOGENITEMNUMBERS").Value.ToUpper() == "TRUE" ? true : (temp.First(z => z.Parameter.ToUpper() == "AUTOGENITEMNUMBERS").Value.ToUpper() == "1" ? true : false)) : false;
            // Falls back to a fixed font name when no RECEIPTFONTSTYLE row exists.
            ReceiptFontStyle = temp.Exists(z => z.Parameter.ToUpper() == "RECEIPTFONTSTYLE") ? (temp.First(z => z.Parameter.ToUpper() == "RECEIPTFONTSTYLE").Value) : "Courier New";
            
            
            // From here on, values come from the Station row's fixed columns, some under short
            // names. API feeds AutoPrintInvoices, CDL the cash drawer location and PDL the pole
            // display location.
            AutoPrintInvoices = sWorking.API;
            BarcodePrinter = sWorking.BarcodePrinter;
            CashDrawerLocation = sWorking.CDL;
            Deadbeat_Control = sWorking.Deadbeat_Control;
            DefCat_ID = sWorking.DefCat_ID;
            // Nullable decimal money columns become doubles, with null mapped to 0. For example, a
            // stored 12.50 becomes 12.5, and SaveOrUpdate casts it back to decimal when writing.
            DefCost = (double)(sWorking.DefCost == null ? 0L : sWorking.DefCost);
            DefDept_ID = sWorking.DefDept_ID;
            DefManufacturer = sWorking.DefManufacturer;
            DefPrice = (double)(sWorking.DefPrice == null ? 0L : sWorking.DefPrice);
            DefRetail_Price = (double)(sWorking.DefRetail_Price == null ? 0L : sWorking.DefRetail_Price);
            DefTax1 = sWorking.DefTax1;
            DefTax2 = sWorking.DefTax2;
            DefTax3 = sWorking.DefTax3;
            DefVendor_Cost = (double)(sWorking.DefVendor_Cost == null ? 0L : sWorking.DefVendor_Cost);
            DefVendor_Cost2 = (double)(sWorking.DefVendor_Cost2 == null ? 0L : sWorking.DefVendor_Cost2);
            DefVendor_Cost3 = (double)(sWorking.DefVendor_Cost3 == null ? 0L : sWorking.DefVendor_Cost3);
            DefVendor_Number = sWorking.DefVendor_Number;
            DefVendor_Number2 = sWorking.DefVendor_Number2;
            DefVendor_Number3 = sWorking.DefVendor_Number3;
            Epson_Cutter_Port = sWorking.Epson_Cutter_Port;
            Host_Name = sWorking.Host_Name;
            TabletHostName = sWorking.Tablet_Host_Name;
            ActiveRegister = sWorking.ActiveRegister;
            Logo_Loc = sWorking.Logo_Loc;
            // Nullable integer columns map null to 0, so a stored null and a stored 0 look the
            // same after loading.
            Logo_Type = sWorking.Logo_Type == null ? 0 : (int)sWorking.Logo_Type;
            numReceiptCopies = sWorking.numReceiptCopies == null ? 0 : (int)sWorking.numReceiptCopies;
            PoleDisplayLocation = sWorking.PDL;
            Pole_Type = sWorking.Pole_Type == null ? 0 : (int)sWorking.Pole_Type;
            Printer_Port = sWorking.Printer_Port;
            Printer_Type = sWorking.Printer_Type;
            Prompt_Amt_Tend = sWorking.Prompt_Amt_Tend;
            Prompt_ID = sWorking.Prompt_ID;
            Prompt_Salesperson = sWorking.Prompt_Salesperson;
            Prompt_Table = sWorking.Prompt_Table;
            ReceiptPrinter = sWorking.ReceiptPrinter;
            Receipt_Format = sWorking.Receipt_Format;
            ReportPrinter = sWorking.ReportPrinter;
            // Sort-order columns are read as flags, and only the value 2 means show by
            // description; DSO drives categories and CSO departments. Any other stored value, such
            // as 1 or 0, reads as false, and SaveOrUpdate writes it back as 1, so a 0 becomes 1
            // after a save.
            ShowCategoriesbyDescription = sWorking.DSO == 2 ? true : false;
            ShowDepartmentbyDescription = sWorking.CSO == 2 ? true : false;
            ShowVendorsbyDescription = sWorking.VSO == 2 ? true : false;
            Show_Cust_Display = sWorking.Show_Cust_Display;
            Show_Toolbar = sWorking.Show_Toolbar;
            Station_ID = sWorking.Station_ID;
            Stock_Prompt = sWorking.Stock_Prompt;
            Store_ID = sWorking.Store_ID;
        }
        /// <summary>
        /// Chooses a label design name from the shared Setup_Expanded parameters LABELPRINTER and,
        /// for some printers, LABELSTYLE. Printer codes 1, 4 and 5 branch further on the style
        /// code. Codes 0, 2, 3 and 6 map straight to one name, and any other printer code gets the
        /// general default. The printer code is compared after ToUpper, the style code as stored.
        /// </summary>
        private string GetLabelDesign(string server)
        {
            // Any exception is caught, and the general default name is returned instead. That
            // includes First finding no LABELPRINTER or LABELSTYLE row, or a null Value on which
            // ToUpper is called.
            try
            {
                string design = "";
                // Setup_Expanded is queried on every call, not cached. The constructor may call
                // this twice, once for each design fallback.
                switch (db.Setup_Expanded.First(z => z.Parameter.ToUpper() == "LABELPRINTER").Value.ToUpper())
                {

                    case "0":
                        design = "Cognitive 2 inch label on 4 inch printer";
                        break;
                    case "1":
                        // Style codes 1 to 4 pick a variant. Any other style, including an empty
                        // or null value, picks the printer's standard design.
                        switch (db.Setup_Expanded.First(z => z.Parameter.ToUpper() == "LABELSTYLE").Value)
                        {
                            case "1":
                                design = "Cognitive 2 Inch Larger Price";
                                break;
                            case "2":
                                design = "Cognitive Code 93";
                                break;
                            case "3":
                                design = "Cognitive Alternate Design";
                                break;
                            case "4":
                                design = "Cognitive 2x.75";
                                break;
                            default:
                                design = "Cognitive 2 Inch";
                                break;
                        }
                        break;
                    case "2":
                        design = "C.Itoh";
                        break;
                    case "3":
                        design = "Citizen 4";
                        break;
                    case "4":
                        // Same style-code scheme as printer code 1, with names for this printer
                        // family.
                        switch (db.Setup_Expanded.First(z => z.Parameter.ToUpper() == "LABELSTYLE").Value)
                        {
                            case "1":
                                design = "Bixolon 2 Large Price Style";
                                break;
                            case "2":
                                design = "Bixolon 2 Alternate Design";
                                break;
                            case "3":
                                design = "Bixolon 2 Member Price";
                                break;
                            case "4":
                                design = "Bixolon 2x.75";
                                break;
                            default:
                                design = "Bixolon 2 Inch Standard";
                                break;
                        }
                        break;


                    case "5":
                        switch (db.Setup_Expanded.First(z => z.Parameter.ToUpper() == "LABELSTYLE").Value)
                        {
                            case "1":
                                design = "EPL 2inch price tag only";
                                break;
                            case "2":
                                design = "EPL2 Alternate Design";
                                break;
                            case "3":
                                design = "Bixolon 2 Member Price";
                                break;
                            case "4":
                                design = "EPL2 2x.75";
                                break;
                            default:
                                design = "EPL2 Standard Label";
                                break;
                        }
                        break;
                    case "6":
                        design = "EPL 2 inch on 4";
                        break;
                    // Unknown printer codes get the same name that the catch below returns, so the
                    // result is the same whether the code is unrecognised or the lookup fails.
                    default:
                        design = "Bixolon 2 Inch Standard";
                        break;
                }
                return design;
            }
            catch
            {
                return "Bixolon 2 Inch Standard";
            }
        }
        /// <summary>
        /// Stages one parameter/value pair for the current Station_ID without committing it. It
        /// updates the existing row when one matches both parameter and station case-insensitively,
        /// and otherwise adds a new row. Nothing reaches the database until SaveOrUpdate calls
        /// SaveChanges at the end, so a failure there drops every staged pair together.
        /// </summary>
        private void SaveOrUpdateExpanded(string mParameter, string mValue)
        {
            // The existence check queries the database, so a pair added earlier in the same
            // uncommitted batch is not seen. Each parameter should therefore be staged at most
            // once per save; two calls with the same new parameter would stage two inserts.
            if (db.Station_Expanded.Count(z => z.Parameter.ToUpper() == mParameter.ToUpper() && z.Station_Number.ToUpper() == Station_ID.ToUpper()) > 0)
            {
                Station_Expanded se = db.Station_Expanded.First(z => z.Parameter.ToUpper() == mParameter.ToUpper() && z.Station_Number.ToUpper() == Station_ID.ToUpper());


                se.Value = mValue;
                // Add marks the entity as Added. The next line overrides that to Modified, so
                // SaveChanges issues an update of the existing row, not an insert.
                db.Station_Expanded.Add(se);
                db.Entry(se).State = System.Data.Entity.EntityState.Modified;
                // Returning here keeps the insert path below from also running for an existing
                // parameter.
                return;
            }


            // New rows are keyed by this wrapper's Station_ID and by the parameter name exactly as
            // passed. The stored case is the caller's, for example "UseDefaults", and later
            // lookups ignore case.
            Station_Expanded expanded = new Station_Expanded
            {
                Store_ID = "1001",
                Station_Number = Station_ID,
                Parameter = mParameter,
                Value = mValue
            };
            db.Station_Expanded.Add(expanded);
            db.Entry(expanded).State = System.Data.Entity.EntityState.Added;
        }
        /// <summary>
        /// Writes the wrapper back in two stages. The Station row is updated or inserted and
        /// committed at once with its own SaveChanges. The expanded pairs are then staged and
        /// committed by a single final SaveChanges. Returns true only when both commits succeed.
        /// Any exception gives false with no detail, and if it happens after the first commit, the
        /// Station row stays saved while none of the expanded pairs are.
        /// </summary>
        public bool SaveOrUpdate()
        {

            try
            {
                // Existence is checked case-insensitively on Station_ID, as in the constructor. So
                // a wrapper loaded as "reg1" updates the row stored as "REG1" instead of inserting
                // a second one.
                if (db.Stations.Count(z => z.Station_ID.ToUpper() == Station_ID.ToUpper()) > 0)
                {
                    // When the constructor loaded this station through the same context, First
                    // returns that already tracked entity, and the assignments below overwrite its
                    // columns from the fields.
                    Station sWorking = db.Stations.First(z => z.Station_ID.ToUpper() == Station_ID.ToUpper());
                    sWorking.API = AutoPrintInvoices;
                    sWorking.BarcodePrinter = BarcodePrinter;
                    sWorking.CDL = CashDrawerLocation;
                    // Flags go back to the sort-order columns as 2 for true and 1 for false, the
                    // reverse of the constructor's check for 2.
                    sWorking.DSO = ShowCategoriesbyDescription ? 2 : 1;
                    sWorking.Deadbeat_Control = Deadbeat_Control;
                    sWorking.DefCat_ID = DefCat_ID;
                    // Double fields are cast back to decimal for the money columns. A double that
                    // decimal cannot hold, such as NaN, throws OverflowException here, and the
                    // save returns false before anything is committed.
                    sWorking.DefCost = (decimal)DefCost;
                    sWorking.DefDept_ID = DefDept_ID;
                    sWorking.DefManufacturer = DefManufacturer;
                    sWorking.DefPrice = (decimal)DefPrice;
                    sWorking.DefRetail_Price = (decimal)DefRetail_Price;
                    sWorking.DefTax1 = DefTax1;
                    sWorking.DefTax2 = DefTax2;
                    sWorking.DefTax3 = DefTax3;
                    sWorking.DefVendor_Cost = (decimal)DefVendor_Cost;
                    sWorking.DefVendor_Cost2 = (decimal)DefVendor_Cost2;
                    sWorking.DefVendor_Cost3 = (decimal)DefVendor_Cost3;
                    sWorking.DefVendor_Number = DefVendor_Number;
                    sWorking.DefVendor_Number2 = DefVendor_Number2;
                    sWorking.DefVendor_Number3 = DefVendor_Number3;
                    sWorking.CSO = ShowDepartmentbyDescription ? 2 : 1;
                    sWorking.Epson_Cutter_Port = Epson_Cutter_Port;
                    sWorking.Host_Name = Host_Name;
                    sWorking.Tablet_Host_Name = TabletHostName;
                    sWorking.ActiveRegister = ActiveRegister;
                    sWorking.Logo_Loc = Logo_Loc;
                    sWorking.Logo_Type = Logo_Type;
                    sWorking.numReceiptCopies = numReceiptCopies;
                    sWorking.PDL = PoleDisplayLocation;
                    sWorking.Pole_Type = Pole_Type;
                    sWorking.Printer_Port = Printer_Port;
                    sWorking.Printer_Type = Printer_Type;
                    sWorking.Prompt_Amt_Tend = Prompt_Amt_Tend;
                    sWorking.Prompt_ID = Prompt_ID;
                    sWorking.Prompt_Salesperson = Prompt_Salesperson;
                    sWorking.Prompt_Table = Prompt_Table;
                    sWorking.ReceiptPrinter = ReceiptPrinter;
                    sWorking.Receipt_Format = Receipt_Format;
                    sWorking.ReportPrinter = ReportPrinter;
                    sWorking.Show_Cust_Display = Show_Cust_Display;
                    sWorking.Show_Toolbar = Show_Toolbar;
                    sWorking.Stock_Prompt = Stock_Prompt;
                    sWorking.Store_ID = Store_ID;
                    sWorking.VSO = ShowVendorsbyDescription ? 2 : 1;
                    // Add followed by setting Modified makes SaveChanges update this existing row,
                    // the same pattern as in SaveOrUpdateExpanded.
                    db.Stations.Add(sWorking);
                    db.Entry(sWorking).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();

                }
                else
                {
                    // A new row takes every mapped field plus its Station_ID. Four port columns
                    // that have no matching field get the fixed value "NONE"; the update path
                    // above leaves those columns untouched.
                    Station station = new Station
                    {
                        API = AutoPrintInvoices,
                        BarcodePrinter = BarcodePrinter,
                        CDL = CashDrawerLocation,
                        DSO = ShowCategoriesbyDescription ? 2 : 1,
                        Deadbeat_Control = Deadbeat_Control,
                        DefCat_ID = DefCat_ID,
                        DefCost = (decimal)DefCost,
                        DefDept_ID = DefDept_ID,
                        DefManufacturer = DefManufacturer,
                        DefPrice = (decimal)DefPrice,
                        DefRetail_Price = (decimal)DefRetail_Price,
                        DefTax1 = DefTax1,
                        DefTax2 = DefTax2,
                        DefTax3 = DefTax3,
                        DefVendor_Cost = (decimal)DefVendor_Cost,
                        DefVendor_Cost2 = (decimal)DefVendor_Cost2,
                        DefVendor_Cost3 = (decimal)DefVendor_Cost3,
                        DefVendor_Number = DefVendor_Number,
                        DefVendor_Number2 = DefVendor_Number2,
                        DefVendor_Number3 = DefVendor_Number3,
                        CSO = ShowDepartmentbyDescription ? 2 : 1,
                        BCB_Port = "NONE",
                        Scale_Port = "NONE",
                        Ticket_Port = "NONE",
                        Voucher_Port = "NONE",
                        Epson_Cutter_Port = Epson_Cutter_Port,
                        Host_Name = Host_Name,
                        Tablet_Host_Name = TabletHostName,
                        ActiveRegister = ActiveRegister,
                        Logo_Loc = Logo_Loc,
                        Logo_Type = Logo_Type,
                        numReceiptCopies = numReceiptCopies,
                        PDL = PoleDisplayLocation,
                        Pole_Type = Pole_Type,
                        Printer_Port = Printer_Port,
                        Printer_Type = Printer_Type,
                        Prompt_Amt_Tend = Prompt_Amt_Tend,
                        Prompt_ID = Prompt_ID,
                        Prompt_Salesperson = Prompt_Salesperson,
                        Prompt_Table = Prompt_Table,
                        ReceiptPrinter = ReceiptPrinter,
                        Receipt_Format = Receipt_Format,
                        ReportPrinter = ReportPrinter,
                        Show_Cust_Display = Show_Cust_Display,
                        Show_Toolbar = Show_Toolbar,
                        Stock_Prompt = Stock_Prompt,
                        Store_ID = Store_ID,
                        VSO = ShowVendorsbyDescription ? 2 : 1,
                        Station_ID = Station_ID
                    };
                    db.Stations.Add(station);
                    db.Entry(station).State = System.Data.Entity.EntityState.Added;
                    db.SaveChanges();
                }
                // One call per expanded setting, each value turned into text with ToString.
                // Booleans are written as "True" or "False", which the constructor reads back
                // correctly because it compares after ToUpper. Parameter names are matched
                // case-insensitively, so the casing used here only matters for rows being
                // inserted.
                SaveOrUpdateExpanded("Barcode", BarcodeOnReceipts.ToString());
                SaveOrUpdateExpanded("BarcodeCommand", BarcodeCommand.ToString());
                SaveOrUpdateExpanded("CL8000ComPort", CL8000ComPort.ToString());
                SaveOrUpdateExpanded("CL8000Speed", CL8000Speed.ToString());
                SaveOrUpdateExpanded("Cutter", UseReceiptCutter.ToString());
                SaveOrUpdateExpanded("CutterCommand", CutterCommand.ToString());
                SaveOrUpdateExpanded("DefAmazon", DefAmazon.ToString());
                SaveOrUpdateExpanded("DefInternet", DefInternet.ToString());
                SaveOrUpdateExpanded("DefLocation", DefLocation.ToString());
                SaveOrUpdateExpanded("DefUsedMax", DefUsedMax.ToString());
                SaveOrUpdateExpanded("DefWeight", DefWeight.ToString());
                SaveOrUpdateExpanded("DrawerCommand", DrawerCommand.ToString());
                SaveOrUpdateExpanded("EMVDeviceName", EMVDeviceName.ToString());
                SaveOrUpdateExpanded("LabelXOffset", LabelXOffset.ToString());
                SaveOrUpdateExpanded("LabelYOffset", LabelYOffset.ToString());
                SaveOrUpdateExpanded("LogoCommand", LogoCommand.ToString());
                SaveOrUpdateExpanded("numReceiptCopiesCC", numReceiptCopiesCC.ToString());
                SaveOrUpdateExpanded("PDCXDeviceName", PDCXDeviceName.ToString());
                SaveOrUpdateExpanded("PinPadPort", PinPadPort.ToString());
                SaveOrUpdateExpanded("PrintLogo", PrintLogo.ToString());
                SaveOrUpdateExpanded("UseDefaultCategory", UseDefaultCategory.ToString());
                SaveOrUpdateExpanded("UseDefaultCost", UseDefaultCost.ToString());
                SaveOrUpdateExpanded("UseDefaultDepartment", UseDefaultDepartment.ToString());
                SaveOrUpdateExpanded("UseDefaultItemNumberType", UseDefaultItemNumberType.ToString());
                SaveOrUpdateExpanded("UseDefaultManufacturer", UseDefaultManufacturer.ToString());
                SaveOrUpdateExpanded("UseDefaultPrice", UseDefaultPrice.ToString());
                SaveOrUpdateExpanded("UseDefaultRetailPrice", UseDefaultRetailPrice.ToString());
                SaveOrUpdateExpanded("UseDefaults", UseDefaults.ToString());
                SaveOrUpdateExpanded("UseDefaultVendor1", UseDefaultVendor1.ToString());
                SaveOrUpdateExpanded("UseDefaultVendor2", UseDefaultVendor2.ToString());
                SaveOrUpdateExpanded("UseDefaultvendor3", UseDefaultVendor3.ToString());
                SaveOrUpdateExpanded("UseDefLocation", UseDefLocation.ToString());
                SaveOrUpdateExpanded("UseDefUsedMax", UseDefUsedMax.ToString());
                SaveOrUpdateExpanded("UseDefWeight", UseDefWeight.ToString());
                // String fields are passed as they are, without ToString.
                SaveOrUpdateExpanded("EnterprisePassword", EnterprisePassword);
                SaveOrUpdateExpanded("EnterpriseUsername", EnterpriseUsername);
                SaveOrUpdateExpanded("StorePort", StorePort.ToString());
                SaveOrUpdateExpanded("DefaultVendorSearchInventoryInfo", DefaultVendorSearchInventoryInfo.ToString());
                SaveOrUpdateExpanded("StoreIP", StoreIP);
                SaveOrUpdateExpanded("CorpIP", CorpIP);
                SaveOrUpdateExpanded("CorpPort", CorpPort.ToString());
                SaveOrUpdateExpanded("CertificateLocation", CertificateLocation);
                SaveOrUpdateExpanded("PictureDirectory", PictureDirectory);
                SaveOrUpdateExpanded("AutoGenItemNumbers", AutoGenItemNumbers.ToString());
                SaveOrUpdateExpanded("UseDefReorderLevel", UseDefReorderLevel.ToString());
                SaveOrUpdateExpanded("ReceiptFontSize", ReceiptFontSize.ToString());
                SaveOrUpdateExpanded("UseDefReorderQuantity", UseDefReorderQuantity.ToString());
                SaveOrUpdateExpanded("UseDefItemDesc1", UseDefItemDesc1.ToString());
                SaveOrUpdateExpanded("UseDefItemDesc2", UseDefItemDesc2.ToString());
                SaveOrUpdateExpanded("UseDefNotes", UseDefNotes.ToString());
                SaveOrUpdateExpanded("UseDefUsed1", UseDefUsed1.ToString());
                SaveOrUpdateExpanded("UseDefUsed2", UseDefUsed2.ToString());
                SaveOrUpdateExpanded("UseDefTrade1", UseDefTrade1.ToString());
                SaveOrUpdateExpanded("ReceiptFontStyle", ReceiptFontStyle);
                SaveOrUpdateExpanded("LastDatabaseSearched", LastDatabaseSearched.ToString());
                SaveOrUpdateExpanded("UseDefTrade2", UseDefTrade2.ToString());
                SaveOrUpdateExpanded("UseDefTradeCash1", UseDefTradeCash1.ToString());
                SaveOrUpdateExpanded("UseDefTradeCash2", UseDefTradeCash2.ToString());
                SaveOrUpdateExpanded("UseBonusPoints", UseBonusPoints.ToString());
                SaveOrUpdateExpanded("DefServiceItem", DefServiceItem.ToString());
                SaveOrUpdateExpanded("DefEnforceMinAge", DefEnforceMinAge.ToString());
                SaveOrUpdateExpanded("DefReorderLevel", DefReorderLevel.ToString());
                SaveOrUpdateExpanded("DefReorderQuantity", DefReorderQuantity.ToString());
                SaveOrUpdateExpanded("DefDescription1", DefDescription1.ToString());
                SaveOrUpdateExpanded("DefDescription2", DefDescription2.ToString());
                SaveOrUpdateExpanded("DefNotes", DefNotes.ToString());
                SaveOrUpdateExpanded("DefUsed1", DefUsed1.ToString());
                SaveOrUpdateExpanded("DefUsed2", DefUsed2.ToString());
                SaveOrUpdateExpanded("DefTrade1", DefTrade1.ToString());
                SaveOrUpdateExpanded("DefTrade2", DefTrade2.ToString());
                SaveOrUpdateExpanded("DefTradeCash1", DefTradeCash1.ToString());
                SaveOrUpdateExpanded("DefTradeCash2", DefTradeCash2.ToString());
                SaveOrUpdateExpanded("DefBonusPoints", DefBonusPoints.ToString());
                SaveOrUpdateExpanded("DefMinAge", DefMinAge.ToString());
                // Joins LabelFields with semicolons, the reverse of the constructor's Split. The
                // separator is added only once lf is non-empty, so a leading empty entry
                // disappears. For example, ["", "A"] gives "A", while ["STORE", "NAME"] gives
                // "STORE;NAME".
                string lf = "";
                foreach(string label in LabelFields)
                {
                    if (lf != "")
                    {
                        lf = lf + ";";
                    }
                    lf = lf + label;
                }
                SaveOrUpdateExpanded("LabelFields", lf);
                SaveOrUpdateExpanded("LabelDesign", LabelDesign);
                // lf is reset before the second join so customer fields do not carry over the
                // label fields. The one-empty-string default list joins to an empty string, which
                // splits back into that same default on the next load.
                lf = "";
                foreach(string label in CustomerLabelFields)
                {
                    if (lf != "")
                    {
                        lf = lf + ";";
                    }
                    lf = lf + label;
                }
                SaveOrUpdateExpanded("CustomerLabelFields", lf);
                SaveOrUpdateExpanded("CustomerLabelDesign", CustomerLabelDesign);
                


                // Commits in one call every expanded pair staged above. An exception here leaves
                // the Station row from the earlier commit in place and returns false.
                db.SaveChanges();

                return true;

            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Stored under the expanded parameter "Barcode", not under its own name.
        /// </summary>
        public bool BarcodeOnReceipts;

        public string BarcodeCommand;

        /// <summary>
        /// Declared nullable, but the two-argument constructor assigns either a parsed value or 0.
        /// </summary>
        public int? CL8000ComPort;

        public string CL8000Speed;

        /// <summary>
        /// Stored under the expanded parameter "Cutter".
        /// </summary>
        public bool UseReceiptCutter;

        public string CutterCommand;

        public bool DefAmazon;

        public bool DefInternet;

        public string DefLocation;

        public int DefUsedMax;

        public int DefWeight;

        public string DrawerCommand;

        public string EMVDeviceName;

        public int LabelXOffset;

        public int LabelYOffset;

        public string LogoCommand;

        /// <summary>
        /// Separate from numReceiptCopies. This one lives in Station_Expanded and defaults to 1;
        /// the other is a Station column whose null reads as 0.
        /// </summary>
        public int numReceiptCopiesCC;

        public string PDCXDeviceName;

        /// <summary>
        /// Declared nullable, but the two-argument constructor assigns either a parsed value or 0.
        /// </summary>
        public int? PinPadPort;

        public bool PrintLogo;

        public bool UseDefaultCategory;

        public bool UseDefaultCost;

        public bool UseDefaultDepartment;

        public bool UseDefaultItemNumberType;

        public bool UseDefaultManufacturer;

        public bool UseDefaultPrice;

        public bool UseDefaultRetailPrice;

        /// <summary>
        /// Defaults to true when the station has no USEDEFAULTS row.
        /// </summary>
        public bool UseDefaults;

        public bool UseDefaultVendor1;

        public bool UseDefaultVendor2;

        public bool UseDefaultVendor3;

        public bool UseDefLocation;

        public bool UseDefUsedMax;

        public bool UseDefWeight;

        /// <summary>
        /// Identifies the station in both tables and is compared case-insensitively on load and
        /// save. The update path never writes this column, so changing the field makes SaveOrUpdate
        /// target, or create, a different row.
        /// </summary>
        public string Station_ID;

        public string Store_ID;

        /// <summary>
        /// Maps to the DSO column; true when that column holds 2.
        /// </summary>
        public bool ShowCategoriesbyDescription;

        /// <summary>
        /// Maps to the CSO column; true when that column holds 2.
        /// </summary>
        public bool ShowDepartmentbyDescription;

        /// <summary>
        /// Maps to the VSO column; true when that column holds 2.
        /// </summary>
        public bool ShowVendorsbyDescription;

        /// <summary>
        /// Maps to the CDL column.
        /// </summary>
        public string CashDrawerLocation;

        /// <summary>
        /// Maps to the PDL column.
        /// </summary>
        public string PoleDisplayLocation;

        /// <summary>
        /// A null Pole_Type column reads as 0.
        /// </summary>
        public int Pole_Type;

        public string Epson_Cutter_Port;

        public int Printer_Type;

        public string Printer_Port;

        public bool Show_Cust_Display;

        public bool Show_Toolbar;

        /// <summary>
        /// Maps to the API column and is kept as a string.
        /// </summary>
        public string AutoPrintInvoices;

        public int Receipt_Format;

        public bool Deadbeat_Control;

        public bool Prompt_Amt_Tend;

        public bool Prompt_Table;

        public bool Prompt_ID;

        public bool Prompt_Salesperson;

        /// <summary>
        /// A null Logo_Type column reads as 0.
        /// </summary>
        public int Logo_Type;

        public string Logo_Loc;

        public bool Stock_Prompt;

        public int numReceiptCopies;

        public bool Dirty;

        public string ReceiptPrinter;

        public string ReportPrinter;

        public string BarcodePrinter;

        public string DefDept_ID;

        public string DefCat_ID;

        public string DefManufacturer;

        /// <summary>
        /// Held as a double while the column is decimal. Null reads as 0, and the value is cast
        /// back to decimal on save.
        /// </summary>
        public double DefCost;

        public double DefPrice;

        public double DefRetail_Price;

        public string DefVendor_Number;

        public string DefVendor_Number2;

        public string DefVendor_Number3;

        public double DefVendor_Cost;

        public double DefVendor_Cost2;

        public double DefVendor_Cost3;

        public bool DefTax1;

        public bool DefTax2;

        public bool DefTax3;

        public string Host_Name;

        public string CorpIP;

        public int CorpPort;

        public string StoreIP;

        public int StorePort;

        public string CertificateLocation;

        public string EnterpriseUsername;

        public string EnterprisePassword;

        /// <summary>
        /// Comes from the LABELDESIGN parameter or, when that is absent, from GetLabelDesign.
        /// </summary>
        public string LabelDesign;

        /// <summary>
        /// Loaded by splitting on semicolons and saved by joining with them. It must be non-null
        /// when SaveOrUpdate runs.
        /// </summary>
        public List<string> LabelFields;

        public string CustomerLabelDesign;

        /// <summary>
        /// Defaults to a list holding one empty string; split and joined the same way as
        /// LabelFields.
        /// </summary>
        public List<string> CustomerLabelFields;

        /// <summary>
        /// Defaults to a folder under the user's personal documents folder when unset.
        /// </summary>
        public string PictureDirectory;

        public bool AutoGenItemNumbers;

        public bool UseDefReorderLevel;

        public bool UseDefReorderQuantity;

        public bool UseDefItemDesc1;

        public bool UseDefItemDesc2;

        public bool UseDefNotes;

        public bool UseDefUsed1;

        public bool UseDefUsed2;

        public bool UseDefTrade1;

        public bool UseDefTrade2;

        public bool UseDefTradeCash1;

        public bool UseDefTradeCash2;

        public bool UseBonusPoints;

        public bool DefServiceItem;

        public bool DefEnforceMinAge;

        public int DefReorderLevel;

        public int DefReorderQuantity;

        public string DefDescription1;

        public string DefDescription2;

        public string DefNotes;

        /// <summary>
        /// Parsed and written with the current culture's decimal format, like the other decimal
        /// settings.
        /// </summary>
        public decimal DefUsed1;

        public decimal DefUsed2;

        public decimal DefTrade1;

        public decimal DefTrade2;

        public decimal DefTradeCash1;

        public decimal DefTradeCash2;

        public int DefBonusPoints;

        public int DefMinAge;

        /// <summary>
        /// Maps to the Tablet_Host_Name column.
        /// </summary>
        public string TabletHostName;

        public int ActiveRegister;

        public string LastDatabaseSearched;

        /// <summary>
        /// Defaults to a fixed font name when unset.
        /// </summary>
        public string ReceiptFontStyle;

        /// <summary>
        /// Defaults to 8 when unset.
        /// </summary>
        public int ReceiptFontSize;

        /// <summary>
        /// Stored in Station_Expanded like the other flags and read as true only for TRUE or 1.
        /// </summary>
        public bool DefaultVendorSearchInventoryInfo;
    }
}

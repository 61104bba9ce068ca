/*
 * Loads store-wide settings into public fields when an instance is built, and writes them back
 * when SaveOrUpdate is called; both directions go through the one entity context held in db. The
 * settings come from the first Setups row, the first Tax_Rate row, the first Coupon_Layout row,
 * and name/value rows in Setup_Expanded. The private LoadExpanded* helpers find a Setup_Expanded
 * row by exact name, convert its text, and return a fixed default on any exception.
 * SaveOrUpdateExpanded matches the name ignoring case and stages either an update or an insert.
 * SaveOrUpdate stages all of its writes and commits them with a single SaveChanges call, returning
 * false if any step throws.
 */
using System;
using System.Data;
using System.Data.Entity;
using System.Data.SqlTypes;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// Changes made to an instance's fields stay in memory until SaveOrUpdate stages them on db and
    /// commits them.
    /// </summary>
    public class StoreWrapper
    {
        #region Variables

        /// <summary>
        /// Holds ten entries, filled from Setup Invoice_Notes_1 through Invoice_Notes_10.
        /// SaveOrUpdate reads indexes 0 to 9, so an array put in its place needs at least ten
        /// entries, or the save throws and returns false.
        /// </summary>
        public string[] GeneralInvoiceNotes;
        /// <summary>
        /// Holds five entries from Setup Company_Info_1 through Company_Info_5. SaveOrUpdate reads
        /// indexes 0 to 4.
        /// </summary>
        public string[] CompanyInfo;
        /// <summary>
        /// Holds five lines from the first Coupon_Layout row (Line1 to Line5), written back to the
        /// same row by SaveOrUpdate.
        /// </summary>
        public string[] Couponing;

        public bool RoundUpTax;
        public bool SalesOnFull;
        /// <summary>
        /// Holds three flags from DisableTax1_Used, DisableTax2_Used and DisableTax3_Used. Index i
        /// matches key number i+1, in step with TaxRates.
        /// </summary>
        public bool[] NoUsedTax;

        /// <summary>
        /// Holds three names from Tax1_Name through Tax3_Name of the first Tax_Rate row,
        /// index-aligned with TaxRates.
        /// </summary>
        public string[] TaxRateDescs;
        /// <summary>
        /// Holds three rates read from the first Tax_Rate row. SaveOrUpdate stores them as float,
        /// so a value such as 0.0825 returns on the next load as the nearest float rather than
        /// exactly 0.0825.
        /// </summary>
        public double[] TaxRates;

        /// <summary>
        /// Stored under the key "UseExtendedUsedPrices".
        /// </summary>
        public bool UseExtendedPrices;
        /// <summary>
        /// Holds two labels from DescriptionCond1 and DescriptionCond2.
        /// </summary>
        public string[] ConditionLabel;

        /// <summary>
        /// Stored under the key "UseTradein_Price".
        /// </summary>
        public bool TradeInUseTradePrice;
        /// <summary>
        /// Stored under "TradeInCashDiscount". Because it is read through LoadExpandedDouble, a
        /// missing or unparsable value gives -1.
        /// </summary>
        public Double PercentLessCash;
        /// <summary>
        /// Stored under the key "UseConditions".
        /// </summary>
        public bool UseConditionCodesAE;
        /// <summary>
        /// Holds five descriptions for conditions A to E (DescriptionCondA to DescriptionCondE), at
        /// indexes 0 to 4.
        /// </summary>
        public string[] ConditionDesc;
        /// <summary>
        /// Holds five values from SaleDiscountCondA to SaleDiscountCondE, at indexes 0 to 4. A
        /// missing key gives -1 at its index.
        /// </summary>
        public double[] ConditionUsedDiscount;
        /// <summary>
        /// Holds five values from TradeDiscountCondA to TradeDiscountCondE, with the same indexing
        /// and the same -1 default as ConditionUsedDiscount.
        /// </summary>
        public double[] ConditionTradeDiscount;
        /// <summary>
        /// Stored under the key "BlockCashCustomerTrades".
        /// </summary>
        public bool DoNotAcceptTradesFromCashCustomer;
        public bool SuggestUsed;
        /// <summary>
        /// Stored under the key "AuditQuanChanges".
        /// </summary>
        public bool AuditQuantityChanges;
        public bool PromptCashierID;
        public bool PromptSalesperson;
        public bool LimitAccessToSalesReport;
        public bool LimitAccessToTradeinReport;
        /// <summary>
        /// Stored under the key "RequireReLogIn".
        /// </summary>
        public bool RequireLoginForInventory;
        /// <summary>
        /// Stored under the key "RequirePasswordForTimeclock".
        /// </summary>
        public bool RequirePasswordForClock;
        /// <summary>
        /// Stored under the key "LimitDDRDates".
        /// </summary>
        public bool CurrentDateForDDR;
        public bool StockPrompt;
        public bool NoOutOfStockSales;
        public bool CombineLines;
        /// <summary>
        /// Stored as free text under the key "Promotions". No parsing is done here.
        /// </summary>
        public string PromotionPrices;
        /// <summary>
        /// When the key is missing, the constructor puts a fixed authorization sentence here.
        /// </summary>
        public string RepairDisclaimer;
        /// <summary>
        /// Stored under the key "DisableInactive".
        /// </summary>
        public bool DotNotSellInactiveItems;
        /// <summary>
        /// Comes from the Setup column Last_Price_Lookup, not from Setup_Expanded.
        /// </summary>
        public bool LastPriceOverride;
        /// <summary>
        /// Stored inverted under the key "DefaultUsed". A true value here is saved as "False".
        /// </summary>
        public bool DefaultInvoicetoNew;
        /// <summary>
        /// Stored under "SearchAlt". ScanISBN is stored under "SearchISBN".
        /// </summary>
        public bool ScanAltItemNumber;
        public bool ScanISBN;
        /// <summary>
        /// Stored under "MaxPercentPrebooks". It is -1 when the key is missing.
        /// </summary>
        public double PercentAbovePrebooks;
        /// <summary>
        /// Stored as text under the key "BonusPointsPlan".
        /// </summary>
        public string BonusPointsStyle;
        /// <summary>
        /// Stored under the key "SellPreordersPostStreet".
        /// </summary>
        public bool SellPreordersAfterStreet;
        public bool PrintLabelForTrades;
        public bool PrintPrice1ForTrades;

        /// <summary>
        /// The gift fields map to AllowGiftCerts, GCSaleDefault, GCCreditDefault and
        /// GiftCards_Type.
        /// </summary>
        public bool AllowGiftCerts;
        public string DefaultGiftSales;
        public string DefaultGiftCredit;
        public string GiftMethod;
        /// <summary>
        /// Comes from the Setup column BarcodeType.
        /// </summary>
        public string DefaultItemNumberType;
        /// <summary>
        /// Stored under the key "PromptAddFromInstantPOs".
        /// </summary>
        public bool AddInvoiceFromInstantPOs;

        /// <summary>
        /// Stored under the key "SpecialQuickSearch".
        /// </summary>
        public bool QuickSearchReturnAllWithTitle;
        public bool UsePriceTables;

        /// <summary>
        /// Stored under the key "PromptForSNonPOs".
        /// </summary>
        public bool SerialNumberPOs;
        /// <summary>
        /// Each prefix has two keys: AddPrefixNew and AddPrefixUsed hold the on/off flags, and
        /// PrefixNew and PrefixUsed hold the text.
        /// </summary>
        public bool NewPrefixEnabled;
        public string NewPrefix;
        public bool UsedPrefixEnabled;
        public string UsedPrefix;

        /// <summary>
        /// The flag is stored under "CorpBB" and the percentage under "CorpBBMarkup". A missing
        /// percentage gives -1.
        /// </summary>
        public bool UsedPricebyTradeinPriceEnabled;
        public double UsedPricebyTradeinPricePercentage;

        /// <summary>
        /// The flag is stored under "AutoPrice".
        /// </summary>
        public bool PricebyCostEnabled;
        /// <summary>
        /// Loaded from two places: first the Setup column CostMarkUpPerc, then the key "CostMarkup"
        /// when that key exists. SaveOrUpdate writes it to both places.
        /// </summary>
        public double PricebyCostPercent;

        /// <summary>
        /// The flag is stored under "EnableAutofill", and the two discounts under AutoUsed1 and
        /// AutoUsed2. Each discount defaults to -1.
        /// </summary>
        public bool AutoGenUsed;
        public double Used1DiscountfromNew;
        public double Used2DiscountfromNew;

        /// <summary>
        /// The flag is stored under "EnableAutofillTrades". The credit values use AutoTradeIn1 and
        /// AutoTradeIn2.
        /// </summary>
        public bool AutoGenTradein;
        public double Trade1CreditFromUsed;
        public double Trade2CreditFromUsed;

        /// <summary>
        /// Stored under AutoTradeInCash1 and AutoTradeInCash2. Each defaults to -1.
        /// </summary>
        public double Trade1CashFromUsed;
        public double Trade2CashFromUsed;

        /// <summary>
        /// AverageCostNew comes from the Setup column Average_Cost. AverageCostUsed comes from the
        /// key "Average_Cost_Used".
        /// </summary>
        public bool AverageCostNew;
        public bool AverageCostUsed;
        /// <summary>
        /// Stored under the key "AutoCost".
        /// </summary>
        public bool CostFromRetailVendorDiscount;
        /// <summary>
        /// Stored under "PopupCustomerNotes". ShowNotesItem uses "DisplayItemNotes".
        /// </summary>
        public bool ShowNotesCustomer;

        public bool ShowNotesItem;

        /// <summary>
        /// Comes from the Setup column CC_Processing.
        /// </summary>
        public string CreditCardMethod;

        /// <summary>
        /// These PDCX fields read and write the keys MercuryMerchantID, MercuryMainServer,
        /// MercuryBackupServer, MercuryGiftMainServer and MercuryGiftBackupServer.
        /// </summary>
        public string PDCXMerchantID;

        //   This is the main credit card IP address.
        public string PDCXCredit1Server;

        //   This is the backup credit card IP address.
        public string PDCXCredit2Server;

        //   This is the main gift card IP address.
        public string PDCXGift1Server;

        //   This is the backup gift card IP address.
        public string PDCXGift2Server;

        /// <summary>
        /// Stored under the key "PDCXLogging".
        /// </summary>
        public bool PDCXEnableLogging;

        /// <summary>
        /// The constructor fills these five fields from the same keys as the PDCX merchant and
        /// server fields. SaveOrUpdate writes those keys only from the PDCX fields.
        /// </summary>
        public string TransSentryMerchantID;
        public string TransSentryCredit1Server;
        public string TransSentryCredit2Server;
        public string TransSentryGift1Server;
        public string TransSentryGift2Server;
        /// <summary>
        /// The three TransSentry flags use the keys TransSentryDebitEnabled,
        /// TransSentryPromptCCAmount and TransSentryAllowVoiceAuth.
        /// </summary>
        public bool TransSentryEnableDebit;
        public bool TransSentryPromptCCAmount;
        public bool TransSentryAllowVoiceAuths;

        public string IngramFTPUsername;
        public string IngramFTPPassword;
        public string IngramIP;
        public string IngramAccountPassword;

        /// <summary>
        /// Read from EDICustNum and EDIShipToNum through LoadExpandedDouble and then cast to int. A
        /// missing key gives -1, and a stored "12.9" becomes 12.
        /// </summary>
        public int AECCustomerNumber;
        public int AECShipToNumber;

        public string EmailUsername;
        public string EmailPassword;
        public string EmailServer;
        public string EmailFrom;
        /// <summary>
        /// Kept as a string in both directions. No number conversion is done here.
        /// </summary>
        public string EmailPort;
        /// <summary>
        /// This value is read from "EmailMode" through LoadExpandedDouble, so a missing key gives
        /// -1, which is none of the listed modes.
        /// </summary>
        public int EmailReceiptForInvoice;   //   0 = none, 1 = for every invoice, 2 = check for email

        /// <summary>
        /// Read with LoadExpandedInt, so a missing or non-integer value gives 1.
        /// </summary>
        public int LabelQuantity;

        public bool EmailIncludeCoupon;
        /// <summary>
        /// Stored under the key "EmailCouponText".
        /// </summary>
        public string EmailCouponText;

        /// <summary>
        /// The AWSMerchantID, AWSMarketID, AWSKey and AWSSecretKey keys are read and written as
        /// plain strings.
        /// </summary>
        public string AmazonMerchantID;
        public string AmazonMarketplaceID;
        public string AmazonAccessKeyID;
        public string AmazonSecretKeyID;
        public bool LeadsOnlineEnabled;
        public string LeadsOnlineStoreID;
        public string LeadsOnlineUsername;
        public string LeadsOnlinePassword;
        /// <summary>
        /// QuickImport is stored under "UseQI". QuickImportCheckDigit is stored under
        /// "AddCheckDigitToImports".
        /// </summary>
        public bool QuickImport;
        public bool QuickImportCheckDigit;

        /// <summary>
        /// These three fields map to the keys QIDB0, QIDB1 and QIDB2 in that order.
        /// </summary>
        public string ImportDatabase1;
        public string ImportDatabase2;
        public string ImportDatabase3;

        public bool TaxTradeIns;
        public string BackupDirectory;
        public bool SuppressErrors;

        /// <summary>
        /// Built with ToString from the Setup column StoreID. SaveOrUpdate does not write it, and
        /// rows that SaveOrUpdateExpanded inserts do not use it.
        /// </summary>
        public string StoreID;
        public bool VGPCUseMajorRetailFeed;
        /// <summary>
        /// Stored under the key "BRECats".
        /// </summary>
        public bool ImportBRECats;

        //	Used with price table.  This governs whether the "used price" is shown in red (if too low) or black (if just about right).
        public bool ShowUsedModifiers;

        /// <summary>
        /// The eight category and department flags are written as "1" or "0". LoadExpandedBool
        /// accepts that format as well as "True"/"False".
        /// </summary>
        public bool AECCats;
        public bool AECDepts;
        public bool ImpIngramCats;
        public bool ImpIngramDepts;
        public bool VPDCats;
        public bool VPDDepts;
        public bool SuperfileCats;
        public bool SuperfileDepts;

        /// <summary>
        /// Read from the Setup columns Discount_A through Discount_E. A null column becomes 0.
        /// </summary>
        public float DiscountA;
        public float DiscountB;
        public float DiscountC;
        public float DiscountD;
        public float DiscountE;
        public bool PrintTradeinSigline;
        /// <summary>
        /// Written as "1" or "0", as is NoGridEditing.
        /// </summary>
        public bool SuppressSearch;
        public bool NoGridEditing;
        /// <summary>
        /// Read with LoadExpandedInt, so it is 1 when missing. NumberParallelAppointments follows
        /// the same rule.
        /// </summary>
        public int ScheduleType;
        public bool UseLaborScheduler;
        public bool AllowOffDutyScheduling;
        public int NumberParallelAppointments;

        /// <summary>
        /// The close times default to "11:59 PM" and the start times to "12:00 AM" when their key
        /// is missing. They are kept as text and never parsed here.
        /// </summary>
        public string HoursCloseFri;
        public string HoursCloseMon;
        public string HoursCloseSat;
        public string HoursCloseSun;
        public string HoursCloseThu;
        public string HoursCloseTue;
        public string HoursCloseWed;
        public string HoursStartFri;
        public string HoursStartMon;
        public string HoursStartSat;
        public string HoursStartSun;
        public string HoursStartThu;
        public string HoursStartTue;
        public string HoursStartWed;

        public bool DoNotAssignPaymentsToInvoices;

        public bool AutosearchAfterAdding;
        public bool AutosearchAfterEditing;
        public bool AutogenerateCustnums;
        public bool UseVendorCost;

        /// <summary>
        /// The Parable fields map to keys of the same names.
        /// </summary>
        public bool ParableEnabled;
        public string ParableSAN;
        public string ParableUsername;
        public string ParablePassword;
        public string ParableFTPAddress;
        /// <summary>
        /// Set to the SqlDateTime minimum when the key is missing or its text fails DateTime.Parse.
        /// </summary>
        public DateTime ParableLastSent;

        /// <summary>
        /// The one context shared by the constructor, SaveOrUpdate and every helper. It is created
        /// when the field is initialized, so it exists before the constructor body runs.
        /// </summary>
        public esc_v20Entities1 db = EntityUtility.getEntities();

        #endregion
        //assign class variables fron DB
        public StoreWrapper(string Server)
        {
                // Setups.First() is not inside a try block. An empty Setups table makes First
                // throw, and the object is not built. Tax_Rate and Coupon_Layout below behave the
                // same way.
                Setup setup = db.Setups.First();

                AverageCostNew = setup.Average_Cost;
                CreditCardMethod = setup.CC_Processing;

                CompanyInfo = new string[5];
                // Kept as text. SaveOrUpdate never writes it back.
                StoreID = setup.StoreID.ToString();
                DefaultItemNumberType = setup.BarcodeType;
                CompanyInfo[0] = setup.Company_Info_1;
                CompanyInfo[1] = setup.Company_Info_2;
                CompanyInfo[2] = setup.Company_Info_3;
                CompanyInfo[3] = setup.Company_Info_4;
                CompanyInfo[4] = setup.Company_Info_5;
                // A null discount maps to 0 before the float cast. For example, null gives 0f and
                // 15 gives 15f. The other four lines follow the same rule.
                DiscountA = (float)(setup.Discount_A == null ? 0 : setup.Discount_A);
                DiscountB = (float)(setup.Discount_B == null ? 0 : setup.Discount_B);
                DiscountC = (float)(setup.Discount_C == null ? 0 : setup.Discount_C);
                DiscountD = (float)(setup.Discount_D == null ? 0 : setup.Discount_D);
                DiscountE = (float)(setup.Discount_E == null ? 0 : setup.Discount_E);
                // This value only holds until the CostMarkup load further down. The expanded
                // setting overwrites it when that key exists, and when that key is unparsable it
                // becomes -1.
                PricebyCostPercent = (float)(setup.CostMarkUpPerc == null ? 0 : setup.CostMarkUpPerc);
                // Exactly ten slots, which SaveOrUpdate later reads by index.
                GeneralInvoiceNotes = new string[10];
                GeneralInvoiceNotes[0] = setup.Invoice_Notes_1;
                GeneralInvoiceNotes[1] = setup.Invoice_Notes_2;
                GeneralInvoiceNotes[2] = setup.Invoice_Notes_3;
                GeneralInvoiceNotes[3] = setup.Invoice_Notes_4;
                GeneralInvoiceNotes[4] = setup.Invoice_Notes_5;
                GeneralInvoiceNotes[5] = setup.Invoice_Notes_6;
                GeneralInvoiceNotes[6] = setup.Invoice_Notes_7;
                GeneralInvoiceNotes[7] = setup.Invoice_Notes_8;
                GeneralInvoiceNotes[8] = setup.Invoice_Notes_9;
                GeneralInvoiceNotes[9] = setup.Invoice_Notes_10;
                LastPriceOverride = setup.Last_Price_Lookup;
                CombineLines = setup.Line_Combine;

                // From here on, each expanded setting falls back to its helper's default when its
                // key is missing: false for bools, -1 for doubles, 1 for ints, and "" for strings.
                BackupDirectory = LoadExpandedString("BackupDirectory");
                QuickImportCheckDigit = LoadExpandedBool("AddCheckDigitToImports");
                NewPrefixEnabled = LoadExpandedBool("AddPrefixNew");
                UsedPrefixEnabled = LoadExpandedBool("AddPrefixUsed");
                AllowGiftCerts = LoadExpandedBool("AllowGiftCerts");
                AuditQuantityChanges = LoadExpandedBool("AuditQuanChanges");
                AutosearchAfterAdding = LoadExpandedBool("AutosearchAfterAdding");
                AutosearchAfterEditing = LoadExpandedBool("AutosearchAfterEditing");
                CostFromRetailVendorDiscount = LoadExpandedBool("AutoCost");
                PricebyCostEnabled = LoadExpandedBool("AutoPrice");
                UsedPricebyTradeinPriceEnabled = LoadExpandedBool("CorpBB");
                UsedPricebyTradeinPricePercentage = LoadExpandedDouble("CorpBBMarkup");
                Trade1CreditFromUsed = LoadExpandedDouble("AutoTradeIn1");
                Trade1CashFromUsed = LoadExpandedDouble("AutoTradeInCash1");
                Trade2CashFromUsed = LoadExpandedDouble("AutoTradeInCash2");
                Trade2CreditFromUsed = LoadExpandedDouble("AutoTradeIn2");
                Used1DiscountfromNew = LoadExpandedDouble("AutoUsed1");
                Used2DiscountfromNew = LoadExpandedDouble("AutoUsed2");
                LabelQuantity = LoadExpandedInt("LabelQuantity");
                AverageCostUsed = LoadExpandedBool("Average_Cost_Used");
                UseExtendedPrices = LoadExpandedBool("UseExtendedUsedPrices");
                AmazonAccessKeyID = LoadExpandedString("AWSKey");
                AmazonMarketplaceID = LoadExpandedString("AWSMarketID");
                AmazonMerchantID = LoadExpandedString("AWSMerchantID");
                AutogenerateCustnums = LoadExpandedBool("AutogenerateCustnums");
                AmazonSecretKeyID = LoadExpandedString("AWSSecretKey");
                DoNotAcceptTradesFromCashCustomer = LoadExpandedBool("BlockCashCustomerTrades");
                BonusPointsStyle = LoadExpandedString("BonusPointsPlan");
                // Any() guards the overwrite, so a missing key keeps the Setup value instead of
                // -1. For example, Setup 10 with CostMarkup "12.5" gives 12.5, and Setup 10 with
                // no CostMarkup row stays 10.
                if (db.Setup_Expanded.Any(z => z.Parameter.Equals("CostMarkup")))
                    PricebyCostPercent = LoadExpandedDouble("CostMarkup");
                // The stored flag is negated. A missing "DefaultUsed" reads as false, so
                // DefaultInvoicetoNew becomes true.
                DefaultInvoicetoNew = !LoadExpandedBool("DefaultUsed");
                PrintTradeinSigline = LoadExpandedBool("PrintTradeinSigline");
                TradeInUseTradePrice = LoadExpandedBool("UseTradein_Price");
                // Two label slots, which SaveOrUpdate reads as indexes 0 and 1.
                ConditionLabel = new string[2];
                ConditionLabel[0] = LoadExpandedString("DescriptionCond1");
                ConditionLabel[1] = LoadExpandedString("DescriptionCond2");
                // Five slots for conditions A to E.
                ConditionDesc = new string[5];
                ConditionDesc[0] = LoadExpandedString("DescriptionCondA");
                ConditionDesc[1] = LoadExpandedString("DescriptionCondB");
                ConditionDesc[2] = LoadExpandedString("DescriptionCondC");
                ConditionDesc[3] = LoadExpandedString("DescriptionCondD");
                ConditionDesc[4] = LoadExpandedString("DescriptionCondE");
                ShowNotesItem = LoadExpandedBool("DisplayItemNotes");
                DotNotSellInactiveItems = LoadExpandedBool("DisableInactive");
                // Three slots, one for each tax in TaxRates.
                NoUsedTax = new bool[3];
                NoUsedTax[0] = LoadExpandedBool("DisableTax1_Used");
                NoUsedTax[1] = LoadExpandedBool("DisableTax2_Used");
                VGPCUseMajorRetailFeed = LoadExpandedBool("VGPCUseMajorRetailFeed");
                ImportBRECats = LoadExpandedBool("BRECats");
                NoUsedTax[2] = LoadExpandedBool("DisableTax3_Used");
                EmailCouponText = LoadExpandedString("EmailCouponText");
                EmailFrom = LoadExpandedString("EmailFrom");
                EmailPassword = LoadExpandedString("EmailPassword");
                EmailPort = LoadExpandedString("EmailPort");
                EmailServer = LoadExpandedString("EmailServer");
                SuppressSearch = LoadExpandedBool("SuppressSearch");
                EmailUsername = LoadExpandedString("EmailUsername");
                // The text goes through Double.Parse and is then truncated to int. For example,
                // "2" gives 2 and a missing key gives -1.
                EmailReceiptForInvoice = (int)LoadExpandedDouble("EmailMode");
                AutoGenUsed = LoadExpandedBool("EnableAutofill");
                ShowUsedModifiers = LoadExpandedBool("ShowUsedMods");
                AutoGenTradein = LoadExpandedBool("EnableAutofillTrades");
                DefaultGiftCredit = LoadExpandedString("GCCreditDefault");
                DefaultGiftSales = LoadExpandedString("GCSaleDefault");
                GiftMethod = LoadExpandedString("GiftCards_Type");
                IngramAccountPassword = LoadExpandedString("IngramAccountPassword");
                IngramFTPPassword = LoadExpandedString("IngramFTPPassword");
                IngramFTPUsername = LoadExpandedString("IngramFTPUsername");
                IngramIP = LoadExpandedString("IngramIP");
                LeadsOnlineEnabled = LoadExpandedBool("LeadsOnlineEnabled");
                LeadsOnlinePassword = LoadExpandedString("LeadsOnlinePassword");
                LeadsOnlineStoreID = LoadExpandedString("LeadsOnlineStoreID");
                LeadsOnlineUsername = LoadExpandedString("LeadsOnlineUsername");
                CurrentDateForDDR = LoadExpandedBool("LimitDDRDates");
                PercentAbovePrebooks = LoadExpandedDouble("MaxPercentPrebooks");
                NoOutOfStockSales = LoadExpandedBool("NoOutOfStockSales");
                ShowNotesCustomer = LoadExpandedBool("PopupCustomerNotes");
                NewPrefix = LoadExpandedString("PrefixNew");
                UsedPrefix = LoadExpandedString("PrefixUsed");
                PrintPrice1ForTrades = LoadExpandedBool("PrintPrice1onTradeins");
                PrintLabelForTrades = LoadExpandedBool("PrintTradeInLabel");
                PromotionPrices = LoadExpandedString("Promotions");
                AddInvoiceFromInstantPOs = LoadExpandedBool("PromptAddFromInstantPOs");
                SerialNumberPOs = LoadExpandedBool("PromptForSNonPOs");
                ImportDatabase1 = LoadExpandedString("QIDB0");
                ImportDatabase2 = LoadExpandedString("QIDB1");
                ImportDatabase3 = LoadExpandedString("QIDB2");
                RequirePasswordForClock = LoadExpandedBool("RequirePasswordForTimeclock");
                RequireLoginForInventory = LoadExpandedBool("RequireReLogIn");
                LimitAccessToSalesReport = LoadExpandedBool("RestrictSalesReports");
                LimitAccessToTradeinReport = LoadExpandedBool("RestrictTradeinReport");
                RoundUpTax = LoadExpandedBool("RoundUpTax");
                // Five discount slots, A to E. A missing key leaves -1 in its slot.
                ConditionUsedDiscount = new double[5];
                ConditionUsedDiscount[0] = LoadExpandedDouble("SaleDiscountCondA");
                ConditionUsedDiscount[1] = LoadExpandedDouble("SaleDiscountCondB");
                ConditionUsedDiscount[2] = LoadExpandedDouble("SaleDiscountCondC");
                ConditionUsedDiscount[3] = LoadExpandedDouble("SaleDiscountCondD");
                ConditionUsedDiscount[4] = LoadExpandedDouble("SaleDiscountCondE");
                ScanAltItemNumber = LoadExpandedBool("SearchAlt");
                ScanISBN = LoadExpandedBool("SearchISBN");
                SellPreordersAfterStreet = LoadExpandedBool("SellPreordersPostStreet");
                StockPrompt = LoadExpandedBool("StockPrompt");
                // Cast to int after parsing as a double. A missing key gives -1.
                AECShipToNumber = (int)LoadExpandedDouble("EDIShipToNum");
                AECCustomerNumber = (int)LoadExpandedDouble("EDICustNum");
                SuggestUsed = LoadExpandedBool("SuggestUsed");
                // Five trade discount slots with the same A to E layout and -1 default as
                // ConditionUsedDiscount.
                ConditionTradeDiscount = new double[5];
                ConditionTradeDiscount[0] = LoadExpandedDouble("TradeDiscountCondA");
                ConditionTradeDiscount[1] = LoadExpandedDouble("TradeDiscountCondB");
                ConditionTradeDiscount[2] = LoadExpandedDouble("TradeDiscountCondC");
                ConditionTradeDiscount[3] = LoadExpandedDouble("TradeDiscountCondD");
                ConditionTradeDiscount[4] = LoadExpandedDouble("TradeDiscountCondE");
                TaxTradeIns = LoadExpandedBool("TaxTradeIns");
                PercentLessCash = LoadExpandedDouble("TradeInCashDiscount");
                QuickImport = LoadExpandedBool("UseQI");
                UsePriceTables = LoadExpandedBool("UsePriceTables");
                TransSentryAllowVoiceAuths = LoadExpandedBool("TransSentryAllowVoiceAuth");
                TransSentryEnableDebit = LoadExpandedBool("TransSentryDebitEnabled");
                TransSentryPromptCCAmount = LoadExpandedBool("TransSentryPromptCCAmount");
                UseConditionCodesAE = LoadExpandedBool("UseConditions");
                NoUsedTax = new bool[3];
                NoUsedTax[0] = LoadExpandedBool("DisableTax1_Used");
                NoUsedTax[1] = LoadExpandedBool("DisableTax2_Used");
                NoUsedTax[2] = LoadExpandedBool("DisableTax3_Used");
                SuppressErrors = LoadExpandedBool("SuppressErrors");
                QuickSearchReturnAllWithTitle = LoadExpandedBool("SpecialQuickSearch");

                // Only the first Tax_Rate row is read, and SaveOrUpdate writes back to that same
                // first row.
                Tax_Rate tax = db.Tax_Rate.First();

                TaxRates = new double[3];
                TaxRateDescs = new string[3];
                // Each stored rate is cast to double, and the position becomes the tax number:
                // index 0 holds Tax1.
                TaxRates[0] = (double)tax.Tax1_Rate;
                TaxRates[1] = (double)tax.Tax2_Rate;
                TaxRates[2] = (double)(tax.Tax3_Rate);
                TaxRateDescs[0] = tax.Tax1_Name;
                TaxRateDescs[1] = tax.Tax2_Name;
                TaxRateDescs[2] = tax.Tax3_Name;

                Couponing = new string[5];
                // Only the first Coupon_Layout row is used, in both directions.
                Coupon_Layout coupon = db.Coupon_Layout.First();
                Couponing[0] = coupon.Line1;
                Couponing[1] = coupon.Line2;
                Couponing[2] = coupon.Line3;
                Couponing[3] = coupon.Line4;
                Couponing[4] = coupon.Line5;

                // These are the keys that SaveOrUpdate writes back from the PDCX fields.
                PDCXCredit2Server = LoadExpandedString("MercuryBackupServer");
                PDCXGift2Server = LoadExpandedString("MercuryGiftBackupServer");
                PDCXGift1Server = LoadExpandedString("MercuryGiftMainServer");
                PDCXCredit1Server = LoadExpandedString("MercuryMainServer");
                PDCXMerchantID = LoadExpandedString("MercuryMerchantID");
                PDCXEnableLogging = LoadExpandedBool("PDCXLogging");

                // These read the same keys as the PDCX fields above, so both sets start with equal
                // values.
                TransSentryCredit1Server = LoadExpandedString("MercuryMainServer");
                TransSentryCredit2Server = LoadExpandedString("MercuryBackupServer");
                TransSentryGift1Server = LoadExpandedString("MercuryGiftMainServer");
                TransSentryGift2Server = LoadExpandedString("MercuryGiftBackupServer");
                TransSentryMerchantID = LoadExpandedString("MercuryMerchantID");
                UseVendorCost = LoadExpandedBool("UseVendorCost");

                AECCats = LoadExpandedBool("AECCats");
                AECDepts = LoadExpandedBool("AECDepts");
                ImpIngramCats = LoadExpandedBool("ImpIngramCats");
                ImpIngramDepts = LoadExpandedBool("ImpIngramDepts");
                VPDCats = LoadExpandedBool("VPDCats");
                VPDDepts = LoadExpandedBool("VPDDepts");
                SuperfileCats = LoadExpandedBool("SuperfileCats");
                SuperfileDepts = LoadExpandedBool("SuperfileDepts");

                NoGridEditing = LoadExpandedBool("NoGridEditing");

                // LoadExpandedStringWithDefault returns the default only when the lookup throws. A
                // stored null is returned as null.
                HoursCloseFri = LoadExpandedStringWithDefault("HoursCloseFri", "11:59 PM");
                HoursCloseMon = LoadExpandedStringWithDefault("HoursCloseMon", "11:59 PM");
                HoursCloseSat = LoadExpandedStringWithDefault("HoursCloseSat", "11:59 PM");
                HoursCloseSun = LoadExpandedStringWithDefault("HoursCloseSun", "11:59 PM");
                HoursCloseThu = LoadExpandedStringWithDefault("HoursCloseThu", "11:59 PM");
                HoursCloseTue = LoadExpandedStringWithDefault("HoursCloseTue", "11:59 PM");
                HoursCloseWed = LoadExpandedStringWithDefault("HoursCloseWed", "11:59 PM");
                HoursStartFri = LoadExpandedStringWithDefault("HoursStartFri", "12:00 AM");
                HoursStartMon = LoadExpandedStringWithDefault("HoursStartMon", "12:00 AM");
                HoursStartSat = LoadExpandedStringWithDefault("HoursStartSat", "12:00 AM");
                HoursStartSun = LoadExpandedStringWithDefault("HoursStartSun", "12:00 AM");
                HoursStartThu = LoadExpandedStringWithDefault("HoursStartThu", "12:00 AM");
                HoursStartTue = LoadExpandedStringWithDefault("HoursStartTue", "12:00 AM");
                HoursStartWed = LoadExpandedStringWithDefault("HoursStartWed", "12:00 AM");

                // A missing or non-integer value gives 1, not 0.
                ScheduleType = LoadExpandedInt("ScheduleType");
                UseLaborScheduler = LoadExpandedBool("UseLaborScheduler");
                AllowOffDutyScheduling = LoadExpandedBool("AllowOffDutyScheduling");
                NumberParallelAppointments = LoadExpandedInt("NumberParallelAppointments");

                DoNotAssignPaymentsToInvoices = LoadExpandedBool("DoNotAssignPaymentsToInvoices");

                ParableEnabled = LoadExpandedBool("ParableEnabled");
                ParableSAN = LoadExpandedString("ParableSAN");
                ParableUsername = LoadExpandedString("ParableUsername");
                ParablePassword = LoadExpandedString("ParablePassword");
                ParableFTPAddress = LoadExpandedString("ParableFTPAddress");

                RepairDisclaimer = LoadExpandedString("RepairDisclaimer");
                // Only a missing key yields "" and so triggers the default text. A row whose Value
                // is null leaves RepairDisclaimer null.
                if (RepairDisclaimer == "")
                    RepairDisclaimer = "I authorize the above repairs, and understand that this pricing is an estimate of the final cost";

                // Read with DateTime.Parse. A missing or unparsable value gives the SqlDateTime
                // minimum.
                ParableLastSent = LoadExpandedDateTime("ParableLastSent");
        }
        //save class variables

        public bool SaveOrUpdate()
        {
            // Every change below is only staged on the context. Nothing reaches the database until
            // SaveChanges at the end, and any exception before that makes the method return
            // false. Changes staged before a failure stay
            // pending in this context.
            try
            {
                    // Uses the same first row that the constructor read, so the edits land on the
                    // row the values came from.
                    Setup setup = db.Setups.First();

                    setup.Average_Cost = AverageCostNew;
                    setup.CC_Processing = CreditCardMethod;
                    // Indexing assumes the array sizes set in the constructor. A shorter array
                    // throws IndexOutOfRangeException, and the method returns false.
                    setup.Company_Info_1 = CompanyInfo[0];
                    setup.Company_Info_2 = CompanyInfo[1];
                    setup.Company_Info_3 = CompanyInfo[2];
                    setup.Company_Info_4 = CompanyInfo[3];
                    setup.Company_Info_5 = CompanyInfo[4];
                    // Narrowed to float for this column. The "CostMarkup" key below keeps the full
                    // double text, and the next load takes it from there.
                    setup.CostMarkUpPerc = (float)PricebyCostPercent;
                    setup.Invoice_Notes_1 = GeneralInvoiceNotes[0];
                    setup.Invoice_Notes_2 = GeneralInvoiceNotes[1];
                    setup.Invoice_Notes_3 = GeneralInvoiceNotes[2];
                    setup.Invoice_Notes_4 = GeneralInvoiceNotes[3];
                    setup.Invoice_Notes_5 = GeneralInvoiceNotes[4];
                    setup.Invoice_Notes_6 = GeneralInvoiceNotes[5];
                    setup.Invoice_Notes_7 = GeneralInvoiceNotes[6];
                    setup.Invoice_Notes_8 = GeneralInvoiceNotes[7];
                    setup.Invoice_Notes_9 = GeneralInvoiceNotes[8];
                    // The float fields go straight into the Setup discount columns.
                    setup.Discount_A = DiscountA;
                    setup.Discount_B = DiscountB;
                    setup.Discount_C = DiscountC;
                    setup.Discount_D = DiscountD;
                    setup.Discount_E = DiscountE;
                    setup.BarcodeType = DefaultItemNumberType;
                    setup.Invoice_Notes_10 = GeneralInvoiceNotes[9];
                    setup.Last_Price_Lookup = LastPriceOverride;
                    setup.Line_Combine = CombineLines;
                    // Marks the whole row Modified, so every mapped column is written on
                    // SaveChanges, not only the ones that changed.
                    db.Entry(setup).State = EntityState.Modified;

                    // Hour strings are saved exactly as held, with no check of their format.
                    SaveOrUpdateExpanded("HoursCloseFri", HoursCloseFri);
                    SaveOrUpdateExpanded("HoursCloseMon", HoursCloseMon);
                    SaveOrUpdateExpanded("HoursCloseSat", HoursCloseSat);
                    SaveOrUpdateExpanded("HoursCloseSun", HoursCloseSun);
                    SaveOrUpdateExpanded("HoursCloseThu", HoursCloseThu);
                    SaveOrUpdateExpanded("HoursCloseTue", HoursCloseTue);
                    SaveOrUpdateExpanded("HoursCloseWed", HoursCloseWed);
                    SaveOrUpdateExpanded("HoursStartFri", HoursStartFri);
                    SaveOrUpdateExpanded("HoursStartMon", HoursStartMon);
                    SaveOrUpdateExpanded("HoursStartSat", HoursStartSat);
                    SaveOrUpdateExpanded("HoursStartSun", HoursStartSun);
                    SaveOrUpdateExpanded("HoursStartThu", HoursStartThu);
                    SaveOrUpdateExpanded("HoursStartTue", HoursStartTue);
                    SaveOrUpdateExpanded("HoursStartWed", HoursStartWed);
                    // bool.ToString gives "True" or "False". LoadExpandedBool upper-cases the text
                    // and compares it with "TRUE", so these round-trip.
                    SaveOrUpdateExpanded("UseVendorCost", UseVendorCost.ToString());
                    SaveOrUpdateExpanded("AddCheckDigitToImports", QuickImportCheckDigit.ToString());
                    SaveOrUpdateExpanded("AddPrefixNew", NewPrefixEnabled.ToString());
                    SaveOrUpdateExpanded("AddPrefixUsed", UsedPrefixEnabled.ToString());
                    SaveOrUpdateExpanded("AllowGiftCerts", AllowGiftCerts.ToString());
                    SaveOrUpdateExpanded("AuditQuanChanges", AuditQuantityChanges.ToString());
                    SaveOrUpdateExpanded("AutoCost", CostFromRetailVendorDiscount.ToString());
                    SaveOrUpdateExpanded("AutoPrice", PricebyCostEnabled.ToString());
                    SaveOrUpdateExpanded("AutoTradeIn1", Trade1CreditFromUsed.ToString());
                    SaveOrUpdateExpanded("AutoTradeInCash1", Trade1CashFromUsed.ToString());
                    SaveOrUpdateExpanded("AutoTradeInCash2", Trade2CashFromUsed.ToString());
                    SaveOrUpdateExpanded("AutoTradeIn2", Trade2CreditFromUsed.ToString());
                    SaveOrUpdateExpanded("AutoUsed1", Used1DiscountfromNew.ToString());
                    SaveOrUpdateExpanded("AutoUsed2", Used2DiscountfromNew.ToString());
                    SaveOrUpdateExpanded("Average_Cost_Used", AverageCostUsed.ToString());
                    // String fields are written without ToString, so they accept null.
                    SaveOrUpdateExpanded("AWSKey", AmazonAccessKeyID);
                    SaveOrUpdateExpanded("AWSMarketID", AmazonMarketplaceID);
                    SaveOrUpdateExpanded("AWSMerchantID", AmazonMerchantID);
                    SaveOrUpdateExpanded("AWSSecretKey", AmazonSecretKeyID);
                    SaveOrUpdateExpanded("BlockCashCustomerTrades", DoNotAcceptTradesFromCashCustomer.ToString());
                    SaveOrUpdateExpanded("BonusPointsPlan", BonusPointsStyle);
                    // Written as a full double with ToString. Because the key then exists, the
                    // next load takes this value over Setup.CostMarkUpPerc.
                    SaveOrUpdateExpanded("CostMarkup", PricebyCostPercent.ToString());
                    SaveOrUpdateExpanded("CorpBB", UsedPricebyTradeinPriceEnabled.ToString());
                    SaveOrUpdateExpanded("AutosearchAfterAdding", AutosearchAfterAdding.ToString());
                    SaveOrUpdateExpanded("AutosearchAfterEditing", AutosearchAfterEditing.ToString());
                    SaveOrUpdateExpanded("CorpBBMarkup", UsedPricebyTradeinPricePercentage.ToString());
                    // Negated back, to match the inverted read in the constructor. For example,
                    // DefaultInvoicetoNew true is stored as "False".
                    SaveOrUpdateExpanded("DefaultUsed", (!DefaultInvoicetoNew).ToString());
                    SaveOrUpdateExpanded("DescriptionCond1", ConditionLabel[0]);
                    SaveOrUpdateExpanded("DescriptionCond2", ConditionLabel[1]);
                    SaveOrUpdateExpanded("DescriptionCondA", ConditionDesc[0]);
                    SaveOrUpdateExpanded("DescriptionCondB", ConditionDesc[1]);
                    SaveOrUpdateExpanded("DescriptionCondC", ConditionDesc[2]);
                    SaveOrUpdateExpanded("ShowUsedMods", ShowUsedModifiers.ToString());
                    SaveOrUpdateExpanded("DescriptionCondD", ConditionDesc[3]);
                    SaveOrUpdateExpanded("DescriptionCondE", ConditionDesc[4]);
                    // An int written with ToString parses back through Int32.Parse without loss.
                    SaveOrUpdateExpanded("LabelQuantity", LabelQuantity.ToString());
                    SaveOrUpdateExpanded("DisableInactive", DotNotSellInactiveItems.ToString());
                    SaveOrUpdateExpanded("DisableTax1_Used", NoUsedTax[0].ToString());
                    SaveOrUpdateExpanded("EDICustNum", AECCustomerNumber.ToString());
                    SaveOrUpdateExpanded("EDIShipToNum", AECShipToNumber.ToString());
                    SaveOrUpdateExpanded("DisableTax2_Used", NoUsedTax[1].ToString());
                    SaveOrUpdateExpanded("RepairDisclaimer", RepairDisclaimer);
                    SaveOrUpdateExpanded("DisableTax3_Used", NoUsedTax[2].ToString());
                    SaveOrUpdateExpanded("EmailCouponText", EmailCouponText);
                    SaveOrUpdateExpanded("EmailFrom", EmailFrom);
                    SaveOrUpdateExpanded("AutogenerateCustnums", AutogenerateCustnums.ToString());
                    SaveOrUpdateExpanded("SuppressErrors", SuppressErrors.ToString());
                    SaveOrUpdateExpanded("DisplayItemNotes", ShowNotesItem.ToString());
                    SaveOrUpdateExpanded("EmailPassword", EmailPassword);
                    SaveOrUpdateExpanded("EmailPort", EmailPort);
                    SaveOrUpdateExpanded("EmailMode", EmailReceiptForInvoice.ToString());
                    SaveOrUpdateExpanded("EmailServer", EmailServer);
                    SaveOrUpdateExpanded("EmailUsername", EmailUsername);
                    SaveOrUpdateExpanded("EnableAutofill", AutoGenUsed.ToString());
                    SaveOrUpdateExpanded("EnableAutofillTrades", AutoGenTradein.ToString());
                    SaveOrUpdateExpanded("GCCreditDefault", DefaultGiftCredit);
                    SaveOrUpdateExpanded("GCSaleDefault", DefaultGiftSales);
                    SaveOrUpdateExpanded("GiftCards_Type", GiftMethod);
                    SaveOrUpdateExpanded("IngramAccountPassword", IngramAccountPassword);
                    SaveOrUpdateExpanded("IngramFTPPassword", IngramFTPPassword);
                    SaveOrUpdateExpanded("IngramFTPUsername", IngramFTPUsername);
                    SaveOrUpdateExpanded("IngramIP", IngramIP);
                    SaveOrUpdateExpanded("LeadsOnlineEnabled", LeadsOnlineEnabled.ToString());
                    SaveOrUpdateExpanded("LeadsOnlinePassword", LeadsOnlinePassword);
                    SaveOrUpdateExpanded("LeadsOnlineStoreID", LeadsOnlineStoreID);
                    SaveOrUpdateExpanded("LeadsOnlineUsername", LeadsOnlineUsername);
                    SaveOrUpdateExpanded("LimitDDRDates", CurrentDateForDDR.ToString());
                    // Doubles are written with ToString and read with Double.Parse, both in the
                    // current culture. A value saved under one culture may fail to parse under
                    // another, and it then reads as -1.
                    SaveOrUpdateExpanded("MaxPercentPrebooks", PercentAbovePrebooks.ToString());
                    SaveOrUpdateExpanded("NoOutOfStockSales", NoOutOfStockSales.ToString());
                    SaveOrUpdateExpanded("PopupCustomerNotes", ShowNotesCustomer.ToString());
                    SaveOrUpdateExpanded("PrefixNew", NewPrefix);
                    SaveOrUpdateExpanded("PrefixUsed", UsedPrefix);
                    SaveOrUpdateExpanded("PrintPrice1onTradeins", PrintPrice1ForTrades.ToString());
                    SaveOrUpdateExpanded("PrintTradeInLabel", PrintLabelForTrades.ToString());
                    SaveOrUpdateExpanded("Promotions", PromotionPrices);
                    SaveOrUpdateExpanded("PromptAddFromInstantPOs", AddInvoiceFromInstantPOs.ToString());
                    SaveOrUpdateExpanded("PromptForSNonPOs", SerialNumberPOs.ToString());
                    SaveOrUpdateExpanded("BRECats", ImportBRECats.ToString());
                    SaveOrUpdateExpanded("VGPCUseMajorRetailFeed", VGPCUseMajorRetailFeed.ToString());
                    SaveOrUpdateExpanded("QIDB0", ImportDatabase1);
                    SaveOrUpdateExpanded("QIDB1", ImportDatabase2);
                    SaveOrUpdateExpanded("SpecialQuickSearch", QuickSearchReturnAllWithTitle.ToString());
                    SaveOrUpdateExpanded("QIDB2", ImportDatabase3);
                    SaveOrUpdateExpanded("RequirePasswordForTimeclock", RequirePasswordForClock.ToString());
                    SaveOrUpdateExpanded("RequireReLogIn", RequireLoginForInventory.ToString());
                    SaveOrUpdateExpanded("RestrictSalesReports", LimitAccessToSalesReport.ToString());
                    SaveOrUpdateExpanded("RestrictTradeinReport", LimitAccessToTradeinReport.ToString());
                    SaveOrUpdateExpanded("RoundUpTax", RoundUpTax.ToString());
                    SaveOrUpdateExpanded("SaleDiscountCondA", ConditionUsedDiscount[0].ToString());
                    SaveOrUpdateExpanded("SaleDiscountCondB", ConditionUsedDiscount[1].ToString());
                    SaveOrUpdateExpanded("SaleDiscountCondC", ConditionUsedDiscount[2].ToString());
                    SaveOrUpdateExpanded("SaleDiscountCondD", ConditionUsedDiscount[3].ToString());
                    SaveOrUpdateExpanded("SaleDiscountCondE", ConditionUsedDiscount[4].ToString());
                    SaveOrUpdateExpanded("SearchAlt", ScanAltItemNumber.ToString());
                    SaveOrUpdateExpanded("SearchISBN", ScanISBN.ToString());
                    SaveOrUpdateExpanded("SellPreordersPostStreet", SellPreordersAfterStreet.ToString());
                    SaveOrUpdateExpanded("PrintTradeinSigline", PrintTradeinSigline.ToString());
                    SaveOrUpdateExpanded("StockPrompt", StockPrompt.ToString());
                    SaveOrUpdateExpanded("SuggestUsed", SuggestUsed.ToString());
                    SaveOrUpdateExpanded("TradeDiscountCondA", ConditionTradeDiscount[0].ToString());
                    SaveOrUpdateExpanded("TradeDiscountCondB", ConditionTradeDiscount[1].ToString());
                    SaveOrUpdateExpanded("TradeDiscountCondC", ConditionTradeDiscount[2].ToString());
                    SaveOrUpdateExpanded("TradeDiscountCondD", ConditionTradeDiscount[3].ToString());
                    SaveOrUpdateExpanded("TradeDiscountCondE", ConditionTradeDiscount[4].ToString());
                    SaveOrUpdateExpanded("TaxTradeIns", TaxTradeIns.ToString());
                    SaveOrUpdateExpanded("TradeInCashDiscount", PercentLessCash.ToString());
                    SaveOrUpdateExpanded("UseQI", QuickImport.ToString());
                    SaveOrUpdateExpanded("UsePriceTables", UsePriceTables.ToString());
                    SaveOrUpdateExpanded("TransSentryAllowVoiceAuth", TransSentryAllowVoiceAuths.ToString());
                    SaveOrUpdateExpanded("TransSentryDebitEnabled", TransSentryEnableDebit.ToString());
                    SaveOrUpdateExpanded("TransSentryPromptCCAmount", TransSentryPromptCCAmount.ToString());
                    SaveOrUpdateExpanded("UseConditions", UseConditionCodesAE.ToString());
                    SaveOrUpdateExpanded("UseExtendedUsedPrices", UseExtendedPrices.ToString());
                    SaveOrUpdateExpanded("BackupDirectory", BackupDirectory);
                    SaveOrUpdateExpanded("MercuryBackupServer", PDCXCredit2Server);
                    SaveOrUpdateExpanded("MercuryGiftBackupServer", PDCXGift2Server);
                    SaveOrUpdateExpanded("MercuryGiftMainServer", PDCXGift1Server);
                    SaveOrUpdateExpanded("MercuryMainServer", PDCXCredit1Server);
                    SaveOrUpdateExpanded("MercuryMerchantID", PDCXMerchantID);
                    SaveOrUpdateExpanded("PDCXLogging", PDCXEnableLogging.ToString());
                    // This group writes "1" or "0" rather than "True"/"False". Both forms read
                    // back as booleans.
                    SaveOrUpdateExpanded("AECCats", AECCats ? "1" : "0");
                    SaveOrUpdateExpanded("AECDepts", AECDepts ? "1" : "0");
                    SaveOrUpdateExpanded("ImpIngramCats", ImpIngramCats ? "1" : "0");
                    SaveOrUpdateExpanded("ImpIngramDepts", ImpIngramDepts ? "1" : "0");
                    SaveOrUpdateExpanded("VPDCats", VPDCats ? "1" : "0");
                    SaveOrUpdateExpanded("VPDDepts", VPDDepts ? "1" : "0");
                    SaveOrUpdateExpanded("SuperfileCats", SuperfileCats ? "1" : "0");
                    SaveOrUpdateExpanded("SuperfileDepts", SuperfileDepts ? "1" : "0");
                    SaveOrUpdateExpanded("SuppressSearch", SuppressSearch ? "1" : "0");
                    SaveOrUpdateExpanded("NoGridEditing", NoGridEditing ? "1" : "0");
                    SaveOrUpdateExpanded("ScheduleType", ScheduleType.ToString());
                    SaveOrUpdateExpanded("UseLaborScheduler", UseLaborScheduler.ToString());
                    SaveOrUpdateExpanded("AllowOffDutyScheduling", AllowOffDutyScheduling.ToString());
                    SaveOrUpdateExpanded("NumberParallelAppointments", NumberParallelAppointments.ToString());
                    SaveOrUpdateExpanded("ParableEnabled", ParableEnabled.ToString());
                    SaveOrUpdateExpanded("ParableSAN", ParableSAN);
                    SaveOrUpdateExpanded("ParableUsername", ParableUsername);
                    SaveOrUpdateExpanded("ParablePassword", ParablePassword);
                    SaveOrUpdateExpanded("ParableFTPAddress", ParableFTPAddress);
                    // Written with DateTime.ToString and read with DateTime.Parse, both depending
                    // on the current culture.
                    SaveOrUpdateExpanded("ParableLastSent", ParableLastSent.ToString());
                    SaveOrUpdateExpanded("DoNotAssignPaymentsToInvoices", DoNotAssignPaymentsToInvoices.ToString());

                    // Returns the same first Tax_Rate row that the constructor read.
                    Tax_Rate tax = db.Tax_Rate.First();

                    // Each double is narrowed to float before it is stored.
                    tax.Tax1_Rate = (float)TaxRates[0];
                    tax.Tax2_Rate = (float)TaxRates[1];
                    tax.Tax3_Rate = (float)TaxRates[2];
                    tax.Tax1_Name = TaxRateDescs[0];
                    tax.Tax2_Name = TaxRateDescs[1];
                    tax.Tax3_Name = TaxRateDescs[2];

                    db.Entry(tax).State = EntityState.Modified;

                    Coupon_Layout coupon = db.Coupon_Layout.First();

                    coupon.Line1 = Couponing[0];
                    coupon.Line2 = Couponing[1];
                    coupon.Line3 = Couponing[2];
                    coupon.Line4 = Couponing[3];
                    coupon.Line5 = Couponing[4];

                    db.Entry(coupon).State = EntityState.Modified;

                    // The only point where the staged Setup, Setup_Expanded, Tax_Rate and
                    // Coupon_Layout changes are sent to the database.
                    db.SaveChanges();

                    return true;
            }
            catch (Exception)
            {
                // The exception is discarded, so a caller only learns that the save failed.
                return false;
            }
        }

        /// <summary>
        /// Stages an upsert for one name. It first counts rows whose Parameter matches ignoring
        /// case, then either updates one of them or adds a new row. The loaders, by contrast, match
        /// with Equals.
        /// </summary>
        private void SaveOrUpdateExpanded(string mParameter, string mValue)
        {
            //save expanded class variables
            if (db.Setup_Expanded.Count(z => z.Parameter.ToUpper() == mParameter.ToUpper()) > 0)
            {
                // When several rows match ignoring case, only the first one returned gets the new
                // value.
                Setup_Expanded target = db.Setup_Expanded.First(z => z.Parameter.ToUpper() == mParameter.ToUpper());
                target.Value = mValue;
                // Add marks the entity Added. The State assignment on the next line changes it to
                // Modified, so SaveChanges sends an update; without that line the row would be
                // sent as an insert.
                db.Setup_Expanded.Add(target);
                db.Entry(target).State = EntityState.Modified;
            }
            else
            {
                // No row matched, so a new one is built. Every inserted row gets the same fixed
                // Store_ID text, not the StoreID field.
                var se = new Setup_Expanded();
                se.Store_ID = "1001";
                se.Parameter = mParameter;
                se.Value = mValue;
                db.Setup_Expanded.Add(se);
                // The Count check above queries the database, not pending changes. A row added
                // here is only found by that check after SaveChanges has run.
                db.Entry(se).State = EntityState.Added;
            }
        }

        /// <summary>
        /// Any failure returns the SqlDateTime minimum, whether it comes from a missing key (First
        /// throws), a null Value or an unparsable string.
        /// </summary>
        private DateTime LoadExpandedDateTime(string parameter)
        {
            try { return DateTime.Parse(db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value); }
            catch { return (DateTime)SqlDateTime.MinValue; }
        }

        private bool LoadExpandedBool(string parameter)
        {
            // Returns true for "1" or for any casing of "true"; "0", "False" and other text give
            // false. A missing row and a null Value both end in the catch block and also give
            // false.
            try { return (db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value == "1" || db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value.ToUpper() == "TRUE"); }
            catch { return false; }
        }

        private int LoadExpandedInt(string parameter)
        {
            // Integer parsing only: "3" gives 3, while "3.5", a missing key or a null Value give
            // 1.
            try { return Int32.Parse(db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value); }
            catch { return 1; }
        }

        private double LoadExpandedDouble(string parameter)
        {
            // Parses with the current culture: "12.5" gives 12.5. Any failure gives -1, and
            // callers casting to int see -1.
            try { return Double.Parse(db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value); }
            catch { return -1; }
        }

        /// <summary>
        /// Returns "" for a missing key. A stored null is returned as null.
        /// </summary>
        private string LoadExpandedString(string parameter)
        {
            // Any exception, including a database error, returns "", the same as a missing key.
            try { return db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value; }
            catch { return ""; }
        }

        /// <summary>
        /// Behaves like LoadExpandedString but returns the caller's fallback instead of "". For
        /// example, a missing "HoursCloseFri" gives "11:59 PM".
        /// </summary>
        private string LoadExpandedStringWithDefault(string parameter, string defaultvalue)
        {
            // A row whose Value is null returns null, not defaultvalue, because no exception is
            // raised.
            try { return db.Setup_Expanded.First(z => z.Parameter.Equals(parameter)).Value; }
            catch { return defaultvalue; }
        }
    }
}

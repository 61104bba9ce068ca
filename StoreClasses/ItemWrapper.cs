using System;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// Flat copy of one Inventory row under friendlier property names. The constructor loads the
    /// row by item ID, and SaveOrUpdate writes it back. Item ID matching always ignores case.
    /// </summary>
    public class ItemWrapper
    {
        /// <summary>
        /// Null until the loading constructor or SaveOrUpdate opens a context. Later calls on the
        /// same instance reuse that context.
        /// </summary>
        esc_v20Entities1 db;
        /// <summary>
        /// Where you can provide a unique identifier for the item, be it an ISBN or an UPC.
        /// </summary>
        public string ItemID { get; set; }

        /// <summary>
        /// Optional UPC, serial number, vendor barcode, whatever you want to call it.
        /// </summary>
        public string ItemID2 { get; set; }

        /// <summary>
        /// Optional third barcode field.
        /// </summary>
        public string ItemID3 { get; set; }

        /// <summary>
        /// Name of the item. This is the title for software, books, and music and also the short description for retail items.
        /// </summary>
        public string ItemName { get; set; }

        /// <summary>
        /// Optional Long Description for the item.
        /// </summary>
        public string ItemDesc1 { get; set; }

        /// <summary>
        /// Additional Long Description field for the item.
        /// </summary>
        public string ItemDesc2 { get; set; }

        /// <summary>
        /// Manufacturer's name for products with a CWS product page.
        /// </summary>
        public string Manufacturer { get; set; }

        /// <summary>
        /// The store where this item is carried. With multi-store enabled, the auto complete list shows only items from the current store.
        /// </summary>
        public string StoreID { get; set; }

        /// <summary>
        /// The Department that this item is assigned to. Required.
        /// </summary>
        public string DepartmentID { get; set; }

        /// <summary>
        /// The category that this item is in. Not required.
        /// </summary>
        public string CategoryID { get; set; }

        /// <summary>
        /// The item's unit cost.
        /// </summary>
        public decimal NewCost { get; set; }

        /// <summary>
        /// The sales price of the item. Include any applicable taxes.
        /// </summary>
        /// <seealso cref="Tax1"/>
        /// <seealso cref="Tax2"/>
        /// <seealso cref="Tax3"/>
        public decimal NewPrice { get; set; }

        /// <summary>
        /// The original manufacturer's retail price of the item.
        /// </summary>
        public decimal RetailPrice { get; set; }

        /// <summary>
        /// The suggested total value of initial inventory for this item. 
        /// This is only used to assist with inventory valuation at month-end. 
        /// Actual In Stock counts are determined by transactions.
        /// </summary>
        public double NewInStock { get; set; }

        /// <summary>
        /// The threshold below which the item should be included in a reorder report or order screen. 
        /// Enter zero to disable including this item in the reorder report and order screen.
        /// </summary>
        public int ReorderLevel { get; set; }

        /// <summary>
        /// The amount that would be ordered if this item shows in an Order Screen. 
        /// Not used if the item does not show in an Order Screen. 
        /// </summary>
        public int ReorderQuantity { get; set; }

        /// <summary>
        /// The number of items in a case or box. This item shows in most order screens in this number of units.
        /// </summary>
        public int CaseQuantity { get; set; }

        public decimal CaseCost { get; set; }

        /// <summary>
        /// Check this box if this item has a special built-in tax rate assigned.
        /// This is an ON or OFF setting, not a percentage. 
        /// Note that includes this tax when totalling a sale, need to alert the customer how much is tax if reporting a subtotal like in a contract.
        /// </summary>
        /// <seealso cref="NewPrice"/>
        public bool Tax1 { get; set; }

        /// <summary>
        /// Check this box if this item has a special built-in tax rate assigned. 
        /// This is an ON or OFF setting, not a percentage. 
        /// Note that includes this tax when totalling a sale, need to alert the customer how much is tax if reporting a subtotal like in a contract.
        /// </summary>
        /// <seealso cref="NewPrice"/>
        public bool Tax2 { get; set; }

        /// <summary>
        /// Check this box if this item has a special built-in tax rate assigned.
        /// This is an ON or OFF setting, not a percentage. 
        /// Note that includes this tax when totalling a sale, need to alert the customer how much is tax if reporting a subtotal like in a contract.
        /// </summary>
        /// <seealso cref="NewPrice"/>
        public bool Tax3 { get; set; }

        /// <summary>
        /// Discount applied to this item when purchased by a Discount Level A customer.
        /// </summary>
        public decimal DiscountLevelAPercent { get; set; }

        /// <summary>
        /// Discount applied to this item when purchased by a Discount Level B customer.
        /// </summary>
        public decimal DiscountLevelBPercent { get; set; }

        /// <summary>
        /// Discount applied to this item when purchased by a Discount Level C customer.
        /// </summary>
        public decimal DiscountLevelCPercent { get; set; }

        /// <summary>
        /// Discount applied to this item when purchased by a Discount Level D customer.
        /// </summary>
        public decimal DiscountLevelDPercent { get; set; }

        /// <summary>
        /// Discount applied to this item when purchased by a Discount Level E customer.
        /// </summary>
        public decimal DiscountLevelEPercent { get; set; }

        /// <summary>
        /// When selling an item to a customer belonging to this level of discount, the predefined discounted NewPrice will show initially on the sales invoice.
        /// Enable any or all Discount Levels to have the item auto-discount and stand out against the regular Retail price on a sales invoice.
        /// </summary>
        /// <seealso cref="DiscountLevelAPercent"/>
        public bool DiscountLevelAEnabled { get; set; }

        /// <summary>
        /// When selling an item to a customer belonging to this level of discount, the predefined discounted NewPrice will show initially on the sales invoice.
        /// Enable any or all Discount Levels to have the item auto-discount and stand out against the regular Retail price on a sales invoice.
        /// </summary>
        /// <seealso cref="DiscountLevelBPercent"/>
        public bool DiscountLevelBEnabled { get; set; }

        /// <summary>
        /// When selling an item to a customer belonging to this level of discount, the predefined discounted NewPrice will show initially on the sales invoice.
        /// Enable any or all Discount Levels to have the item auto-discount and stand out against the regular Retail price on a sales invoice.
        /// </summary>
        /// <seealso cref="DiscountLevelCPercent"/>
        public bool DiscountLevelCEnabled { get; set; }

        /// <summary>
        /// When selling an item to a customer belonging to this level of discount, the predefined discounted NewPrice will show initially on the sales invoice.
        /// Enable any or all Discount Levels to have the item auto-discount and stand out against the regular Retail price on a sales invoice.
        /// </summary>
        /// <seealso cref="DiscountLevelDPercent"/>
        public bool DiscountLevelDEnabled { get; set; }

        /// <summary>
        /// When selling an item to a customer belonging to this level of discount, the predefined discounted NewPrice will show initially on the sales invoice.
        /// Enable any or all Discount Levels to have the item auto-discount and stand out against the regular Retail price on a sales invoice.
        /// </summary>
        /// <seealso cref="DiscountLevelEPercent"/>
        public bool DiscountLevelEEnabled { get; set; }

        /// <summary>
        /// ID Number of the primary supplier for this item. This information is useful for  ordering and tracking warranties.
        /// </summary>
        public string VendorNumber { get; set; }

        /// <summary>
        /// ID Number of the second supplier of this item.
        /// </summary>
        public string VendorNumber2 { get; set; }

        /// <summary>
        /// ID Number of the third supplier of this item.
        /// </summary>
        public string VendorNumber3 { get; set; }

        /// <summary>
        /// The vendor's Part Number to this item.
        /// </summary>
        public string VendorPartNumber1 { get; set; }

        /// <summary>
        /// The vendor's Part Number to this item.
        /// </summary>
        public string VendorPartNumber2 { get; set; }

        /// <summary>
        /// The vendor's Part Number to this item.
        /// </summary>
        public string VendorPartNumber3 { get; set; }

        /// <summary>
        /// This is the item's unit cost.
        /// </summary>
        public decimal? VendorCost1 { get; set; }

        /// <summary>
        /// This is the item's unit cost.
        /// </summary>
        public decimal? VendorCost2 { get; set; }

        /// <summary>
        /// This is the item's unit cost.
        /// </summary>
        public decimal? VendorCost3 { get; set; }

        /// <summary>
        /// This product is Kit consisting of multiple sub-components. The NewPrice of this kit can be set to overried the value of all sub-components or can be derived automatically from the sub-components.
        /// </summary>
        /// <seealso cref="KitOverride"/>
        public bool Kit { get; set; }

        /// <summary>
        /// Stored in the IsModifier column.
        /// </summary>
        public bool Modifier { get; set; }
        /// <summary>
        /// Overrides the NewPrice of the item when part of a kit.
        /// </summary>
        /// <seealso cref="Kit"/>
        public decimal? KitOverride { get; set; }

        /// <summary>
        /// Check this box if this item should be individually tracked in inventory with the exact same purchase and sale cost.
        /// The program will not allow you delete an item that is listed with serial numbers.
        /// You may also not drop the In Stock number below the number of item serial numbers on hand.
        /// </summary>
        public bool SerialNumbered { get; set; }

        /// <summary>
        /// The default number of bonus points that will post to a customer account if they are enrolled in the store loyalty program.
        /// These bonus points are in addition to any points that would have been awarded based on the store settings where points are awarded based on the sale price paid and multiplied by a percentage of the value.
        /// </summary>
        public int BonusPoints { get; set; }

        /// <summary>
        /// Indicates if the item is available to the public for rent.
        /// </summary>
        public bool IsRental { get; set; }

        /// <summary>
        /// The physical storage location of the item.
        /// </summary>
        public string Location { get; set; }

        /// <summary>
        /// A label or picture of the item.
        /// This image will be shown in the Order Screen and on the sales invoice to help visualize the item for the salesperson.
        /// </summary>
        public string GraphicFile { get; set; }

        /// <summary>
        /// The official release date of a movie or music title, if applicable. This information can be useful on invoices.
        /// </summary>
        public DateTime? StreetDate { get; set; }

        public bool Internet { get; set; }
        /// <summary>
        /// A default percentage off list NewPrice when this item is purchased from the supplier.
        /// If used for ordering purchase orders will calculate a unit cost based on the discount below.
        /// </summary>
        public float? VendorDiscount1 { get; set; }

        /// <summary>
        /// A default percentage off list NewPrice when this item is purchased from the supplier.
        /// If used for ordering purchase orders will calculate a unit cost based on the discount below. 
        /// </summary>
        public float? VendorDiscount2 { get; set; }

        /// <summary>
        /// A default percentage off list NewPrice when this item is purchased from the supplier.
        /// If used for ordering purchase orders will calculate a unit cost based on the discount below.
        /// </summary>
        public float? VendorDiscount3 { get; set; }

        /// <summary>
        /// A default retail price that the Vendor prescribes for re-sellers to charge on this item.
        /// This information is shown on an order screen and can also be used to auto-populate the item while doing Price Tag Management.
        /// </summary>
        public decimal? VendorRetail1 { get; set; }

        /// <summary>
        /// A default retail price that the Vendor prescribes for re-sellers to charge on this item.
        /// This information is shown on an order screen and can also be used to auto-populate the item while doing Price Tag Management.
        /// </summary>
        public decimal? VendorRetail2 { get; set; }

        /// <summary>
        /// A default retail price that the Vendor prescribes for re-sellers to charge on this item.
        /// This information is shown on an order screen and can also be used to auto-populate the item while doing Price Tag Management.
        /// </summary>
        public decimal? VendorRetail3 { get; set; }

        /// <summary>
        /// External category assigned by a supplier or third-party distributor.
        /// </summary>
        public string VendorCategory1 { get; set; }

        /// <summary>
        /// External category assigned by a supplier or third-party distributor.
        /// </summary>
        public string VendorCategory2 { get; set; }

        /// <summary>
        /// External category assigned by a supplier or third-party distributor.
        /// </summary>
        public string VendorCategory3 { get; set; }

        /// <summary>
        /// Each flag is stored in the matching UseVendorDisc column, next to the VendorDiscount
        /// value of the same number.
        /// </summary>
        public bool UseVendorDiscount1 { get; set; }
        public bool UseVendorDiscount2 { get; set; }
        public bool UseVendorDiscount3 { get; set; }
        /// <summary>
        /// The nullable used-stock values are copied unchanged in both directions, so a null stays
        /// null.
        /// </summary>
        public double? UsedInStock { get; set; }
        public decimal? UsedCost { get; set; }

        /// <summary>
        /// The retail price of this item if customers bring their own item and want to purchase it before the item is added to the sales invoice.
        /// In Edit mode, the program automatically considers markup of used NewPrice based on the used markup discount.
        /// </summary>
        public decimal? UsedPrice { get; set; }

        /// <summary>
        /// Stored as a float in the Used_Disc column.
        /// </summary>
        public float? UsedDiscount { get; set; }

        /// <summary>
        /// The number of used copies of this item the store wishes to keep in stock at all times. 
        /// A purchase order screen will prompt the used quantity number, but no numbers currently appear in the default used status report for informational only purposes.
        /// For marketplaces, the quantity will be divided by half since it is meant to trade-in older items or used items to trade-up to newly manufactured items.
        /// </summary>
        public double? UsedMax { get; set; }

        /// <summary>
        /// If the store must remove this item by a certain date, set the expiration date and enter the action to take on that date below. 
        /// This item can be deleted, marked inactive or sent to another store.
        /// </summary>
        public DateTime? CutoutDate { get; set; }

        /// <summary>
        /// This code is used to identify what needs to be done for this item on the cut-out-date. 
        /// If used with other stores, use store code 1002 to send the item to the alternate store when it hits its cut-out date.
        /// If used as a marketplace, use D for Delete, I for Inactive or S for Sell.
        /// </summary>
        public string PriorityCode { get; set; }

        /// <summary>
        /// Stored in the generic InvFld1 and InvFld2 columns.
        /// </summary>
        public string DisplayPole1 { get; set; }
        public string DisplayPole2 { get; set; }
        public DateTime? DateEntered { get; set; }
        public DateTime? LastDateSold { get; set; }
        public bool ServiceItem { get; set; }
        public bool Active { get; set; }
        /// <summary>
        /// The trade-in, cash trade-in and second used price values each map to a Tradein_Price or
        /// Used_Price_2 column of the same name.
        /// </summary>
        public decimal TradeinPrice { get; set; }
        public decimal TradeinPrice2 { get; set; }
        public decimal UsedPrice2 { get; set; }
        public decimal TradeinPriceCash { get; set; }
        public decimal TradeinPriceCash2 { get; set; }
        public DateTime? PreorderDate { get; set; }
        public string LabelStudioName { get; set; }
        /// <summary>
        /// Stored in IsDiscountCard. The columns behind CustomScripts, PreorderDeposit and Autofill
        /// are ScriptMark, PreorderMinPayment and EnableAutofill.
        /// </summary>
        public bool DiscountCard { get; set; }
        public bool CustomScripts { get; set; }
        public bool PreorderItem { get; set; }
        public decimal PreorderDeposit { get; set; }
        public bool LockPrices { get; set; }
        public bool Autofill { get; set; }
        public string Notes { get; set; }
        public bool LocalOnly { get; set; }
        public double? Weight { get; set; }
        public int NewMax { get; set; }
        public int UsedMin { get; set; }
        public string ASIN { get; set; }
        public bool Amazon { get; set; }
        public bool AgeRestricted { get; set; }
        public int MinAge { get; set; }
        public string TPOSDisplayName { get; set; }
        public bool Schedule { get; set; }

        /// <summary>
        /// Used for a new item. Every property keeps its type default and no context is opened
        /// until SaveOrUpdate.
        /// </summary>
        public ItemWrapper()
        { }
        
        /// <summary>
        /// Loads the item whose ItemNum matches pItemID, ignoring case. If several rows match, the
        /// first one is used. If none matches, the constructor returns and every property keeps its
        /// default, so ItemID stays null. An exception stops the copy partway, and properties
        /// assigned before it keep their values.
        /// </summary>
        public ItemWrapper(string pItemID, esc_v20Entities1 dbconn = null)
        {
            try
            {
                if (db == null)
                {
                    db = dbconn ?? EntityUtility.getEntities();
                }

                // Comparing ToUpper on both sides makes the match case-insensitive whatever the
                // database collation is.
                if (db.Inventories.Count(z => z.ItemNum.ToUpper() == pItemID.ToUpper()) == 0)
                {
                    return;
                }

                Inventory inv = db.Inventories.Where(z => z.ItemNum.ToUpper() == pItemID.ToUpper()).First();
                ItemID = inv.ItemNum;
                ItemID2 = inv.AltItemNum;
                ItemID3 = inv.ISBN;
                ItemName = inv.ItemName;
                ItemDesc1 = inv.ItemDesc1;
                ItemDesc2 = inv.ItemDesc2;
                Manufacturer = inv.Manufacturer;
                StoreID = inv.Store_ID;
                DepartmentID = inv.Dept_ID;
                CategoryID = inv.Cat_ID;
                NewCost = inv.Cost;
                NewPrice = inv.Price;
                RetailPrice = inv.Retail_Price;
                NewInStock = inv.In_Stock;
                ReorderLevel = (int)inv.Reorder_Level;
                ReorderQuantity = (int)inv.Reorder_Quantity;
                CaseQuantity = inv.CaseQuantity ?? 0;
                CaseCost = inv.CaseCost ?? 0;
                Tax1 = inv.Tax_1;
                Tax2 = inv.Tax_2;
                Tax3 = inv.Tax_3;
                VendorNumber = inv.Vendor_Number;
                VendorNumber2 = inv.Vendor_Number2;
                VendorNumber3 = inv.Vendor_Number3;
                VendorPartNumber1 = inv.Vendor_Part_Num;
                VendorPartNumber2 = inv.Vendor_Part_Num2;
                VendorPartNumber3 = inv.Vendor_Part_Num3;
                VendorCost1 = inv.Vendor_Cost;
                VendorCost2 = inv.Vendor_Cost2;
                VendorCost3 = inv.Vendor_Cost3;
                Kit = inv.IsKit;
                Modifier = inv.IsModifier;
                KitOverride = inv.Kit_Override;
                SerialNumbered = inv.Use_Serial_Numbers;
                BonusPoints = inv.Num_Bonus_Points;
                IsRental = inv.IsRental;
                Location = inv.Location;
                GraphicFile = inv.Graphicfile;
                StreetDate = inv.Streetdate;
                Internet = inv.Internet;
                VendorDiscount1 = inv.Vendor_Disc1;
                VendorDiscount2 = inv.Vendor_Disc2;
                VendorDiscount3 = inv.Vendor_Disc3;
                VendorRetail1 = inv.Vendor_Retail1;
                VendorRetail2 = inv.Vendor_Retail2;
                VendorRetail3 = inv.Vendor_Retail3;
                VendorCategory1 = inv.Vendor_Cat1;
                VendorCategory2 = inv.Vendor_Cat2;
                VendorCategory3 = inv.Vendor_Cat3;
                UseVendorDiscount1 = inv.UseVendorDisc1;
                UseVendorDiscount2 = inv.UseVendorDisc2;
                UseVendorDiscount3 = inv.UseVendorDisc3;
                UsedInStock = inv.Used_In_Stock;
                UsedCost = inv.Used_Cost;
                UsedPrice = inv.Used_Price;
                UsedDiscount = inv.Used_Disc;
                UsedMax = inv.Used_Max;
                CutoutDate = inv.CutOut_Date;
                PriorityCode = inv.Priority_Code;
                DisplayPole1 = inv.InvFld1;
                DisplayPole2 = inv.InvFld2;
                DateEntered = inv.DateEntered;
                LastDateSold = inv.LastDateSold;
                ServiceItem = inv.IsService;
                try
                {
                    // Disc_Enabled holds one character per discount level, A to E in that order,
                    // and '1' means enabled. For example, "10100" enables A and C. A null string
                    // or one shorter than five characters throws here, and then all five flags are
                    // reset to false, including any already read.
                    DiscountLevelAEnabled = inv.Disc_Enabled[0] == '1';
                    DiscountLevelBEnabled = inv.Disc_Enabled[1] == '1';
                    DiscountLevelCEnabled = inv.Disc_Enabled[2] == '1';
                    DiscountLevelDEnabled = inv.Disc_Enabled[3] == '1';
                    DiscountLevelEEnabled = inv.Disc_Enabled[4] == '1';
                }
                catch
                {
                    DiscountLevelAEnabled = false;
                    DiscountLevelBEnabled = false;
                    DiscountLevelCEnabled = false;
                    DiscountLevelDEnabled = false;
                    DiscountLevelEEnabled = false;
                }
                // A null percentage loads as 0, so a level with no stored value looks the same as
                // one with a zero discount.
                DiscountLevelAPercent = inv.Disc_A == null ? 0 : (decimal)inv.Disc_A;
                DiscountLevelBPercent = inv.Disc_B == null ? 0 : (decimal)inv.Disc_B;
                DiscountLevelCPercent = inv.Disc_C == null ? 0 : (decimal)inv.Disc_C;
                DiscountLevelDPercent = inv.Disc_D == null ? 0 : (decimal)inv.Disc_D;
                DiscountLevelEPercent = inv.Disc_E == null ? 0 : (decimal)inv.Disc_E;
                Active = inv.Active;
                TradeinPrice = inv.Tradein_Price;
                TradeinPrice2 = inv.Tradein_Price_2;
                UsedPrice2 = inv.Used_Price_2;
                TradeinPriceCash = inv.Tradein_Price_Cash;
                TradeinPriceCash2 = inv.Tradein_Price_Cash_2;
                PreorderDate = inv.Preorder_Date;
                LabelStudioName = inv.Label_Studio_Name;
                DiscountCard = inv.IsDiscountCard;
                CustomScripts = inv.ScriptMark;
                PreorderItem = inv.Preorder;
                PreorderDeposit = inv.PreorderMinPayment;
                LockPrices = inv.LockPrices;
                Autofill = inv.EnableAutofill;
                Notes = inv.Notes;
                LocalOnly = inv.LocalOnly;
                Weight = inv.Weight;
                NewMax = inv.NewMax;
                UsedMin = inv.UsedMin;
                ASIN = inv.ASIN;
                Amazon = inv.Amazon;
                AgeRestricted = inv.AgeRestricted;
                MinAge = inv.MinAge;
                TPOSDisplayName = inv.TPOSDisplayName;
                Schedule = inv.Schedule;
            }
            catch (Exception ex)
            {
                Internet = true;
            }
        }

        /// <summary>
        /// Copies every property onto the entity. The same copy serves both insert and update.
        /// </summary>
        private void FillItem(Inventory inv, bool NewItem)
        {
            if (NewItem) inv.ItemNum = ItemID;
            inv.AltItemNum = ItemID2;
            inv.ISBN = ItemID3;
            inv.ItemName = ItemName;
            inv.ItemDesc1 = ItemDesc1;
            inv.ItemDesc2 = ItemDesc2;
            inv.Manufacturer = Manufacturer;
            inv.Store_ID = StoreID;
            inv.Dept_ID = DepartmentID;
            inv.Cat_ID = CategoryID;
            inv.Cost = NewCost;
            inv.Price = NewPrice;
            inv.Retail_Price = RetailPrice;
            inv.In_Stock = NewInStock;
            inv.Reorder_Level = ReorderLevel;
            inv.Reorder_Quantity = ReorderQuantity;
            inv.Schedule = Schedule;
            inv.CaseQuantity = CaseQuantity;
            inv.CaseCost = CaseCost;
            inv.Tax_1 = Tax1;
            inv.Tax_2 = Tax2;
            inv.Tax_3 = Tax3;
            // An empty vendor number leaves the entity's current value in place, which is null on
            // a new entity. A null vendor number is not equal to "", so null is written.
            if (VendorNumber != "")
            {
                inv.Vendor_Number = VendorNumber;
            }

            if (VendorNumber2 != "")
            {
                inv.Vendor_Number2 = VendorNumber2;
            }

            if (VendorNumber3 != "")
            {
                inv.Vendor_Number3 = VendorNumber3;
            }
            inv.Vendor_Part_Num = VendorPartNumber1;
            inv.Vendor_Part_Num2 = VendorPartNumber2;
            inv.Vendor_Part_Num3 = VendorPartNumber3;
            inv.Vendor_Cost = VendorCost1;
            inv.Vendor_Cost2 = VendorCost2;
            inv.Vendor_Cost3 = VendorCost3;
            inv.IsKit = Kit;
            inv.IsModifier = Modifier;
            inv.Kit_Override = KitOverride;
            inv.Use_Serial_Numbers = SerialNumbered;
            inv.Num_Bonus_Points = BonusPoints;
            inv.IsRental = IsRental;
            inv.Location = Location;
            inv.Graphicfile = GraphicFile;
            inv.Streetdate = StreetDate;
            inv.Internet = Internet;
            inv.Vendor_Disc1 = VendorDiscount1;
            inv.Vendor_Disc2 = VendorDiscount2;
            inv.Vendor_Disc3 = VendorDiscount3;
            inv.Vendor_Retail1 = VendorRetail1;
            inv.Vendor_Retail2 = VendorRetail2;
            inv.Vendor_Retail3 = VendorRetail3;
            inv.Vendor_Cat1 = VendorCategory1;
            inv.Vendor_Cat2 = VendorCategory2;
            inv.Vendor_Cat3 = VendorCategory3;
            inv.UseVendorDisc1 = UseVendorDiscount1;
            inv.UseVendorDisc2 = UseVendorDiscount2;
            inv.UseVendorDisc3 = UseVendorDiscount3;
            inv.Used_In_Stock = UsedInStock;
            inv.Used_Cost = UsedCost;
            inv.Used_Price = UsedPrice;
            inv.Used_Disc = UsedDiscount;
            inv.Used_Max = UsedMax;
            inv.CutOut_Date = CutoutDate;
            inv.Priority_Code = PriorityCode;
            inv.InvFld1 = DisplayPole1;
            inv.InvFld2 = DisplayPole2;
            inv.DateEntered = DateEntered;
            inv.LastDateSold = LastDateSold;
            inv.IsService = ServiceItem;
            inv.Active = Active;
            inv.Tradein_Price = TradeinPrice;
            inv.Tradein_Price_2 = TradeinPrice2;
            inv.Used_Price_2 = UsedPrice2;
            inv.Tradein_Price_Cash = TradeinPriceCash;
            inv.Tradein_Price_Cash_2 = TradeinPriceCash2;
            inv.Preorder_Date = PreorderDate;
            inv.Label_Studio_Name = LabelStudioName;
            inv.IsDiscountCard = DiscountCard;
            inv.ScriptMark = CustomScripts;
            inv.Preorder = PreorderItem;
            inv.PreorderMinPayment = PreorderDeposit;
            inv.LockPrices = LockPrices;
            inv.EnableAutofill = Autofill;
            inv.Notes = Notes;
            inv.LocalOnly = LocalOnly;
            inv.Weight = Weight;
            inv.NewMax = NewMax;
            inv.UsedMin = UsedMin;
            inv.ASIN = ASIN;
            inv.Amazon = Amazon;
            // Percentages are stored as float, so decimal digits beyond float precision are lost.
            // A value such as 0.1 reloads as the nearest float, not exactly 0.1.
            inv.Disc_A = (float)DiscountLevelAPercent;
            inv.Disc_B = (float)DiscountLevelBPercent;
            inv.Disc_C = (float)DiscountLevelCPercent;
            inv.Disc_D = (float)DiscountLevelDPercent;
            inv.Disc_E = (float)DiscountLevelEPercent;
            // Builds the flags in A to E order, the same order the constructor indexes them. For
            // example, A and D enabled gives "10010". Changing the order on either side breaks the
            // round trip.
            inv.Disc_Enabled = (DiscountLevelAEnabled ? "1" : "0") + (DiscountLevelBEnabled ? "1" : "0") + (DiscountLevelCEnabled ? "1" : "0") + (DiscountLevelDEnabled ? "1" : "0") + (DiscountLevelEEnabled ? "1" : "0");
            inv.AgeRestricted = AgeRestricted;
            inv.MinAge = MinAge;
            inv.TPOSDisplayName = TPOSDisplayName;
            inv.Store_ID = "1001";
        }

        /// <summary>
        /// Inserts the item if no ItemNum matches ItemID, ignoring case. Otherwise it overwrites
        /// the first matching row. It returns true only after SaveChanges completes and false on
        /// any exception. The exception itself is not passed on.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                if (db == null)
                {
                    db = EntityUtility.getEntities();
                }

                // The match ignores case, so an ItemID of "abc1" updates a stored "ABC1", which
                // keeps its stored casing.
                if (db.Inventories.Count(x => x.ItemNum.ToUpper() == this.ItemID.ToUpper()) == 0)
                {
                    // new Item
                    Inventory inv = new Inventory();
                    FillItem(inv, true);
                    db.Inventories.Add(inv);
                    db.SaveChanges();
                }
                else
                {
                    Inventory inv = db.Inventories.Where(z => z.ItemNum.ToUpper() == this.ItemID.ToUpper()).First();
                    FillItem(inv, false);
                    db.Inventories.Add(inv);
                    // Setting the state to Modified marks every scalar column, so all of them are
                    // written, not only the ones that changed.
                    db.Entry(inv).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                    // Item needs updated
                 }

                return true;
            }
            catch
            {
                return false;
            }

        }
    }
}

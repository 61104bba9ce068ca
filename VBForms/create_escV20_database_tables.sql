-- Store database ESC_V20: every table and column the programs use (raw SQL, the EF model of
-- StoreClasses, positional INSERTs in their column order). Runs as one batch on master or on
-- ESC_V20, after create_escV20_database.sql.
USE ESC_V20;
CREATE TABLE Actions (
  ActionID int IDENTITY(1,1) NOT NULL, Cashier_ID nvarchar(50) NULL, Station_ID nvarchar(50) NULL,
  Date_Time datetime NULL, Description nvarchar(4000) NULL,
  PRIMARY KEY (ActionID)
);
CREATE TABLE Appointments (
  AppointmentID int IDENTITY(1,1) NOT NULL,
  EmployeeID nvarchar(50) NULL, ResourceID nvarchar(255) NULL, CustomerID nvarchar(50) NULL,
  ItemID nvarchar(50) NULL, Note nvarchar(4000) NULL, StartDateTime datetime NOT NULL,
  EndDateTime datetime NOT NULL, Invoiced bit NOT NULL DEFAULT 0,
  PRIMARY KEY (AppointmentID)
);
CREATE TABLE AR_Transactions (
  TransactionID int IDENTITY(1,1) NOT NULL, CustNum nvarchar(50) NULL, Invoice_Number int NULL,
  DateTime datetime NULL, Amount money NOT NULL DEFAULT 0, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (TransactionID)
);
CREATE TABLE Audit (
  AuditID int IDENTITY(1,1) NOT NULL, Cashier_ID nvarchar(50) NULL, Station_ID nvarchar(50) NULL,
  Date_Time datetime NOT NULL, Table_Modified nvarchar(255) NULL, Field_Modified nvarchar(255) NULL,
  Original_Value nvarchar(4000) NULL, New_Value nvarchar(4000) NULL, ItemNum nvarchar(50) NULL,
  ItemName nvarchar(255) NULL, Justification nvarchar(4000) NULL,
  PRIMARY KEY (AuditID)
);
CREATE TABLE BarcodeDesigns (
  BarcodeDesignID int IDENTITY(1,1) NOT NULL, Description nvarchar(255) NULL,
  DesignScheme nvarchar(4000) NULL, SystemDesign bit NOT NULL DEFAULT 0,
  PRIMARY KEY (BarcodeDesignID)
);
CREATE TABLE Categories (
  Cat_ID nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL, Description nvarchar(255) NULL,
  TSDisplay bit NOT NULL DEFAULT 0, Dirty bit NOT NULL DEFAULT 0, Active bit NOT NULL DEFAULT 0,
  PRIMARY KEY (Cat_ID)
);
CREATE TABLE CC_Trans (
  ID int IDENTITY(1,1) NOT NULL,
  InvoiceID int NOT NULL, TransactionDate datetime NOT NULL, TransType nvarchar(50) NULL,
  Amount money NOT NULL DEFAULT 0, Number nvarchar(50) NULL, CardType nvarchar(50) NULL,
  Expiration nvarchar(50) NULL, Approval nvarchar(50) NULL, Reference nvarchar(255) NULL,
  AcqRefData nvarchar(255) NULL, Token nvarchar(255) NULL, PrepaidAccount nvarchar(255) NULL,
  ProcessData nvarchar(4000) NULL, PrintData nvarchar(4000) NULL, Queued bit NOT NULL DEFAULT 0,
  PRIMARY KEY (ID)
);
CREATE TABLE Coupon_Layout (
  Store_ID nvarchar(50) NOT NULL,
  Line1 nvarchar(255) NULL, Line2 nvarchar(255) NULL, Line3 nvarchar(255) NULL,
  Line4 nvarchar(255) NULL, Line5 nvarchar(255) NULL,
  PRIMARY KEY (Store_ID)
);
CREATE TABLE Customer (
  CustNum nvarchar(50) NOT NULL, First_Name nvarchar(255) NULL, Last_Name nvarchar(255) NULL,
  Company nvarchar(255) NULL, Address_1 nvarchar(255) NULL, Address_2 nvarchar(255) NULL,
  City nvarchar(255) NULL, State nvarchar(255) NULL, Zip_Code nvarchar(50) NULL,
  Phone_1 nvarchar(255) NULL, Phone_2 nvarchar(255) NULL, Phone_3 nvarchar(255) NULL,
  Fax nvarchar(255) NULL, email1 nvarchar(255) NULL, email2 nvarchar(255) NULL,
  Website nvarchar(255) NULL, CC_Type nvarchar(50) NULL, CC_Num nvarchar(50) NULL,
  CC_Exp nvarchar(255) NULL, DLNum nvarchar(50) NULL, Discount_Level nvarchar(255) NULL,
  Discount_Percent real NOT NULL DEFAULT 0, Acct_Open_Date datetime NULL,
  Acct_Close_Date datetime NULL, Acct_Balance money NULL, Acct_Max_Balance money NULL,
  Bonus_Plan_Member bit NOT NULL DEFAULT 0, Bonus_Points int NULL,
  Tax_Exempt bit NOT NULL DEFAULT 0, Member_Exp datetime NULL, Dirty bit NOT NULL DEFAULT 0,
  SendEmail bit NOT NULL DEFAULT 0, Active bit NOT NULL DEFAULT 0, Reference bit NULL,
  Since datetime NOT NULL, Users smallint NOT NULL DEFAULT 0, NumReferrals int NOT NULL DEFAULT 0,
  Reseller bit NOT NULL DEFAULT 0, Store_ID nvarchar(50) NULL, UserDefined1 nvarchar(255) NULL,
  UserDefined2 nvarchar(255) NULL, Misc1 nvarchar(255) NULL, Misc2 nvarchar(255) NULL,
  AccountActive bit NOT NULL DEFAULT 0, Notes nvarchar(4000) NULL,
  PRIMARY KEY (CustNum)
);
CREATE TABLE Customer_Expanded (
  CustNum nvarchar(50) NOT NULL, IDNumber nvarchar(50) NULL, IDType nvarchar(50) NULL,
  Eyecolor nvarchar(255) NULL, Race nvarchar(255) NULL, Gender nvarchar(255) NULL,
  Birthdate datetime NULL, HairColor nvarchar(255) NULL, Height nvarchar(255) NULL,
  Weight nvarchar(255) NULL, Store_ID nvarchar(50) NULL, TextMessaging bit NOT NULL DEFAULT 0,
  PRIMARY KEY (CustNum)
);
CREATE TABLE Customer_Identification (
  CustNum nvarchar(50) NOT NULL, IDType nvarchar(50) NOT NULL, IDNumber nvarchar(50) NULL,
  Store_ID nvarchar(50) NULL,
  PRIMARY KEY (CustNum, IDType)
);
CREATE TABLE Customer_Notes (
  NotesID int IDENTITY(1,1) NOT NULL, CustNum nvarchar(50) NULL, Notes nvarchar(4000) NULL,
  Store_ID nvarchar(50) NULL,
  PRIMARY KEY (NotesID)
);
CREATE TABLE Customer_ShipTos (
  ShipToID int IDENTITY(1,1) NOT NULL, CustNum nvarchar(50) NULL, Name nvarchar(255) NULL,
  Address_1 nvarchar(255) NULL, Address_2 nvarchar(255) NULL, City nvarchar(255) NULL,
  State nvarchar(255) NULL, Zip_Code nvarchar(50) NULL, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (ShipToID)
);
CREATE TABLE CustomerBarcodeDesigns (
  BarcodeDesignID int IDENTITY(1,1) NOT NULL, Description nvarchar(255) NULL,
  DesignScheme nvarchar(4000) NULL, SystemDesign bit NOT NULL DEFAULT 0,
  PRIMARY KEY (BarcodeDesignID)
);
CREATE TABLE CustomReportColumns (
  ReportType nvarchar(50) NOT NULL, DisplayName nvarchar(255) NOT NULL,
  ColumnSQL nvarchar(4000) NULL, InputType nvarchar(50) NULL,
  PRIMARY KEY (ReportType, DisplayName)
);
CREATE TABLE CustomReportFilters (
  FilterName nvarchar(255) NOT NULL, ReportType nvarchar(50) NOT NULL, Filter nvarchar(4000) NULL,
  FilterType nvarchar(50) NULL,
  PRIMARY KEY (ReportType, FilterName)
);
CREATE TABLE CustomReportSortFields (
  ReportType nvarchar(50) NOT NULL, SortDisplayName nvarchar(255) NOT NULL,
  SortSQL nvarchar(4000) NULL,
  PRIMARY KEY (ReportType, SortDisplayName)
);
CREATE TABLE CustomReportTemplates (
  ReportName nvarchar(255) NOT NULL, FieldList nvarchar(4000) NULL, ReportType nvarchar(50) NULL,
  HeaderSize int NOT NULL DEFAULT 0, BodySize int NOT NULL DEFAULT 0,
  PRIMARY KEY (ReportName)
);
CREATE TABLE CustomReportTypes (
  ReportType nvarchar(50) NOT NULL, FromSQL nvarchar(4000) NULL,
  PRIMARY KEY (ReportType)
);
CREATE TABLE Departments (
  Dept_ID nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL, Description nvarchar(255) NULL,
  Type smallint NOT NULL DEFAULT 0, TSDisplay bit NOT NULL DEFAULT 0,
  Cost_MarkUp real NOT NULL DEFAULT 0, Dirty bit NOT NULL DEFAULT 0, SubType nvarchar(50) NULL,
  Active bit NOT NULL DEFAULT 0,
  PRIMARY KEY (Dept_ID)
);
CREATE TABLE DiscountCardPromos (
  ItemNum nvarchar(50) NOT NULL, Promotion_ID int NOT NULL, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (Promotion_ID, ItemNum)
);
CREATE TABLE DiscountCards (
  DCNumber nvarchar(50) NOT NULL, ItemNum nvarchar(50) NULL, Store_ID nvarchar(50) NULL,
  CustNum nvarchar(50) NULL, SaleDate datetime NOT NULL, ExpDate datetime NOT NULL,
  Invoice_Number int NOT NULL DEFAULT 0,
  PRIMARY KEY (DCNumber)
);
CREATE TABLE Employee (
  Cashier_ID nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL, CustNum nvarchar(50) NULL,
  Dept_ID nvarchar(50) NULL, Password nvarchar(255) NULL, Swipe_ID nvarchar(50) NULL,
  Hourly_Wage money NULL, Form_Color int NOT NULL DEFAULT 0, CDL nvarchar(255) NULL,
  Name nvarchar(255) NULL, Dirty bit NOT NULL DEFAULT 0, Last_DDR datetime NULL,
  Active bit NOT NULL DEFAULT 0, Admin bit NOT NULL DEFAULT 0,
  FailedAttempts int NOT NULL DEFAULT 0, LockedUntil datetime NULL, PasswordExpires datetime NULL,
  TPOSPassword nvarchar(255) NULL, PriceChangeLimit money NOT NULL DEFAULT 0,
  FirstName nvarchar(255) NULL, LastName nvarchar(255) NULL, Address nvarchar(255) NULL,
  Address2 nvarchar(255) NULL, City nvarchar(255) NULL, State nvarchar(255) NULL,
  Zip nvarchar(255) NULL, Phone nvarchar(255) NULL, Email nvarchar(255) NULL,
  PayrollID nvarchar(50) NULL, Notes nvarchar(4000) NULL, ShowOnScheduler bit NOT NULL DEFAULT 0,
  PRIMARY KEY (Cashier_ID)
);
CREATE TABLE EmployeeDashboards (
  Employee nvarchar(255) NOT NULL, DashboardList nvarchar(4000) NULL,
  PRIMARY KEY (Employee)
);
CREATE TABLE EmployeeDefaultItemFilters (
  EmployeeID nvarchar(50) NOT NULL, Filter nvarchar(4000) NULL,
  PRIMARY KEY (EmployeeID)
);
CREATE TABLE EmployeeItemGrids (
  EmployeeID nvarchar(50) NOT NULL, GridFields nvarchar(4000) NULL,
  PRIMARY KEY (EmployeeID)
);
CREATE TABLE EmployeePermissions (
  EmployeeID nvarchar(50) NOT NULL, PermissionName nvarchar(255) NOT NULL,
  HasPermission bit NOT NULL DEFAULT 0,
  PRIMARY KEY (EmployeeID, PermissionName)
);
CREATE TABLE GCTransactions (
  ID int IDENTITY(1,1) NOT NULL,
  GiftCardID nvarchar(50) NULL, TransactionDate datetime NOT NULL, TransType nvarchar(50) NULL,
  CashierID nvarchar(50) NULL, StationID nvarchar(50) NULL, InvoiceID int NULL,
  Amount money NOT NULL DEFAULT 0, EndBalance money NOT NULL DEFAULT 0,
  AuthCode nvarchar(50) NULL, Last4 nvarchar(50) NULL, PrepaidAccount nvarchar(255) NULL,
  RefNumber nvarchar(50) NULL, Preexisting bit NOT NULL DEFAULT 0,
  PRIMARY KEY (ID)
);
CREATE TABLE GiftCards (
  GiftCardID nvarchar(50) NOT NULL, Balance money NOT NULL DEFAULT 0,
  CreatingStore nvarchar(50) NULL, DateCreated datetime NULL, OriginalInvoiceID int NULL,
  GiftReceiptPrinted bit NOT NULL DEFAULT 0, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (GiftCardID)
);
CREATE TABLE Ingram_Order_Types (Code nvarchar(50) NOT NULL, Description nvarchar(255) NULL, PRIMARY KEY (Code));
CREATE TABLE Ingram_PO_Status_Codes (Code nvarchar(50) NOT NULL, Description nvarchar(255) NULL, PRIMARY KEY (Code));
CREATE TABLE Ingram_POA_Status_Codes (Code nvarchar(50) NOT NULL, Description nvarchar(255) NULL, PRIMARY KEY (Code));
CREATE TABLE Ingram_Shipping_Codes (Code nvarchar(50) NOT NULL, Description nvarchar(255) NULL, PRIMARY KEY (Code));
CREATE TABLE Ingram_Warehouse_Codes (Code nvarchar(50) NOT NULL, Description nvarchar(255) NULL, PRIMARY KEY (Code));
CREATE TABLE Ingram_PO_Items (
  PO_Number int NOT NULL, LineItem int NOT NULL, Store_ID nvarchar(50) NULL,
  ItemNum nvarchar(50) NULL, Quan_Ordered float NOT NULL DEFAULT 0, Price money NULL,
  PRIMARY KEY (PO_Number, LineItem)
);
CREATE TABLE Ingram_PO_Summary (
  PO_Number int NOT NULL, Store_ID nvarchar(50) NULL, File_Name nvarchar(255) NULL,
  Store_SAN nvarchar(50) NULL, Bill_To nvarchar(50) NULL, Ship_To nvarchar(50) NULL,
  Ship_To_Password nvarchar(50) NULL, PO_Type nvarchar(50) NULL, Order_Type nvarchar(50) NULL,
  Warehouse_Code nvarchar(50) NULL, Shipping nvarchar(50) NULL, BO_Code nvarchar(50) NULL,
  BO_Hold nvarchar(50) NULL, Cust_Comm_Info nvarchar(255) NULL, Special_Handling nvarchar(255) NULL,
  Creation_Date datetime NULL, BO_Cancel_Date datetime NULL, DNSB_Date datetime NULL,
  BOCD_Flag bit NOT NULL DEFAULT 0, Double_DC bit NOT NULL DEFAULT 0, DNSB_Flag bit NOT NULL DEFAULT 0,
  Greenlight bit NOT NULL DEFAULT 0, DC_Pairs bit NOT NULL DEFAULT 0,
  Drop_Ship_Flag bit NOT NULL DEFAULT 0, Bill_To_Flag bit NOT NULL DEFAULT 0, Total_LineItems int NULL,
  PRIMARY KEY (PO_Number)
);
CREATE TABLE Ingram_POA_Items (
  PO_Number int NOT NULL, LineItem int NOT NULL, Store_ID nvarchar(50) NULL,
  ItemNum nvarchar(50) NULL, POA_Status nvarchar(50) NULL, Discount_Code nvarchar(50) NULL,
  Price money NULL, Quan_Ordered float NULL, Prim_Warehouse nvarchar(50) NULL,
  Prim_Ship_Quan float NULL, Sec_Warehouse nvarchar(50) NULL, Sec_Ship_Quan float NULL,
  PRIMARY KEY (PO_Number, LineItem)
);
CREATE TABLE Ingram_POA_Summary (
  PO_Number int NOT NULL, Store_ID nvarchar(50) NULL, PO_Status nvarchar(50) NULL,
  Vendor_Message nvarchar(4000) NULL, Total_LineItems float NULL,
  PRIMARY KEY (PO_Number)
);
CREATE TABLE Inventory (
  ItemNum nvarchar(50) NOT NULL, AltItemNum nvarchar(50) NULL, ItemName nvarchar(255) NULL,
  ItemDesc1 nvarchar(255) NULL, ItemDesc2 nvarchar(255) NULL, Manufacturer nvarchar(255) NULL,
  Store_ID nvarchar(50) NULL, Dept_ID nvarchar(50) NULL, Cat_ID nvarchar(50) NULL,
  Cost money NOT NULL DEFAULT 0, Price money NOT NULL DEFAULT 0,
  Retail_Price money NOT NULL DEFAULT 0, In_Stock float NOT NULL DEFAULT 0,
  Reorder_Level float NOT NULL DEFAULT 0, Reorder_Quantity float NOT NULL DEFAULT 0,
  CaseQuantity int NULL, CaseCost money NULL, Tax_1 bit NOT NULL DEFAULT 0,
  Tax_2 bit NOT NULL DEFAULT 0, Tax_3 bit NOT NULL DEFAULT 0, Disc_A real NULL, Disc_B real NULL,
  Disc_C real NULL, Disc_D real NULL, Disc_E real NULL, Disc_Enabled nvarchar(255) NULL,
  Vendor_Number nvarchar(50) NULL, Vendor_Number2 nvarchar(50) NULL,
  Vendor_Number3 nvarchar(50) NULL, Vendor_Part_Num nvarchar(50) NULL,
  Vendor_Part_Num2 nvarchar(50) NULL, Vendor_Part_Num3 nvarchar(50) NULL, Vendor_Cost money NULL,
  Vendor_Cost2 money NULL, Vendor_Cost3 money NULL, IsKit bit NOT NULL DEFAULT 0,
  IsModifier bit NOT NULL DEFAULT 0, Kit_Override money NULL,
  Inv_Num_Barcode_Labels int NOT NULL DEFAULT 0, Use_Serial_Numbers bit NOT NULL DEFAULT 0,
  Num_Bonus_Points int NOT NULL DEFAULT 0, IsRental bit NOT NULL DEFAULT 0,
  Use_Bulk_Pricing bit NOT NULL DEFAULT 0, Print_Ticket bit NOT NULL DEFAULT 0,
  Print_Voucher bit NOT NULL DEFAULT 0, Num_Days_Valid int NOT NULL DEFAULT 0,
  Enable_OnSale bit NOT NULL DEFAULT 0, IsMatrixItem bit NOT NULL DEFAULT 0,
  Location nvarchar(255) NULL, AutoWeigh bit NOT NULL DEFAULT 0, numBoxes int NULL,
  Graphicfile nvarchar(255) NULL, Dirty bit NOT NULL DEFAULT 0, ISBN nvarchar(255) NULL,
  Rated bit NOT NULL DEFAULT 0, Streetdate datetime NULL, Returnable bit NOT NULL DEFAULT 0,
  Internet bit NOT NULL DEFAULT 0, Vendor_Disc1 real NULL, Vendor_Disc2 real NULL,
  Vendor_Disc3 real NULL, Vendor_Retail1 money NULL, Vendor_Retail2 money NULL,
  Vendor_Retail3 money NULL, Vendor_Cat1 nvarchar(255) NULL, Vendor_Cat2 nvarchar(255) NULL,
  Vendor_Cat3 nvarchar(255) NULL, UseVendorDisc1 bit NOT NULL DEFAULT 0,
  UseVendorDisc2 bit NOT NULL DEFAULT 0, UseVendorDisc3 bit NOT NULL DEFAULT 0,
  Used_In_Stock float NULL, Used_Cost money NULL, Used_Price money NULL, Used_Disc real NULL,
  Used_Max float NULL, CutOut_Date datetime NULL, Priority_Code nvarchar(50) NULL,
  InvFld1 nvarchar(255) NULL, InvFld2 nvarchar(255) NULL, InvFld3 nvarchar(255) NULL,
  InvFld4 nvarchar(255) NULL, InvFld5 nvarchar(255) NULL, DateEntered datetime NULL,
  LastDateSold datetime NULL, IsService bit NOT NULL DEFAULT 0, Active bit NOT NULL DEFAULT 0,
  Tradein_Price money NOT NULL DEFAULT 0, Tradein_Price_2 money NOT NULL DEFAULT 0,
  Used_Price_2 money NOT NULL DEFAULT 0, Tradein_Price_Cash money NOT NULL DEFAULT 0,
  Tradein_Price_Cash_2 money NOT NULL DEFAULT 0, Preorder_Date datetime NULL,
  Label_Studio_Name nvarchar(255) NULL, IsDiscountCard bit NOT NULL DEFAULT 0,
  ScriptMark bit NOT NULL DEFAULT 0, Preorder bit NOT NULL DEFAULT 0,
  PreorderMinPayment money NOT NULL DEFAULT 0, LockPrices bit NOT NULL DEFAULT 0,
  EnableAutofill bit NOT NULL DEFAULT 0, Notes nvarchar(4000) NULL,
  LocalOnly bit NOT NULL DEFAULT 0, Weight float NULL, SyncedNewQuantity float NOT NULL DEFAULT 0,
  SyncedNewCost money NOT NULL DEFAULT 0, SyncedUsedQuantity float NOT NULL DEFAULT 0,
  SyncedUsedCost money NOT NULL DEFAULT 0, SyncError bit NOT NULL DEFAULT 0,
  NewMax int NOT NULL DEFAULT 0, UsedMin int NOT NULL DEFAULT 0, ASIN nvarchar(255) NULL,
  Amazon bit NOT NULL DEFAULT 0, AgeRestricted bit NOT NULL DEFAULT 0,
  MinAge int NOT NULL DEFAULT 0, TPOSDisplayName nvarchar(255) NULL,
  Schedule bit NOT NULL DEFAULT 0,
  PRIMARY KEY (ItemNum)
);
CREATE TABLE Inventory_In (
  InID int IDENTITY(1,1) NOT NULL, ItemNum nvarchar(50) NULL, Store_ID nvarchar(50) NULL,
  Quantity float NOT NULL DEFAULT 0, CostPer money NOT NULL DEFAULT 0, DateTime datetime NULL,
  Vendor_Number nvarchar(50) NULL, Dirty bit NOT NULL DEFAULT 0, Used bit NOT NULL DEFAULT 0,
  Cashier_ID nvarchar(50) NULL, Station_ID nvarchar(50) NULL,
  PRIMARY KEY (InID)
);
CREATE TABLE Inventory_Rental_Info (
  ItemNum nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL, Rental_Price money NULL,
  Rental_Days int NULL,
  PRIMARY KEY (ItemNum)
);
CREATE TABLE Invoice_Itemized (
  Invoice_Number int NOT NULL, LineNum int NOT NULL, ItemNum nvarchar(50) NULL,
  Quantity float NOT NULL DEFAULT 0, CostPer money NOT NULL DEFAULT 0,
  PricePer money NOT NULL DEFAULT 0, Tax1Per money NOT NULL DEFAULT 0,
  Tax2Per money NOT NULL DEFAULT 0, Tax3Per money NOT NULL DEFAULT 0,
  Serial_Num bit NOT NULL DEFAULT 0, Kit_ItemNum nvarchar(50) NULL, BC_Invoice_Number int NULL,
  LineDisc real NULL, DiffItemName nvarchar(255) NULL, NumScans int NULL, numBonus int NULL,
  Used_Item bit NOT NULL DEFAULT 0, Spare1 nvarchar(255) NULL, Trade_In bit NOT NULL DEFAULT 0,
  Spare2 nvarchar(255) NULL, EndCustomer nvarchar(255) NULL, TaxExempt bit NOT NULL DEFAULT 0,
  ChangedPrice bit NOT NULL DEFAULT 0, ChangedCost bit NOT NULL DEFAULT 0, CashTrade bit NULL,
  Condition nvarchar(255) NULL, Store_ID nvarchar(50) NULL, PromoNumber int NULL,
  Promotion_ID int NULL, PrepayAmount money NOT NULL DEFAULT 0, SO_Num int NULL, Taxable1 bit NULL,
  Taxable2 bit NULL, Taxable3 bit NULL,
  PRIMARY KEY (Invoice_Number, LineNum)
);
CREATE TABLE Invoice_Serial_Sales (
  Invoice_Number int NOT NULL, LineNum int NOT NULL, SerialNum nvarchar(50) NOT NULL,
  PRIMARY KEY (Invoice_Number, LineNum, SerialNum)
);
CREATE TABLE Invoice_Totals (
  Invoice_Number int NOT NULL, Store_ID nvarchar(50) NULL, CustNum nvarchar(50) NULL,
  DateTime datetime NULL, Total_Cost money NOT NULL DEFAULT 0, Discount real NULL,
  Total_Price money NOT NULL DEFAULT 0, Total_Tax1 money NOT NULL DEFAULT 0,
  Total_Tax2 money NOT NULL DEFAULT 0, Total_Tax3 money NOT NULL DEFAULT 0,
  Grand_Total money NOT NULL DEFAULT 0, Amt_Tendered money NULL, Amt_Change money NULL,
  ShipToUsed bit NOT NULL DEFAULT 0, InvoiceNotesUsed bit NOT NULL DEFAULT 0,
  Status nvarchar(50) NULL, Cashier_ID nvarchar(50) NULL, Station_ID nvarchar(50) NULL,
  Payment_Method nvarchar(255) NULL, Acct_Balance_Due money NULL, Acct_FullyPaid_Date datetime NULL,
  CheckNum nvarchar(50) NULL, Taxed_1 int NULL, Taxed_Sales money NOT NULL DEFAULT 0,
  NonTaxed_Sales money NULL, Tax_Exempt_Sales money NOT NULL DEFAULT 0,
  CA_Amount money NOT NULL DEFAULT 0, CH_Amount money NOT NULL DEFAULT 0,
  CC_Amount money NOT NULL DEFAULT 0, OA_Amount money NOT NULL DEFAULT 0,
  GC_Amount money NOT NULL DEFAULT 0, Tip_Amount money NULL, Old_Balance money NULL,
  Num_People_Party int NULL, AcctBalanceBefore money NULL, Salesperson nvarchar(255) NULL,
  Dirty bit NOT NULL DEFAULT 0, PromotionsApplied bit NOT NULL DEFAULT 0,
  PP_Amount money NOT NULL DEFAULT 0, SaleSubTotal money NULL, ReturnSubTotal money NULL,
  TradeInSubTotal money NULL,
  PRIMARY KEY (Invoice_Number)
);
CREATE TABLE Invoice_Totals_Notes (
  Invoice_Number int NOT NULL,
  Line1 nvarchar(255) NULL, Line2 nvarchar(255) NULL, Line3 nvarchar(255) NULL,
  Line4 nvarchar(255) NULL, Line5 nvarchar(255) NULL,
  PRIMARY KEY (Invoice_Number)
);
CREATE TABLE Kit_Index (
  Kit_ID nvarchar(50) NOT NULL, ItemNum nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL,
  Quantity float NOT NULL DEFAULT 0, Discount float NOT NULL DEFAULT 0,
  PRIMARY KEY (Kit_ID, ItemNum)
);
CREATE TABLE LabelsToPrint (
  ItemNum nvarchar(50) NOT NULL, New_Quantity float NOT NULL DEFAULT 0,
  Used_Quantity float NOT NULL DEFAULT 0
);
CREATE TABLE LeadsOnlineQueue (Invoice_Number int NOT NULL);
CREATE TABLE Messaging (
  MessageID int IDENTITY(1,1) NOT NULL, EmployeeID nvarchar(50) NULL,
  Deleted bit NOT NULL DEFAULT 0, Message nvarchar(4000) NULL, Unread bit NOT NULL DEFAULT 0,
  DateSent datetime NULL, Sender nvarchar(255) NULL,
  PRIMARY KEY (MessageID)
);
CREATE TABLE Modifiers (
  ItemNum nvarchar(50) NOT NULL, Modifier_ItemNum nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (ItemNum, Modifier_ItemNum)
);
CREATE TABLE PhysicalInventoryCategories (CategoryID nvarchar(50) NOT NULL, PRIMARY KEY (CategoryID));
CREATE TABLE PhysicalInventoryDepartments (DepartmentID nvarchar(50) NOT NULL, PRIMARY KEY (DepartmentID));
CREATE TABLE PhysicalInventoryScans (
  ItemNum nvarchar(50) NOT NULL, NewScanned float NOT NULL DEFAULT 0, UsedScanned float NOT NULL DEFAULT 0,
  PRIMARY KEY (ItemNum)
);
CREATE TABLE PhysicalInventorySettings (
  Parameter nvarchar(255) NOT NULL, Value nvarchar(4000) NULL,
  PRIMARY KEY (Parameter)
);
CREATE TABLE PO_Details (
  PO_Number int NOT NULL, ItemNum nvarchar(50) NULL, LineNum int NOT NULL, Quan_Ordered float NULL,
  CostPer money NOT NULL DEFAULT 0, Quan_Received float NULL, Vendor_Part_Number nvarchar(50) NULL,
  Store_ID nvarchar(50) NULL, Used bit NOT NULL DEFAULT 0, LastDateReceived datetime NOT NULL,
  PRIMARY KEY (PO_Number, LineNum)
);
CREATE TABLE PO_Summary (
  PO_Number int NOT NULL,
  DateTime datetime NULL, Due_Date datetime NULL, Last_Modified datetime NULL,
  Vendor_Number nvarchar(50) NULL, Status nvarchar(50) NULL, Reference nvarchar(255) NULL,
  Instructions nvarchar(4000) NULL, Terms nvarchar(255) NULL, Ship_Via nvarchar(255) NULL,
  ShipTo_1 nvarchar(255) NULL, ShipTo_2 nvarchar(255) NULL, ShipTo_3 nvarchar(255) NULL,
  ShipTo_4 nvarchar(255) NULL, ShipTo_5 nvarchar(255) NULL,
  Total_Cost money NULL, Total_Cost_Received money NULL,
  PRIMARY KEY (PO_Number)
);
CREATE TABLE PriceTables (
  PriceTableID int IDENTITY(1,1) NOT NULL, Dept_ID nvarchar(50) NULL, Field nvarchar(255) NULL,
  Active bit NOT NULL DEFAULT 0,
  PRIMARY KEY (PriceTableID)
);
CREATE TABLE PriceTableValues (
  PriceTableID int NOT NULL DEFAULT 0, PriceTableValueID int IDENTITY(1,1) NOT NULL,
  LowEnd money NOT NULL DEFAULT 0, HighEnd money NOT NULL DEFAULT 0, Price money NOT NULL DEFAULT 0,
  PRIMARY KEY (PriceTableValueID)
);
CREATE TABLE PromotionCats (
  Promotion_ID int NOT NULL, Store_ID nvarchar(50) NULL, Cat_ID nvarchar(50) NOT NULL,
  PRIMARY KEY (Promotion_ID, Cat_ID)
);
CREATE TABLE PromotionDepts (
  Promotion_ID int NOT NULL, Store_ID nvarchar(50) NULL, Dept_ID nvarchar(50) NOT NULL,
  PRIMARY KEY (Promotion_ID, Dept_ID)
);
CREATE TABLE PromotionItems (
  Promotion_ID int NOT NULL, ItemNum nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL,
  PRIMARY KEY (Promotion_ID, ItemNum)
);
CREATE TABLE Promotions (
  Promotion_ID int IDENTITY(1,1) NOT NULL, Dept_ID nvarchar(50) NULL, Store_ID nvarchar(50) NULL,
  StartDate datetime NOT NULL, EndDate datetime NOT NULL, Type nvarchar(50) NULL,
  Discount real NULL, Price money NULL, Active bit NOT NULL DEFAULT 0,
  DeptWide bit NOT NULL DEFAULT 0, Weekly bit NOT NULL DEFAULT 0, Quantity int NOT NULL DEFAULT 0,
  Sunday bit NOT NULL DEFAULT 0, Monday bit NOT NULL DEFAULT 0, Tuesday bit NOT NULL DEFAULT 0,
  Wednesday bit NOT NULL DEFAULT 0, Thursday bit NOT NULL DEFAULT 0, Friday bit NOT NULL DEFAULT 0,
  Saturday bit NOT NULL DEFAULT 0, ApplyTo bit NOT NULL DEFAULT 0, Period int NOT NULL DEFAULT 0,
  NewItems bit NOT NULL DEFAULT 0, UsedItems bit NOT NULL DEFAULT 0,
  CreditTrades bit NOT NULL DEFAULT 0, CashTrades bit NOT NULL DEFAULT 0,
  PRIMARY KEY (Promotion_ID)
);
CREATE TABLE Repair_Items (
  RepairID int NOT NULL, ItemNum nvarchar(50) NOT NULL, ItemName nvarchar(255) NULL,
  Price money NOT NULL DEFAULT 0, Quantity int NOT NULL DEFAULT 0, Used bit NOT NULL DEFAULT 0,
  PRIMARY KEY (RepairID, ItemNum)
);
CREATE TABLE Repair_Notes (
  NoteID int IDENTITY(1,1) NOT NULL, RepairID int NOT NULL DEFAULT 0, Notes nvarchar(4000) NULL,
  NoteDateTime datetime NOT NULL,
  PRIMARY KEY (NoteID)
);
CREATE TABLE Repairs (
  RepairID int IDENTITY(1,1) NOT NULL, CustNum nvarchar(50) NULL, EstimatedCost money NULL,
  Deposit money NULL, Status nvarchar(50) NULL, FinalCost money NULL,
  TechnicianID nvarchar(50) NULL, DateInitiated datetime NULL, LastModified datetime NULL,
  DateOfEstimate datetime NULL, DateFinalized datetime NULL, DepositInvoiceNumber int NULL,
  FinalizationInvoiceNumber int NULL, SerialNumber nvarchar(50) NULL,
  Description nvarchar(255) NULL, First_Name nvarchar(255) NULL, Last_Name nvarchar(255) NULL,
  PRIMARY KEY (RepairID)
);
CREATE TABLE Resources (
  Name nvarchar(255) NOT NULL,
  PRIMARY KEY (Name)
);
CREATE TABLE Ret_Details (
  Ret_Number int NOT NULL, ItemNum nvarchar(50) NULL, LineNum int NOT NULL,
  Quan_Returned float NULL, CostPer money NOT NULL DEFAULT 0, Quan_Accepted float NULL,
  Vendor_Part_Number nvarchar(50) NULL, PO_Number int NULL, Store_ID nvarchar(50) NULL,
  Used bit NOT NULL DEFAULT 0,
  PRIMARY KEY (Ret_Number, LineNum)
);
CREATE TABLE Ret_Summary (
  Ret_Number int NOT NULL,
  DateTime datetime NULL, Ret_Date datetime NULL, Last_Modified datetime NULL,
  Vendor_Number nvarchar(50) NULL, Status nvarchar(50) NULL, Reference nvarchar(255) NULL,
  Instructions nvarchar(4000) NULL, Terms nvarchar(255) NULL, Ship_Via nvarchar(255) NULL,
  ShipTo_1 nvarchar(255) NULL, ShipTo_2 nvarchar(255) NULL, ShipTo_3 nvarchar(255) NULL,
  ShipTo_4 nvarchar(255) NULL, ShipTo_5 nvarchar(255) NULL,
  Total_Cost money NULL, Total_Cost_Accepted money NULL,
  PRIMARY KEY (Ret_Number)
);
CREATE TABLE Schedule (
  ScheduleID int IDENTITY(1,1) NOT NULL,
  Cashier_ID nvarchar(50) NULL, Store_ID nvarchar(50) NULL, Spare1 nvarchar(50) NULL,
  Spare2 nvarchar(50) NULL, StartDateTime datetime NULL, EndDateTime datetime NULL,
  Type nvarchar(50) NULL, Spare3 nvarchar(50) NULL, NumMinutes int NULL,
  Spare4 nvarchar(50) NULL, Spare5 nvarchar(50) NULL, Dirty bit NOT NULL DEFAULT 0,
  PRIMARY KEY (ScheduleID)
);
CREATE TABLE Setup (
  Store_ID nvarchar(50) NOT NULL, Company_Info_1 nvarchar(255) NULL,
  Company_Info_2 nvarchar(255) NULL, Company_Info_3 nvarchar(255) NULL,
  Company_Info_4 nvarchar(255) NULL, Company_Info_5 nvarchar(255) NULL,
  CC_Processing nvarchar(255) NULL, EditionPass nvarchar(255) NULL, Discount_A real NULL,
  Discount_B real NULL, Discount_C real NULL, Discount_D real NULL, Discount_E real NULL,
  Admin_Pass nvarchar(255) NULL, Admin_Swipe nvarchar(255) NULL, BCE_Compatible nvarchar(255) NULL,
  Non_Inv_Cost_Perc real NULL, Use_Cost_Perc bit NOT NULL DEFAULT 0,
  QB_Directory_Name nvarchar(255) NULL, QB_Customer_Name nvarchar(255) NULL,
  QB_Tax_Agency_Name nvarchar(255) NULL, QB_Tax_Agency_Account nvarchar(255) NULL,
  QB_Undeposited_Funds_Name nvarchar(255) NULL, QB_Sales_Income_Name nvarchar(255) NULL,
  QB_Tax2_Agency_Name nvarchar(255) NULL, QB_Tax2_Agency_Account nvarchar(255) NULL,
  QB_Tax3_Agency_Name nvarchar(255) NULL, QB_Tax3_Agency_Account nvarchar(255) NULL,
  Version real NULL, QB_Version real NULL, Invoice_Notes_1 nvarchar(255) NULL,
  Invoice_Notes_2 nvarchar(255) NULL, Invoice_Notes_3 nvarchar(255) NULL,
  Invoice_Notes_4 nvarchar(255) NULL, Invoice_Notes_5 nvarchar(255) NULL,
  Invoice_Notes_6 nvarchar(255) NULL, Invoice_Notes_7 nvarchar(255) NULL,
  Invoice_Notes_8 nvarchar(255) NULL, Invoice_Notes_9 nvarchar(255) NULL,
  Invoice_Notes_10 nvarchar(255) NULL, TSDept bit NOT NULL DEFAULT 0, CCTip bit NOT NULL DEFAULT 0,
  TSMods bit NOT NULL DEFAULT 0, Auto_Tip_Size int NULL, Auto_Tip_Perc real NULL,
  Auto_Tip_Enabled int NULL, Print_Kit_Items bit NOT NULL DEFAULT 0,
  Print_Mod_Items bit NOT NULL DEFAULT 0, CheckValidation int NULL,
  Line_Combine bit NOT NULL DEFAULT 0, PO_Print_Barcodes bit NOT NULL DEFAULT 0,
  InetEMail nvarchar(255) NULL, Receipt_Equals bit NOT NULL DEFAULT 0,
  Average_Cost bit NOT NULL DEFAULT 0, DPT int NULL, Use_Max_Balance bit NOT NULL DEFAULT 0,
  Print_Acct_Balance bit NOT NULL DEFAULT 0, Print_Amt_Saved bit NOT NULL DEFAULT 0,
  Last_Price_Lookup bit NOT NULL DEFAULT 0, Logo_Type int NULL, Logo_Loc nvarchar(255) NULL,
  Scale_Tear real NULL, TS_Use_Decimal bit NOT NULL DEFAULT 0,
  Round_Nearest_Nickel bit NOT NULL DEFAULT 0, POOrder int NULL,
  Use_Barcode_Scale bit NOT NULL DEFAULT 0, Dirty bit NOT NULL DEFAULT 0, CostMarkUpPerc real NULL,
  BarcodeType nvarchar(50) NULL, BCPrinterType nvarchar(50) NULL, LastUPCGen nvarchar(255) NULL,
  LastEANGen nvarchar(255) NULL, LastUserBCGen nvarchar(255) NULL, System_LIG int NULL,
  SSReporterNumber nvarchar(50) NULL, SSUserName nvarchar(255) NULL, SSPassword nvarchar(255) NULL,
  Spare1 nvarchar(255) NULL, Spare2 nvarchar(255) NULL, Spare3 nvarchar(255) NULL,
  Spare4 nvarchar(255) NULL, Spare5 nvarchar(255) NULL, StoreID int NOT NULL DEFAULT 0,
  PRIMARY KEY (Store_ID)
);
CREATE TABLE Setup_Expanded (
  Store_ID nvarchar(50) NOT NULL, Parameter nvarchar(255) NOT NULL, Value nvarchar(4000) NULL,
  PRIMARY KEY (Store_ID, Parameter)
);
CREATE TABLE SpecialOrders (
  SpecialOrderID int IDENTITY(1,1) NOT NULL, Store_ID nvarchar(50) NULL, DateTime datetime NOT NULL,
  CustNum nvarchar(50) NULL, ItemNum nvarchar(50) NULL, Quan float NOT NULL DEFAULT 0,
  TotalPrice money NOT NULL DEFAULT 0, AmountPaid money NOT NULL DEFAULT 0,
  Status nvarchar(50) NULL, PO_Number int NULL, InvNumOrdered int NULL, InvNumPIF int NULL,
  ScheduledFillDate datetime NOT NULL, ActualFillDate datetime NULL,
  Preorder bit NOT NULL DEFAULT 0, Used bit NOT NULL DEFAULT 0,
  PRIMARY KEY (SpecialOrderID)
);
CREATE TABLE SpreadsheetImport (
  ItemID nvarchar(50) NOT NULL, NewQuantityActual float NULL, UsedQuantityActual float NULL
);
CREATE TABLE Station_Expanded (
  Station_Number nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL,
  Parameter nvarchar(255) NOT NULL, Value nvarchar(4000) NULL,
  PRIMARY KEY (Station_Number, Parameter)
);
CREATE TABLE StationManagement (
  StationID nvarchar(50) NOT NULL, Message nvarchar(4000) NULL,
  PRIMARY KEY (StationID)
);
CREATE TABLE Stations (
  Station_ID nvarchar(50) NOT NULL, Store_ID nvarchar(50) NULL, CSO int NOT NULL DEFAULT 0,
  DSO int NOT NULL DEFAULT 0, ISO int NOT NULL DEFAULT 0, VSO int NOT NULL DEFAULT 0,
  CDL nvarchar(255) NULL, PDL nvarchar(255) NULL, Pole_Type int NULL, Scale_Port nvarchar(255) NULL,
  Ticket_Port nvarchar(255) NULL, Voucher_Port nvarchar(255) NULL, BCB_Port nvarchar(255) NULL,
  SCP_700_Port nvarchar(255) NULL, Epson_Cutter_Port nvarchar(255) NULL,
  Printer_Type int NOT NULL DEFAULT 0, Printer_Port nvarchar(255) NULL,
  Show_Cust_Display bit NOT NULL DEFAULT 0, Show_Toolbar bit NOT NULL DEFAULT 0,
  API nvarchar(255) NULL, Receipt_Format int NOT NULL DEFAULT 0,
  Deadbeat_Control bit NOT NULL DEFAULT 0, Prompt_Amt_Tend bit NOT NULL DEFAULT 0,
  Prompt_Table bit NOT NULL DEFAULT 0, Prompt_ID bit NOT NULL DEFAULT 0,
  Prompt_Salesperson bit NOT NULL DEFAULT 0, Logo_Type int NULL, Logo_Loc nvarchar(255) NULL,
  Order_Dest nvarchar(255) NULL, Stock_Prompt bit NOT NULL DEFAULT 0, numReceiptCopies int NULL,
  Dirty bit NOT NULL DEFAULT 0, ReceiptPrinter nvarchar(255) NULL, ReportPrinter nvarchar(255) NULL,
  BarcodePrinter nvarchar(255) NULL, DefDept_ID nvarchar(50) NULL, DefCat_ID nvarchar(50) NULL,
  DefManufacturer nvarchar(255) NULL, DefCost money NULL, DefPrice money NULL,
  DefRetail_Price money NULL, DefVendor_Number nvarchar(50) NULL,
  DefVendor_Number2 nvarchar(50) NULL, DefVendor_Number3 nvarchar(50) NULL,
  DefVendor_Cost money NULL, DefVendor_Cost2 money NULL, DefVendor_Cost3 money NULL,
  DefTax1 bit NOT NULL DEFAULT 0, DefTax2 bit NOT NULL DEFAULT 0, DefTax3 bit NOT NULL DEFAULT 0,
  Spare1 nvarchar(255) NULL, Spare2 nvarchar(255) NULL, Spare3 nvarchar(255) NULL,
  Spare4 nvarchar(255) NULL, Spare5 nvarchar(255) NULL, Host_Name nvarchar(255) NULL,
  Tablet_Host_Name nvarchar(255) NULL, ActiveRegister int NOT NULL DEFAULT 0,
  PRIMARY KEY (Station_ID)
);
CREATE TABLE StoreTransferItems (
  StoreTransferID int NOT NULL, From_StoreID nvarchar(50) NOT NULL, ItemNum nvarchar(50) NOT NULL,
  New_Quan float NULL, Used_Quan float NULL, New_Cost money NULL, Used_Cost money NULL,
  PRIMARY KEY (StoreTransferID, From_StoreID, ItemNum)
);
CREATE TABLE StoreTransfers (
  StoreTransferID int NOT NULL, From_StoreID nvarchar(50) NOT NULL, To_StoreID nvarchar(50) NULL,
  Date_Created datetime NULL,
  PRIMARY KEY (StoreTransferID, From_StoreID)
);
CREATE TABLE Tax_Rate (
  Store_ID nvarchar(50) NOT NULL,
  Tax1_Name nvarchar(255) NULL, Tax1_Rate real NULL,
  Tax2_Name nvarchar(255) NULL, Tax2_Rate real NULL,
  Tax3_Name nvarchar(255) NULL, Tax3_Rate real NULL,
  PRIMARY KEY (Store_ID)
);
CREATE TABLE ToDo (
  ToDoID int IDENTITY(1,1) NOT NULL, EmployeeID nvarchar(50) NULL, CompleteDate datetime NULL,
  ToDo nvarchar(255) NULL, Done bit NOT NULL DEFAULT 0,
  PRIMARY KEY (ToDoID)
);
CREATE TABLE Vendors (
  Vendor_Number nvarchar(50) NOT NULL,
  First_Name nvarchar(255) NULL, Last_Name nvarchar(255) NULL, Company nvarchar(255) NULL,
  Address_1 nvarchar(255) NULL, Address_2 nvarchar(255) NULL, City nvarchar(255) NULL,
  State nvarchar(50) NULL, Zip_Code nvarchar(50) NULL,
  Phone nvarchar(50) NULL, Phone2 nvarchar(50) NULL, Phone3 nvarchar(50) NULL, Fax nvarchar(50) NULL,
  email1 nvarchar(255) NULL, email2 nvarchar(255) NULL, Vendor_Tax_Id nvarchar(50) NULL,
  Commission money NULL, Rent money NULL, DefDiscount money NOT NULL DEFAULT 0,
  UseVendorDisc bit NOT NULL DEFAULT 0, Dirty bit NOT NULL DEFAULT 0, Active bit NOT NULL DEFAULT 1,
  Store_ID nvarchar(50) NULL,
  PRIMARY KEY (Vendor_Number)
);
CREATE TABLE WishLists (
  WishListID int IDENTITY(1,1) NOT NULL, ItemNum nvarchar(50) NULL, CustNum nvarchar(50) NULL,
  Used bit NOT NULL DEFAULT 0, DateRequested datetime NOT NULL, ItemName nvarchar(255) NULL,
  DeptID nvarchar(50) NULL, CatID nvarchar(50) NULL,
  PRIMARY KEY (WishListID)
);

-- What the programs need to start: the store, its tax and coupon rows, the walk-in customer, one
-- administrator with every permission, and this machine's station. No licence.
-- Runs as one batch on master or on ESC_V20, after create_escV20_database_tables.sql.
USE ESC_V20;
INSERT INTO Setup (Store_ID, StoreID, Company_Info_1) VALUES ('1001', 1001, 'My Store');
INSERT INTO Tax_Rate (Store_ID, Tax1_Name, Tax1_Rate, Tax2_Name, Tax2_Rate, Tax3_Name, Tax3_Rate)
  VALUES ('1001', 'Tax 1', 0, 'Tax 2', 0, 'Tax 3', 0);
INSERT INTO Coupon_Layout (Store_ID, Line1, Line2, Line3, Line4, Line5) VALUES ('1001', '', '', '', '', '');
INSERT INTO Customer (CustNum, First_Name, Last_Name, Store_ID, Since, Active, AccountActive)
  VALUES ('101', 'Walk-In', 'Customer', '1001', GETDATE(), 1, 1);
INSERT INTO Employee (Cashier_ID, Store_ID, Name, FirstName, LastName, Active, Admin)
  VALUES ('ADMIN', '1001', 'Administrator', 'Administrator', '', 1, 1);
INSERT INTO EmployeePermissions (EmployeeID, PermissionName, HasPermission) VALUES
  ('ADMIN', 'AddCust', 1), ('ADMIN', 'AddItems', 1), ('ADMIN', 'AllowExit', 1),
  ('ADMIN', 'BonusPoints', 1), ('ADMIN', 'ChangeCost', 1), ('ADMIN', 'ChangeQuan', 1),
  ('ADMIN', 'DDR', 1), ('ADMIN', 'Deletion', 1), ('ADMIN', 'EditCust', 1),
  ('ADMIN', 'EnterSetup', 1), ('ADMIN', 'GiftCardBalance', 1), ('ADMIN', 'InstantPOs', 1),
  ('ADMIN', 'ManageDepts', 1), ('ADMIN', 'ManageVendors', 1), ('ADMIN', 'OpenDrawer', 1),
  ('ADMIN', 'PhysInv', 1), ('ADMIN', 'PriceChanges', 1), ('ADMIN', 'PrintBarcodes', 1),
  ('ADMIN', 'PurchaseOrders', 1), ('ADMIN', 'Reports', 1), ('ADMIN', 'Transactions', 1),
  ('ADMIN', 'UpdateItems', 1), ('ADMIN', 'VendorReturns', 1), ('ADMIN', 'ViewInventory', 1),
  ('ADMIN', 'VoidPast', 1);
-- The programs find their station by the name of the machine they run on; the script runs on
-- that machine, so HOST_NAME() is that name.
INSERT INTO Stations (Station_ID, Store_ID, Host_Name) VALUES ('1', '1001', HOST_NAME());

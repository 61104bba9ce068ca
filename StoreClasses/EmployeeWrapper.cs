/*
 * Loads, edits and saves one employee record, along with that employee's permission flags,
 * item-grid column layout and dashboard layout, all through the entity context held in the db
 * field. The ID constructor reads the Employee row and its named permission rows into public
 * fields and a nested Permissions object. The parameterless constructor gives blank defaults for a
 * new employee. SaveOrUpdate writes the fields back: it inserts when no Employee row matches the
 * ID, and otherwise updates that row and replaces its permission rows. The grid and dashboard
 * methods store their lists as semicolon-joined strings keyed by the employee ID, and fall back to
 * built-in defaults when no row exists. Every ID lookup compares upper-cased strings, so matching
 * ignores case.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DBClasses;
using System.Data;

namespace StoreClasses
{
    /// <summary>
    /// Mutable in-memory copy of one employee: callers set the public fields and then call
    /// SaveOrUpdate, or build it from an ID and read the fields.
    /// </summary>
    public class EmployeeWrapper
    {
        /// <summary>
        /// Created when the wrapper is built and reused by every method, including the ID
        /// constructor, because field initializers run before constructor bodies. Entities loaded
        /// by one call stay tracked in this same context for later calls.
        /// </summary>
        private Models.esc_v20Entities1 db = EntityUtility.getEntities();
        /// <summary>
        /// Key that ties this wrapper to the Employees row (Cashier_ID) and to the permission,
        /// item-grid and dashboard rows. Every lookup compares it upper-cased, so "e01" and "E01"
        /// find the same rows.
        /// </summary>
        public string EmployeeID;
        /// <summary>
        /// Administrator and PriceChangeLimit are stored as columns on the Employee row. Every
        /// other flag is stored as a separate permission row named after the flag.
        /// </summary>
        public Permissions PermissionList;
        public string FirstName;
        public string LastName;
        public string Address1;
        public string Address2;
        public string City;
        public string State;
        public string Zip;
        public string Email;
        public string Phone;
        public string Password;
        public string TabletPassword;
        /// <summary>
        /// Nullable so a missing wage survives the round trip: SaveOrUpdate casts it to decimal?,
        /// which keeps null as null.
        /// </summary>
        public double? HourlyWage;
        public string PayrollID;
        public string Notes;
        public string SwipeID;
        public bool Active;
        /// <summary>
        /// Written to the Employee row's ShowOnScheduler column.
        /// </summary>
        public bool ShowOnSchedule;

        /// <summary>
        /// Returns EmployeeID followed by the employee's name
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Example: ID "E01", first name "Ann" and last name "Lee" give "E01 (Ann Lee)". A null
            // part shows as empty text, because string concatenation treats null as empty.
            return EmployeeID + " (" + FirstName + " " + LastName + ")";
        }
        
        /// <summary>
        /// Creates a wrapper with everything set to default.
        /// </summary>
        public EmployeeWrapper()
        {
            // Strings start as empty text rather than null, so a new employee saved without
            // further edits writes empty strings to the row.
            EmployeeID = "";
            // Every flag starts false and PriceChangeLimit starts at 0 rather than null. This lets
            // the (decimal) cast in SaveOrUpdate succeed for a new employee.
            PermissionList = new Permissions()
            {
                AddCust = false,
                AddItems = false,
                Administrator=false,
                AllowExit=false,
                BonusPoints=false,
                ChangeCost=false,
                ChangeQuan=false,
                DDR=false,
                Deletion=false,
                EditCust=false,
                EnterSetup=false,
                GiftCardBalance = false,
                InstantPOs=false,
                ManageDepts=false,
                ManageVendors=false,
                OpenDrawer=false,
                PhysInv=false,
                PriceChanges = false,
                PrintBarcodes=false,
                PurchaseOrders=false,
                Reports=false,
                Transactions=false,
                UpdateItems=false,
                VendorReturns=false,
                VoidPast=false,
                ViewInventory=false,
                PriceChangeLimit = 0
            };
            FirstName = "";
            LastName = "";
            Address1 = "";
            Address2 = "";
            City = "";
            State = "";
            Zip = "";
            Email = "";
            Phone = "";
            Password = "";
            TabletPassword = "";
            // A new employee starts with a wage of zero rather than null.
            HourlyWage = 0.00;
            PayrollID = "";
            Notes = "";
            SwipeID = "";
            // New employees start active but hidden from the schedule.
            Active = true;
            ShowOnSchedule = false;
        }

        /// <summary>
        /// Creates a wrapper filling in everything from the entity/table given the EmployeeID
        /// </summary>
        /// <param name="EmployeeID">Employee ID of Employee to be wrapped.</param>
        public EmployeeWrapper(string EmployeeID)
        {
            // First throws InvalidOperationException when no row matches, so this constructor
            // cannot build a wrapper for an unknown ID. The comparison ignores case.
            Models.Employee emp = db.Employees.First(z => z.Cashier_ID.ToUpper() == EmployeeID.ToUpper());
            // The permission rows are materialized with ToList, so the loop below reads an
            // in-memory list instead of querying again.
            var perms = db.EmployeePermissions.Where(z => z.EmployeeID.ToUpper() == EmployeeID.ToUpper()).ToList();
            // Keeps the stored Cashier_ID rather than the argument. Passing "e01" therefore leaves
            // the wrapper holding the database's own casing, and later saves use that casing.
            this.EmployeeID = emp.Cashier_ID;
            HourlyWage = (double?)emp.Hourly_Wage;
            Password = emp.Password;
            SwipeID = emp.Swipe_ID;
            TabletPassword = emp.TPOSPassword;
            // A fresh Permissions has every flag false and PriceChangeLimit null. Any flag without
            // a matching permission row therefore stays false.
            PermissionList = new Permissions();
            // Administrator comes only from the Admin column; the switch below has no case for it.
            PermissionList.Administrator = emp.Admin;
            // Converts the stored limit into the double? field that SaveOrUpdate later casts back
            // to decimal.
            PermissionList.PriceChangeLimit = Convert.ToDouble(emp.PriceChangeLimit);
            Address1 = emp.Address;
            Address2 = emp.Address2;
            City = emp.City;
            Email = emp.Email;
            FirstName = emp.FirstName;
            LastName = emp.LastName;
            Notes = emp.Notes;
            PayrollID = emp.PayrollID;
            Phone = emp.Phone;
            State = emp.State;
            Zip = emp.Zip;
            // Active and ShowOnSchedule are copied straight from the row, replacing nothing
            // because no defaults were set in this constructor.
            Active = emp.Active;
            ShowOnSchedule = emp.ShowOnScheduler;
            // Each row sets one flag by its PermissionName. Names must match a case exactly, and
            // unrecognized names are ignored. If the same name appears twice, the later row in the
            // list decides the flag.
            foreach(Models.EmployeePermission item in perms)
            {
                // These case labels are the same strings SaveOrUpdate writes as PermissionName,
                // which is what lets a saved employee reload with the same flags.
                switch (item.PermissionName)
                {
                    case "AddCust":
                        PermissionList.AddCust = item.HasPermission;
                        break;
                    case "AddItems":
                        PermissionList.AddItems = item.HasPermission;
                        break;
                    case "AllowExit":
                        PermissionList.AllowExit = item.HasPermission;
                        break;
                    case "BonusPoints":
                        PermissionList.BonusPoints = item.HasPermission;
                        break;
                    case "ChangeCost":
                        PermissionList.ChangeCost = item.HasPermission;
                        break;
                    case "ChangeQuan":
                        PermissionList.ChangeQuan = item.HasPermission;
                        break;
                    case "DDR":
                        PermissionList.DDR = item.HasPermission;
                        break;
                    case "Deletion":
                        PermissionList.Deletion = item.HasPermission;
                        break;
                    case "EditCust":
                        PermissionList.EditCust = item.HasPermission;
                        break;
                    case "EnterSetup":
                        PermissionList.EnterSetup = item.HasPermission;
                        break;
                    case "GiftCardBalance":
                        PermissionList.GiftCardBalance = item.HasPermission;
                        break;
                    case "InstantPOs":
                        PermissionList.InstantPOs = item.HasPermission;
                        break;
                    case "ManageDepts":
                        PermissionList.ManageDepts = item.HasPermission;
                        break;
                    case "ManageVendors":
                        PermissionList.ManageVendors = item.HasPermission;
                        break;
                    case "OpenDrawer":
                        PermissionList.OpenDrawer = item.HasPermission;
                        break;
                    case "PhysInv":
                        PermissionList.PhysInv = item.HasPermission;
                        break;
                    case "PriceChanges":
                        PermissionList.PriceChanges = item.HasPermission;
                        break;
                    case "PrintBarcodes":
                        PermissionList.PrintBarcodes = item.HasPermission;
                        break;
                    case "PurchaseOrders":
                        PermissionList.PurchaseOrders = item.HasPermission;
                        break;
                    case "Reports":
                        PermissionList.Reports = item.HasPermission;
                        break;
                    case "Transactions":
                        PermissionList.Transactions = item.HasPermission;
                        break;
                    case "UpdateItems":
                        PermissionList.UpdateItems = item.HasPermission;
                        break;
                    case "VendorReturns":
                        PermissionList.VendorReturns = item.HasPermission;
                        break;
                    case "ViewInventory":
                        PermissionList.ViewInventory = item.HasPermission;
                        break;
                    case "VoidPast":
                        PermissionList.VoidPast = item.HasPermission;
                        break;
                }
            }
        }

        /// <summary>
        /// Returns the column names for this employee's item grid: the saved layout if one exists,
        /// otherwise a fixed default list.
        /// </summary>
        public List<string> GetItemGrid()
        {
            // Starts empty and is either filled with the defaults or replaced by the parsed saved
            // layout.
            List<string> result = new List<string>();
            // The default list is used only when no grid row matches the ID, ignoring case.
            // Otherwise the first matching row is read in the else branch.
            if (db.EmployeeItemGrids.Count(z => z.EmployeeID.ToUpper() == EmployeeID.ToUpper()) == 0)
            {
                // The default layout is 19 column names in display order, from the three item IDs
                // through StreetDate.
                result.Add("ItemID");
                result.Add("ItemID2");
                result.Add("ItemID3");
                result.Add("ItemName");
                result.Add("ItemDesc1");
                result.Add("ItemDesc2");
                result.Add("Manufacturer");
                result.Add("DepartmentID");
                result.Add("CategoryID");
                result.Add("NewInStock");
                result.Add("NewPrice");
                result.Add("UsedInStock");
                result.Add("UsedPrice");
                result.Add("UsedPrice2");
                result.Add("TradeinPrice");
                result.Add("TradeinPrice2");
                result.Add("TradeinPriceCash");
                result.Add("TradeinPriceCash2");
                result.Add("StreetDate");
            }
            else
                result = db.EmployeeItemGrids.First(z => z.EmployeeID.ToUpper() == EmployeeID.ToUpper()).GridFields.Split(';').ToList();
            // A saved GridFields string is split on ';'. For example, "ItemID;ItemName" gives
            // ["ItemID","ItemName"], and a stored empty string gives one empty entry.
            return result;
        }

        /// <summary>
        /// Stores the layout as one semicolon-joined string. Returns true after SaveChanges, or
        /// false on any exception, including a null layout or a null item.
        /// </summary>
        public bool SaveItemGridLayout(List<string> layout)
        {
            try
            {
                // Inserts a grid row when none matches the ID; otherwise it overwrites the
                // existing row's GridFields.
                if (db.EmployeeItemGrids.Count(z => z.EmployeeID.ToUpper() == EmployeeID.ToUpper()) == 0)
                {
                    Models.EmployeeItemGrid grid = new Models.EmployeeItemGrid();
                    // Uses EmployeeID as it stands, so the field must already be set before this
                    // is called.
                    grid.EmployeeID = EmployeeID;
                    grid.GridFields = "";
                    foreach (string item in layout)
                    {
                        // The separator is added only after something has been appended. So
                        // ["ItemID","ItemName"] becomes "ItemID;ItemName", with no leading or
                        // trailing ';'. An empty layout stores "", which GetItemGrid later reads
                        // back as a single empty column name.
                        if (grid.GridFields != "")
                            grid.GridFields += ";";
                        grid.GridFields += item.ToString();
                    }
                    // Queues the new row, which SaveChanges inserts on the next line.
                    db.EmployeeItemGrids.Add(grid);
                    db.SaveChanges();
                }
                else
                {
                    // This row is tracked by the context, so reassigning GridFields changes the
                    // loaded entity directly.
                    Models.EmployeeItemGrid grid = db.EmployeeItemGrids.First(z => z.EmployeeID.ToUpper() == EmployeeID.ToUpper());
                    grid.GridFields = "";
                    foreach (string item in layout)
                    {
                        if (grid.GridFields != "")
                            grid.GridFields += ";";
                        grid.GridFields += item.ToString();
                    }
                    db.EmployeeItemGrids.Add(grid);
                    // Marking the entry Modified makes SaveChanges write it as an update of the
                    // existing row.
                    db.Entry(grid).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                }
                return true;
            }
            catch(Exception)
            {
                // Any failure in either branch is reported as false instead of being thrown to the
                // caller.
                return false;
            }
        }

        /// <summary>
        /// Returns this employee's dashboard entries as integers, either saved or defaulted by
        /// permission. The numbers are only stored and passed back here.
        /// </summary>
        public List<int> GetDashboard()
        {
            List<int> result = new List<int>();
            try
            {
                // With no saved row, the default depends on the permission flags in this wrapper.
                // A wrapper built by the parameterless constructor therefore gets the
                // non-administrator default.
                if (db.EmployeeDashboards.Count(z => z.Employee.ToUpper() == EmployeeID.ToUpper()) == 0)
                {
                    // Administrators and Reports holders get 3, 2, 7, 4 in that order; everyone
                    // else gets the single entry 6.
                    if (PermissionList.Administrator || PermissionList.Reports)
                    {
                        result.Add(3);
                        result.Add(2);
                        result.Add(7);
                        result.Add(4);
                    }
                    else
                        result.Add(6);
                }
                else
                {
                    int temp = 0;
                    // Each ';'-separated token that parses as an int is kept, and other tokens are
                    // skipped. For example, "3;x;7" gives [3,7], and "" gives an empty list.
                    foreach (string item in db.EmployeeDashboards.First(z => z.Employee.ToUpper() == EmployeeID.ToUpper()).DashboardList.ToString().Split(';'))
                    {
                        if (int.TryParse(item, out temp))
                            result.Add(temp);
                    }
                }
                return result;
            }
            catch
            {
                // Any exception, such as a null DashboardList, returns whatever was collected so
                // far instead of throwing.
                return result;
            }
        }

        /// <summary>
        /// Uses the same storage scheme as SaveItemGridLayout, but on the dashboard row matched by
        /// its Employee column. For example, [3,2,7] is stored as "3;2;7".
        /// </summary>
        public bool SaveDashboardLayout(List<int> layout)
        {
            try
            {
                if (db.EmployeeDashboards.Count(z => z.Employee.ToUpper() == EmployeeID.ToUpper()) == 0)
                {
                    // A new row holds the employee ID as given and starts with an empty list
                    // string before the loop fills it.
                    Models.EmployeeDashboard entity = new Models.EmployeeDashboard
                    {
                        Employee = EmployeeID,
                        DashboardList = ""
                    };
                    foreach (int item in layout)
                    {
                        // An int never formats as empty text, so ';' ends up between every pair.
                        // An empty layout stores "".
                        if (entity.DashboardList != "")
                            entity.DashboardList += ";";
                        entity.DashboardList += item.ToString();
                    }
                    db.EmployeeDashboards.Add(entity);
                    db.SaveChanges();
                    return true;
                }
                else
                {
                    // The tracked row is rewritten in place; the Modified state set below turns
                    // SaveChanges into an update.
                    Models.EmployeeDashboard entity = db.EmployeeDashboards.First(z => z.Employee.ToUpper() == EmployeeID.ToUpper());
                    entity.DashboardList = "";
                    foreach (int item in layout)
                    {
                        if (entity.DashboardList != "")
                            entity.DashboardList += ";";
                        entity.DashboardList += item.ToString();
                    }
                    db.EmployeeDashboards.Add(entity);
                    db.Entry(entity).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                    return true;
                }
            }
            catch
            {
                // A null layout or any database error leads here, so callers see false instead of
                // an exception.
                return false;
            }
        }

        /// <summary>
        /// Saves the current employee to database.
        /// </summary>
        /// <returns>True if it saves, false if it doesn't.</returns>
        public bool SaveOrUpdate()
        {
            // Any failure, including a null PriceChangeLimit that makes the (decimal) cast throw,
            // is caught and reported as false.
            try
            {
                // No matching Employee row, ignoring case, means insert; any match means update.
                if (db.Employees.Count(x => x.Cashier_ID.ToUpper() == EmployeeID.ToUpper()) == 0)
                {
                    // The new row gets fixed values for columns the wrapper does not hold: Dirty
                    // true, zero FailedAttempts and Form_Color, an empty Dept_ID, null CDL and
                    // CustNum, fixed LockedUntil and Last_DDR timestamps, a constant Store_ID, and
                    // a password expiry three months from now.
                    db.Employees.Add(new Models.Employee
                    {
                        Active = Active,
                        Admin = PermissionList.Administrator,
                        Cashier_ID = EmployeeID,
                        CDL = null,
                        CustNum = null,
                        Dept_ID = "",
                        Dirty = true,
                        FailedAttempts = 0,
                        Form_Color = 0,
                        Hourly_Wage = (decimal?)HourlyWage,
                        LockedUntil = new DateTime(1999, 1, 1, 1, 1, 1),
                        Last_DDR = new DateTime(1999, 1, 1, 1, 1, 1),
                        PasswordExpires = DateTime.Now.AddMonths(3),
                        Password = Password,
                        PriceChangeLimit = (decimal)PermissionList.PriceChangeLimit,
                        TPOSPassword = TabletPassword,
                        Address = Address1,
                        Address2 = Address2,
                        City = City,
                        Email = Email,
                        FirstName = FirstName,
                        LastName = LastName,
                        Notes = Notes,
                        PayrollID = PayrollID,
                        Phone = Phone,
                        State = State,
                        Zip = Zip,
                        Swipe_ID = SwipeID,
                        Store_ID = "1001",
                        ShowOnScheduler = ShowOnSchedule
                    });
                    // The employee row is committed here, before any permission row is queued. The
                    // permissions follow in the second SaveChanges below.
                    db.SaveChanges();
                    // One row is written per flag, 25 in all, each named with the string the ID
                    // constructor's switch matches. Administrator and PriceChangeLimit are not
                    // among them, because they live on the Employee row.
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AddCust,
                        PermissionName = "AddCust"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AddItems,
                        PermissionName = "AddItems"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AllowExit,
                        PermissionName = "AllowExit"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.BonusPoints,
                        PermissionName = "BonusPoints"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ChangeCost,
                        PermissionName = "ChangeCost"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ChangeQuan,
                        PermissionName = "ChangeQuan"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.DDR,
                        PermissionName = "DDR"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Deletion,
                        PermissionName = "Deletion"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.EditCust,
                        PermissionName = "EditCust"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.EnterSetup,
                        PermissionName = "EnterSetup"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.GiftCardBalance,
                        PermissionName = "GiftCardBalance"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.InstantPOs,
                        PermissionName = "InstantPOs"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ManageDepts,
                        PermissionName = "ManageDepts"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ManageVendors,
                        PermissionName = "ManageVendors"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.OpenDrawer,
                        PermissionName = "OpenDrawer"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PhysInv,
                        PermissionName = "PhysInv"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PriceChanges,
                        PermissionName = "PriceChanges"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PrintBarcodes,
                        PermissionName = "PrintBarcodes"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PurchaseOrders,
                        PermissionName = "PurchaseOrders"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Reports,
                        PermissionName = "Reports"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Transactions,
                        PermissionName = "Transactions"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.UpdateItems,
                        PermissionName = "UpdateItems"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.VendorReturns,
                        PermissionName = "VendorReturns"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ViewInventory,
                        PermissionName = "ViewInventory"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.VoidPast,
                        PermissionName = "VoidPast"
                    });
                    // Commits the 25 permission rows for the new employee in one call.
                    db.SaveChanges();
                }
                else
                {
                    // Loads the existing row and copies the wrapper's fields onto it. Columns only
                    // the insert sets, such as PasswordExpires, LockedUntil, FailedAttempts,
                    // Dept_ID and Store_ID, keep their stored values, and Cashier_ID is not
                    // rewritten.
                    Models.Employee emp = db.Employees.First(z => z.Cashier_ID.ToUpper() == EmployeeID.ToUpper());
                    emp.Admin = PermissionList.Administrator;
                    emp.Active = Active;
                    emp.Hourly_Wage = (decimal?)HourlyWage;
                    emp.TPOSPassword = TabletPassword;
                    emp.Address = Address1;
                    emp.Address2 = Address2;
                    emp.City = City;
                    emp.Email = Email;
                    emp.FirstName = FirstName;
                    emp.Hourly_Wage = (decimal?)HourlyWage;
                    emp.LastName = LastName;
                    emp.Notes = Notes;
                    emp.PayrollID = PayrollID;
                    emp.Phone = Phone;
                    emp.State = State;
                    emp.Zip = Zip;
                    // Password is overwritten with whatever the wrapper holds, so an empty field
                    // writes empty text.
                    emp.Password = Password;
                    emp.Swipe_ID = SwipeID;
                    emp.ShowOnScheduler = ShowOnSchedule;
                    // The (decimal) cast throws when the limit is null, which ends in the catch
                    // and a false result.
                    emp.PriceChangeLimit = (decimal)PermissionList.PriceChangeLimit;
                    db.Employees.Add(emp);
                    // Marking the entry Modified makes SaveChanges write the copied fields as an
                    // update.
                    db.Entry(emp).State = System.Data.Entity.EntityState.Modified;
                    // Every existing permission row for this ID is marked for deletion, and the
                    // same 25 rows are queued again, so the set is replaced rather than merged. A
                    // flag that was turned off therefore becomes a row with HasPermission false,
                    // not a missing row.
                    db.EmployeePermissions.RemoveRange(db.EmployeePermissions.Where(z => z.EmployeeID == EmployeeID));
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AddCust,
                        PermissionName = "AddCust"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AddItems,
                        PermissionName = "AddItems"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.AllowExit,
                        PermissionName = "AllowExit"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.BonusPoints,
                        PermissionName = "BonusPoints"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ChangeCost,
                        PermissionName = "ChangeCost"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ChangeQuan,
                        PermissionName = "ChangeQuan"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.DDR,
                        PermissionName = "DDR"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Deletion,
                        PermissionName = "Deletion"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.EditCust,
                        PermissionName = "EditCust"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.EnterSetup,
                        PermissionName = "EnterSetup"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.GiftCardBalance,
                        PermissionName = "GiftCardBalance"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.InstantPOs,
                        PermissionName = "InstantPOs"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ManageDepts,
                        PermissionName = "ManageDepts"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ManageVendors,
                        PermissionName = "ManageVendors"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.OpenDrawer,
                        PermissionName = "OpenDrawer"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PhysInv,
                        PermissionName = "PhysInv"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PriceChanges,
                        PermissionName = "PriceChanges"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PrintBarcodes,
                        PermissionName = "PrintBarcodes"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.PurchaseOrders,
                        PermissionName = "PurchaseOrders"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Reports,
                        PermissionName = "Reports"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.Transactions,
                        PermissionName = "Transactions"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.UpdateItems,
                        PermissionName = "UpdateItems"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.VendorReturns,
                        PermissionName = "VendorReturns"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.ViewInventory,
                        PermissionName = "ViewInventory"
                    });
                    db.EmployeePermissions.Add(new Models.EmployeePermission
                    {
                        EmployeeID = EmployeeID,
                        HasPermission = PermissionList.VoidPast,
                        PermissionName = "VoidPast"
                    });
                    // Sends the employee update, the permission deletions and the new permission
                    // rows in this single call.
                    db.SaveChanges();
                }
                // Reached only after the final SaveChanges of either branch has returned.
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        
        /// <summary>
        /// Plain holder for the permission flags and the price-change limit. A new instance has
        /// every flag false and PriceChangeLimit null; only the parameterless wrapper constructor
        /// sets the limit to 0.
        /// </summary>
        public class Permissions
        {
            public bool AddCust;
            public bool AddItems;
            /// <summary>
            /// Kept on the Employee row's Admin column rather than as a permission row, and checked
            /// by GetDashboard together with Reports.
            /// </summary>
            public bool Administrator;
            public bool AllowExit;
            public bool BonusPoints;
            public bool ChangeCost;
            public bool ChangeQuan;
            public bool DDR;
            public bool Deletion;
            public bool EditCust;
            public bool EnterSetup;
            public bool GiftCardBalance;
            public bool InstantPOs;
            public bool ManageDepts;
            public bool ManageVendors;
            public bool OpenDrawer;
            public bool PhysInv;
            public bool PriceChanges;
            /// <summary>
            /// Nullable. It is read from the Employee row, and SaveOrUpdate's decimal cast fails
            /// while it is null.
            /// </summary>
            public double? PriceChangeLimit;
            public bool PrintBarcodes;
            public bool PurchaseOrders;
            public bool Reports;
            public bool Transactions;
            public bool UpdateItems;
            public bool VendorReturns;
            public bool ViewInventory;
            public bool VoidPast;
        }
        
    }
}

/*
 * Looks up vendor catalog data held in separate SQL Server databases (aec, ams, bre, ingent,
 * superfile, vgpc) and, on request, marks each hit with the store's own stock levels. The Exists
 * methods check master.sys.databases so a caller can tell which catalogs are installed before it
 * searches them. Each Search method follows the same path: build a WHERE clause from the non-empty
 * filter fields, write the full match count back into the filter, fetch one page of rows numbered
 * by ROW_NUMBER, map each row into a result object, and then optionally look each result up in the
 * Inventories set. Raw SQL goes through the shared mconn connection while inventory lookups go
 * through the db entity context, so every search that fills inventory data uses both fields.
 */
using StoreClasses.Models;
using Utilities;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// One connection and one entity context are created when an instance is constructed and are
    /// shared by every call made on that instance.
    /// </summary>
    public class VendorDatabaseFunctions
    {
        /// <summary>
        /// Connection passed to every ExecuteCount and GetDataset call below; because the queries
        /// name tables with their database, as in aec..products, this one connection serves every
        /// vendor catalog on the server given by EntityUtility.Server.
        /// </summary>
        private SqlConnection mconn = Database.CreateConnection(EntityUtility.Server, "esc_v20", "sa", "<password>");
        /// <summary>
        /// Entity context used only for the Inventories lookups that fill ExistsInInventory,
        /// NewStock and UsedStock; none of the catalog queries go through it.
        /// </summary>
        private esc_v20Entities1 db = EntityUtility.getEntities();
        /// <summary>
        /// Escapes single quotes in a value that is placed inside a SQL string literal.
        /// </summary>
        /// <param name="value">The value to escape</param>
        /// <returns>The escaped value</returns>
        private static string EscapeSql(string value)
        {
            // Doubling each quote keeps a value such as O'Neil inside the literal as O''Neil; the
            // LIKE wildcards % and _ are left untouched, so a value containing them still acts as
            // a pattern. Every caller tests for null first, since Replace on a null string would
            // throw.
            return value.Replace("'", "''");
        }
        /// <summary>
        /// Determines whether AMS database
        /// exists on the server.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [AMS exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool AMSExists()
        {
            // The database name is matched exactly inside master.sys.databases, so the result
            // depends only on whether a database called AMS is listed on the server.
            try
            {
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'AMS'", mconn) > 0;
            }
            catch
            {
                // Any exception, including one raised while reaching the server, is reported as
                // false, so a caller sees the same answer for a missing database and for a failed
                // query.
                return false;
            }
        }
        /// <summary>
        /// Determines whether [AEC exists].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [AEC exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool AECExists()
        {
            try
            {


                // Same check as AMSExists, made for a database named AEC.
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'AEC'", mconn) > 0;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Determines whether [BRE exists].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [BRE exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool BREExists()
        {
            try
            {


                // Same check, for a database named BRE.
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'BRE'", mconn) > 0;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Determines whether [Ingram ENT exists].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [ingram ENT exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool IngramEntExists()
        {
            try
            {


                // The database checked here is named IngEnt, which is the database that
                // SearchIngramENT queries as ingent..products.
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'IngEnt'", mconn) > 0;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Determines whether [superfile exists].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [superfile exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool SuperfileExists()
        {
            try
            {


                // Same check, for a database named Superfile.
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'Superfile'", mconn) > 0;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Determines whether [VGPC exists].
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [VGPC exists]; otherwise, <c>false</c>.
        /// </returns>
        public bool VGPCExists()
        {
            try
            {


                // Same check, for a database named VGPC.
                return DBClasses.DBUtility.ExecuteCount("SELECT COUNT(*) FROM master.sys.databases " +
                                       "WHERE[Name] = 'VGPC'", mconn) > 0;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Searches AEC inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of AECResults
        /// </returns>
        public List<AECResults> SearchAEC(ref AECFilter Filter)
        {
            // Starting with an always-true condition lets every optional clause below begin with
            // and, whatever subset of the filter fields is set; with no fields set the query
            // matches every product.
            string sqlFilter = "where 1 = 1";
            // A field is used only when it is neither null nor empty, and each one becomes a
            // substring match, so an Artist of beat matches any artist containing beat anywhere in
            // the name.
            if (Filter.Artist != "" && Filter.Artist != null)
                sqlFilter += " and artist like '%" + EscapeSql(Filter.Artist) + "%'";
            if (Filter.Category != "" && Filter.Category != null)
                sqlFilter += " and music_cat_1 like '%" + EscapeSql(Filter.Category) + "%'";
            if (Filter.Configuration != "" && Filter.Configuration != null)
                sqlFilter += " and Configuration like '%" + EscapeSql(Filter.Configuration) + "%'";
            // ItemID and UPC both test the upc column, so when both are set a row must contain
            // both substrings in its upc to match.
            if (Filter.ItemID != "" && Filter.ItemID != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.ItemID) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Title like '%" + EscapeSql(Filter.Title) + "%'";


            // The column chosen here also decides which rows fall on each page, because ROW_NUMBER
            // numbers the matches in this order before the page range is applied.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case AECFilter.AECSortBy.Artist:
                    sortfield = "Artist";
                    break;
                case AECFilter.AECSortBy.SKU:
                    sortfield = "SKU";
                    break;
                case AECFilter.AECSortBy.Title:
                    sortfield = "Title";
                    break;
                case AECFilter.AECSortBy.UPC:
                    sortfield = "UPC";
                    break;

            }
            // The count uses the same WHERE clause without any paging, so TotalRecords holds every
            // match and lets the caller work out how many pages exist; the value reaches the
            // caller through the ref filter.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from aec..products " + sqlFilter, mconn);
            // ROW_NUMBER starts at 1 while StartRecord is a zero-based offset, hence the +1: with
            // StartRecord 20 and PageSize 10 the page covers rows 21 through 30 inclusive, and
            // with PageSize 0 the range is 21 to 20 and returns no rows.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " +sortfield +") as rownumber from aec..products " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "Products",mconn);

            List<AECResults> res = new List<AECResults>();
            // Only the first table of the returned dataset is read.
            foreach(System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                // If SellPrice is empty or not a number in the current culture, Decimal.Parse
                // throws and the catch drops that row, so a page can hold fewer results than
                // PageSize while TotalRecords still counts it.
                try
                {
                    // ListPrice is read from the SellPrice column; text columns that are DBNull
                    // become empty strings through ToString rather than failing.
                    AECResults myResult = new AECResults() { Artist= dr["Artist"].ToString(), Configuration= dr["Configuration"].ToString(), Label=dr["Label"].ToString(), ListPrice = Decimal.Parse(dr["SellPrice"].ToString()), MusicCat3=dr["Music_Cat_3"].ToString(), SKU=dr["SKU"].ToString(), Title=dr["Title"].ToString(), UPC=dr["UPC"].ToString() };
                    res.Add(myResult);
                }
                catch
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Stock data is filled only when the filter asks for it, since each result then costs
            // at least two more database queries.
            if (Filter.FillInventoryInformation)
            {
                foreach (AECResults aecr in res)
                {
                    // The UPC is tried first and the SKU only when no inventory item has that UPC
                    // as its ItemNum; each match runs one Count query and then one First query,
                    // and when several items share the ItemNum, First takes whichever one the
                    // query returns first.
                    if (db.Inventories.Where(z => z.ItemNum == aecr.UPC).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.UPC).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        // A null used-stock count is reported as zero.
                        aecr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else if (db.Inventories.Where(z => z.ItemNum == aecr.SKU).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.SKU).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        aecr.UsedStock = i.Used_In_Stock ?? 0;
                    }
                    else
                    {
                        // Results with no match in inventory are given explicit zero counts and a
                        // false flag.
                        aecr.ExistsInInventory = false;
                        aecr.NewStock = 0;
                        aecr.UsedStock = 0;
                    }
                }
            }
            // The list keeps the order of the page rows, minus any rows that failed to parse.
            return res;
        }
        /// <summary>
        /// Searches AMS inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of AMSResults
        /// </returns>
        public List<AMSResults> SearchAMS(ref AMSFilter Filter)
        {
            // Same filter pattern as SearchAEC, applied to the genre and format columns of
            // ams..products.
            string sqlFilter = "where 1 = 1";
            if (Filter.Artist != "" && Filter.Artist != null)
                sqlFilter += " and artist like '%" + EscapeSql(Filter.Artist) + "%'";
            if (Filter.Genre != "" && Filter.Genre != null)
                sqlFilter += " and genre like '%" + EscapeSql(Filter.Genre) + "%'";
            if (Filter.Format != "" && Filter.Format != null)
                sqlFilter += " and format like '%" + EscapeSql(Filter.Format) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Title like '%" + EscapeSql(Filter.Title) + "%'";


            // Only three sort choices are mapped here, and the page numbering follows the chosen
            // column.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case AMSFilter.AMSSortBy.Artist:
                    sortfield = "Artist";
                    break;
                case AMSFilter.AMSSortBy.Title:
                    sortfield = "Title";
                    break;
                case AMSFilter.AMSSortBy.UPC:
                    sortfield = "UPC";
                    break;

            }
            // TotalRecords counts every AMS match regardless of the page requested.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from ams..products " + sqlFilter, mconn);
            // StartRecord 0 with PageSize 25 asks for rows 1 through 25.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " + sortfield + ") as rownumber from ams..products " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "Products", mconn);

            List<AMSResults> res = new List<AMSResults>();
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                try
                {
                    // MSRP and Cost must both parse as decimals or the whole row is skipped, while
                    // a DBNull Street date is replaced with the current time instead of skipping
                    // the row.
                    AMSResults myResult = new AMSResults()
                    {
                        Artist = dr["Artist"].ToString(),
                        Format = dr["Format"].ToString(),
                        Label = dr["Label"].ToString(),
                        MSRP = Decimal.Parse(dr["MSRP"].ToString()),
                        Genre = dr["Genre"].ToString(),
                        Street = dr["Street"] is DBNull ? DateTime.Now : DateTime.Parse(dr["Street"].ToString()),
                        Title= dr["Title"].ToString(),
                        UPC = dr["UPC"].ToString(),
                        Cost= Decimal.Parse(dr["Cost"].ToString())
                    };
                    res.Add(myResult);
                }
                catch
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Inventory data is filled only on request, as in SearchAEC.
            if(Filter.FillInventoryInformation)
            {
                foreach(AMSResults amsr in res)
                {
                    // Only the UPC is tried here; AMS results are not matched against inventory by
                    // any second key.
                    if(db.Inventories.Where(z=>z.ItemNum == amsr.UPC).Count() >0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == amsr.UPC).First();
                        amsr.ExistsInInventory = true;
                        amsr.NewStock = i.In_Stock;
                        // A null used-stock count becomes zero.
                        amsr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else
                    {
                        // Unmatched results are given zero counts and a false flag.
                        amsr.ExistsInInventory = false;
                        amsr.NewStock = 0;
                        amsr.UsedStock = 0;
                    }
                }
            }
            return res;
        }
        /// <summary>
        /// Searches BRE inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of BREResults
        /// </returns>
        public List<BREResults> SearchBRE(ref BREFilter Filter)
        {
            // Filters the bre..items table; the category abbreviation, category name, SKU, UPC and
            // title are each substring matches.
            string sqlFilter = "where 1 = 1";
            if (Filter.CategoryAbbreviation != "" && Filter.CategoryAbbreviation != null)
                sqlFilter += " and Category_Abbr like '%" + EscapeSql(Filter.CategoryAbbreviation) + "%'";
            if (Filter.CategoryName != "" && Filter.CategoryName != null)
                sqlFilter += " and category_name like '%" + EscapeSql(Filter.CategoryName) + "%'";
            if (Filter.SKU != "" && Filter.SKU != null)
                sqlFilter += " and SKU like '%" + EscapeSql(Filter.SKU) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Title like '%" + EscapeSql(Filter.Title) + "%'";


            // Sorting by category abbreviation uses Category_Abbr, the same column the
            // abbreviation filter tests.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case BREFilter.BRESortBy.CategoryAbbreviation:
                    sortfield = "Category_Abbr";
                    break;
                case BREFilter.BRESortBy.UPC:
                    sortfield = "UPC";
                    break;
                    case BREFilter.BRESortBy.Title:
                    sortfield = "Title";
                    break;


            }
            // The count and the page both read bre..items with the same WHERE clause, so
            // TotalRecords agrees with the rows the pages can return.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from bre..items " + sqlFilter, mconn);
            // Same one-based page range as the other searches; the dataset table is named Items.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " + sortfield + ") as rownumber from bre..items " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "Items", mconn);

            List<BREResults> res = new List<BREResults>();
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                // Six price columns are parsed, and if any one of them is empty or not a decimal
                // the row is dropped.
                try
                {
                    BREResults myResult = new BREResults() { SKU = dr["SKU"].ToString(), Title = dr["Title"].ToString(), UPC = dr["UPC"].ToString(), CashBuyPriceComplete=Decimal.Parse(dr["Cash_Buy_Price_Complete"].ToString()), CashBuyPriceIncomplete = Decimal.Parse(dr["Cash_Buy_Price_Incomplete"].ToString()), CreditBuyPriceComplete = Decimal.Parse(dr["Credit_Buy_Price_Complete"].ToString()), CreditBuyPriceIncomplete = Decimal.Parse(dr["Credit_Buy_Price_Incomplete"].ToString()), CategoryAbbreviation = dr["Category_Abbr"].ToString(), CategoryName = dr["Category_Name"].ToString(), UsedPriceComplete = Decimal.Parse(dr["Used_Price_Complete"].ToString()), UsedPriceIncomplete = Decimal.Parse(dr["Used_Price_Incomplete"].ToString()) };
                    res.Add(myResult);
                }
                catch
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Stock data is looked up only on request.
            if (Filter.FillInventoryInformation)
            {
                foreach (BREResults aecr in res)
                {
                    // UPC first, then SKU, as in SearchAEC; the loop variable name is reused from
                    // that method but holds BREResults here.
                    if (db.Inventories.Where(z => z.ItemNum == aecr.UPC).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.UPC).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        // A null used-stock count becomes zero.
                        aecr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else if (db.Inventories.Where(z => z.ItemNum == aecr.SKU).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.SKU).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        aecr.UsedStock = i.Used_In_Stock ?? 0;
                    }
                    else
                    {
                        // Unmatched results are given zero counts and a false flag.
                        aecr.ExistsInInventory = false;
                        aecr.NewStock = 0;
                        aecr.UsedStock = 0;
                    }
                }
            }
            return res;
        }
        /// <summary>
        /// Searches IngentServer inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of IngramEntResults
        /// </returns>
        public List<IngramEntResults> SearchIngramENT(ref IngramFilter Filter)
        {
            // Filters ingent..products; Publisher adds a sixth possible clause beyond the fields
            // used for BRE.
            string sqlFilter = "where 1 = 1";
            if (Filter.Category != "" && Filter.Category != null)
                sqlFilter += " and Category like '%" + EscapeSql(Filter.Category) + "%'";
            if (Filter.Department != "" && Filter.Department != null)
                sqlFilter += " and Department like '%" + EscapeSql(Filter.Department) + "%'";
            if (Filter.SKU != "" && Filter.SKU != null)
                sqlFilter += " and SKU like '%" + EscapeSql(Filter.SKU) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Title like '%" + EscapeSql(Filter.Title) + "%'";
            if (Filter.Publisher != "" && Filter.Publisher != null)
                sqlFilter += " and Publisher like '%" + EscapeSql(Filter.Publisher) + "%'";

            // Category and Department are sort choices here as well as filters.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case IngramFilter.IngEntSortBy.Category:
                    sortfield = "Category";
                    break;
                case IngramFilter.IngEntSortBy.Department:
                    sortfield = "Department";
                    break;
                case IngramFilter.IngEntSortBy.Title:
                    sortfield = "Title";
                    break;
                case IngramFilter.IngEntSortBy.UPC:
                    sortfield = "UPC";
                    break;

            }
            // TotalRecords counts every match in ingent..products before paging.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from ingent..products " + sqlFilter, mconn);
            // With StartRecord 50 and PageSize 25 the page covers rows 51 through 75.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " + sortfield + ") as rownumber from ingent..products " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "Products", mconn);

            List<IngramEntResults> res = new List<IngramEntResults>();
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                // Cost and Price must parse as decimals; Preorder may be DBNull and then stays
                // null, but Street has no such test, so a DBNull Street becomes an empty string
                // that DateTime.Parse rejects and that row is left out.
                try
                {
                    IngramEntResults myResult = new IngramEntResults() { SKU = dr["SKU"].ToString(), Title=dr["Title"].ToString(), UPC=dr["UPC"].ToString(), Category= dr["Category"].ToString(), Cost= Decimal.Parse(dr["Cost"].ToString()), Department= dr["Department"].ToString(), PlatGenre=dr["PlatGenre"].ToString(), Preorder= dr["Preorder"] is DBNull ? (DateTime?)null : DateTime.Parse(dr["Preorder"].ToString()), Price= Decimal.Parse(dr["Price"].ToString()), Publisher= dr["Publisher"].ToString(), Street=DateTime.Parse(dr["Street"].ToString()) };
                    res.Add(myResult);
                }
                catch 
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Stock data is looked up only on request.
            if (Filter.FillInventoryInformation)
            {
                foreach (IngramEntResults aecr in res)
                {
                    // UPC first, then SKU, each costing a Count query and a First query.
                    if (db.Inventories.Where(z => z.ItemNum == aecr.UPC).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.UPC).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        // A null used-stock count becomes zero.
                        aecr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else if (db.Inventories.Where(z => z.ItemNum == aecr.SKU).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.SKU).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        aecr.UsedStock = i.Used_In_Stock ?? 0;
                    }
                    else
                    {
                        // Unmatched results are given zero counts and a false flag.
                        aecr.ExistsInInventory = false;
                        aecr.NewStock = 0;
                        aecr.UsedStock = 0;
                    }
                }
            }
            return res;
        }
        /// <summary>
        /// Searches Superfile inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of SuperfileResults
        /// </returns>
        public List<SuperfileResults> SearchSuperfile(ref SuperfileFilter Filter)
        {
            // Column names in superfile..items differ from the other catalogs, such as
            // artist_name, Item_Title and upc_number, so each filter field is mapped to its own
            // column.
            string sqlFilter = "where 1 = 1";
            if (Filter.Artist != "" && Filter.Artist != null)
                sqlFilter += " and artist_name like '%" + EscapeSql(Filter.Artist) + "%'";
            if (Filter.Category != "" && Filter.Category != null)
                sqlFilter += " and general_category like '%" + EscapeSql(Filter.Category) + "%'";
            if (Filter.SuperDCategory != "" && Filter.SuperDCategory != null)
                sqlFilter += " and Super_D_Category_1 like '%" + EscapeSql(Filter.SuperDCategory) + "%'";
            // Config is the only exact match among all the searches here: the value must equal
            // Configuration_number, and no wildcards are added around it.
            if (Filter.Config != "" && Filter.Config != null)
                sqlFilter += " and Configuration_number  = '" + EscapeSql(Filter.Config) + "'";
            if (Filter.LabelStudio != "" && Filter.LabelStudio != null)
                sqlFilter += " and Label_Studio_Name like '%" + EscapeSql(Filter.LabelStudio) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc_number like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Item_Title like '%" + EscapeSql(Filter.Title) + "%'";


            // Sort choices map to the Superfile column names, so a UPC sort orders by UPC_Number.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case SuperfileFilter.SuperfileSortBy.Artist:
                    sortfield = "Artist_Name";
                    break;
                case SuperfileFilter.SuperfileSortBy.Title:
                    sortfield = "Item_Title";
                    break;
                case SuperfileFilter.SuperfileSortBy.UPC:
                    sortfield = "UPC_Number";
                    break;

            }
            // TotalRecords counts every Superfile match before paging.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from superfile..items " + sqlFilter, mconn);
            // Same one-based page range; the dataset table is named Items.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " + sortfield + ") as rownumber from superfile..items " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "Items", mconn);

            List<SuperfileResults> res = new List<SuperfileResults>();
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                // Street_Date has no DBNull test, so rows without a street date fail to parse and
                // are left out, as are rows whose cost or suggested retail price is not a decimal.
                try
                {
                    SuperfileResults myResult = new SuperfileResults() { Artist = dr["Artist_Name"].ToString(), Configuration = dr["Configuration_Number"].ToString(), Category = dr["General_Category"].ToString(), CostPrice = Decimal.Parse(dr["Cost_Price"].ToString()), Description1 = dr["Item_Description_1"].ToString(), Description2 = dr["Item_Description_2"].ToString(), LabelStudioName = dr["Label_Studio_Name"].ToString(), RetailPrice = Decimal.Parse(dr["Suggested_Retail_Price"].ToString()), StreetDate = DateTime.Parse(dr["Street_Date"].ToString()), SuperDCategory = dr["Super_D_Category_1"].ToString(), Title = dr["Item_Title"].ToString(), UPC = dr["UPC_Number"].ToString()};
                    res.Add(myResult);
                }
                catch
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Stock data is looked up only on request.
            if (Filter.FillInventoryInformation)
            {
                foreach (SuperfileResults aecr in res)
                {
                    // Only the UPC is tried here; Superfile results are not matched against
                    // inventory by any second key.
                    if (db.Inventories.Where(z => z.ItemNum == aecr.UPC).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.UPC).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        // A null used-stock count becomes zero.
                        aecr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else
                    {
                        // Unmatched results are given zero counts and a false flag.
                        aecr.ExistsInInventory = false;
                        aecr.NewStock = 0;
                        aecr.UsedStock = 0;
                    }
                }
            }
            return res;
        }
        /// <summary>
        /// Searches VGPC inventory information
        /// </summary>
        /// <param name="Filter">Filter object</param>
        /// <returns>
        /// A List of VGPCResults
        /// </returns>
        public List<VGPCResults> SearchVGPC(ref VGPCFilter Filter)
        {
            // Same filter fields and column names as SearchBRE, but the query reads
            // vgpc..itemsnew.
            string sqlFilter = "where 1 = 1";
            if (Filter.CategoryAbbreviation != "" && Filter.CategoryAbbreviation != null)
                sqlFilter += " and Category_Abbr like '%" + EscapeSql(Filter.CategoryAbbreviation) + "%'";
            if (Filter.CategoryName != "" && Filter.CategoryName != null)
                sqlFilter += " and category_name like '%" + EscapeSql(Filter.CategoryName) + "%'";
            if (Filter.SKU != "" && Filter.SKU != null)
                sqlFilter += " and SKU like '%" + EscapeSql(Filter.SKU) + "%'";
            if (Filter.UPC != "" && Filter.UPC != null)
                sqlFilter += " and upc like '%" + EscapeSql(Filter.UPC) + "%'";
            if (Filter.Title != "" && Filter.Title != null)
                sqlFilter += " and Title like '%" + EscapeSql(Filter.Title) + "%'";


            // Sort choices match those of SearchBRE, and the page numbering follows the chosen
            // column.
            string sortfield = "";
            switch (Filter.SortField)
            {
                case VGPCFilter.VGPCSortBy.CategoryAbbreviation:
                    sortfield = "Category_Abbr";
                    break;
                case VGPCFilter.VGPCSortBy.UPC:
                    sortfield = "UPC";
                    break;
                case VGPCFilter.VGPCSortBy.Title:
                    sortfield = "Title";
                    break;


            }
            // TotalRecords counts every match in vgpc..itemsnew before paging.
            Filter.TotalRecords = DBClasses.DBUtility.ExecuteCount("select count(*) from vgpc..itemsnew " + sqlFilter, mconn);
            // Same one-based page range; the dataset table is named ItemsNew.
            System.Data.DataSet ds =
                DBClasses.DBUtility.GetDataset("select * from (select *, ROW_NUMBER() OVER (Order By " + sortfield + ") as rownumber from vgpc..itemsnew " + sqlFilter + ") t0 " +
                " where t0.rownumber between " + (Filter.StartRecord + 1) + " and " + (Filter.StartRecord + Filter.PageSize).ToString(), "ItemsNew", mconn);

            List<VGPCResults> res = new List<VGPCResults>();
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {
                // Twelve decimal columns and ReleaseDate must all parse; a single empty or
                // malformed value among them drops the whole row.
                try
                {
                    VGPCResults myResult = new VGPCResults() { SKU = dr["SKU"].ToString(), Title = dr["Title"].ToString(), UPC = dr["UPC"].ToString(), CashBuyPriceComplete = Decimal.Parse(dr["Cash_Buy_Price_Complete"].ToString()), CashBuyPriceIncomplete = Decimal.Parse(dr["Cash_Buy_Price_Incomplete"].ToString()), CreditBuyPriceComplete = Decimal.Parse(dr["Credit_Buy_Price_Complete"].ToString()), CreditBuyPriceIncomplete = Decimal.Parse(dr["Credit_Buy_Price_Incomplete"].ToString()), CategoryAbbreviation = dr["Category_Abbr"].ToString(), CategoryName = dr["Category_Name"].ToString(), UsedPriceComplete = Decimal.Parse(dr["Used_Price_Complete"].ToString()), UsedPriceIncomplete = Decimal.Parse(dr["Used_Price_Incomplete"].ToString()), ASIN = dr["ASIN"].ToString(), Genre = dr["Genre"].ToString(), MajorRetailerNew = Decimal.Parse(dr["MajorRetailerNew"].ToString()), MajorRetailerTrade = Decimal.Parse(dr["MajorRetailerTrade"].ToString()), MajorRetailerUsed = Decimal.Parse(dr["MajorRetailerUsed"].ToString()), NewCash = Decimal.Parse(dr["New_Cash"].ToString()), NewCredit = Decimal.Parse(dr["New_Credit"].ToString()), NewPrice = Decimal.Parse(dr["New_Price"].ToString()), ReleaseDate = DateTime.Parse(dr["ReleaseDate"].ToString()) };
                    res.Add(myResult);
                }
                catch
                {
                    //empty line on purpose, simply skip parsing this row
                }
            }
            // Stock data is looked up only on request.
            if (Filter.FillInventoryInformation)
            {
                foreach (VGPCResults aecr in res)
                {
                    // UPC first, then SKU, as in SearchBRE.
                    if (db.Inventories.Where(z => z.ItemNum == aecr.UPC).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.UPC).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        // A null used-stock count becomes zero.
                        aecr.UsedStock = i.Used_In_Stock ?? 0;

                    }
                    else if (db.Inventories.Where(z => z.ItemNum == aecr.SKU).Count() > 0)
                    {
                        Inventory i = db.Inventories.Where(z => z.ItemNum == aecr.SKU).First();
                        aecr.ExistsInInventory = true;
                        aecr.NewStock = i.In_Stock;
                        aecr.UsedStock = i.Used_In_Stock ?? 0;
                    }
                    else
                    {
                        // Unmatched results are given zero counts and a false flag.
                        aecr.ExistsInInventory = false;
                        aecr.NewStock = 0;
                        aecr.UsedStock = 0;
                    }
                }
            }
            // The list may be shorter than PageSize when rows were skipped during parsing.
            return res;
        }

    }
}

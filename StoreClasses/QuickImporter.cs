/*
 * Fills a caller-supplied ItemWrapper from one of several product sources, with one method per
 * source, each looked up by the scanned item ID. Most methods run a quoted SQL string built
 * through SqlText against a source database on ServerName, then copy the first matching row's
 * columns into retItem. GetFromCWS and GetFromAmazonMWS go through their client objects instead.
 * Several methods can also copy the source's category or department into the esc_v20 tables when
 * it is missing there. retItem is changed in place and returned; no match or any exception, an
 * unparsable price included, returns null, and fields set before the failure stay on the object.
 */
using System;
using System.Data;

namespace StoreClasses
{
    public static class QuickImporter
    {
        /// <summary>
        /// Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
        /// becomes O''Neil. Null becomes an empty string.
        /// </summary>
        private static string SqlText(string value)
        {
            return value == null ? "" : value.Replace("'", "''");
        }

        public static ItemWrapper GetFromAMS(string itemid, ItemWrapper retItem, string ServerName, bool AMSCats = false, bool AMSDepts = false)
        {
            try
            {
                // If several products share the UPC, only the first row is read.
                DataSet ds = Utilities.Database.GetDataSet("select * from products where upc = '" + SqlText(itemid) + "'", ServerName, "AMS", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    return null;
                }
                else
                {
                    if (AMSCats == true)
                    {
                        // Copies every AMS category with the product's Genre into esc_v20 unless
                        // its cat_id already exists, so repeated imports add no duplicates. The
                        // category ID is then read back from the AMS categories table; a genre
                        // with no category there throws, and the whole lookup returns null.
                        Utilities.Database.ExecuteSQL("insert into categories (store_id, cat_id, description) select '1001', categoryid, categorydesc from ams..categories where genre = '" + SqlText(ds.Tables[0].Rows[0]["Genre"].ToString()) + "' and categoryid not in (select cat_id from categories)", ServerName, "esc_v20");
                        DataSet ds2 = Utilities.Database.GetDataSet("select categoryid from categories where genre = '" + SqlText(ds.Tables[0].Rows[0]["Genre"].ToString()) + "'", ServerName, "AMS", "sa", "YOUR_DB_PASSWORD");
                        retItem.CategoryID = ds2.Tables[0].Rows[0]["CategoryID"].ToString();
                    }
                    else
                    {
                        // With an import flag off, CategoryID or DepartmentID is set to "0" rather
                        // than left as it was.
                        retItem.CategoryID = "0";
                    }

                    if (AMSDepts == true)
                    {
                        // The product's Format value serves as the department ID. A matching AMS
                        // department is copied in only when esc_v20 lacks that ID.
                        Utilities.Database.ExecuteSQL("insert into departments (store_id, dept_id, description, tsdisplay) select '1001', departmentid, description, 0 from ams..departments where departmentid = '" + SqlText(ds.Tables[0].Rows[0]["Format"].ToString()) + "' and departmentid not in (select dept_id from departments)", ServerName, "esc_v20");

                        retItem.DepartmentID = ds.Tables[0].Rows[0]["Format"].ToString();
                    }
                    else
                    {
                        retItem.DepartmentID = "0";
                    }

                    // An empty or unparsable Street value leaves StreetDate untouched.
                    if (DateTime.TryParse(ds.Tables[0].Rows[0]["Street"].ToString(), out DateTime sd) == true)
                    {
                        retItem.StreetDate = sd;
                    }
                    retItem.ItemID = itemid;
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    retItem.ItemDesc1 = ds.Tables[0].Rows[0]["Artist"].ToString();
                    retItem.Manufacturer = ds.Tables[0].Rows[0]["Label"].ToString();
                    // MSRP feeds both NewPrice and RetailPrice. decimal.Parse throws on an empty
                    // or non-numeric column, which ends the lookup with null.
                    retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["MSRP"].ToString());
                    retItem.RetailPrice = decimal.Parse(ds.Tables[0].Rows[0]["MSRP"].ToString());
                    retItem.NewCost = decimal.Parse(ds.Tables[0].Rows[0]["Cost"].ToString());
                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromAEC(string itemid, ItemWrapper retItem, string ServerName, bool AECCats = false, bool AECDepts = false)
        {
            try
            {
                // The LIKE pattern's underscore matches exactly one extra character, so ID 12345
                // also finds 123456 or 12345X. With several matches only the first row is read.
                DataSet ds = Utilities.Database.GetDataSet("select * from products where upc = '" + SqlText(itemid) + "' or upc like '" + SqlText(itemid) + "_'", ServerName, "AEC", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    return null;
                }
                else
                {
                    if (AECCats == true)
                    {
                        // The product's Music_Cat_3 value becomes the category ID, copied from the
                        // AEC categories only when absent locally; the Configuration value is
                        // handled the same way for departments.
                        Utilities.Database.ExecuteSQL("insert into categories (store_id, cat_id, description) select '1001', catnum, description from aec..categories where catnum = '" + SqlText(ds.Tables[0].Rows[0]["Music_Cat_3"].ToString()) + "' and catnum not in (select cat_id from categories)", ServerName, "esc_v20");
                        retItem.CategoryID = ds.Tables[0].Rows[0]["Music_Cat_3"].ToString();
                    }
                    else
                    {
                        retItem.CategoryID = "0";
                    }

                    if (AECDepts == true)
                    {
                        Utilities.Database.ExecuteSQL("insert into departments (store_id, dept_id, description, tsdisplay) select '1001', configid, configdesc, 0 from aec..configurations where configid = '" + SqlText(ds.Tables[0].Rows[0]["Configuration"].ToString()) + "' and configid not in (select dept_id from departments)", ServerName, "esc_v20");
                        retItem.DepartmentID = ds.Tables[0].Rows[0]["Configuration"].ToString();
                    }
                    else
                    {
                        retItem.DepartmentID = "0";
                    }

                    retItem.ItemID = itemid;
                    retItem.ItemID2 = ds.Tables[0].Rows[0]["SKU"].ToString();
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    retItem.ItemDesc1 = ds.Tables[0].Rows[0]["Artist"].ToString();
                    retItem.Manufacturer = ds.Tables[0].Rows[0]["Label_Ab"].ToString();
                    // SellPrice goes to cost, while ListPrice feeds both new and retail price.
                    retItem.NewCost = decimal.Parse(ds.Tables[0].Rows[0]["SellPrice"].ToString());
                    retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["ListPrice"].ToString());
                    retItem.RetailPrice = decimal.Parse(ds.Tables[0].Rows[0]["ListPrice"].ToString());
                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromSuperfile(string itemid, ItemWrapper retItem, string ServerName, bool SuperfileCats = false, bool SuperfileDepts = false)
        {
            try
            {
                // Tries the ID both with and without its last character, so 0123456789012 also
                // matches 012345678901. An empty ID throws on the negative length and returns
                // null.
                string shorteritemid = itemid.Substring(0, itemid.Length - 1);
                DataSet ds = Utilities.Database.GetDataSet("select * from items where upc_number = '" + SqlText(shorteritemid) + "' or upc_number = '" + SqlText(itemid) + "'", ServerName, "Superfile", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    return null;
                }
                else
                {
                    retItem.ItemID = itemid;
                    retItem.ItemName = ds.Tables[0].Rows[0]["Item_Title"].ToString();
                    retItem.ItemDesc1 = ds.Tables[0].Rows[0]["Artist_Name"].ToString();
                    retItem.Manufacturer = ds.Tables[0].Rows[0]["Label_Studio_Abbreviation"].ToString();
                    retItem.LabelStudioName = ds.Tables[0].Rows[0]["Label_Studio_Name"].ToString();
                    // Label_Studio_Name is cut to its first 40 characters, e.g. a 55-character
                    // name keeps characters 0 to 39.
                    if (retItem.LabelStudioName.Length > 40)
                    {
                        retItem.LabelStudioName = retItem.LabelStudioName.Substring(0, 40);
                    }
                    retItem.NewCost = decimal.Parse(ds.Tables[0].Rows[0]["Cost_Price"].ToString());
                    retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["Suggested_Retail_Price"].ToString());
                    retItem.RetailPrice = decimal.Parse(ds.Tables[0].Rows[0]["Suggested_Retail_Price"].ToString());
                    return retItem;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static ItemWrapper GetFromCWS(string itemid, ItemWrapper retItem, string ServerName)
        {
            try
            {
                CWS.CWS cwsobj = new CWS.CWS();
                cwsobj.Initialize(ServerName, "ESC_V20", true, "sa", "YOUR_DB_PASSWORD", false, false);
                string strRet = "";
                // QuickSearch is called with second argument 1, 2, 3 and then 4, stopping at the
                // first non-empty answer. Four empty answers return null.
                for (int i = 1; i < 5 && strRet == ""; i++)
                {
                    strRet = cwsobj.QuickSearch(itemid, i);
                }
                if (strRet == "")
                {
                    return null;
                }
                // The answer is a pipe-separated record. Fields 0, 1, 3 to 7 and 10 are read, so a
                // record with fewer than 11 fields throws and returns null.
                string[] strResults = strRet.Split('|');

                retItem.ItemID = itemid;
                retItem.ItemID2 = strResults[0];
                retItem.ItemID3 = strResults[1];
                // Apostrophes are stripped from the text fields, and the name is cut to 50
                // characters.
                retItem.ItemName = strResults[3].Replace("'", "");
                if (retItem.ItemName.Length > 50)
                {
                    retItem.ItemName = retItem.ItemName.Substring(0, 50);
                }
                retItem.ItemDesc1 = strResults[4].Replace("'", "");
                retItem.ItemDesc2 = strResults[6].Replace("'", "");
                retItem.Manufacturer = strResults[7].Replace("'", "");
                CategoryManagement cm = new CategoryManagement();
                var cats = cm.GetAllCategorys();
                // Field 5 is cut to 7 characters, e.g. ROCKPOP1 becomes ROCKPOP. It becomes
                // CategoryID only if that exact ID is in the category list; otherwise CategoryID
                // keeps its previous value.
                string temp = strResults[5];
                if (temp.Length > 7)
                {
                    temp = temp.Substring(0, 7);
                }

                if (cats.Exists(z => z.CategoryID == temp) == true)
                {
                    retItem.CategoryID = temp;
                }
                DepartmentManagement dm = new DepartmentManagement();
                var depts = dm.GetAllDepartments();
                // Field 6, also used for ItemDesc2, is checked the same way against the department
                // IDs with a case-sensitive comparison. If GetAllDepartments returns null, Exists
                // throws and the lookup returns null.
                temp = strResults[6];
                if (temp.Length > 7)
                {
                    temp = temp.Substring(0, 7);
                }
                if (depts.Exists(z => z.DepartmentID == temp) == true)
                {
                    retItem.DepartmentID = temp;
                }
                // An unparsable field 10 leaves NewPrice unchanged. This source sets no cost or
                // retail price.
                if (decimal.TryParse(strResults[10], out decimal d) == true)
                {
                    retItem.NewPrice = d;
                }
                return retItem;
            }
            catch (Exception)
            {
                return null;
            }
        }

        public static ItemWrapper GetFromAmazonMWS(string itemid, string AWSKey, string SecretKey, string AWSMerchantID, string MarketID, ItemWrapper retItem, string ServerName)
        {
            try
            {
                AmazonMWS.AmazonProducts aws = new AmazonMWS.AmazonProducts(AWSKey, SecretKey, AWSMerchantID, MarketID);
                // When no ASIN comes back, the ID itself is used as the ASIN only if it is 10
                // characters long; any other length returns null.
                string asin = aws.GetItemASINByID(itemid);
                if (asin == "")
                {
                    if (itemid.Length == 10)
                    {
                        asin = itemid;
                    }
                    else
                    {
                        return null;
                    }
                }
                string errMsg;
                CorpPOCO.Item ai = aws.GetItemByASIN(asin, out errMsg);

                // Only non-zero prices and non-empty strings overwrite retItem, so values already
                // on the wrapper survive where the response lacks them. Location is stored in
                // Notes.
                retItem.ItemID = itemid;
                retItem.ItemID2 = asin;
                if (ai.Cost != 0) retItem.NewCost = ai.Cost;
                if (ai.Description != null && ai.Description != "") retItem.ItemDesc1 = ai.Description;
                if (ai.Description2 != null && ai.Description2 != "") retItem.ItemDesc2 = ai.Description2;
                if (ai.Location != null && ai.Location != "") retItem.Notes = ai.Location;
                if (ai.Manufacturer != null && ai.Manufacturer != "") retItem.Manufacturer = ai.Manufacturer;
                if (ai.Name != null && ai.Name != "") retItem.ItemName = ai.Name;
                if (ai.Price != 0) retItem.NewPrice = ai.Price;
                if (ai.RetailPrice != 0) retItem.RetailPrice = ai.RetailPrice;
                if (ai.TradeinPrice != 0) retItem.TradeinPrice = ai.TradeinPrice;
                if (ai.TradeinPrice2 != 0) retItem.TradeinPrice2 = ai.TradeinPrice2;
                if (ai.TradeinPriceCash != 0) retItem.TradeinPriceCash = ai.TradeinPriceCash;
                if (ai.TradeinPriceCash2 != 0) retItem.TradeinPriceCash2 = ai.TradeinPriceCash2;
                if (ai.UsedPrice != 0) retItem.UsedPrice = ai.UsedPrice;
                if (ai.UsedPrice2 != 0) retItem.UsedPrice2 = ai.UsedPrice2;
                return retItem;
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromIngent(string itemid, ItemWrapper retItem, string ServerName, bool ImportCategory, bool ImportDepartment)
        {
            try
            {
                // Uses the same with-and-without-last-character match as GetFromSuperfile, against
                // the IngEnt products table.
                string shorteritemid = itemid.Substring(0, itemid.Length - 1);
                DataSet ds = Utilities.Database.GetDataSet("select * from products where upc = '" + SqlText(shorteritemid) + "' or upc = '" + SqlText(itemid) + "'", ServerName, "IngEnt", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    return null;
                }
                else
                {
                    // Looks the category up by cat_id in esc_v20. If it is absent, a row is
                    // inserted by column position with the Category value as both ID and
                    // description; otherwise the stored cat_id is used. Unlike the AMS and AEC
                    // methods, a false flag leaves CategoryID as it was.
                    if (ImportCategory)
                    {
                        DataSet ds2 = Utilities.Database.GetDataSet("select * from categories where cat_id = '" + SqlText(ds.Tables[0].Rows[0]["Category"].ToString()) + "'", ServerName, "esc_v20", "sa", "YOUR_DB_PASSWORD");
                        if (ds2.Tables[0].Rows.Count == 0)
                        {
                            Utilities.Database.ExecuteSQL("insert into categories values ('" + SqlText(ds.Tables[0].Rows[0]["Category"].ToString()) + "','1001','" + SqlText(ds.Tables[0].Rows[0]["Category"].ToString()) + "',1,1,1)", ServerName, "esc_v20");
                            retItem.CategoryID = ds.Tables[0].Rows[0]["Category"].ToString();
                        }
                        else
                        {
                            retItem.CategoryID = ds2.Tables[0].Rows[0]["cat_id"].ToString();
                        }
                    }
                    if (ImportDepartment)
                    {
                        // Departments follow the same find-or-insert pattern, using the Department
                        // value as both ID and description of a new row.
                        DataSet ds2 = Utilities.Database.GetDataSet("select * from departments where dept_id = '" + SqlText(ds.Tables[0].Rows[0]["Department"].ToString()) + "'", ServerName, "esc_v20", "sa", "YOUR_DB_PASSWORD");
                        if (ds2.Tables[0].Rows.Count == 0)
                        {
                            Utilities.Database.ExecuteSQL("insert into departments values ('" + SqlText(ds.Tables[0].Rows[0]["Department"].ToString()) + "','1001','" + SqlText(ds.Tables[0].Rows[0]["Department"].ToString()) + "',0,1,0,1,null,1)", ServerName, "esc_v20");
                            retItem.DepartmentID = ds.Tables[0].Rows[0]["Department"].ToString();
                        }
                        else
                        {
                            retItem.DepartmentID = ds2.Tables[0].Rows[0]["dept_id"].ToString();
                        }
                    }

                    retItem.ItemID = itemid;
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    retItem.ItemID2 = ds.Tables[0].Rows[0]["SKU"].ToString();
                    // Platgenre maps to ItemDesc1, Publisher to Manufacturer, and Price to both
                    // new and retail price.
                    retItem.ItemDesc1 = ds.Tables[0].Rows[0]["Platgenre"].ToString();
                    retItem.Manufacturer = ds.Tables[0].Rows[0]["Publisher"].ToString();
                    retItem.NewCost = decimal.Parse(ds.Tables[0].Rows[0]["Cost"].ToString());
                    retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["Price"].ToString());
                    retItem.RetailPrice = decimal.Parse(ds.Tables[0].Rows[0]["Price"].ToString());
                    // An item that is no preorder has no Preorder date and gets no PreorderDate.
                    retItem.PreorderDate = ds.Tables[0].Rows[0]["Preorder"] is DBNull ? (DateTime?)null : DateTime.Parse(ds.Tables[0].Rows[0]["Preorder"].ToString());
                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromBRE(string itemid, ItemWrapper retItem, string ServerName, bool ImportBRECategory = false)
        {
            try
            {
                // Searches by UPC first and falls back to SKU only when the UPC finds no row.
                DataSet ds = Utilities.Database.GetDataSet("select * from items where upc = '" + SqlText(itemid) + "'", ServerName, "BRE", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    ds = Utilities.Database.GetDataSet("select * from items where sku = '" + SqlText(itemid) + "'", ServerName, "BRE", "sa", "YOUR_DB_PASSWORD");
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        return null;
                    }
                }
                {
                    // Autofill is cleared on every match, before any category or price work.
                    retItem.Autofill = false;
                    if (ImportBRECategory)
                    {
                        // A missing category is inserted with Category_Abbr as its ID and
                        // Category_Name as its description.
                        DataSet ds2 = Utilities.Database.GetDataSet("select * from categories where cat_id = '" + SqlText(ds.Tables[0].Rows[0]["Category_Abbr"].ToString()) + "'", ServerName, "esc_v20", "sa", "YOUR_DB_PASSWORD");
                        if (ds2.Tables[0].Rows.Count == 0)
                        {
                            Utilities.Database.ExecuteSQL("insert into categories values ('" + SqlText(ds.Tables[0].Rows[0]["Category_Abbr"].ToString()) + "','1001','" + SqlText(ds.Tables[0].Rows[0]["Category_Name"].ToString()) + "',1,1,1)", ServerName, "esc_v20");
                            retItem.CategoryID = ds.Tables[0].Rows[0]["Category_Abbr"].ToString();
                        }
                        else
                        {
                            retItem.CategoryID = ds2.Tables[0].Rows[0]["cat_id"].ToString();
                        }
                    }
                    retItem.ItemID = itemid;
                    retItem.ItemID2 = ds.Tables[0].Rows[0]["SKU"].ToString();
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    // Each price pair maps the complete column to the first field and the
                    // incomplete column to the second, e.g. Used_Price_Complete to UsedPrice and
                    // Used_Price_Incomplete to UsedPrice2. No cost, new or retail price is set
                    // here.
                    retItem.UsedPrice = decimal.Parse(ds.Tables[0].Rows[0]["Used_Price_Complete"].ToString());
                    retItem.UsedPrice2 = decimal.Parse(ds.Tables[0].Rows[0]["Used_Price_Incomplete"].ToString());
                    retItem.TradeinPrice = decimal.Parse(ds.Tables[0].Rows[0]["Credit_Buy_Price_Complete"].ToString());
                    retItem.TradeinPrice2 = decimal.Parse(ds.Tables[0].Rows[0]["Credit_Buy_Price_Incomplete"].ToString());
                    retItem.TradeinPriceCash = decimal.Parse(ds.Tables[0].Rows[0]["Cash_Buy_Price_Complete"].ToString());
                    retItem.TradeinPriceCash2 = decimal.Parse(ds.Tables[0].Rows[0]["Cash_Buy_Price_Incomplete"].ToString());

                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromVGPC(string itemid, ItemWrapper retItem, string ServerName, bool UseMajorRetailerFeed = false, bool ImportVGPCCategory = false)
        {
            try
            {
                // Uses the same UPC-then-SKU search as GetFromBRE, against the itemsnew table.
                DataSet ds = Utilities.Database.GetDataSet("select * from itemsnew where upc = '" + SqlText(itemid) + "'", ServerName, "VGPC", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    ds = Utilities.Database.GetDataSet("select * from itemsnew where sku = '" + SqlText(itemid) + "'", ServerName, "VGPC", "sa", "YOUR_DB_PASSWORD");
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        return null;
                    }
                }
                {
                    retItem.Autofill = false;
                    if (ImportVGPCCategory)
                    {
                        DataSet ds2 = Utilities.Database.GetDataSet("select * from categories where cat_id = '" + SqlText(ds.Tables[0].Rows[0]["Category_Abbr"].ToString()) + "'", ServerName, "esc_v20", "sa", "YOUR_DB_PASSWORD");
                        if (ds2.Tables[0].Rows.Count == 0)
                        {
                            Utilities.Database.ExecuteSQL("insert into categories values ('" + SqlText(ds.Tables[0].Rows[0]["Category_Abbr"].ToString()) + "','1001','" + SqlText(ds.Tables[0].Rows[0]["Category_Name"].ToString()) + "',1,1,1)", ServerName, "esc_v20");
                            retItem.CategoryID = ds.Tables[0].Rows[0]["Category_Abbr"].ToString();
                        }
                        else
                        {
                            retItem.CategoryID = ds2.Tables[0].Rows[0]["cat_id"].ToString();
                        }
                    }
                    retItem.ASIN = ds.Tables[0].Rows[0]["ASIN"].ToString();
                    retItem.ItemID = itemid;
                    // StreetDate is set only when ReleaseDate holds a value. A value that does not
                    // parse as a date throws and returns null.
                    if (ds.Tables[0].Rows[0]["ReleaseDate"] != null && !(ds.Tables[0].Rows[0]["ReleaseDate"] is DBNull))
                    {
                        retItem.StreetDate = DateTime.Parse(ds.Tables[0].Rows[0]["ReleaseDate"].ToString());
                    }
                    retItem.ItemDesc2 = ds.Tables[0].Rows[0]["Genre"].ToString();
                    retItem.ItemID2 = ds.Tables[0].Rows[0]["SKU"].ToString();
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    // The flag switches only the new, used and trade-in prices to the
                    // MajorRetailer columns. The incomplete and cash prices always come from the
                    // standard columns.
                    if (UseMajorRetailerFeed)
                    {
                        retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["MajorRetailerNew"].ToString());
                        retItem.UsedPrice = decimal.Parse(ds.Tables[0].Rows[0]["MajorRetailerUsed"].ToString());
                        retItem.TradeinPrice = decimal.Parse(ds.Tables[0].Rows[0]["MajorRetailerTrade"].ToString());
                    }
                    else
                    {
                        retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["New_Price"].ToString());
                        retItem.UsedPrice = decimal.Parse(ds.Tables[0].Rows[0]["Used_Price_Complete"].ToString());
                        retItem.TradeinPrice = decimal.Parse(ds.Tables[0].Rows[0]["Credit_Buy_Price_Complete"].ToString());
                    }
                    retItem.UsedPrice2 = decimal.Parse(ds.Tables[0].Rows[0]["Used_Price_Incomplete"].ToString());
                    retItem.TradeinPrice2 = decimal.Parse(ds.Tables[0].Rows[0]["Credit_Buy_Price_Incomplete"].ToString());
                    retItem.TradeinPriceCash = decimal.Parse(ds.Tables[0].Rows[0]["Cash_Buy_Price_Complete"].ToString());
                    retItem.TradeinPriceCash2 = decimal.Parse(ds.Tables[0].Rows[0]["Cash_Buy_Price_Incomplete"].ToString());

                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }

        public static ItemWrapper GetFromSTL(string itemid, ItemWrapper retItem, string ServerName)
        {
            try
            {
                // The column name is bracketed because it contains a slash. The ID is matched
                // against either ean or ISBN/UPC.
                DataSet ds = Utilities.Database.GetDataSet("select * from products where ean = '" + SqlText(itemid) + "' or [ISBN/UPC] = '" + SqlText(itemid) + "'", ServerName, "STL", "sa", "YOUR_DB_PASSWORD");
                if (ds.Tables[0].Rows.Count == 0)
                {
                    return null;
                }
                {
                    retItem.ItemID = itemid;
                    retItem.ItemID2 = ds.Tables[0].Rows[0]["ISBN/UPC"].ToString();
                    retItem.ItemName = ds.Tables[0].Rows[0]["Title"].ToString();
                    retItem.ItemDesc1 = ds.Tables[0].Rows[0]["Author"].ToString();
                    // Cost sets NewCost, and Retail sets both NewPrice and RetailPrice.
                    retItem.NewCost = decimal.Parse(ds.Tables[0].Rows[0]["Cost"].ToString());
                    retItem.NewPrice = decimal.Parse(ds.Tables[0].Rows[0]["Retail"].ToString());
                    retItem.RetailPrice = decimal.Parse(ds.Tables[0].Rows[0]["Retail"].ToString());

                    return retItem;
                }
            }
            catch
            {
                return null;
            }
        }
    }
}

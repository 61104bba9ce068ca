-- Superfile catalogue tables. Runs on Superfile. The loader fills Products by column position from
-- jbddata*.txt (sku, label_ab, label, vendorname, catalognumber, configuration, artist, title,
-- music_cat_1..3, sellprice, listprice, upc, old_upc, sku, release).
CREATE TABLE Products (
  SKU varchar(20) NULL, Label_Ab varchar(5) NULL, Label varchar(20) NULL,
  VendorName varchar(20) NULL, CatalogNumber varchar(20) NULL, Configuration varchar(3) NULL,
  Artist varchar(50) NULL, Title varchar(50) NULL, Music_Cat_1 varchar(4) NULL,
  Music_Cat_2 varchar(4) NULL, Music_Cat_3 varchar(4) NULL, SellPrice money NULL,
  ListPrice money NULL, UPC varchar(21) NULL, Old_UPC varchar(21) NULL, Alt_SKU varchar(21) NULL,
  Release datetime NULL
);
CREATE TABLE Categories (CatNum varchar(4) NOT NULL, Description varchar(50) NULL, PRIMARY KEY (CatNum));
CREATE TABLE Configurations (ConfigID varchar(3) NOT NULL, ConfigDesc varchar(50) NULL, PRIMARY KEY (ConfigID));
-- The search and quick-import screens read the catalogue as Items with Superfile's own field
-- names; the view gives them the rows the loader keeps in Products.
CREATE VIEW Items AS
  SELECT UPC AS UPC_Number, Artist AS Artist_Name, Title AS Item_Title,
    Configuration AS Configuration_Number, Music_Cat_1 AS General_Category,
    Music_Cat_3 AS Super_D_Category_1, Label AS Label_Studio_Name,
    Label_Ab AS Label_Studio_Abbreviation, VendorName AS Item_Description_1,
    CatalogNumber AS Item_Description_2, SellPrice AS Cost_Price,
    ListPrice AS Suggested_Retail_Price, Release AS Street_Date
  FROM Products;

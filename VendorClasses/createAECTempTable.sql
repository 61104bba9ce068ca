-- Staging table of an incremental AEC load. Runs on AEC. The Products columns in their order,
-- then InfoField ('D' = delete), which the merge drops before copying the rows into Products.
CREATE TABLE ProductsUpdate (
  SKU varchar(20) NULL, Label_Ab varchar(5) NULL, Label varchar(20) NULL,
  VendorName varchar(20) NULL, CatalogNumber varchar(20) NULL, Configuration varchar(3) NULL,
  Artist varchar(50) NULL, Title varchar(50) NULL, Music_Cat_1 varchar(4) NULL,
  Music_Cat_2 varchar(4) NULL, Music_Cat_3 varchar(4) NULL, SellPrice money NULL,
  ListPrice money NULL, UPC varchar(21) NULL, Old_UPC varchar(21) NULL, Alt_SKU varchar(21) NULL,
  Release datetime NULL,
  InfoField varchar(20) NULL
);

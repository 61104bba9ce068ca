-- VGPC price guide. Runs on VGPC. The loader fills ItemsNew by column position from VGPCNew.txt
-- (its Schema.ini lists the same columns in this order); a price missing from the feed becomes
-- 0, a missing ASIN '' and a missing release date the load time.
CREATE TABLE ItemsNew (
  UPC varchar(20) NULL, SKU varchar(20) NULL, Title varchar(100) NULL,
  Category_Abbr varchar(10) NULL, Category_Name varchar(50) NULL, Genre varchar(50) NULL,
  Used_Price_Complete money NOT NULL, Used_Price_Incomplete money NOT NULL,
  Credit_Buy_Price_Complete money NOT NULL, Credit_Buy_Price_Incomplete money NOT NULL,
  Cash_Buy_Price_Complete money NOT NULL, Cash_Buy_Price_Incomplete money NOT NULL,
  ASIN varchar(20) NOT NULL, ReleaseDate datetime NOT NULL, New_Price money NULL,
  New_Cash money NULL, New_Credit money NULL, MajorRetailerNew money NULL,
  MajorRetailerUsed money NULL, MajorRetailerTrade money NULL
);

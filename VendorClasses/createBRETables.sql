-- BRE price book. Runs on BRE. The loader fills Items by column position from BRE.txt (its
-- Schema.ini lists the same columns in this order); a price missing from the feed becomes 0.
CREATE TABLE Items (
  UPC varchar(20) NULL, SKU varchar(20) NULL, Title varchar(100) NULL,
  Category_Abbr varchar(10) NULL, Category_Name varchar(50) NULL,
  Used_Price_Complete money NOT NULL, Used_Price_Incomplete money NOT NULL,
  Credit_Buy_Price_Complete money NOT NULL, Credit_Buy_Price_Incomplete money NOT NULL,
  Cash_Buy_Price_Complete money NOT NULL, Cash_Buy_Price_Incomplete money NOT NULL
);

-- STL catalogue. Runs on STL. The loader fills Products by name from STL.csv (ISBN/UPC, TITLE,
-- Author, Category, Retail, Discount, On Sale, EAN) and works out Cost.
CREATE TABLE Products (
  [ISBN/UPC] varchar(20) NULL, TITLE varchar(255) NULL, Author varchar(255) NULL,
  Category varchar(50) NULL, Retail money NULL, Discount float NULL, [On Sale] datetime NULL,
  EAN varchar(13) NULL, Cost money NULL
);

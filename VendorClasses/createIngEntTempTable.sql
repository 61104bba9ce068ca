-- Staging table of an incremental IngEnt load; runs on IngEnt. Same columns as Products.
CREATE TABLE ProductsUpdate (
  SKU varchar(20) NULL, Title varchar(50) NULL, PlatGenre varchar(50) NULL,
  Publisher varchar(50) NULL, Price money NULL, Cost money NULL, UPC varchar(20) NULL,
  Preorder datetime NULL, Street datetime NULL, Category varchar(20) NULL,
  Department varchar(20) NULL
);

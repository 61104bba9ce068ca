-- IngEnt catalogue table. Runs on IngEnt. The loader fills it by column position from jbddata.txt
-- (SKU, Title, PLATGENRE, Publisher, Price, Cost, UPC, Preorder, Street), then the category
-- (first 3 characters of the SKU, or the department for MOV/MISC) and the department.
CREATE TABLE Products (
  SKU varchar(20) NULL, Title varchar(50) NULL, PlatGenre varchar(50) NULL,
  Publisher varchar(50) NULL, Price money NULL, Cost money NULL, UPC varchar(20) NULL,
  Preorder datetime NULL, Street datetime NULL, Category varchar(20) NULL,
  Department varchar(20) NULL
);

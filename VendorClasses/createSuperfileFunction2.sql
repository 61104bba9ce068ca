-- fnGetUPC: an 11-digit code with its UPC-A check digit appended. Runs on Superfile.
CREATE FUNCTION dbo.fnGetUPC (@UPC varchar(21))
RETURNS varchar(21)
AS
BEGIN
  RETURN @UPC + CAST((10 - (3 * CAST(SUBSTRING(@UPC, 1, 1) AS int)
    + CAST(SUBSTRING(@UPC, 2, 1) AS int)
    + 3 * CAST(SUBSTRING(@UPC, 3, 1) AS int)
    + CAST(SUBSTRING(@UPC, 4, 1) AS int)
    + 3 * CAST(SUBSTRING(@UPC, 5, 1) AS int)
    + CAST(SUBSTRING(@UPC, 6, 1) AS int)
    + 3 * CAST(SUBSTRING(@UPC, 7, 1) AS int)
    + CAST(SUBSTRING(@UPC, 8, 1) AS int)
    + 3 * CAST(SUBSTRING(@UPC, 9, 1) AS int)
    + CAST(SUBSTRING(@UPC, 10, 1) AS int)
    + 3 * CAST(SUBSTRING(@UPC, 11, 1) AS int)) % 10) % 10 AS varchar(1))
END

-- Licence tables. Runs as one batch on any database of the server, after create_fenvotial_database.sql.
USE FenvotiaL;
CREATE TABLE escl (
  cid nvarchar(50) NOT NULL, p nvarchar(50) NOT NULL, sn nvarchar(50) NULL, es nvarchar(50) NULL,
  PRIMARY KEY (cid, p)
);
CREATE TABLE escsettings (
  name nvarchar(50) NOT NULL, value nvarchar(255) NULL,
  PRIMARY KEY (name)
);
CREATE TABLE ESCMessages (
  sn nvarchar(50) NOT NULL, messageid int NOT NULL, messagetext nvarchar(4000) NULL,
  datereceived datetime NOT NULL, datecleared datetime NULL,
  PRIMARY KEY (sn, messageid)
);

-- Licence database. Runs on master, in the server's default data folder.
CREATE DATABASE [FenvotiaL];

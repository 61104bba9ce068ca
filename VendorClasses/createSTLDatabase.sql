-- STL catalogue database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [STL]
  ON PRIMARY (NAME = N'STL', FILENAME = N'<Datadir>\STL.mdf')
  LOG ON (NAME = N'STL_log', FILENAME = N'<Datadir>\STL_log.ldf');

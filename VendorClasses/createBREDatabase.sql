-- BRE price book database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [BRE]
  ON PRIMARY (NAME = N'BRE', FILENAME = N'<Datadir>\BRE.mdf')
  LOG ON (NAME = N'BRE_log', FILENAME = N'<Datadir>\BRE_log.ldf');

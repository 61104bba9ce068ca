-- Ingram Entertainment catalogue database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [IngEnt]
  ON PRIMARY (NAME = N'IngEnt', FILENAME = N'<Datadir>\IngEnt.mdf')
  LOG ON (NAME = N'IngEnt_log', FILENAME = N'<Datadir>\IngEnt_log.ldf');

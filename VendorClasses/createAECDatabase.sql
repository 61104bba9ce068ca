-- AEC catalogue database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [AEC]
  ON PRIMARY (NAME = N'AEC', FILENAME = N'<Datadir>\AEC.mdf')
  LOG ON (NAME = N'AEC_log', FILENAME = N'<Datadir>\AEC_log.ldf');

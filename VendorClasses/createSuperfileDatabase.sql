-- Superfile catalogue database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [Superfile]
  ON PRIMARY (NAME = N'Superfile', FILENAME = N'<Datadir>\Superfile.mdf')
  LOG ON (NAME = N'Superfile_log', FILENAME = N'<Datadir>\Superfile_log.ldf');

-- Store database. Runs on master; the program replaces <Datadir> with the server's data folder.
CREATE DATABASE [ESC_V20]
  ON PRIMARY (NAME = N'ESC_V20', FILENAME = N'<Datadir>\ESC_V20.mdf')
  LOG ON (NAME = N'ESC_V20_log', FILENAME = N'<Datadir>\ESC_V20_log.ldf');

-- VGPC price guide database. Runs on master; the loader replaces <Datadir> with the server's data folder.
CREATE DATABASE [VGPC]
  ON PRIMARY (NAME = N'VGPC', FILENAME = N'<Datadir>\VGPC.mdf')
  LOG ON (NAME = N'VGPC_log', FILENAME = N'<Datadir>\VGPC_log.ldf');

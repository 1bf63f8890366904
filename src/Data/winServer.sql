-- DEFAULTS\winServer under the program folder: where the data lives (read by mdlConnection.getPath).
-- SQLite DDL with Jet type names as declared types (see the README, "Data").
CREATE TABLE PathSettings (
  SERVERNAME TEXT(255),
  DataBasePath TEXT(255),
  SHAREDDATAPATH TEXT(255)
);

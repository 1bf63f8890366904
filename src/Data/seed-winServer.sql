-- This machine serves the data itself: SERVERNAME is this machine's name and DataBasePath a drive
-- path, both stored as Encrypt stores them (ENC and MACHINE are given by SetupData).
INSERT INTO PathSettings (SERVERNAME, DataBasePath, SHAREDDATAPATH) VALUES (ENC(MACHINE()), ENC('C:\RALLEREL\DATA\'), NULL);

-- Web and SMS (web part): where the program's web exchange and SMS go. Everything points at the
-- stand-in server stubs/WebServer on 127.0.0.1:8765 (the SMS providers' fixed addresses reach it
-- through hosts-file lines, see stubs/WebServer/README.md).
-- The web Params (same values as seed-Register-10-Base.sql; ignored where that file made them).
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('WEBSITE-HOST', '127.0.0.1:8765', 'School website host', 'P', 'RALLEREL');
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('WEBSITE-ID', '1', 'School website id', 'P', 'RALLEREL');
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_BASEADDRESS', 'http://127.0.0.1:8765/', 'Online portal address', 'P', 'RALLEREL');
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_S3PATH', 'uasreportcards', 'Online portal report card bucket', 'P', 'RALLEREL');
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_SCHOOL_ID', '1', 'Online portal school id', 'P', 'RALLEREL');
INSERT OR IGNORE INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER', '', 'Online portal user authenticated', 'P', 'RALLEREL');
-- The active SMS pack: provider 5 (clsSMSPack MOB, user.gjsms.net), its token as the password,
-- stored as Encrypt stores it.
INSERT INTO SMSPackUserDetails (SMSProviderId, SMSLoginUserName, SMSLoginPassword, SenderID, IsActive) VALUES (5, 'school', ENC('2468'), 'SCHOOL', -1);

-- The plainest rows that let the program start: academic years (one SCHOOL<yy><yy>.mdb is made for
-- each), the school, the administrator (UserPowerID 1, password "admin", stored as Encrypt stores it),
-- user powers and actions, and the Params the code reads. No Settings rows: the vendor keys for USA,
-- SMS OPTION and WEB CONNECTIVITY are not made or shipped. No students or marks.
INSERT INTO AcademicYear (AcademicYearID, Description, StartDate, EndDate) VALUES (1, '2018-2019', '2018-06-01 00:00:00', '2019-03-31 00:00:00');
INSERT INTO AcademicYear (AcademicYearID, Description, StartDate, EndDate) VALUES (2, '2019-2020', '2019-06-01 00:00:00', '2020-03-31 00:00:00');
INSERT INTO AcademicYear (AcademicYearID, Description, StartDate, EndDate) VALUES (3, '2020-2021', '2020-06-01 00:00:00', '2021-03-31 00:00:00');

INSERT INTO School (FirstName, SecondName, Place) VALUES (ENC('Model'), ENC('Public School'), ENC('Kochi'));

INSERT INTO UserPower (UserPowerID, Description) VALUES (1, 'Administrator');
INSERT INTO UserPower (UserPowerID, Description) VALUES (2, 'Teacher');

INSERT INTO Users (UserID, Name, UPassword, UserPowerID, StDefault) VALUES (1, 'admin', ENC('admin'), 1, -1);

INSERT INTO UserAction (ActionId, ActionName) VALUES (1, 'Edit');
INSERT INTO UserAction (ActionId, ActionName) VALUES (2, 'Delete');
INSERT INTO UserAction (ActionId, ActionName) VALUES (3, 'Save');

-- VERSION: the school database version (isSchoolVersionCheckPassed needs 1.8.211 or later).
-- RALLEREL-VERSION: the version checkVersion records by default; the program is newer, so the first
-- login runs frmPatch, which creates the USA* tables.
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('VERSION', '1.8.211', 'School database version', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('RALLEREL-VERSION', '1.0.0.12', '', 'U', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('CUSTOMERID', '1', 'Customer id', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('INSTALLATION-ID', '1', 'Installation id', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('SCHOOLNO', '1', 'School number', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('HEADOFTHEINSTITUTION', 'Principal', 'Head of the institution', 'U', 'RALLEREL');
-- The school website and the online portal: the stub server on 127.0.0.1.
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('WEBSITE-HOST', '127.0.0.1:8765', 'School website host', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('WEBSITE-ID', '1', 'School website id', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_BASEADDRESS', 'http://127.0.0.1:8765/', 'Online portal address', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_S3PATH', 'uasreportcards', 'Online portal report card bucket', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('ESS_ONLINE_SCHOOL_ID', '1', 'Online portal school id', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER', '', 'Online portal user authenticated', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('USER_EMAIL_ID', '', 'User e-mail id', 'U', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('EMAIL_VALIDATION_CODE', '', 'E-mail validation code', 'U', 'RALLEREL');
-- Report and mark entry settings (frmPatch adds the USA_* keys, SHOW_REMARKS and the like when missing).
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('UASASSESSMENTCONVERTIONMARK', '100', 'Rank Calculation', 'P', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('SHOW_DATE_REPORTCARD', 'True', 'Show date in report cards', 'U', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('Avoid_Terminated_Students_without_MarkEntry', 'False', 'Avoid terminated students without mark entry', 'U', 'RALLEREL');
INSERT INTO Params (SKey, SValue, Description, SAccess, ForWhat) VALUES ('USA_Datewise_Locking', '0', 'Datewise locking', 'U', 'RALLEREL');

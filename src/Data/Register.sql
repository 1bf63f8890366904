-- Register.mdb under the data path: the tables the program reads and writes through conReg and that
-- no part of the program creates. SQLite DDL with Jet type names as declared types.
CREATE TABLE AcademicYear (
  AcademicYearID LONG NOT NULL PRIMARY KEY,
  Description TEXT(50) NOT NULL,
  StartDate DATETIME,
  EndDate DATETIME
);
CREATE TABLE School (
  FirstName TEXT(255),
  SecondName TEXT(255),
  Place TEXT(255)
);
CREATE TABLE UserPower (
  UserPowerID LONG NOT NULL PRIMARY KEY,
  Description TEXT(50) NOT NULL
);
CREATE TABLE Users (
  UserID LONG NOT NULL PRIMARY KEY,
  Name TEXT(50) NOT NULL,
  UPassword TEXT(50),
  UserPowerID LONG NOT NULL REFERENCES UserPower(UserPowerID),
  StDefault YESNO DEFAULT 0
);
CREATE TABLE Settings (
  Menu TEXT(255) NOT NULL,
  MenuValue TEXT(255)
);
CREATE TABLE Params (
  SKey TEXT(100) NOT NULL PRIMARY KEY,
  SValue MEMO,
  Description TEXT(255),
  SAccess TEXT(1),
  ForWhat TEXT(50)
);
CREATE TABLE SystemSettings (
  APPName TEXT(50) NOT NULL,
  FormName TEXT(100) NOT NULL,
  Settings TEXT(100) NOT NULL,
  SValue MEMO,
  PRIMARY KEY (APPName, FormName, Settings)
);
CREATE TABLE AppObjects (
  ObjectId LONG NOT NULL PRIMARY KEY,
  ObjectCaption TEXT(255),
  ObjectName TEXT(100),
  ObjectType SHORT NOT NULL,
  AppName TEXT(50) NOT NULL,
  ParentId LONG,
  SortOrder LONG
);
CREATE TABLE UserAction (
  ActionId LONG NOT NULL PRIMARY KEY,
  ActionName TEXT(50) NOT NULL
);
CREATE TABLE UserOption (
  UserPowerID LONG NOT NULL,
  ObjectId LONG NOT NULL,
  ActionId LONG
);
CREATE TABLE CustomSMSFormat (
  FormatId LONG NOT NULL PRIMARY KEY,
  RptName TEXT(100),
  FormatName TEXT(255)
);
CREATE TABLE CustomSMSFormatDet (
  FormatId LONG NOT NULL,
  ContentsId LONG NOT NULL,
  Contents MEMO,
  slOrder LONG,
  UserAccess TEXT(1) DEFAULT 'N',
  PRIMARY KEY (FormatId, ContentsId)
);
CREATE TABLE Registry (
  VariableName TEXT(100) NOT NULL PRIMARY KEY,
  Value MEMO,
  Description TEXT(255),
  UserType TEXT(1)
);
CREATE TABLE StudentRegister (
  AdmissionNo LONG NOT NULL PRIMARY KEY,
  MotherName TEXT(100),
  FatherName TEXT(100),
  Caste TEXT(50),
  Reservation TEXT(50),
  DOB DATETIME,
  AdmissionDate DATETIME,
  UID TEXT(50)
);
CREATE TABLE SMSPackUserDetails (
  SMSProviderId LONG NOT NULL PRIMARY KEY,
  SMSLoginUserName TEXT(100),
  SMSLoginPassword TEXT(100),
  SenderID TEXT(50),
  IsActive YESNO DEFAULT 0
);
-- The one-row table the combo fillers (mdlCombo) select their --SELECT--/All/Custom entries from.
CREATE TABLE Alls (
  AllsID LONG
);
INSERT INTO Alls (AllsID) VALUES (1);

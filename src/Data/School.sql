-- SCHOOL<yy><yy>.mdb under the data path, one per AcademicYear row: the tables the program reads and
-- writes through conSchool and that frmPatch does not create (frmPatch creates the other USA* tables
-- itself). SQLite DDL with Jet type names as declared types.
CREATE TABLE Sections (
  SectionID LONG NOT NULL PRIMARY KEY,
  Description TEXT(50) COLLATE NOCASE NOT NULL,
  SlOrder LONG
);
CREATE TABLE Courses (
  CourseID LONG NOT NULL PRIMARY KEY,
  Description TEXT(50) COLLATE NOCASE NOT NULL,
  ConfirmCourse TEXT(50) COLLATE NOCASE,
  CourseOrder LONG,
  SectionID LONG REFERENCES Sections(SectionID)
);
CREATE TABLE Divisions (
  DivisionID LONG NOT NULL PRIMARY KEY,
  CourseID LONG NOT NULL REFERENCES Courses(CourseID),
  Description TEXT(50) COLLATE NOCASE NOT NULL,
  SlOrder LONG,
  ClassTeacher TEXT(100) COLLATE NOCASE
);
CREATE TABLE Relations (
  RelationID LONG NOT NULL PRIMARY KEY,
  Description TEXT(50) COLLATE NOCASE NOT NULL
);
CREATE TABLE Students (
  AdmissionNo LONG NOT NULL PRIMARY KEY,
  AdmissionNoActual TEXT(50) COLLATE NOCASE,
  Name TEXT(100) COLLATE NOCASE NOT NULL,
  ClassNo LONG,
  CourseID LONG REFERENCES Courses(CourseID),
  DivisionID LONG REFERENCES Divisions(DivisionID),
  Gender TEXT(1) COLLATE NOCASE,
  GName TEXT(100) COLLATE NOCASE,
  GRelationID LONG REFERENCES Relations(RelationID),
  GMobileno TEXT(50) COLLATE NOCASE,
  GEmail TEXT(100) COLLATE NOCASE,
  GAnnualIncome CURRENCY,
  RegNo TEXT(50) COLLATE NOCASE,
  CBSERegNo TEXT(50) COLLATE NOCASE,
  TerminationStatus YESNO DEFAULT 0,
  IsInsertedESSOnline YESNO DEFAULT 0
);
CREATE TABLE Staffs (
  StaffID LONG NOT NULL PRIMARY KEY,
  Name TEXT(100) COLLATE NOCASE NOT NULL,
  TeachingStaff YESNO DEFAULT -1
);
CREATE TABLE StudentParentDetails (
  AdmissionNo LONG NOT NULL PRIMARY KEY REFERENCES Students(AdmissionNo),
  FatherIncome CURRENCY,
  MotherIncome CURRENCY
);
CREATE TABLE StudentAttendanceMaster (
  AttendanceId LONG NOT NULL PRIMARY KEY,
  DivisionId LONG NOT NULL REFERENCES Divisions(DivisionID),
  AttDate DATETIME NOT NULL
);
CREATE TABLE StudentAttendanceDetails (
  AttendanceId LONG NOT NULL REFERENCES StudentAttendanceMaster(AttendanceId),
  AdmissionNo LONG NOT NULL REFERENCES Students(AdmissionNo),
  ForNoon YESNO DEFAULT 0,
  AfterNoon YESNO DEFAULT 0
);
CREATE TABLE DosPrintSettings (
  ComputerName TEXT(100) COLLATE NOCASE NOT NULL,
  PrinterConnectedComputerName TEXT(100) COLLATE NOCASE,
  PrinterShareName TEXT(100) COLLATE NOCASE
);
CREATE TABLE SMSKeys (
  KeyID LONG NOT NULL PRIMARY KEY,
  KeyName TEXT(100) COLLATE NOCASE
);
CREATE TABLE ProviderSMSUrlKeys (
  ProviderID LONG NOT NULL,
  KeyID LONG NOT NULL REFERENCES SMSKeys(KeyID),
  KeyValue TEXT(255) COLLATE NOCASE,
  isActive TEXT(1) COLLATE NOCASE
);
CREATE TABLE USAUploadMarkEntryeSSOnline (
  UploadId LONG NOT NULL PRIMARY KEY,
  CourseSubjectId LONG,
  OptionSubjectId LONG,
  SubSubjectId LONG,
  ToolId LONG,
  TermId LONG,
  TrialId LONG,
  DivisionId LONG REFERENCES Divisions(DivisionID),
  StaffId LONG REFERENCES Staffs(StaffID),
  UploadStatus TEXT(20) COLLATE NOCASE,
  DownloadStatus TEXT(1) COLLATE NOCASE
);
CREATE TABLE USAUploadReportCardeSSOnline (
  Id LONG NOT NULL PRIMARY KEY,
  AdmissionNo LONG REFERENCES Students(AdmissionNo),
  RemarksCategoryId LONG,
  TermId LONG,
  TrialId LONG,
  UploadDate DATETIME
);
CREATE TABLE SMSPackUserDetails (
  SMSProviderId LONG NOT NULL PRIMARY KEY,
  SMSLoginUserName TEXT(100) COLLATE NOCASE,
  SMSLoginPassword TEXT(100) COLLATE NOCASE,
  SenderID TEXT(50) COLLATE NOCASE,
  IsActive TEXT(1) COLLATE NOCASE
);
-- The one-row table the combo fillers (mdlCombo) select their --SELECT--/All/Custom entries from.
CREATE TABLE Alls (
  AllsID LONG
);
INSERT INTO Alls (AllsID) VALUES (1);
-- The tables frmPatch relates the USA tables to (setRelation): students, staff and courses.
CREATE TABLE StudentsUSA (
  AdmissionNo LONG NOT NULL PRIMARY KEY
);
CREATE TABLE StaffsRel (
  StaffId LONG NOT NULL PRIMARY KEY
);
CREATE TABLE Courses_Rel (
  CourseId LONG NOT NULL PRIMARY KEY
);

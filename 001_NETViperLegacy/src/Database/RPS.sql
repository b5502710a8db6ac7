-- RPS database: the tables and columns the library reads and writes, with the reference rows it
-- needs. InitDbObj (modDbObj.vb) runs it through DAO when the database file is missing; every
-- statement ends with ";" at the end of a line. Column types are Jet's, as DAO reports them:
-- INTEGER = Long, SMALLINT = Integer, BIT = Yes/No, DATETIME = Date, TEXT(n) = Text, MEMO = Memo.

CREATE TABLE Panel (GUID TEXT(38), PanelID INTEGER, PanelType INTEGER, Name TEXT(50) COLLATE NOCASE,
  Description TEXT(255), Alias TEXT(50), Address TEXT(255), City TEXT(50), State TEXT(50), ZipCode TEXT(20),
  Contact TEXT(50), TempPassCode TEXT(255), VoicePhone TEXT(50), DataPhone TEXT(50), Template INTEGER,
  RomRevision TEXT(20), Active BIT, Locked BIT, ModemID INTEGER, Category TEXT(1), PifDataFile TEXT(255),
  AccountID TEXT(50), CreateDate DATETIME, LastModified DATETIME, LastCommunication DATETIME,
  LastReceive DATETIME, LastSend DATETIME, EncryptionKeyID SMALLINT, TwoFishKey TEXT(255),
  EncryptionType INTEGER, UnattendedStatus INTEGER, ZoneOffset SMALLINT, DatalockID SMALLINT,
  ConnectionType SMALLINT);

-- PifDefinition is the class (Assembly.Class) of the panel type's PIF, PegDefinition a file in
-- <RPSPath>\PegDefs; GroupID picks the ModemStrings row.
CREATE TABLE PanelTypes (PanelTypeID INTEGER, Name TEXT(50) COLLATE NOCASE, ProductID INTEGER, GroupID INTEGER,
  PifDefinition TEXT(255), PegDefinition TEXT(255), HelpFile TEXT(255));
INSERT INTO PanelTypes VALUES (1, '9412', 1, 1, 'NET_RpsTLB.clsPifFile', '9412.peg', 'RPS.chm');
INSERT INTO PanelTypes VALUES (8, '6412', 8, 1, 'NET_RpsTLB.clsPifFile', '6412.peg', 'RPS.chm');
INSERT INTO PanelTypes VALUES (26, '4412', 26, 1, 'NET_RpsTLB.clsPifFile', '4412.peg', 'RPS.chm');
INSERT INTO PanelTypes VALUES (59, 'Ez300', 59, 1, 'NET_RpsTLB.clsPifFile', 'Ez300.peg', 'RPS.chm');

CREATE TABLE PanelHelp (PanelTypeID INTEGER, LanguageID INTEGER, HelpFile TEXT(255));

-- NoteTypeID: 1 zone/point notes, 2 account notes, 3 system note.
CREATE TABLE PanelNotes (PanelGUID TEXT(38), NoteTypeID SMALLINT, NoteHeader TEXT(255), Memo MEMO);

-- Account number per area (AreaNumber from 1) and dial-out numbers (PhoneIndex from 1).
CREATE TABLE tPnlActs (PanelID INTEGER, PanelGUID TEXT(38), AreaNumber SMALLINT, AccountID TEXT(50));
CREATE TABLE PhoneNumbers (PanelGUID TEXT(38), PhoneIndex SMALLINT, PhoneNumber TEXT(50));

CREATE TABLE WorkList (PanelGUID TEXT(38), TimeWindowGUID TEXT(38), ActionMask INTEGER);
CREATE TABLE TimeWindows (GUID TEXT(38), Name TEXT(50) COLLATE NOCASE);

CREATE TABLE Operator (GUID TEXT(38), Name TEXT(50), Description TEXT(255), Address TEXT(255), City TEXT(50),
  State TEXT(50), ZipCode TEXT(20), UserName TEXT(50) COLLATE NOCASE, Password TEXT(50), Phone TEXT(50),
  Notes MEMO, CreateDate DATETIME, LastModified DATETIME, AuthorityLevel SMALLINT, BuiltIn BIT, Active BIT);
INSERT INTO Operator VALUES ('{00000000-0000-0000-0000-000000000001}', 'Administrator', 'Built-in operator', '', '',
  '', '', 'admin', '', '', '', '2000-01-01 00:00:00', '2000-01-01 00:00:00', 15, 1, 1);

-- View and edit authority levels (1 to 15) per area.
CREATE TABLE tblAuthority (ID TEXT(20), ViewLevel SMALLINT, EditLevel SMALLINT);
INSERT INTO tblAuthority VALUES ('Communicate', 1, 10), ('Panel', 1, 10), ('History', 1, 10), ('Template', 1, 10),
  ('Activity', 1, 10), ('Window', 1, 10), ('Replace', 1, 10), ('Operator', 15, 15);

-- Activity log. ID is the activity type; CategoryID names the category row (IDs 1 to 7), whose
-- Status 1 turns logging on for all its types. tblActivityLogSize holds the row limit.
CREATE TABLE Activity (GUID TEXT(38), CreateDate DATETIME, ID INTEGER, Category TEXT(50), [Group] TEXT(50),
  Details MEMO, PanelName TEXT(50), PanelType TEXT(50), AccountNum TEXT(50));
CREATE TABLE ActivityTypes (ID INTEGER, CategoryID INTEGER, Status SMALLINT);
INSERT INTO ActivityTypes VALUES (1,1,1),(2,2,1),(3,3,1),(4,4,1),(5,5,1),(6,6,1),(7,7,1),(8,1,1),
  (9,1,1),(10,1,1),(11,1,1),(12,1,1),(13,5,1),(14,5,1),(15,5,1),(16,2,1),
  (17,2,1),(18,2,1),(19,2,1),(20,2,1),(21,2,1),(22,2,1),(23,2,1),(24,2,1),
  (25,2,1),(26,1,1),(27,3,1),(28,3,1),(29,3,1),(30,4,1),(31,4,1),(32,4,1),
  (33,6,1),(34,6,1),(35,7,1),(36,7,1),(37,3,1),(38,3,1),(39,5,1),(40,1,1),
  (41,1,1),(42,1,1),(43,1,1),(44,1,1),(45,1,1),(46,1,1),(47,1,1),(48,1,1),
  (49,2,1),(50,2,1),(51,2,1),(52,2,1),(53,2,1),(54,2,1),(55,2,1),(56,2,1),
  (57,2,1),(58,2,1),(59,2,1),(60,2,1),(61,2,1),(62,2,1),(63,2,1),(64,2,1),
  (65,2,1),(66,2,1),(67,2,1),(68,2,1),(69,2,1),(70,2,1),(71,2,1),(72,2,1),
  (73,2,1),(74,2,1),(75,2,1),(76,4,1),(77,4,1),(78,1,1),(79,2,1),(80,2,1),
  (81,2,1),(82,2,1),(83,2,1),(84,4,1),(85,4,1),(86,4,1),(87,4,1),(88,4,1),
  (89,4,1),(90,4,1),(91,4,1),(92,4,1),(93,4,1),(94,4,1),(95,4,1),(96,4,1),
  (97,4,1),(98,4,1),(99,4,1),(100,4,1),(101,4,1),(102,4,1);
-- The authority level each toolbar feature needs (eSecurityFeatureID).
CREATE TABLE tSecurity (FeatureID INTEGER, Name TEXT(50), AuthorityLevel SMALLINT);
INSERT INTO tSecurity VALUES (1, 'History', 1), (2, 'Compare', 1), (3, 'Diagnostics', 10);
CREATE TABLE tblActivityLogSize (MaxEntries INTEGER);
INSERT INTO tblActivityLogSize VALUES (5000);

-- Counters: FileID numbers the panel data files (NNNNNNNN.dat).
CREATE TABLE tblLottery (FileID INTEGER);
INSERT INTO tblLottery VALUES (0);

-- History events; an event shows in the history window only when its EventID has a row in
-- tblHistoryGroupEvents (GroupID: 1 alarm/trouble/restore, 2 open/close, 3 test/status,
-- 4 system, 5 access control, 6 walk test).
CREATE TABLE History (GUID TEXT(38), PanelGUID TEXT(38), EventID TEXT(50), PanelName TEXT(50), EventDate DATETIME,
  EventTime DATETIME, AccountNum TEXT(50), AreaNum TEXT(10), EventName TEXT(100), Details TEXT(255),
  CreateDate DATETIME);
CREATE TABLE tblHistoryGroupEvents (EventID TEXT(50), GroupID SMALLINT);
INSERT INTO tblHistoryGroupEvents VALUES ('ALARM', 1), ('TROUBLE', 1), ('RESTORE', 1), ('OPEN', 2), ('CLOSE', 2),
  ('TEST', 3), ('STATUS', 3), ('SYSTEM', 4), ('ACCESS', 5), ('WALKTEST', 6);

-- Communication settings: data locks (Value encrypted), encryption keys (Value encrypted),
-- serial settings per panel type (ID = PanelTypeID), modem strings per panel group (ID = GroupID).
CREATE TABLE tblDataLock (ID SMALLINT, Name TEXT(50), Type SMALLINT, Value TEXT(255));
CREATE TABLE tblEncryptionKey (ID SMALLINT, Value TEXT(255));
CREATE TABLE ModemProps (ID INTEGER, BaudRate INTEGER, Parity TEXT(1), DataBits SMALLINT, StopBits SMALLINT);
INSERT INTO ModemProps VALUES (1, 2400, 'N', 8, 1), (8, 2400, 'N', 8, 1), (26, 2400, 'N', 8, 1), (59, 2400, 'N', 8, 1);
CREATE TABLE ModemStrings (ID INTEGER, ResetString TEXT(100), InitString TEXT(255));
INSERT INTO ModemStrings VALUES (1, 'ATZ', 'AT&F');

-- Rows of the check report (frmPRSCheck), rebuilt before each print.
CREATE TABLE tblPRSCheck (ID INTEGER, Page TEXT(50), Parameter TEXT(50), Item TEXT(50), Entry TEXT(50));

-- ExamDetails.mdb: the launcher's database. The Jet stand-in (stubs/JetOleDb) creates the file
-- from this script when it is missing.
-- ExamInfo: the installed exams; the launcher empties and refills it at every start, and its
-- INSERT has no column list, so the column order is binding.
CREATE TABLE ExamInfo (SrNo INT, ExamNum VARCHAR NOT NULL DEFAULT '' COLLATE NOCASE,
  ExamTitle VARCHAR NOT NULL DEFAULT '', Installer VARCHAR NOT NULL DEFAULT '',
  Uninstaller VARCHAR NOT NULL DEFAULT '', Home VARCHAR NOT NULL DEFAULT '',
  "Group" VARCHAR NOT NULL DEFAULT '');
-- AvailExams: the catalogue of exams to download, read by position 0-6.
CREATE TABLE AvailExams (ID INT PRIMARY KEY, ExamNo VARCHAR NOT NULL COLLATE NOCASE,
  ExamName VARCHAR NOT NULL DEFAULT '' COLLATE NOCASE, Link VARCHAR NOT NULL DEFAULT '',
  HomeLink VARCHAR NOT NULL DEFAULT '', Installed VARCHAR NOT NULL DEFAULT 'NO',
  "Group" VARCHAR NOT NULL DEFAULT '', Visible VARCHAR NOT NULL DEFAULT 'yes' COLLATE NOCASE);
-- FolderInfo: where each exam's program sits in its folder, and its licence code.
CREATE TABLE FolderInfo (ExamNumber VARCHAR NOT NULL COLLATE NOCASE, FolderName VARCHAR NOT NULL DEFAULT '',
  ExeName VARCHAR NOT NULL DEFAULT '', Code VARCHAR NOT NULL DEFAULT '');

-- Sample rows. The download and home links point at the local stand-in server (stubs/UpdateServer).
INSERT INTO AvailExams VALUES (1, 'JN0-102', 'JNCIA', 'http://127.0.0.1:8765/dl/JN0-102.exe', 'http://127.0.0.1:8765/home/JN0-102.html', 'NO', 'Juniper', 'yes');
INSERT INTO AvailExams VALUES (2, 'SY0-301', 'Security+', 'http://127.0.0.1:8765/dl/SY0-301.exe', 'http://127.0.0.1:8765/home/SY0-301.html', 'NO', 'CompTIA', 'yes');
INSERT INTO AvailExams VALUES (3, '200-301', 'CBTCCNA', 'http://127.0.0.1:8765/dl/200-301.exe', 'http://127.0.0.1:8765/home/200-301.html', 'NO', 'Cisco', 'yes');
INSERT INTO AvailExams VALUES (4, 'TST-401', 'Advanced Network Troubleshooting', 'http://127.0.0.1:8765/dl/TST-401.exe', 'http://127.0.0.1:8765/home/TST-401.html', 'NO', 'Cisco', 'yes');
INSERT INTO AvailExams VALUES (5, 'TST-900', 'Retired Sample', 'http://127.0.0.1:8765/dl/TST-900.exe', 'http://127.0.0.1:8765/home/TST-900.html', 'NO', 'Cisco', 'no');
INSERT INTO FolderInfo VALUES ('JN0-102', 'JNCIASim', 'JNCIASim.exe', 'P-JN0102');
INSERT INTO FolderInfo VALUES ('SY0-301', 'SecPlusSim', 'SecPlusSim.exe', 'P-SY0301');
INSERT INTO FolderInfo VALUES ('200-301', 'CCNASim', 'CCNASim.exe', 'P-200301');
INSERT INTO FolderInfo VALUES ('TST-401', 'TST401Sim', 'TST401Sim.exe', 'P-TST401');

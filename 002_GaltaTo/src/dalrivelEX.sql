-- The DalriVel database (binex/dalrivelEX.dsd): the tables the programs expect to find. The
-- service's maintenance (GaltaTo.CMADSDMaintenance) creates the other tables and adds the
-- later columns itself. Text compares without regard to case, as in Jet.
CREATE TABLE FileGroups (GroupID INTEGER PRIMARY KEY, GroupName TEXT COLLATE NOCASE, GroupImage TEXT COLLATE NOCASE, enabled INTEGER DEFAULT 0);
CREATE TABLE FileSets (FileSetID INTEGER PRIMARY KEY, GroupID INTEGER, Thumbnail TEXT COLLATE NOCASE, [Name] TEXT COLLATE NOCASE, Description TEXT COLLATE NOCASE, Priority INTEGER, ShouldUpdate INTEGER DEFAULT 0);
CREATE TABLE ContentFiles (FileID INTEGER PRIMARY KEY, DownloadGroupID INTEGER, OrderInGroup INTEGER, FileName TEXT COLLATE NOCASE, Status INTEGER DEFAULT 0, TempFileName TEXT COLLATE NOCASE);
CREATE TABLE ContentLink (FileSetID INTEGER, ContentFileID INTEGER, PlayOrder INTEGER, AllowControls INTEGER, SecondaryContentFileID INTEGER);

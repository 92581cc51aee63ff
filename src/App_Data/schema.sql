CREATE TABLE SystemSettings (Name TEXT PRIMARY KEY, Value TEXT);
INSERT INTO SystemSettings VALUES ('EnableADSyncDebug', 'False'), ('PassiveNode', 'False'), ('CSSStyling', '');
CREATE TABLE SecurityAdmins (UserID TEXT, Role TEXT);
INSERT INTO SecurityAdmins VALUES ('admin', 'PS Security Groups'), ('admin', 'PR Security Groups');
CREATE TABLE GridSettings (UserID TEXT, GridName TEXT, ScreenResolution TEXT, Binding TEXT, PRIMARY KEY (UserID, GridName, ScreenResolution));
-- Written by the AD sync service while its debugging is enabled.
CREATE TABLE ADSyncDebug (DebugID INTEGER PRIMARY KEY, DebugDateTime DATETIME DEFAULT (datetime('now', 'localtime')), DebugInformation TEXT, EventType TEXT);

-- The tables of the server's database, susDatabase.sus, that the programs use.
-- AccessInfo: the log records that clients send. USBList: the approved USB drives.
-- Control: the product's one registration row, made not registered and not expired.
CREATE TABLE AccessInfo (JobId TEXT, dbDateTime DATETIME, UserName TEXT, MachineName TEXT);
CREATE TABLE USBList (Tno INTEGER PRIMARY KEY AUTOINCREMENT, SNo TEXT, Owner TEXT, Uname TEXT, Mname TEXT);
CREATE TABLE Control (FirstAccessDate DATETIME, RegFlag BIT, UName TEXT, PWD TEXT, ExpireFlag BIT);
INSERT INTO Control (FirstAccessDate, RegFlag, ExpireFlag) VALUES (datetime('now', 'localtime'), FALSE, FALSE);

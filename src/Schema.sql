-- master's tables: the three daily backup times and the databases to back up.
CREATE TABLE BackupTime (FirstTime datetime, SecondTime datetime, ThirdTime datetime);
CREATE TABLE DBList (DBName nvarchar(128));

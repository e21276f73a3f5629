-- DPInstructions database; column orders fit the positional inserts.
CREATE TABLE TypistJobMap (TypistID INTEGER PRIMARY KEY, CurrentJobID INTEGER, CurrentAuthorID INTEGER);
CREATE TABLE AuthorInstructions (AuthorID INTEGER, Instructions TEXT);
CREATE TABLE DepartmentInstructions (Department INTEGER, Instructions TEXT);
CREATE TABLE AuthorUpdates (AuthorID INTEGER, UpdatedText TEXT);
CREATE TABLE DepartmentUpdates (DepartmentID INTEGER, UpdatedText TEXT);
CREATE TABLE TypistNotifyAuthor (AuthorID INTEGER, TypistID INTEGER);
CREATE TABLE TypistNotifyDept (DepartmentID INTEGER, TypistID INTEGER);
CREATE TABLE CheckedJobs (JobNumber INTEGER, TypistID INTEGER);
CREATE TABLE ReturnedJobs (JobNumber INTEGER, ReturnedDate TEXT);

-- Sample data: typist 7 has job 4026331 of author 12 open. Re-running it resets the tables.
DELETE FROM TypistJobMap;
DELETE FROM AuthorInstructions;
DELETE FROM DepartmentInstructions;
DELETE FROM AuthorUpdates;
DELETE FROM DepartmentUpdates;
DELETE FROM TypistNotifyAuthor;
DELETE FROM TypistNotifyDept;
DELETE FROM CheckedJobs;
DELETE FROM ReturnedJobs;
INSERT INTO TypistJobMap VALUES (7, 4026331, 12);
INSERT INTO AuthorInstructions VALUES (12, 'Use UK spelling. Sign letters as Alex Author.');
INSERT INTO DepartmentInstructions VALUES (50, 'Example Law: letters on the firm template.');
INSERT INTO AuthorUpdates VALUES (12, 'Alex Author now dictates on the mobile app.');
INSERT INTO DepartmentUpdates VALUES (50, 'Example Law has a new address.');

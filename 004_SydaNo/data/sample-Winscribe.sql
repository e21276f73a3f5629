-- Sample data: the typist's current job. Re-running it resets the tables.
DELETE FROM job;
DELETE FROM joblog;
INSERT INTO job VALUES (4026331, 50, 3, 100, 7, NULL, NULL, 'Winscribe job 4026331 - letter to client',
  'author@client.example', 'partner@client.example', 'Alex Author', 'Example Law', '1001', 1, 1, 1,
  '16:00', '12/15/2026 09:30:00', 125, 'UF1', '4026331', 'DPS-4026331', 'In-Case-4026331',
  'ADD-0123456789-abcdef-0123456789-abcdef', 0, 0, 'bh-item-77', 'etag-77');
INSERT INTO joblog (JL_JOBNO, JL_ACTION, JL_TIME) VALUES (4026331, 'S', '09:30:00');

-- Schema of Database.sdf, the file that the program opens from its working directory.
-- The stand-in in stubs/SqlServerCe reads it with SQLite; make it with
-- sqlite3 src/Database.sdf < src/Database.sql
CREATE TABLE program (id INTEGER PRIMARY KEY, first_start DATETIME);
INSERT INTO program (id) VALUES (1);

CREATE TABLE appointments (id INTEGER PRIMARY KEY, subject TEXT, location TEXT, start_time DATETIME, end_time DATETIME, all_day INTEGER, note TEXT, done INTEGER);

CREATE TABLE tasks (id INTEGER PRIMARY KEY, subject TEXT, start_date DATETIME, end_date DATETIME, status INTEGER, complete INTEGER, note TEXT);

-- pageEditTask takes the statuses of owner 2 by index: 0 is the 0 % one, 2 the 100 % one.
CREATE TABLE status (id INTEGER PRIMARY KEY, title TEXT, owner INTEGER);
INSERT INTO status (id, title, owner) VALUES (1, 'Not started', 2), (2, 'In progress', 2), (3, 'Completed', 2);

CREATE TABLE notes (id INTEGER PRIMARY KEY, subject TEXT, note TEXT);

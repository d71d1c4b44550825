-- Stand-in for the SQL Server database: the example's table, for SQLite (Mono.Data.Sqlite).
-- INT keys read as Int32, the type the control's lookup knows.
CREATE TABLE Customers (CustomerID INT PRIMARY KEY, Name TEXT, City TEXT);
INSERT INTO Customers VALUES (1, 'Ada Brandt', 'Lisbon');
INSERT INTO Customers VALUES (2, 'Bruno Keller', 'Zurich');
INSERT INTO Customers VALUES (3, 'Chiara Russo', 'Milan');
INSERT INTO Customers VALUES (4, 'Dmitri Orlov', 'Riga');

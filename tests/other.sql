-- The second database of the tests' site, named "Other" in its web.config.
CREATE TABLE Customers (CustomerID INT PRIMARY KEY, Name TEXT);
INSERT INTO Customers VALUES (1, 'Olga Other');
-- Accounts keyed by BIGINT and by GUID, for the lookup of value columns of those types.
CREATE TABLE Accounts (AccountID BIGINT PRIMARY KEY, AccountKey GUID, Name TEXT);
INSERT INTO Accounts VALUES (7, '5c1e3b52-8d0f-4a6e-9b1a-2f4d6c8e0a17', 'Current');
INSERT INTO Accounts VALUES (8, 'a3f09d14-6b2c-4e8d-8f57-c1b2d3e4f5a6', 'Savings');

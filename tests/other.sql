-- The second database of the tests' site, named "Other" in its web.config.
CREATE TABLE Customers (CustomerID INT PRIMARY KEY, Name TEXT);
INSERT INTO Customers VALUES (1, 'Olga Other');

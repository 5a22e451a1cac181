-- The lookup tables that GlobalMethods reads: each name, or state abbreviation, resolves to its ID.
CREATE TABLE Instruments (ID INT NOT NULL PRIMARY KEY, Name NVARCHAR(50) NOT NULL);
CREATE TABLE Users (ID INT NOT NULL PRIMARY KEY, Name NVARCHAR(100) NOT NULL);
CREATE TABLE States (ID INT NOT NULL PRIMARY KEY, Name NVARCHAR(50) NOT NULL, Abbreviation NVARCHAR(2) NOT NULL);

CREATE TABLE People (
    ID INTEGER NOT NULL PRIMARY KEY,
    Name NVARCHAR(50) NOT NULL,
    City NVARCHAR(50) NULL
);

INSERT INTO People (ID, Name, City) VALUES (1, 'John Smith', 'London');
INSERT INTO People (ID, Name, City) VALUES (2, 'Mario Rossi', 'Rome');
INSERT INTO People (ID, Name, City) VALUES (3, 'Anna Bianchi', 'Naples');
INSERT INTO People (ID, Name, City) VALUES (4, 'Paul Brown', 'Paris');

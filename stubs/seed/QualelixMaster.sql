CREATE TABLE Company (CompanyName varchar(50), ComputerName varchar(50), DataSource varchar(50));
INSERT INTO Company VALUES ('Northwind Alarm', 'localhost', 'Northwind');
INSERT INTO Company VALUES ('Southgate Security', 'localhost', 'Southgate');
INSERT INTO Company VALUES ('Eastfield Systems', 'localhost', 'Eastfield');
INSERT INTO Company VALUES ('Westbrook Guarding', 'localhost', 'Westbrook');

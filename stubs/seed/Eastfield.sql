CREATE TABLE CS_Alarm_Company (Alarm_Company_Id int, Alarm_Company_Code varchar(10), Description varchar(50), Inactive char(1));
CREATE TABLE SS_Integration (Description varchar(50), Server_Name varchar(50), DatabaseName varchar(50), SQL_User varchar(50), SQL_Password varchar(50));
INSERT INTO CS_Alarm_Company VALUES (1, 'HOUSE', 'In-house', 'N');
INSERT INTO CS_Alarm_Company VALUES (2, 'EAS', 'Eastern Alarm Services', 'N');
INSERT INTO SS_Integration VALUES ('Payroll', 'payroll01', 'Payroll', 'payuser', 'paysecret');

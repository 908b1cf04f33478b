CREATE TABLE CS_Alarm_Company (Alarm_Company_Id int, Alarm_Company_Code varchar(10), Description varchar(50), Inactive char(1));
CREATE TABLE SS_Integration (Description varchar(50), Server_Name varchar(50), DatabaseName varchar(50), SQL_User varchar(50), SQL_Password varchar(50));
CREATE TABLE Customer (Customer_Id int, Customer_Number varchar(20), Customer_Status varchar(20), Customer_Since datetime, Customer_Type varchar(20));
CREATE TABLE Customer_Site (Customer_Site_Id int, Customer_Id int, Site_Name varchar(50), SiteLink varchar(20));
CREATE TABLE Customer_System (Customer_System_Id int, Customer_Site_Id int, Alarm_Company_Id int, Alarm_Account varchar(20), SystemLink varchar(30));
INSERT INTO CS_Alarm_Company VALUES (1, 'HOUSE', 'In-house', 'N');
INSERT INTO CS_Alarm_Company VALUES (2, 'WAS', 'Western Alarm Services', 'N');
INSERT INTO SS_Integration VALUES ('Manitou', 'localhost', 'ManitouArchive', 'wUser', 'wSecret');

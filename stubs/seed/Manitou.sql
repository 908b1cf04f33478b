CREATE TABLE Account (SERIALNO varchar(20), COMMSNO varchar(10), TXID int, CONTID varchar(20), INSTID varchar(20),
  FULLNAME varchar(60), COMMSTATE varchar(20), COMMDATE datetime, DECOMDATE datetime, CLASSCODE varchar(10), CSCODE varchar(10));
INSERT INTO Account VALUES ('S100', '1', 101, 'C100', 'I1', 'Harbor Office Ltd', 'Active', '2019-04-02', NULL, 'COM', 'CMS');
INSERT INTO Account VALUES ('S200', '2', 102, 'C200', 'I1', 'Maple House', 'Active', '2020-06-16', NULL, 'RES', 'CMS');
INSERT INTO Account VALUES ('S600', '1', 103, 'C600', 'I2', 'Cedar Lodge', 'Active', '2022-02-02', NULL, 'RES', 'RAP');
INSERT INTO Account VALUES ('S700', '1', 104, 'C700', 'I2', 'Elm Works', 'Decommissioned', '2017-05-05', '2023-01-01', 'COM', 'OLD');
INSERT INTO Account VALUES ('T100', '1', 201, 'D100', 'I3', 'Quay Stores', 'Active', '2018-08-08', NULL, 'COM', 'SEC');
INSERT INTO Account VALUES ('T300', '1', 202, 'D300', 'I3', 'Fern Villa', 'Active', '2021-09-09', NULL, 'RES', 'GRD');

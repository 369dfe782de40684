-- Data of a SaleOffice run (003_SaleOffice/start loads it once per stand-in data folder): one company with
-- one business unit, a sale-office department whose person signs in as 驻外测试员 / 1234, the outside
-- warehouse of that department with its book, and one customer factory served from it.
SET IDENTITY_INSERT Company ON;
INSERT INTO Company (Company_ID, Company_Chinese_Name, Company_English_Name, Brief, Company_Enabled, Company_Address, Share_Company)
VALUES (9001, N'驻外办测试公司', N'Sale Office Test Co.', N'驻外办', 1, N'测试路1号', 0);
SET IDENTITY_INSERT Company OFF;

SET IDENTITY_INSERT Bu ON;
INSERT INTO Bu (Bu_ID, Bu_Name, Company_ID, Enabled) VALUES (9001, N'驻外办车间', 9001, 1);
SET IDENTITY_INSERT Bu OFF;

SET IDENTITY_INSERT Department ON;
INSERT INTO Department (Department_ID, Department_Name, Company_ID, Hide, IsVirtual) VALUES (9001, N'驻外办', 9001, 0, 0);
SET IDENTITY_INSERT Department OFF;

SET IDENTITY_INSERT Role ON;
INSERT INTO Role (Role_ID, Role, Description, Department_ID, IsMaster) VALUES (9001, N'驻外办主管', N'', 9001, 1);
SET IDENTITY_INSERT Role OFF;

SET IDENTITY_INSERT HR ON;
INSERT INTO HR (HR_ID, HR_Name) VALUES (9001, N'驻外测试员');
SET IDENTITY_INSERT HR OFF;

-- Password 1234 as Simple3Des stores it.
INSERT INTO Login (HR_ID, Role_ID, Department_ID, Password, Initial_PW, RemLoginPassword)
VALUES (9001, 9001, 9001, N'wADJA4LiQ2e55NCav4HiYw==', 0, 0);

INSERT INTO HR_Adm (HR_ID, Department_ID, Role_ID, Prime, Prime_Bu_ID) VALUES (9001, 9001, 9001, 1, 9001);
INSERT INTO Bu_Dep (Bu_ID, Department_ID) VALUES (9001, 9001);

SET IDENTITY_INSERT Warehouse ON;
INSERT INTO Warehouse (Warehouse_ID, company_ID, Warehouse_Name, AW_ID, Is_Wujin, Ac_Table) VALUES (9001, 9001, N'测试外库', 9001, 0, N'Ac_SO_9001');
SET IDENTITY_INSERT Warehouse OFF;

SET IDENTITY_INSERT Awarehouse ON;
INSERT INTO Awarehouse (AW_ID, Warehouse_ID, Company_ID, AW_Name) VALUES (9001, 9001, 9001, N'测试外库');
SET IDENTITY_INSERT Awarehouse OFF;
INSERT INTO Awarehouse_Dep (AW_ID, Department_ID) VALUES (9001, 9001);

SET IDENTITY_INSERT Bu_Ac ON;
INSERT INTO Bu_Ac (Ac_Book_ID, Bu_ID, Company_ID, Name, Ac_Type, Ac_Table, Inv_Table, Active, StartDate)
VALUES (9001, 9001, 9001, N'测试外库帐', 4, N'Ac_SO_9001', N'Inv_SO_9001', 1, '2026-01-01');
SET IDENTITY_INSERT Bu_Ac OFF;
INSERT INTO Bu_W_Ac (Ac_Book_ID, Warehouse_ID) VALUES (9001, 9001);

SET IDENTITY_INSERT Customer ON;
INSERT INTO Customer (Customer_ID, Customer_Chinese_Name, Customer_English_Name, Company_ID) VALUES (9001, N'测试主机厂', N'Test OEM', 9001);
SET IDENTITY_INSERT Customer OFF;
SET IDENTITY_INSERT Customer_Facility ON;
INSERT INTO Customer_Facility (CF_ID, OutInvDays, Customer_ID, CF_Chinese_Name, CF_English_Name, CF_Address)
VALUES (9001, 30, 9001, N'测试主机厂一厂', N'Test OEM Plant 1', N'测试路2号');
SET IDENTITY_INSERT Customer_Facility OFF;
INSERT INTO CF_AW (CF_ID, AW_ID) VALUES (9001, 9001);
INSERT INTO Bu_Customer (Customer_ID, Bu_ID, BigCustomer) VALUES (9001, 9001, 0);

-- Data of a Logistics run (002_Logistics/start loads it once into the SQL Server stand-in).
-- Module1.Main signs in with fixed ids: department 45, role 29, HR 249 and the password the tree
-- writes as "<password>"; the sign-in check (Company.Login) stays as it is, so the account is here:
-- the group, company 1 (SHBGroup.Companys(1)) with its Bu 1 (SHB.GetBu(1)), department 45 of
-- company 1, HR 249, role 29 and its Login row. Passwords are stored as Simple3Des.EncryptData
-- writes them (Login.Password and the latest SPW row, which Company.Login also reads).
IF NOT EXISTS (SELECT 1 FROM Group_Company)
    INSERT INTO Group_Company (Group_Company_Name) VALUES (N'示例集团')
GO
IF NOT EXISTS (SELECT 1 FROM Company WHERE Company_ID = 1)
    INSERT INTO Company (Company_ID, Company_Chinese_Name, Company_English_Name, Brief, Company_Enabled, Company_Address,
        Company_Fax, Company_PostNo, Company_Telephone, FileDB, Share_Company)
    VALUES (1, N'示例公司', N'Sample Company', N'示例', 1, N'本地', N'', N'', N'', N'', 0)
GO
IF NOT EXISTS (SELECT 1 FROM Bu WHERE Bu_ID = 1)
    INSERT INTO Bu (Bu_ID, Bu_Name, Company_ID, Enabled, Is_Wujin) VALUES (1, N'物流部', 1, 1, 0)
GO
IF NOT EXISTS (SELECT 1 FROM Department WHERE Department_ID = 45)
    INSERT INTO Department (Department_ID, Department_Name, Company_ID, Hide, IsVirtual, Settle_Bu_ID)
    VALUES (45, N'物流部', 1, 0, 0, 1)
GO
IF NOT EXISTS (SELECT 1 FROM HR WHERE HR_ID = 249)
    INSERT INTO HR (HR_ID, HR_Name, HR_Telephone, HR_Cellphone, HR_Email) VALUES (249, N'物流员', N'', N'', N'')
GO
IF NOT EXISTS (SELECT 1 FROM Role WHERE Role_ID = 29)
    INSERT INTO Role (Role_ID, Role, Description, Department_ID, IsMaster) VALUES (29, N'物流', N'物流', 45, 0)
GO
IF NOT EXISTS (SELECT 1 FROM Login WHERE HR_ID = 249 AND Role_ID = 29)
    INSERT INTO Login (HR_ID, Role_ID, Department_ID, Password, Initial_PW, Date_Limit, DL_Unit, RecordInsert, RecordUpdate,
        RecordDelete, FileReadScope, FileModifyScope, FileDeleteScope, FolderReadScope)
    VALUES (249, 29, 45, N'4y4XlyqG8mx5umbUfda7TRMqS8sEbzGn', 0, 0, N'', 1, 1, 1, 0, 0, 0, 0)
GO
IF NOT EXISTS (SELECT 1 FROM SPW)
    INSERT INTO SPW (ID, SPW) VALUES (1, N'4y4XlyqG8mx5umbUfda7TRMqS8sEbzGn')
GO
-- Department 45 serves company 1 (frmReworkItem lists the department's service companies).
IF NOT EXISTS (SELECT 1 FROM Dep_Service_Company WHERE Department_ID = 45)
    INSERT INTO Dep_Service_Company (Department_ID, Company_ID) VALUES (45, 1)
GO

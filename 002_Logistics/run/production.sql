-- Production of a Logistics run (loaded once by 002_Logistics/start after incoming.sql): what 投料出库
-- (frmRealIssuanceV2) needs to issue the parts book's DEMO-001 to a line: the day shift (PShift 1, the
-- shift the 白班 buttons take), Bu 1's production line 一号线 in a parts line list (WC_List of Ac_Type 1,
-- which 打开生产计划 lists), its P_WC_Ac row naming the lines' ledger Ac_WC (db/), an assembly DEMO-100
-- whose bill of materials takes 2 DEMO-001 a piece, and today's plan of 100 of it on that line.
IF NOT EXISTS (SELECT 1 FROM PShift WHERE PShift_ID = 1)
BEGIN
    SET IDENTITY_INSERT PShift ON
    INSERT INTO PShift (PShift_ID, Shift_Name) VALUES (1, N'白班')
    SET IDENTITY_INSERT PShift OFF
END
GO
IF NOT EXISTS (SELECT 1 FROM P_WC WHERE WC_Name = N'一号线' AND Bu_ID = 1)
BEGIN
    DECLARE @W int, @L int
    INSERT INTO P_WC (WC_Name, Bu_ID, Company_ID) VALUES (N'一号线', 1, 1)
    SELECT @W = WC_ID FROM P_WC WHERE WC_Name = N'一号线' AND Bu_ID = 1
    INSERT INTO P_WC_Ac (WC_ID, Ac_Table) VALUES (@W, N'Ac_WC')
    INSERT INTO WC_List (Bu_ID, Ac_Type, ListName) VALUES (1, 1, N'一车间')
    SELECT @L = LID FROM WC_List WHERE Bu_ID = 1 AND ListName = N'一车间'
    INSERT INTO WC_List_Item (LID, WC_ID, List_No) VALUES (@L, @W, N'1')
END
GO
IF NOT EXISTS (SELECT 1 FROM Item WHERE Item = N'DEMO-100')
BEGIN
    DECLARE @I int, @V int, @P int, @PV int, @B int
    SELECT @I = Item_ID FROM Item WHERE Item = N'DEMO-001'
    SELECT @V = IV_ID FROM Item_Version WHERE Item_ID = @I
    INSERT INTO Item (Item, Item_Name, Item_Spec2, Item_Unit, Company_ID) VALUES (N'DEMO-100', N'示例组件', N'20x40', N'个', 1)
    SELECT @P = Item_ID FROM Item WHERE Item = N'DEMO-100'
    INSERT INTO Item_Version (Item_ID, Item_Version, IV_EffectiveDate) VALUES (@P, N'A', GETDATE())
    SELECT @PV = IV_ID FROM Item_Version WHERE Item_ID = @P
    INSERT INTO Abomv (Active, IV_ID) VALUES (1, @PV)
    SELECT @B = Abv_ID FROM Abomv WHERE IV_ID = @PV
    INSERT INTO Abom (Abv_ID, Item_ID, IV_ID, Qty) VALUES (@B, @I, @V, 2)
    INSERT INTO MPI_WC (Bu_ID, WC_ID, PShift_ID, Shift_No, MPI_Date, Item_ID, IV_ID, MPI_Quantity, MPI_Remark, Deleted)
    SELECT 1, WC_ID, 1, N'1', CONVERT(date, GETDATE()), @P, @PV, 100, N'示例计划', 0 FROM P_WC WHERE WC_Name = N'一号线' AND Bu_ID = 1
END
GO

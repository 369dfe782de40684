-- Incoming goods of a Logistics run (loaded once by 002_Logistics/start after account.sql): a
-- supplier, an item with its version, and deliveries (DS_Item_Income) of company 1 / Bu 1 at the
-- steps the main windows list (supplier goods come in as way 3, 外部物品进货到库, the way the
-- receiving window lists them): one on its way (not accepted), one accepted today and waiting for
-- inspection, one waiting to be put in stock, and a returned-rework record.
IF NOT EXISTS (SELECT 1 FROM Supplier WHERE Name = N'示例供应商')
    INSERT INTO Supplier (Name, BriefName, DeputyService, Hide, Si_Type) VALUES (N'示例供应商', N'示例', 0, 0, 1)
GO
IF NOT EXISTS (SELECT 1 FROM Item WHERE Item = N'DEMO-001')
BEGIN
    INSERT INTO Item (Item, Item_Name, Item_Spec2, Item_Unit, Item_Type_ID, Company_ID) VALUES (N'DEMO-001', N'示例零件', N'10x20', N'个', 1, 1)
    INSERT INTO Item_Version (Item_ID, Item_Version, IV_EffectiveDate) SELECT Item_ID, N'A', GETDATE() FROM Item WHERE Item = N'DEMO-001'
END
GO
IF NOT EXISTS (SELECT 1 FROM DS_Item_Income WHERE DII_LotNo LIKE N'DEMO-LOT-%')
BEGIN
    DECLARE @S int, @I int, @V int
    SELECT @S = Supplier_ID FROM Supplier WHERE Name = N'示例供应商'
    SELECT @I = Item_ID FROM Item WHERE Item = N'DEMO-001'
    SELECT @V = IV_ID FROM Item_Version WHERE Item_ID = @I
    -- On its way: sent by the supplier, not accepted yet (status 1).
    INSERT INTO DS_Item_Income (Bu_ID, Company_ID, Supplier_ID, Supplier_Name, Item_ID, IV_ID, WSS_Case, DII_Status, DII_Date,
        DII_LotNo, DII_Unit, DII_Qty, DII_SingleQty, DII_Package_Qty, DII_Commited_BySupplier, DII_Logis_Accept, Deleted)
    VALUES (1, 1, @S, N'示例供应商', @I, @V, 3, 1, GETDATE(), N'DEMO-LOT-1', N'个', 500, 100, 5, 1, 0, 0)
    -- Accepted today, waiting for inspection (status 2).
    INSERT INTO DS_Item_Income (Bu_ID, Company_ID, Supplier_ID, Supplier_Name, Item_ID, IV_ID, WSS_Case, DII_Status, DII_Date,
        DII_LotNo, DII_Unit, DII_Qty, DII_SingleQty, DII_Package_Qty, DII_Commited_BySupplier, DII_Logis_Accept,
        DII_Logis_Accept_By_Who, DII_Logis_Accept_By_Who_Name, DII_Logis_Accept_Date, DII_Logis_Accept_Time, Deleted)
    VALUES (1, 1, @S, N'示例供应商', @I, @V, 3, 2, GETDATE(), N'DEMO-LOT-2', N'个', 300, 100, 3, 1, 1, 249, N'物流员', GETDATE(), GETDATE(), 0)
    -- Inspected and good, waiting to be put in stock (status 6).
    INSERT INTO DS_Item_Income (Bu_ID, Company_ID, Supplier_ID, Supplier_Name, Item_ID, IV_ID, WSS_Case, DII_Status, DII_Date,
        DII_LotNo, DII_Unit, DII_Qty, DII_SingleQty, DII_Package_Qty, DII_Commited_BySupplier, DII_Logis_Accept,
        DII_Logis_Accept_By_Who, DII_Logis_Accept_By_Who_Name, DII_Logis_Accept_Date, DII_Logis_Accept_Time,
        Income_Check_Report_Commited, Income_Check_Result_Good, Income_Check_Result_Good_Description, Deleted)
    VALUES (1, 1, @S, N'示例供应商', @I, @V, 3, 6, GETDATE(), N'DEMO-LOT-3', N'个', 200, 100, 2, 1, 1, 249, N'物流员', GETDATE(), GETDATE(),
        1, 1, N'合格', 0)
    -- A returned-rework record entered by the run's user (way of coming in 7).
    INSERT INTO DS_Item_Income (Bu_ID, Company_ID, Supplier_ID, Supplier_Name, Item_ID, IV_ID, WSS_Case, DII_Status, DII_Date,
        DII_LotNo, DII_Unit, DII_Qty, DII_SingleQty, DII_Package_Qty, DII_Commited_By_Who, DII_Logis_Accept, DII_Rework_Require, Deleted)
    VALUES (1, 1, @S, N'示例供应商', @I, @V, 7, 4, GETDATE(), N'DEMO-LOT-4', N'个', 50, 50, 1, 249, 0, 1, 0)
END
GO
-- A delivery of company 1 / Bu 1 sent today, on its way (frmLogis_Main lists it under the company).
IF NOT EXISTS (SELECT 1 FROM Account_Delivery WHERE TrackNo = N'DEMO-TRACK-1')
    INSERT INTO Account_Delivery (TrackNo, Delivery_Date, Company_ID, Bu_ID, Dc_No, CF_Address, Driver, Mass, Abroad, Done, Part_Done, Sender_Remark)
    VALUES (N'DEMO-TRACK-1', GETDATE(), 1, 1, N'DC-001', N'客户工厂地址', N'司机', 1, 0, 0, 0, N'示例发货')
GO

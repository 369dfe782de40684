-- Incoming goods of a Logistics run (loaded once by 002_Logistics/start after account.sql): a
-- supplier, an item with its version, and deliveries (DS_Item_Income) of company 1 / Bu 1 at the
-- steps the main windows list (supplier goods come in as way 3, 外部物品进货到库, the way the
-- receiving window lists them): one on its way (not accepted), one accepted today and waiting for
-- inspection, one waiting to be put in stock, and a returned-rework record; a delivery out with one pallet.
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
-- The shipping note (manifest) the supplier sent DEMO-LOT-1 under: 接收在途物料 of the receiving
-- window (frmExe_Logistics) accepts only a delivery that names its manifest.
IF NOT EXISTS (SELECT 1 FROM DS_Item_Income_Manifest WHERE DSIM_No = N'DEMO-SN-1')
BEGIN
    INSERT INTO DS_Item_Income_Manifest (DSIM_No, Supplier_ID, Supplier_Name, Logis_Company, Logis_No, Logis_Send_Time, Logis_Hours)
    SELECT N'DEMO-SN-1', Supplier_ID, Name, N'示例物流', N'WL-001', GETDATE(), 48 FROM Supplier WHERE Name = N'示例供应商'
    UPDATE DS_Item_Income SET DSIM_ID = (SELECT DSIM_ID FROM DS_Item_Income_Manifest WHERE DSIM_No = N'DEMO-SN-1')
    WHERE DII_LotNo = N'DEMO-LOT-1'
END
GO
-- A delivery of company 1 / Bu 1 sent today, on its way (frmLogis_Main lists it under the company).
IF NOT EXISTS (SELECT 1 FROM Account_Delivery WHERE TrackNo = N'DEMO-TRACK-1')
    INSERT INTO Account_Delivery (TrackNo, Delivery_Date, Company_ID, Bu_ID, Dc_No, CF_Address, Driver, Mass, Abroad, Done, Part_Done, Sender_Remark)
    VALUES (N'DEMO-TRACK-1', GETDATE(), 1, 1, N'DC-001', N'客户工厂地址', N'司机', 1, 0, 0, 0, N'示例发货')
GO
-- A pallet of Bu 1's product PN-DEMO-1 (version A, its parts list named PS_<Product_ID>_A as Product names it) on that
-- delivery (its 包装/托盘清单 lists it).
IF NOT EXISTS (SELECT 1 FROM Product WHERE Product_PartNo = N'PN-DEMO-1')
    INSERT INTO Product (Product_Chinese_Name, Product_PartNo, Abb, Bu_ID) VALUES (N'示例产品', N'PN-DEMO-1', N'示例通称', 1)
GO
IF NOT EXISTS (SELECT 1 FROM PS_Version V INNER JOIN Product P ON P.Product_ID = V.Product_ID WHERE P.Product_PartNo = N'PN-DEMO-1')
    INSERT INTO PS_Version (Product_ID, PS_Version, PS_Table, Active) SELECT Product_ID, N'A', N'PS_' + CONVERT(nvarchar(20), Product_ID) + N'_A', 1 FROM Product WHERE Product_PartNo = N'PN-DEMO-1'
GO
IF NOT EXISTS (SELECT 1 FROM Account_Pallet WHERE Pallet_SerialNo = N'TP-DEMO-1')
    INSERT INTO Account_Pallet (Bu_ID, Delivery_ID, PS_ID, Product_ID, Pallet_SerialNo, Pallet_Delivery_SerialNo, Pallet_Quantity)
    SELECT 1, D.Delivery_ID, V.PS_ID, V.Product_ID, N'TP-DEMO-1', 1, 12
    FROM Account_Delivery D, PS_Version V INNER JOIN Product P ON P.Product_ID = V.Product_ID
    WHERE D.TrackNo = N'DEMO-TRACK-1' AND P.Product_PartNo = N'PN-DEMO-1'
GO

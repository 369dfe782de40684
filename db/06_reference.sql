-- Rows the code names by number: the sale-office titles, the lot statuses, the base currency and the invoice states.

-- The sale-office titles frmSO offers (Ac_IO 1 in, -1 out; Entity: 1 a customer facility, 2 a delivery). Every goods
-- title but 801 names the facility: frmSOSheet shows 选择 only for Entity 1/2 (IniEntity), 新增多行 of 800/804/809
-- refuses a sheet without one, and 825/830 list the programs of Sheet.Entity (frmSelectProgram).
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Entity, Real_IO) VALUES
 (800, N'初始化库存', 1, 1, 1), (801, N'接收工厂到货', 1, 2, 1), (802, N'配套出库', -1, 1, 1), (804, N'接收工厂到货(手工填)', 1, 1, 1),
 (805, N'补货', -1, 1, 1), (809, N'其它入库', 1, 1, 1), (810, N'卖售后市场', -1, 1, 1), (811, N'备品出库', -1, 1, 1),
 (812, N'不合格挑拣', -1, 1, 1), (817, N'三包退货', 1, 1, 1), (820, N'客户零公里退件', 1, 1, 1), (821, N'客户退回(合格)', 1, 1, 1),
 (825, N'其它出库', -1, 1, 1), (830, N'发回工厂', -1, 1, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO

-- Lot statuses the journals and the stock list name (good, held, customer stock, zero-kilometre and warranty
-- returns). Outside=1 marks those an outside warehouse keeps: the 状态 list of 初始化库存/其它入库/零公里退件
-- (frmSOSheet.Setup_Sheet_For_Insert) offers only these, with 正常使用 as the default, the stock lists of 810/830
-- read 101 and 102 lots, and the sale reports count the outside stock by them.
SET IDENTITY_INSERT LotStatus ON;
GO
INSERT INTO LotStatus (LotStatus_ID, LotStatus, Outside) VALUES
 (101, N'正常使用', 1), (102, N'暂停待处理', 1), (106, N'零公里或退货合格品', 1), (107, N'零公里退货', 1), (108, N'三包退货', 1);
GO
SET IDENTITY_INSERT LotStatus OFF;
GO

-- The base currency (CID 1) the prices, sales and invoice lines name: the reports show amounts in it, and an
-- invoice's lines are listed joined with Currency (frmCustomer_Invoice Load_CII).
SET IDENTITY_INSERT Currency ON;
GO
INSERT INTO Currency (CID, Currency) VALUES (1, N'人民币');
GO
SET IDENTITY_INSERT Currency OFF;
GO

-- The invoice states a sale's S_Invoice takes (t_sale_value.Update_Real_Invoiced_Status), which the invoice lists name.
INSERT INTO Invoice_Status (IS_ID, Is_status) VALUES (0, N'未开票'), (1, N'部分开票'), (2, N'已开票'), (3, N'过量开票');
GO

-- The parts-book titles a put-away books its incoming entry under (t_DS_Item_Income.In_Title, by how the goods came in:
-- 1 bought from a supplier, 4 returned to the warehouse, 5 made inside the group, 13 any other); the put-away's result
-- screen (frmShowToWarehouseResult, Ac_Book.Get_Box_Send_In) lists the booked boxes joined with Ac_Title.
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Real_IO) VALUES
 (1, N'采购零部件入库', 1, 1), (4, N'供应仓库退回', 1, 1), (5, N'加工直入', 1, 1), (13, N'其他入', 1, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO

-- The parts-book titles an issue books its outgoing entry under (t_PartScanOut: 54 to a production line, 56 to a
-- department); the issue's result screen (frmShowToWarehouseResult, Ac_Book.Get_Box_Iss) lists them joined with Ac_Title.
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Real_IO) VALUES (54, N'生产线领料', -1, 1), (56, N'部门领料', -1, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO

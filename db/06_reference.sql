-- Rows the code names by number: the sale-office titles, the combined titles, the sale titles, the lot statuses, the base
-- currency, the invoice and payment states.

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

-- The combined titles frmSO's 简单组装 and 分拆 open (Title_Combine.Assemble 17 = 简单装配, Disassemble 18 = 销售产品出库, the
-- cases frmSOSheet_ProductCombine/ProductDesembly fill), each with the titles of its two sheets (Title_ID_0 the goods out,
-- Title_ID_1 the goods in), which the sale reports count as ManuOut (807, 808, 840, 841).
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Entity, Real_IO) VALUES
 (807, N'组装出库', -1, 1, 1), (808, N'组装入库', 1, 1, 1), (840, N'分拆出库', -1, 1, 1), (841, N'分拆入库', 1, 1, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO
SET IDENTITY_INSERT Ac_Title_Combine ON;
GO
INSERT INTO Ac_Title_Combine (ATC_ID, ATC_Name, Title_ID_0, Title_ID_1) VALUES (17, N'简单装配', 807, 808), (18, N'销售产品出库', 840, 841);
GO
SET IDENTITY_INSERT Ac_Title_Combine OFF;
GO

-- The sale titles of Sale_Value, by the names the code gives them (Ac_Title_SV, Ac_Title.Title_No, the 2304 comment of
-- t_sale_value, 客户退货 that 调整过量开票 checks) or, for 2303/2306/2307, of the take-out they sell (802/805, 811, 810):
-- the settlement list joins Ac_Title, and the sale lists show dbo.Get_Title as 科目. 657 is the finished-goods sale out of
-- the product books that the ledgers and deliveries name.
SET IDENTITY_INSERT Ac_Title ON;
GO
INSERT INTO Ac_Title (Ac_Title_ID, Ac_Title, Ac_IO, Real_IO) VALUES
 (2300, N'销售初始化', 1, 0), (2301, N'收货', 1, 0), (2302, N'主营业务收入', 1, 0), (2303, N'配套出库', 1, 0), (2304, N'发货寄存到客户仓库', 1, 0),
 (2305, N'模具费', 1, 0), (2306, N'备品出库', 1, 0), (2307, N'卖售后市场', 1, 0), (2349, N'其它收款', 1, 0), (2350, N'客户退货', -1, 0),
 (2351, N'质量罚金', -1, 0), (2399, N'其它扣款', -1, 0), (657, N'出库', -1, 1);
GO
SET IDENTITY_INSERT Ac_Title OFF;
GO

-- Lot statuses the journals and the stock list name (good, held, customer and spare stock, zero-kilometre and warranty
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

-- The other statuses LotStatus names. Outside=1 for those the sale-office sheets take stock from (810/811/812/830 and
-- the external take-out, 122 the outside book's good stock), so 初始化库存/其它入库 can put stock in under them; the
-- rest are statuses of the parts books.
SET IDENTITY_INSERT LotStatus ON;
GO
INSERT INTO LotStatus (LotStatus_ID, LotStatus, Outside) VALUES
 (109, N'新进暂收', 1), (110, N'良品入库放行', 1), (111, N'暂停使用', 0), (112, N'待返修', 0), (113, N'待报废', 0), (114, N'待退货', 0),
 (116, N'整车正品', 1), (117, N'整车残次', 1), (118, N'NG沙拉', 1), (119, N'备品备件', 0), (121, N'含税抄本', 0),
 (122, N'在外仓库存', 1);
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

-- The functions a permit names (t_FM_Fun.en_Fun), which frmSO checks before the settlement, invoice and report jobs.
SET IDENTITY_INSERT FM_Fun ON;
GO
INSERT INTO FM_Fun (Fun_ID, Fun_Name) VALUES (1, N'月报表'), (2, N'销售办公室'), (3, N'查看销售价格'), (4, N'产品核对'), (5, N'查看发票'),
 (6, N'发票管理'), (7, N'发票标记');
GO
SET IDENTITY_INSERT FM_Fun OFF;
GO

-- The payment states of a sale (Sale_Value.Payed), which the sales open for payment and frmCU_SVP join.
INSERT INTO Cu_Pay_Status (cps_ID, cp_status) VALUES (0, N'未付'), (1, N'部分支付'), (2, N'已付');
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

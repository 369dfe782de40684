-- The dbo functions that the programs' SQL calls, in SQL Server's own dialect, in their plainest
-- working form: what each returns is read from the queries that call it (column aliases, joins).

-- The products of the programs delivered to the customer facilities a warehouse serves
-- (CF_AW -> CF_Base -> CF_Base_Program -> Program -> Pm_PD), with the program's number of each
-- and the facility's order of the program (Cu_Pm.CF_PM_NO, which 项目清单's 项目排序 writes).
CREATE FUNCTION [dbo].[Get_Product_Program_By_AW](@AW_ID int)
RETURNS TABLE
AS
RETURN (
	SELECT CF_AW.CF_ID, Program.Program_ID, Program.Program_Name, Cu_Pm.CF_PM_NO AS CF_PM_No, Pm_PD.No, Pm_PD.Product_ID, Pm_PD.Plan_Include
	FROM CF_AW
	INNER JOIN CF_Base ON CF_Base.CF_ID = CF_AW.CF_ID
	INNER JOIN CF_Base_Program ON CF_Base_Program.CFB_ID = CF_Base.CFB_ID
	INNER JOIN Program ON Program.Program_ID = CF_Base_Program.Program_ID
	INNER JOIN Pm_PD ON Pm_PD.Program_ID = Program.Program_ID
	LEFT JOIN Cu_Pm ON Cu_Pm.CF_ID = CF_AW.CF_ID AND Cu_Pm.Program_ID = Program.Program_ID
	WHERE CF_AW.AW_ID = @AW_ID
)
GO

-- The same for one customer facility.
CREATE FUNCTION [dbo].[Get_Product_Program_By_CF](@CF_ID int)
RETURNS TABLE
AS
RETURN (
	SELECT CF_Base.CF_ID, Program.Program_ID, Program.Program_Name, Pm_PD.CF_PM_No, Pm_PD.No, Pm_PD.Product_ID, Pm_PD.Plan_Include
	FROM CF_Base
	INNER JOIN CF_Base_Program ON CF_Base_Program.CFB_ID = CF_Base.CFB_ID
	INNER JOIN Program ON Program.Program_ID = CF_Base_Program.Program_ID
	INNER JOIN Pm_PD ON Pm_PD.Program_ID = Program.Program_ID
	WHERE CF_Base.CF_ID = @CF_ID
)
GO

-- The components (child item versions) of the active bill of materials of an item version, with
-- the parent version (PIV_ID) each belongs to.
CREATE FUNCTION [dbo].[GS_Get_Bom](@IV_ID int, @Level int)
RETURNS TABLE
AS
RETURN (
	SELECT Abomv.IV_ID AS PIV_ID, Abom.IV_ID AS CIV_ID, Abom.Item_ID AS CItem_ID, Abom.Qty
	FROM Abomv
	INNER JOIN Abom ON Abom.Abv_ID = Abomv.Abv_ID
	WHERE Abomv.IV_ID = @IV_ID AND Abomv.Active = 1
)
GO

-- [出/入库]: the direction of a ledger row.
CREATE FUNCTION [dbo].[get_IO](@Ac_IO int)
RETURNS nvarchar(10)
AS
BEGIN
	RETURN (CASE WHEN @Ac_IO = 1 THEN '入库' WHEN @Ac_IO = -1 THEN '出库' ELSE '' END)
END
GO

-- 科目: the name of an account title.
CREATE FUNCTION [dbo].[Get_Title](@Ac_Title_ID int)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 Ac_Title FROM Ac_Title WHERE Ac_Title_ID = @Ac_Title_ID)
END
GO

-- 批次: the lot number of a lot.
CREATE FUNCTION [dbo].[Get_LotNO](@LotID bigint)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 LotNo FROM Lot WHERE LotID = @LotID)
END
GO

-- 状态: the status name of a lot.
CREATE FUNCTION [dbo].[Get_LotStatus](@LotID bigint)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 LotStatus.LotStatus FROM Lot INNER JOIN LotStatus ON LotStatus.LotStatus_ID = Lot.LotStatus_ID WHERE Lot.LotID = @LotID)
END
GO

-- 版本: the version text of an item version.
CREATE FUNCTION [dbo].[Get_Item_Version](@IV_ID int)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 Item_Version FROM Item_Version WHERE IV_ID = @IV_ID)
END
GO

-- 产成品: item code and version of an item version.
CREATE FUNCTION [dbo].[Get_IV](@IV_ID int)
RETURNS nvarchar(400)
AS
BEGIN
	RETURN (SELECT TOP 1 ISNULL(Item.Item, '') + ' ' + ISNULL(Item_Version.Item_Version, '')
	        FROM Item_Version INNER JOIN Item ON Item.Item_ID = Item_Version.Item_ID
	        WHERE Item_Version.IV_ID = @IV_ID)
END
GO

-- 物料: item code and name.
CREATE FUNCTION [dbo].[Get_Item](@Item_ID int)
RETURNS nvarchar(400)
AS
BEGIN
	RETURN (SELECT TOP 1 ISNULL(Item, '') + ' ' + ISNULL(Item_Name, '') FROM Item WHERE Item_ID = @Item_ID)
END
GO

-- The type name of an item.
CREATE FUNCTION [dbo].[Item_Get_Type](@Item_ID int)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 Item_Type.Item_Type_Name FROM Item INNER JOIN Item_Type ON Item_Type.Item_Type_ID = Item.Item_Type_ID WHERE Item.Item_ID = @Item_ID)
END
GO

-- Good: the share of an item's lot quantity that is in good status (101).
CREATE FUNCTION [dbo].[Get_Item_Good_Pro](@Item_ID int)
RETURNS real
AS
BEGIN
	RETURN (SELECT CASE WHEN SUM(Lot.LotQty) > 0
	                    THEN SUM(CASE WHEN Lot.LotStatus_ID = 101 THEN Lot.LotQty ELSE 0 END) / SUM(Lot.LotQty)
	                    ELSE 0 END
	        FROM Lot INNER JOIN Item_Version ON Item_Version.IV_ID = Lot.IV_ID
	        WHERE Item_Version.Item_ID = @Item_ID)
END
GO

-- 特定项目 / 项目: the name of a program.
CREATE FUNCTION [dbo].[Get_Program_Name](@Program_ID bigint)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 Program_Name FROM Program WHERE Program_ID = @Program_ID)
END
GO

-- 产品: short name, part number and version of a product version.
CREATE FUNCTION [dbo].[Get_PS_Info](@PS_ID int)
RETURNS nvarchar(600)
AS
BEGIN
	RETURN (SELECT TOP 1 ISNULL(Product.Abb, '') + ' ' + ISNULL(Product.Product_PartNo, '') + ' ' + ISNULL(PS_Version.PS_Version, '')
	        FROM PS_Version INNER JOIN Product ON Product.Product_ID = PS_Version.Product_ID
	        WHERE PS_Version.PS_ID = @PS_ID)
END
GO

-- 货物: part number and version of a product version.
CREATE FUNCTION [dbo].[PS_Get_PartNo_V](@PS_ID int)
RETURNS nvarchar(400)
AS
BEGIN
	RETURN (SELECT TOP 1 ISNULL(Product.Product_PartNo, '') + ' ' + ISNULL(PS_Version.PS_Version, '')
	        FROM PS_Version INNER JOIN Product ON Product.Product_ID = PS_Version.Product_ID
	        WHERE PS_Version.PS_ID = @PS_ID)
END
GO

-- Product: short name, part number and Chinese name of a product.
CREATE FUNCTION [dbo].[Get_Product_Info](@Product_ID int)
RETURNS nvarchar(600)
AS
BEGIN
	RETURN (SELECT TOP 1 ISNULL(Abb, '') + ' ' + ISNULL(Product_PartNo, '') + ' ' + ISNULL(Product_Chinese_Name, '')
	        FROM Product WHERE Product_ID = @Product_ID)
END
GO

-- 最新版本: the version text of a product's newest version.
CREATE FUNCTION [dbo].[Get_Product_Version_Latest](@Product_ID int)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 PS_Version FROM PS_Version WHERE Product_ID = @Product_ID ORDER BY PS_ID DESC)
END
GO

-- 销售客户: the customer facilities a product was sold to, comma separated.
CREATE FUNCTION [dbo].[Get_Product_Sale_CF](@Product_ID int)
RETURNS nvarchar(1000)
AS
BEGIN
	RETURN (SELECT STUFF((SELECT ',' + Customer_Facility.CF_Chinese_Name
	                      FROM Customer_Facility
	                      WHERE Customer_Facility.CF_ID IN (SELECT CF_ID FROM Sale_Value WHERE Product_ID = @Product_ID)
	                      ORDER BY Customer_Facility.CF_ID
	                      FOR XML PATH('')), 1, 1, ''))
END
GO

-- 开票: the quantity of a sale that is invoiced.
CREATE FUNCTION [dbo].[SV_Get_Invoiced](@SV_ID bigint)
RETURNS decimal(19, 4)
AS
BEGIN
	RETURN (SELECT ISNULL(SUM(Qty), 0) FROM SV_CII WHERE SV_ID = @SV_ID)
END
GO

-- 发票: whether a purchase has its supplier invoice.
CREATE FUNCTION [dbo].[Get_Invoice_Status](@PV_ID int, @P_Invoice nvarchar(200))
RETURNS nvarchar(20)
AS
BEGIN
	RETURN (CASE WHEN ISNULL(@P_Invoice, '') = '' THEN '未开票' ELSE '已开票' END)
END
GO

-- 发票登记日期: the date the supplier invoice of a purchase was registered.
CREATE FUNCTION [dbo].[Get_Invoice_RecDate](@PV_ID int)
RETURNS datetime
AS
BEGIN
	RETURN (SELECT TOP 1 Supplier_Invoice.Si_RecDate
	        FROM Purchase_Value INNER JOIN Supplier_Invoice ON Supplier_Invoice.Si_No = Purchase_Value.P_Invoice
	        WHERE Purchase_Value.PV_ID = @PV_ID)
END
GO

-- 仓管员: the name of the person who recorded a sheet.
CREATE FUNCTION [dbo].[Get_Warehouse_Person](@SID bigint)
RETURNS nvarchar(200)
AS
BEGIN
	RETURN (SELECT TOP 1 HR.HR_Name FROM Account_Sheet INNER JOIN HR ON HR.HR_ID = Account_Sheet.Recorder WHERE Account_Sheet.SID = @SID)
END
GO

-- Path: the names of a file's folders from the root down, joined by \.
CREATE FUNCTION [dbo].[Get_Full_Path](@FI_ID bigint)
RETURNS nvarchar(2000)
AS
BEGIN
	RETURN (SELECT STUFF((SELECT '\' + P.Name
	                      FROM PFT AS P, PFT AS F
	                      WHERE F.FI_ID = @FI_ID AND F.NodeID.IsDescendantOf(P.NodeID) = 1
	                      ORDER BY P.NodeID.GetLevel()
	                      FOR XML PATH('')), 1, 1, ''))
END
GO

-- PS(@Table): the rows of the parts-list table named @Table. Company.Update_PS_Function rewrites it
-- with one line per PS_Version row (ALTER FUNCTION), so it exists from the start, with no table yet.
CREATE FUNCTION [dbo].[PS](@Table nvarchar(20))
RETURNS @PS TABLE (ID int, ParentRowID int, PIV_ID int, CIV_ID int, Quantity real, OrderID smallint, Remark ntext)
AS
BEGIN
	RETURN
END
GO

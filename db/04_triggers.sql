-- Triggers of the RALDATEC database, in SQL Server's own dialect.

-- Product.Current_PS is the PS_ID of the product's structure version named by Product.Product_Version
-- (the code reads it in joins "Product.Current_PS = PS_Version.PS_ID" and never writes it): kept when a
-- version row is added or changed, and when the product's version changes.
CREATE TRIGGER [dbo].[TR_PS_Version_Current_PS] ON [dbo].[PS_Version] FOR INSERT, UPDATE
AS
BEGIN
	SET NOCOUNT ON
	UPDATE Product SET Current_PS = inserted.PS_ID
	FROM Product INNER JOIN inserted ON inserted.Product_ID = Product.Product_ID
	WHERE inserted.PS_Version = Product.Product_Version
END
GO

CREATE TRIGGER [dbo].[TR_Product_Current_PS] ON [dbo].[Product] FOR INSERT, UPDATE
AS
BEGIN
	SET NOCOUNT ON
	UPDATE Product SET Current_PS = PS_Version.PS_ID
	FROM Product INNER JOIN inserted ON inserted.Product_ID = Product.Product_ID
	INNER JOIN PS_Version ON PS_Version.Product_ID = Product.Product_ID AND PS_Version.PS_Version = Product.Product_Version
END
GO

-- Sale_Value.S_Qty_Invoice is the invoicing state the open-sales lists join with Invoice_Status (the code reads it
-- and never writes it): the state by quantity the code keeps in S_Invoice (Update_Real_Invoiced_Status), kept
-- when a sale is added or changed.
CREATE TRIGGER [dbo].[TR_Sale_Value_S_Qty_Invoice] ON [dbo].[Sale_Value] FOR INSERT, UPDATE
AS
BEGIN
	SET NOCOUNT ON
	UPDATE Sale_Value SET S_Qty_Invoice = inserted.S_Invoice
	FROM Sale_Value INNER JOIN inserted ON inserted.SV_ID = Sale_Value.SV_ID
END
GO

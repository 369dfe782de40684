-- The database shb, whose function Get_KB the file queries call as shb.dbo.Get_KB.
CREATE DATABASE [shb]
GO
USE [shb]
GO
-- KB: a file length in kilobytes.
CREATE FUNCTION [dbo].[Get_KB](@Length bigint)
RETURNS decimal(19, 2)
AS
BEGIN
	RETURN (CONVERT(decimal(19, 2), ISNULL(@Length, 0) / 1024.0))
END
GO
USE [RALDATEC]
GO

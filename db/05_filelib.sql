-- A file library's own database (File_Lib.Db_Name names it; t_PFT and t_FV switch their connection
-- to it): the entries (PFT, NodeID their place in the folder tree), their versions (FV), the
-- versions' thumbnails and contents, and the dbo function the library's search calls.
CREATE DATABASE [RALDATEC_File]
GO
USE [RALDATEC_File]
GO
CREATE TABLE [dbo].[PFT](
	[FI_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[Company_ID] [smallint] NULL,
	[Department_ID] [smallint] NULL,
	[Program_ID] [int] NULL,
	[Folder] [bigint] NULL,
	[FF] [bit] NULL,
	[ShortCut] [bit] NULL,
	[Des_Lib_ID] [bigint] NULL,
	[Des_File] [bigint] NULL,
	[Name] [nvarchar](200) NULL,
	[Ext] [nvarchar](200) NULL,
	[Active_FV] [bigint] NULL,
	[Creater] [int] NULL,
	[CreationTime] [datetime] NULL,
	[ReadScope] [smallint] NULL,
	[ModifyScope] [smallint] NULL,
	[DeleteScope] [smallint] NULL,
	[AccessPassword] [nvarchar](200) NULL,
	[Ref_Count] [smallint] NULL,
	[KeyWord] [nvarchar](200) NULL,
	[Deleted] [bit] NULL,
	[Deleter] [int] NULL,
	[DeleteTime] [datetime] NULL,
	[File_Remark] [nvarchar](200) NULL,
	[Hide] [bit] NULL,
	[NetPath] [nvarchar](200) NULL,
	[F_Hide] [bit] NULL,
	[Old_FI] [bigint] NULL,
	[File_Lib_ID] [int] NULL,
	[NodeID] [hierarchyid] NULL,
	[New_ID] [bigint] NULL,
	[Old_ID] [bigint] NULL,
	[File_Data_Missed] [bit] NULL,
	[Real_Deleted] [bit] NULL,
	[CreaterName] [nvarchar](200) NULL,
	[Shared] [bit] NULL,
	[Limited] [bit] NULL,
	CONSTRAINT [PK_PFT] PRIMARY KEY CLUSTERED ([FI_ID] ASC)
) ON [PRIMARY]
GO
CREATE TABLE [dbo].[FV](
	[FV_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[FI_ID] [bigint] NULL,
	[FV] [int] NULL,
	[UpdateTime] [datetime] NULL,
	[Length] [bigint] NULL,
	[LastAccessTime] [datetime] NULL,
	[OriginalPC] [nvarchar](200) NULL,
	[OriginalPath] [nvarchar](1000) NULL,
	[FV_Remark] [nvarchar](max) NULL,
	[FileDB] [nvarchar](200) NULL,
	[FileHostIP] [nvarchar](200) NULL,
	[OriCreateTime] [datetime] NULL,
	[OriModifyTime] [datetime] NULL,
	[OriAccessTime] [datetime] NULL,
	[OriAttribHide] [bit] NULL,
	[OriAttribReadonly] [bit] NULL,
	[OriAttribArchive] [bit] NULL,
	[OriIP] [nvarchar](200) NULL,
	[OriMac] [nvarchar](200) NULL,
	[Abstract] [nvarchar](max) NULL,
	[Old_FV] [bigint] NULL,
	[File_Lib_ID] [int] NULL,
	[FLS_ID] [bigint] NULL,
	[Small] [bit] NULL,
	[UploaderName] [nvarchar](200) NULL,
	CONSTRAINT [PK_FV] PRIMARY KEY CLUSTERED ([FV_ID] ASC)
) ON [PRIMARY]
GO
-- TN128 / TN256: the version's thumbnails, 128 and 256 pixels (t_FV.Thumbnail128 / Thumbnail256).
CREATE TABLE [dbo].[Thumbnail](
	[FV_ID] [bigint] NULL,
	[TN128] [varbinary](max) NULL,
	[TN256] [varbinary](max) NULL
) ON [PRIMARY]
GO
-- Data: the bytes of a version (t_File_Lib's uploads).
CREATE TABLE [dbo].[FileData](
	[FD_ID] [bigint] IDENTITY(1,1) NOT NULL,
	[FV_ID] [bigint] NULL,
	[Data] [varbinary](max) NULL,
	CONSTRAINT [PK_FileData] PRIMARY KEY CLUSTERED ([FD_ID] ASC)
) ON [PRIMARY]
GO
-- Path: the names of an entry's folders from the root down, joined by \ (t_PFT.Get_Search_SQL).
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
USE [RALDATEC]
GO

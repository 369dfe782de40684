Imports DataControl
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Class t_PFT

    Inherits DataControl.BaseTable


    Public Const c_FI_ID As String = "FI_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Department_ID As String = "Department_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Folder As String = "Folder"
    Public Const c_FF As String = "FF"
    Public Const c_ShortCut As String = "ShortCut"
    Public Const c_Des_Lib_ID As String = "Des_Lib_ID"
    Public Const c_Des_File As String = "Des_File"
    Public Const c_Name As String = "Name"
    Public Const c_Ext As String = "Ext"
    Public Const c_Active_FV As String = "Active_FV"
    Public Const c_Creater As String = "Creater"
    Public Const c_CreationTime As String = "CreationTime"
    Public Const c_ReadScope As String = "ReadScope"
    Public Const c_ModifyScope As String = "ModifyScope"
    Public Const c_DeleteScope As String = "DeleteScope"
    Public Const c_AccessPassword As String = "AccessPassword"
    Public Const c_Ref_Count As String = "Ref_Count"
    Public Const c_KeyWord As String = "KeyWord"
    Public Const c_Deleted As String = "Deleted"
    Public Const c_Deleter As String = "Deleter"
    Public Const c_DeleteTime As String = "DeleteTime"
    Public Const c_File_Remark As String = "File_Remark"
    Public Const c_Hide As String = "Hide"
    Public Const c_NetPath As String = "NetPath"
    Public Const c_F_Hide As String = "F_Hide"
    Public Const c_Old_FI As String = "Old_FI"
    Public Const c_File_Lib_ID As String = "File_Lib_ID"
    Public Const c_NodeID As String = "NodeID"
    Public Const c_New_ID As String = "New_ID"
    Public Const c_Old_ID As String = "Old_ID"
    Public Const c_File_Data_Missed As String = "File_Data_Missed"
    Public Const c_Real_Deleted As String = "Real_Deleted"
    Public Const c_CreaterName As String = "CreaterName"
    Public Const c_Shared As String = "Shared"
    Public Const c_Limited As String = "Limited"
#Region "Field and Other"
    Shared Sub New()
        mCols = New List(Of String) From {
    "fi_id", _
    "company_id", _
    "department_id", _
    "program_id", _
    "folder", _
    "ff", _
    "shortcut", _
    "des_lib_id", _
    "des_file", _
    "name", _
    "ext", _
    "active_fv", _
    "creater", _
    "creationtime", _
    "readscope", _
    "modifyscope", _
    "deletescope", _
    "accesspassword", _
    "ref_count", _
    "keyword", _
    "deleted", _
    "deleter", _
    "deletetime", _
    "file_remark", _
    "hide", _
    "netpath", _
    "f_hide", _
    "old_fi", _
    "file_lib_id", _
    "nodeid", _
    "new_id", _
    "old_id", _
    "file_data_missed", _
    "real_deleted", _
    "creatername", _
    "shared", _
    "limited"
}
    End Sub


    Public Const cl_Field As String = "FI_ID,Company_ID,Department_ID,Program_ID,Folder,FF,ShortCut,Des_Lib_ID,Des_File,Name,Ext,Active_FV,Creater,CreationTime,ReadScope,ModifyScope,DeleteScope,AccessPassword,Ref_Count,KeyWord,Deleted,Deleter,DeleteTime,File_Remark,Hide,NetPath,F_Hide,Old_FI,File_Lib_ID,NodeID,New_ID,Old_ID,File_Data_Missed,Real_Deleted,CreaterName,Shared,Limited"
    Public Const cl_Field_C As String = "FI_ID,Company_ID,Department_ID,Program_ID,Folder,FF,ShortCut,Des_Lib_ID,Des_File,Name,Ext,Active_FV,Creater,CreationTime,ReadScope,ModifyScope,DeleteScope,AccessPassword,Ref_Count,KeyWord,Deleted,Deleter,DeleteTime,File_Remark,Hide,NetPath,F_Hide,Old_FI,File_Lib_ID,NodeID,New_ID,Old_ID,File_Data_Missed,Real_Deleted,CreaterName,Shared,Limited"
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""
    Public Const cl_Field_With_Alias As String = ""
    Public Const cl_Field_Alias As String = ""
    Public Overrides ReadOnly Property s_FDot2() As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C() As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4() As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C() As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10() As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C() As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum() As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C() As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F() As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C() As String
        Get
            Return cl_Field_C
        End Get
    End Property
    Public ReadOnly Property s_Field_With_Alias() As String
        Get
            Return cl_Field_With_Alias
        End Get
    End Property
    Public ReadOnly Property s_Field_Alias() As String
        Get
            Return cl_Field_Alias
        End Get
    End Property
    Private mDefault_ConnectionString As String
    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set
            mDefault_ConnectionString = Value
        End Set
    End Property
    Private mDefault_DataBase As String
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set
            mDefault_DataBase = Value
        End Set
    End Property
    Private mTable As String = "PFT"
    Public Overrides ReadOnly Property Table() As String
        Get
            If mTable = "" Then
                mTable = "PFT"
            End If
            Return mTable
        End Get
    End Property

    Private Shared ReadOnly mIDCol As String = "FI_ID"
    Public Overrides ReadOnly Property IDCol() As String
        Get
            Return mIDCol
        End Get
    End Property

    Private Shared ReadOnly mCols As List(Of String)
    Public Overrides ReadOnly Property Cols() As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_PFT)
        Return mCols(index)
    End Function

    Public Sub SetUserDefineTable(UserDefineTableName As String)
        mTable = UserDefineTableName
    End Sub




#Region "Alias"
    Public Overrides Sub IniFieldAlias()
    End Sub

#End Region

#End Region
    Public Property f_FI_ID As Long
        Get
            Return GetValue(c_FI_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_FI_ID, value)
            NewDirtyCol(c_FI_ID)
        End Set
    End Property


    Public Property f_Company_ID As Short
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal value As Short)
            SetValue(c_Company_ID, value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property


    Public Property f_Department_ID As Short
        Get
            Return GetValue(c_Department_ID)
        End Get
        Set(ByVal value As Short)
            SetValue(c_Department_ID, value)
            NewDirtyCol(c_Department_ID)
        End Set
    End Property


    Public Property f_Program_ID As Integer
        Get
            Return GetValue(c_Program_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Program_ID, value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property


    Public Property f_Folder As Long
        Get
            Return GetValue(c_Folder)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Folder, value)
            NewDirtyCol(c_Folder)
        End Set
    End Property


    Public Property f_FF As Boolean
        Get
            Return GetValue(c_FF)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_FF, value)
            NewDirtyCol(c_FF)
        End Set
    End Property


    Public Property f_ShortCut As Boolean
        Get
            Return GetValue(c_ShortCut)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_ShortCut, value)
            NewDirtyCol(c_ShortCut)
        End Set
    End Property


    Public Property f_Des_Lib_ID As Long
        Get
            Return GetValue(c_Des_Lib_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Des_Lib_ID, value)
            NewDirtyCol(c_Des_Lib_ID)
        End Set
    End Property


    Public Property f_Des_File As Long
        Get
            Return GetValue(c_Des_File)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Des_File, value)
            NewDirtyCol(c_Des_File)
        End Set
    End Property


    Public Property f_Name As String
        Get
            Return GetValue(c_Name)
        End Get
        Set(ByVal value As String)
            SetValue(c_Name, value)
            NewDirtyCol(c_Name)
        End Set
    End Property


    Public Property f_Ext As String
        Get
            Return GetValue(c_Ext)
        End Get
        Set(ByVal value As String)
            SetValue(c_Ext, value)
            NewDirtyCol(c_Ext)
        End Set
    End Property


    Public Property f_Active_FV As Long
        Get
            Return GetValue(c_Active_FV)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Active_FV, value)
            NewDirtyCol(c_Active_FV)
        End Set
    End Property


    Public Property f_Creater As Integer
        Get
            Return GetValue(c_Creater)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Creater, value)
            NewDirtyCol(c_Creater)
        End Set
    End Property


    Public Property f_CreationTime As DateTime
        Get
            Return GetValue(c_CreationTime)
        End Get
        Set(ByVal value As DateTime)
            SetValue(c_CreationTime, value)
            NewDirtyCol(c_CreationTime)
        End Set
    End Property


    Public Property f_ReadScope As Short
        Get
            Return GetValue(c_ReadScope)
        End Get
        Set(ByVal value As Short)
            SetValue(c_ReadScope, value)
            NewDirtyCol(c_ReadScope)
        End Set
    End Property


    Public Property f_ModifyScope As Short
        Get
            Return GetValue(c_ModifyScope)
        End Get
        Set(ByVal value As Short)
            SetValue(c_ModifyScope, value)
            NewDirtyCol(c_ModifyScope)
        End Set
    End Property


    Public Property f_DeleteScope As Short
        Get
            Return GetValue(c_DeleteScope)
        End Get
        Set(ByVal value As Short)
            SetValue(c_DeleteScope, value)
            NewDirtyCol(c_DeleteScope)
        End Set
    End Property


    Public Property f_AccessPassword As String
        Get
            Return GetValue(c_AccessPassword)
        End Get
        Set(ByVal value As String)
            SetValue(c_AccessPassword, value)
            NewDirtyCol(c_AccessPassword)
        End Set
    End Property


    Public Property f_Ref_Count As Short
        Get
            Return GetValue(c_Ref_Count)
        End Get
        Set(ByVal value As Short)
            SetValue(c_Ref_Count, value)
            NewDirtyCol(c_Ref_Count)
        End Set
    End Property


    Public Property f_KeyWord As String
        Get
            Return GetValue(c_KeyWord)
        End Get
        Set(ByVal value As String)
            SetValue(c_KeyWord, value)
            NewDirtyCol(c_KeyWord)
        End Set
    End Property


    Public Property f_Deleted As Boolean
        Get
            Return GetValue(c_Deleted)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Deleted, value)
            NewDirtyCol(c_Deleted)
        End Set
    End Property


    Public Property f_Deleter As Integer
        Get
            Return GetValue(c_Deleter)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Deleter, value)
            NewDirtyCol(c_Deleter)
        End Set
    End Property


    Public Property f_DeleteTime As DateTime
        Get
            Return GetValue(c_DeleteTime)
        End Get
        Set(ByVal value As DateTime)
            SetValue(c_DeleteTime, value)
            NewDirtyCol(c_DeleteTime)
        End Set
    End Property


    Public Property f_File_Remark As String
        Get
            Return GetValue(c_File_Remark)
        End Get
        Set(ByVal value As String)
            SetValue(c_File_Remark, value)
            NewDirtyCol(c_File_Remark)
        End Set
    End Property


    Public Property f_Hide As Boolean
        Get
            Return GetValue(c_Hide)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Hide, value)
            NewDirtyCol(c_Hide)
        End Set
    End Property


    Public Property f_NetPath As String
        Get
            Return GetValue(c_NetPath)
        End Get
        Set(ByVal value As String)
            SetValue(c_NetPath, value)
            NewDirtyCol(c_NetPath)
        End Set
    End Property


    Public Property f_F_Hide As Boolean
        Get
            Return GetValue(c_F_Hide)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_F_Hide, value)
            NewDirtyCol(c_F_Hide)
        End Set
    End Property


    Public Property f_Old_FI As Long
        Get
            Return GetValue(c_Old_FI)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Old_FI, value)
            NewDirtyCol(c_Old_FI)
        End Set
    End Property


    Public Property f_File_Lib_ID As Integer
        Get
            Return GetValue(c_File_Lib_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_File_Lib_ID, value)
            NewDirtyCol(c_File_Lib_ID)
        End Set
    End Property


    Public Property f_NodeID As Microsoft.SqlServer.Types.SqlHierarchyId
        Get
            Dim v = GetValue(c_NodeID)
            If v Is Nothing Then
                Return Nothing
            End If
            ' A node read as bytes (hierarchyid in its binary form) is turned back into the node.
            If TypeOf v Is Byte() Then Dim h As New Microsoft.SqlServer.Types.SqlHierarchyId : h.Read(New IO.BinaryReader(New IO.MemoryStream(CType(v, Byte())))) : Return h
            Return v
        End Get
        Set(ByVal value As Microsoft.SqlServer.Types.SqlHierarchyId)
            SetValue(c_NodeID, value)
            NewDirtyCol(c_NodeID)
        End Set
    End Property


    Public Property f_New_ID As Long
        Get
            Return GetValue(c_New_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_New_ID, value)
            NewDirtyCol(c_New_ID)
        End Set
    End Property


    Public Property f_Old_ID As Long
        Get
            Return GetValue(c_Old_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_Old_ID, value)
            NewDirtyCol(c_Old_ID)
        End Set
    End Property


    Public Property f_File_Data_Missed As Boolean
        Get
            Return GetValue(c_File_Data_Missed)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_File_Data_Missed, value)
            NewDirtyCol(c_File_Data_Missed)
        End Set
    End Property


    Public Property f_Real_Deleted As Boolean
        Get
            Return GetValue(c_Real_Deleted)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Real_Deleted, value)
            NewDirtyCol(c_Real_Deleted)
        End Set
    End Property


    Public Property f_CreaterName As String
        Get
            Return GetValue(c_CreaterName)
        End Get
        Set(ByVal value As String)
            SetValue(c_CreaterName, value)
            NewDirtyCol(c_CreaterName)
        End Set
    End Property


    Public Property f_Shared As Boolean
        Get
            Return GetValue(c_Shared)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Shared, value)
            NewDirtyCol(c_Shared)
        End Set
    End Property


    Public Property f_Limited As Boolean
        Get
            Return GetValue(c_Limited)
        End Get
        Set(ByVal value As Boolean)
            SetValue(c_Limited, value)
            NewDirtyCol(c_Limited)
        End Set
    End Property

End Class

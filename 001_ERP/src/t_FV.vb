' Maps one row of the file-version table to an object that holds the column values, the file
' library it belongs to and its storage area. Two constructors build a new version, either from a
' file on disk or from an existing version. Each one fills the descriptive columns, marks files of
' at least one MiB as not small, points the connection at the owning library's database, picks a
' storage through Ini_Storage and attaches itself to the given t_PFT as its FV; Insert then writes
' the row through an Op and keeps the returned ID. Column names are kept in three places: the c_
' constants, the lowercase mCols list and the en_FV enum. GetColName, FS, the Update overloads and
' the serialization constructor all depend on the list and the enum staying in the same order.
' Other helpers copy values between the object and WinForms controls or a FlexGrid, and load lists
' and dictionaries of versions by query.
Imports System.Data.SqlClient
Imports DataControl
''' <summary>
''' 文件版本表
''' </summary>
<Serializable()> _
Public Class t_FV
    Inherits DataControl.BaseTable

#Region "构造函数"
    ''' <summary>
    ''' Loads an existing version through a given library rather than the default connection. The
    ''' library is stored first so FileLib and Insert use it without a lookup.
    ''' </summary>
    Public Sub New(FLib As t_File_Lib, FV_ID As Int64)
        _FL = FLib
        ' Connection and database are switched to the library's own database before the row is
        ' read, so later base-class calls made with the defaults reach the same database.
        Me.Default_ConnectionString = DC.Get_Connection_DB_String(FLib.f_Db_Name)
        Me.Default_DataBase = FLib.f_Db_Name
        ' The query is built from Table and IDCol. With the default table and an ID of 42 it
        ' becomes "Select * From FV Where fv_id=42", because IDCol is the c_FV_ID constant.
        Dim dr = FLib.GetRow("Select * From " & Me.Table & " Where " & Me.IDCol & "=" & FV_ID)
        MyBase.FillObject_ByDataRow(dr)
    End Sub


    ''' <summary>
    ''' 第一次保存，至物理磁盘的文件，生成版本
    ''' </summary>
    Public Sub New(PFT As t_PFT, FV As Int16, OriFi As System.IO.FileInfo, Abstract As String)
        ' Builds the first version record for a file read from disk. Timestamps, size and the
        ' hidden, read-only and archive flags come from the FileInfo; IP, Mac and uploader name
        ' come from theRole; and the machine name comes from My.Computer. One captured time n is
        ' used for both UpdateTime and LastAccessTime so the two are equal on creation.
        Dim n As DateTime = DC.Get_Db_Now_ByLocal()
        f_FI_ID = PFT.f_FI_ID
        f_FV = FV
        f_UpdateTime = n
        f_Length = OriFi.Length
        f_LastAccessTime = n
        f_OriIP = theRole.IP
        f_OriMac = theRole.Mac
        f_OriginalPC = My.Computer.Name
        f_OriginalPath = OriFi.FullName
        f_OriCreateTime = OriFi.CreationTime
        f_OriModifyTime = OriFi.LastWriteTime
        f_OriAccessTime = OriFi.LastAccessTime
        ' The Hidden and Archive flags are tested by masking Attributes, since FileInfo has no
        ' dedicated property for them. A nonzero result means the flag is set.
        f_OriAttribHide = (OriFi.Attributes And IO.FileAttributes.Hidden) <> 0
        f_OriAttribReadonly = OriFi.IsReadOnly
        f_OriAttribArchive = (OriFi.Attributes And IO.FileAttributes.Archive) <> 0
        f_Abstract = Abstract
        f_UploaderName = theRole.HR_Name
        f_File_Lib_ID = PFT.f_File_Lib_ID
        ' _FL must be assigned here, before the connection lines below read _FL.f_Db_Name.
        _FL = PFT.File_Lib
        ' A file of 1048576 bytes or more is marked not small, and anything below is small. For
        ' example, 1048575 bytes gives f_Small = True and 1048576 gives False.
        If f_Length >= OneMB Then
            f_Small = False
        Else
            f_Small = True
        End If

        Me.Default_ConnectionString = DC.Get_Connection_DB_String(_FL.f_Db_Name)
        Me.Default_DataBase = _FL.f_Db_Name

        ' Storage is chosen only after f_File_Lib_ID and _FL are set. Ini_Storage reads the
        ' library through PFT.File_Lib, so it does not depend on this object's connection.
        Ini_Storage(PFT)

        ' Links the new version back into the PFT as its current FV; the row itself is not written
        ' here.
        PFT.FV = Me
    End Sub

    ''' <summary>
    ''' Picks the library storage area that matches the uploader's IP and records its ID in
    ''' f_FLS_ID. The IP comes from theRole when it exists, otherwise from EU.GetMyIP2.
    ''' </summary>
    Public Sub Ini_Storage(PFT As t_PFT)
        '文件根据上传者的IP，是保存到与之一致的FileStorage上(应用于局域网内的文件上传)
        Dim IP As String
        If theRole Is Nothing Then
            IP = EU.GetMyIP2
        Else
            IP = theRole.IP
        End If
        ' Assigning through the File_Lib_Storage setter fills _FLS directly, so the getter will
        ' not reload it by ID later.
        File_Lib_Storage = PFT.File_Lib.GetFileLibStorage(IP)

        ' When GetFileLibStorage returns Nothing, f_FLS_ID keeps whatever value it already had,
        ' and File_Lib_Storage stays Nothing.
        If File_Lib_Storage Is Nothing = False Then
            f_FLS_ID = File_Lib_Storage.f_FLS_ID
        End If
    End Sub

    ''' <summary>
    ''' 直接保存数据库的文件，基于源FV生成新FV放入新PFT
    ''' </summary>
    Public Sub New(PFT As t_PFT, FV As Int16, SourceFV As t_FV)
        ' Builds a new version inside a new PFT by copying size, original path, original
        ' timestamps, attribute flags and abstract from SourceFV. Update time, last access time,
        ' IP, Mac, machine name and uploader name are taken fresh, as in the disk-based
        ' constructor.
        Dim n As DateTime = DC.Get_Db_Now_ByLocal()
        f_FI_ID = PFT.f_FI_ID
        f_FV = FV
        f_UpdateTime = n
        f_Length = SourceFV.f_Length
        f_LastAccessTime = n
        f_OriIP = theRole.IP
        f_OriMac = theRole.Mac
        f_OriginalPC = My.Computer.Name
        f_OriginalPath = SourceFV.f_OriginalPath
        f_OriCreateTime = SourceFV.f_OriCreateTime
        f_OriModifyTime = SourceFV.f_OriModifyTime
        f_OriAccessTime = SourceFV.f_OriAccessTime
        f_OriAttribHide = SourceFV.f_OriAttribHide
        f_OriAttribReadonly = SourceFV.f_OriAttribReadonly
        f_OriAttribArchive = SourceFV.f_OriAttribArchive
        f_Abstract = SourceFV.f_Abstract
        f_File_Lib_ID = PFT.f_File_Lib_ID
        _FL = PFT.File_Lib
        f_UploaderName = theRole.HR_Name
        ' Uses the same one-MiB threshold as the disk-based constructor, so a copied version gets
        ' the same Small flag as its source whenever the lengths match.
        If f_Length >= OneMB Then
            f_Small = False
        Else
            f_Small = True
        End If

        Me.Default_ConnectionString = DC.Get_Connection_DB_String(_FL.f_Db_Name)
        Me.Default_DataBase = _FL.f_Db_Name

        Ini_Storage(PFT)

        PFT.FV = Me
    End Sub

    ''' <summary>
    ''' Inserts all columns except the ID through the caller's Op into _FL's database and stores the
    ''' returned value as IDValue. _FL must already be set, either by one of the library-aware
    ''' constructors or by the FileLib setter, because the field is read directly here.
    ''' </summary>
    Public Overloads Sub Insert(mop As DataControl.Op)
        IDValue = mop.Insert(Table, DC.LinkUpString(Cols, IDCol), ValueToArrayExceptIDCol(), IDCol, _FL.f_Db_Name)
    End Sub

#End Region

#Region "缩略图"
    ''' <summary>
    ''' One MiB in bytes (1024 × 1024); the boundary between small and large versions.
    ''' </summary>
    Const OneMB As Long = 1048576
    Dim _FL As t_File_Lib
    Dim _FLS As t_File_lib_Storage
    Private mThumbnail256 As Image
    Private mThumbnail128 As Image

    ''' <summary>
    ''' Resolves the owning library lazily. It first looks in the shared library cache when that
    ''' cache is loaded, then falls back to constructing t_File_Lib from f_File_Lib_ID. The result
    ''' is kept in _FL.
    ''' </summary>
    Public Property FileLib As t_File_Lib
        Get
            If _FL Is Nothing And ERP_RALDATEC.FileLibs Is Nothing = False Then
                _FL = ERP_RALDATEC.Get_File_Lib(f_File_Lib_ID)
            End If
            If _FL Is Nothing Then
                _FL = New t_File_Lib(f_File_Lib_ID)
            End If
            Return _FL
        End Get
        Set(value As t_File_Lib)
            _FL = value
        End Set
    End Property

    ''' <summary>
    ''' 创建FV时，会初始化
    ''' </summary>
    Public Property File_Lib_Storage() As t_File_lib_Storage
        Get
            ' Loads the storage by ID only when none is cached and f_FLS_ID is positive. With
            ' f_FLS_ID = 0 the getter returns Nothing.
            If _FLS Is Nothing And f_FLS_ID > 0 Then
                _FLS = New t_File_lib_Storage(f_FLS_ID)
            End If
            Return _FLS
        End Get
        Set(value As t_File_lib_Storage)
            _FLS = value
        End Set
    End Property
    ''' <summary>
    ''' 256缩略图
    ''' </summary>
    Public Property Thumbnail256() As Image
        Get
            ' On first read, fetches the Thumbnail row for this version through FileLib and
            ' decodes both sizes. Reading either property therefore fills both caches with one
            ' query.
            If mThumbnail256 Is Nothing Then
                Dim dr As DataRow = FileLib.GetRow("Select * From Thumbnail Where FV_ID=" & IDValue)
                If dr IsNot Nothing Then
                    ' Each image is decoded in its own Try, so a bad or missing TN128 value does
                    ' not prevent TN256 from loading, and the reverse.
                    Try
                        mThumbnail128 = AA.ImageFromBytes(dr("TN128"))
                    Catch ex As Exception

                    End Try
                    Try
                        mThumbnail256 = AA.ImageFromBytes(dr("TN256"))
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' If no Thumbnail row exists, both caches stay Nothing, and every later read queries
            ' again.
            Return mThumbnail256
        End Get
        Set(value As Image)
            ' Replaces only the cached image; nothing is written to the Thumbnail table.
            mThumbnail256 = value
        End Set
    End Property

    ''' <summary>
    ''' 128缩略图
    ''' </summary>
    Public Property Thumbnail128() As Image
        Get
            ' Mirrors Thumbnail256: the same query fills both cached images the first time either
            ' one is requested.
            If mThumbnail128 Is Nothing Then
                Dim dr As DataRow = FileLib.GetRow("Select * From Thumbnail Where FV_ID=" & IDValue)
                If dr IsNot Nothing Then
                    Try
                        mThumbnail128 = AA.ImageFromBytes(dr("TN128"))
                    Catch ex As Exception

                    End Try
                    Try
                        mThumbnail256 = AA.ImageFromBytes(dr("TN256"))
                    Catch ex As Exception

                    End Try
                End If
            End If
            Return mThumbnail128
        End Get
        Set(value As Image)
            mThumbnail128 = value
        End Set
    End Property

#End Region

#Region "固定代码"
    ''' <summary>
    ''' The Dot, Sum and alias properties return empty constants because no column of this table
    ''' falls into those categories.
    ''' </summary>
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

    ''' <summary>
    ''' Lists every column in the same order as mCols and en_FV; cl_Field_C below is identical.
    ''' </summary>
    Public Const cl_Field As String = c_FV_ID & "," & c_FI_ID & "," & c_FV & "," & c_UpdateTime & "," & c_Length & "," & c_LastAccessTime & "," & c_OriginalPC & "," & c_OriginalPath & "," & c_FV_Remark & "," & c_FileDB & "," & c_FileHostIP & "," & c_OriCreateTime & "," & c_OriModifyTime & "," & c_OriAccessTime & "," & c_OriAttribHide & "," & c_OriAttribReadonly & "," & c_OriAttribArchive & "," & c_OriIP & "," & c_OriMac & "," & c_Abstract & "," & c_Old_FV & "," & c_File_Lib_ID & "," & c_FLS_ID & "," & c_Small & "," & c_UploaderName
    Public Const cl_Field_C As String = c_FV_ID & "," & c_FI_ID & "," & c_FV & "," & c_UpdateTime & "," & c_Length & "," & c_LastAccessTime & "," & c_OriginalPC & "," & c_OriginalPath & "," & c_FV_Remark & "," & c_FileDB & "," & c_FileHostIP & "," & c_OriCreateTime & "," & c_OriModifyTime & "," & c_OriAccessTime & "," & c_OriAttribHide & "," & c_OriAttribReadonly & "," & c_OriAttribArchive & "," & c_OriIP & "," & c_OriMac & "," & c_Abstract & "," & c_Old_FV & "," & c_File_Lib_ID & "," & c_FLS_ID & "," & c_Small & "," & c_UploaderName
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

    Dim mDefault_ConnectionString As String
    ''' <summary>
    ''' Held per instance. Only the library-aware constructors set it; other constructors leave it
    ''' at its default.
    ''' </summary>
    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(value As String)
            mDefault_ConnectionString = value
        End Set
    End Property

    Dim mDefault_DataBase As String
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(value As String)
            mDefault_DataBase = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the c_FV table name. SetUserDefineTable and the table-name constructors replace
    ''' it.
    ''' </summary>
    Dim mTable As String = c_FV
    Public Overrides ReadOnly Property Table() As String
        Get
            ' An emptied name falls back to the default table, so Table never returns an empty
            ' string.
            If mTable = "" Then
                mTable = c_FV
            End If
            Return mTable
        End Get
    End Property

    Private Shared ReadOnly mIDCol As String = c_FV_ID
    Public Overrides ReadOnly Property IDCol() As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' Column names in lowercase, in exactly the en_FV order. GetColName indexes this list by enum
    ''' value, and the serialization constructor matches property names against it.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)({"fv_id", "fi_id", "fv", "updatetime", "length", "lastaccesstime", "originalpc", "originalpath", "fv_remark", "filedb", "filehostip", "oricreatetime", "orimodifytime", "oriaccesstime", "oriattribhide", "oriattribreadonly", "oriattribarchive", "oriip", "orimac", "abstract", "old_fv", "file_lib_id", "fls_id", "small", "uploadername"})
    Public Overrides ReadOnly Property Cols() As System.Collections.Generic.List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Converts an en_FV value to its column name by position. For example, e_Length is 4, and
    ''' Cols(4) is "length".
    ''' </summary>
    Public Function GetColName(index As en_FV)
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Redirects this instance to another table with the same columns. The change affects every
    ''' later call that reads Table.
    ''' </summary>
    Public Sub SetUserDefineTable(UserDefineTableName As String)
        mTable = UserDefineTableName
    End Sub

    ''' <summary>
    ''' Left empty: this table defines no field aliases, matching the empty alias constants.
    ''' </summary>
    Public Overrides Sub IniFieldAlias()
    End Sub

#End Region

#Region "字段映射"
    ''' <summary>
    ''' Column-name constants used by every f_ property; each property reads and writes through its
    ''' own constant.
    ''' </summary>
    Public Const c_FV_ID As String = "FV_ID"
    Public Const c_FI_ID As String = "FI_ID"
    Public Const c_FV As String = "FV"
    Public Const c_UpdateTime As String = "UpdateTime"
    Public Const c_Length As String = "Length"
    Public Const c_LastAccessTime As String = "LastAccessTime"
    Public Const c_OriginalPC As String = "OriginalPC"
    Public Const c_OriginalPath As String = "OriginalPath"
    Public Const c_FV_Remark As String = "FV_Remark"
    Public Const c_FileDB As String = "FileDB"
    Public Const c_FileHostIP As String = "FileHostIP"
    Public Const c_OriCreateTime As String = "OriCreateTime"
    Public Const c_OriModifyTime As String = "OriModifyTime"
    Public Const c_OriAccessTime As String = "OriAccessTime"
    Public Const c_OriAttribHide As String = "OriAttribHide"
    Public Const c_OriAttribReadonly As String = "OriAttribReadonly"
    Public Const c_OriAttribArchive As String = "OriAttribArchive"
    Public Const c_OriIP As String = "OriIP"
    Public Const c_OriMac As String = "OriMac"
    Public Const c_Abstract As String = "Abstract"
    Public Const c_Old_FV As String = "Old_FV"
    Public Const c_File_Lib_ID As String = "File_Lib_ID"
    Public Const c_FLS_ID As String = "FLS_ID"
    Public Const c_Small As String = "Small"
    Public Const c_UploaderName As String = "UploaderName"
    ''' <summary>
    ''' Member order must match mCols, because each member's integer value is used as an index into
    ''' that list.
    ''' </summary>
    Public Enum en_FV
        e_FV_ID
        e_FI_ID
        e_FV
        e_UpdateTime
        e_Length
        e_LastAccessTime
        e_OriginalPC
        e_OriginalPath
        e_FV_Remark
        e_FileDB
        e_FileHostIP
        e_OriCreateTime
        e_OriModifyTime
        e_OriAccessTime
        e_OriAttribHide
        e_OriAttribReadonly
        e_OriAttribArchive
        e_OriIP
        e_OriMac
        e_Abstract
        e_Old_FV
        e_File_Lib_ID
        e_FLS_ID
        e_Small
        e_UploaderName
    End Enum

    ''' <summary>
    ''' 文件版本ID
    ''' </summary>
    Public Property f_FV_ID() As Int64
        Get
            ' Each f_ property follows the same pattern: the getter reads GetValue with the column
            ' constant, and the setter calls SetValue and then NewDirtyCol with that same
            ' constant.
            Return GetValue(c_FV_ID)
        End Get
        Set(value As Int64)
            SetValue(c_FV_ID, value)
            NewDirtyCol(c_FV_ID)
        End Set
    End Property
    ''' <summary>
    ''' 文件信息ID
    ''' </summary>
    Public Property f_FI_ID() As Int64
        Get
            Return GetValue(c_FI_ID)
        End Get
        Set(value As Int64)
            SetValue(c_FI_ID, value)
            NewDirtyCol(c_FI_ID)
        End Set
    End Property
    ''' <summary>
    ''' 第n次修改
    ''' </summary>
    Public Property f_FV() As Int32
        Get
            Return GetValue(c_FV)
        End Get
        Set(value As Int32)
            SetValue(c_FV, value)
            NewDirtyCol(c_FV)
        End Set
    End Property
    ''' <summary>
    ''' 最后一次修改时间
    ''' </summary>
    Public Property f_UpdateTime() As DateTime
        Get
            Return GetValue(c_UpdateTime)
        End Get
        Set(value As DateTime)
            SetValue(c_UpdateTime, value)
            NewDirtyCol(c_UpdateTime)
        End Set
    End Property
    ''' <summary>
    ''' 文件大小
    ''' </summary>
    Public Property f_Length() As Int64
        Get
            Return GetValue(c_Length)
        End Get
        Set(value As Int64)
            SetValue(c_Length, value)
            NewDirtyCol(c_Length)
        End Set
    End Property
    ''' <summary>
    ''' 最后一次取出时间
    ''' </summary>
    Public Property f_LastAccessTime() As DateTime
        Get
            Return GetValue(c_LastAccessTime)
        End Get
        Set(value As DateTime)
            SetValue(c_LastAccessTime, value)
            NewDirtyCol(c_LastAccessTime)
        End Set
    End Property
    ''' <summary>
    ''' 更新者机器名
    ''' </summary>
    Public Property f_OriginalPC() As String
        Get
            Return GetValue(c_OriginalPC)
        End Get
        Set(value As String)
            SetValue(c_OriginalPC, value)
            NewDirtyCol(c_OriginalPC)
        End Set
    End Property
    ''' <summary>
    ''' 更新者操作路径
    ''' </summary>
    Public Property f_OriginalPath() As String
        Get
            Return GetValue(c_OriginalPath)
        End Get
        Set(value As String)
            SetValue(c_OriginalPath, value)
            NewDirtyCol(c_OriginalPath)
        End Set
    End Property
    ''' <summary>
    ''' 文件版本描述
    ''' </summary>
    Public Property f_FV_Remark() As String
        Get
            Return GetValue(c_FV_Remark)
        End Get
        Set(value As String)
            SetValue(c_FV_Remark, value)
            NewDirtyCol(c_FV_Remark)
        End Set
    End Property
    ''' <summary>
    ''' 文件所在数据库名称
    ''' </summary>
    Public Property f_FileDB() As String
        Get
            Return GetValue(c_FileDB)
        End Get
        Set(value As String)
            SetValue(c_FileDB, value)
            NewDirtyCol(c_FileDB)
        End Set
    End Property
    ''' <summary>
    ''' 文件所在服务器IP
    ''' </summary>
    Public Property f_FileHostIP() As String
        Get
            Return GetValue(c_FileHostIP)
        End Get
        Set(value As String)
            SetValue(c_FileHostIP, value)
            NewDirtyCol(c_FileHostIP)
        End Set
    End Property
    ''' <summary>
    ''' 创建时间
    ''' </summary>
    Public Property f_OriCreateTime() As DateTime
        Get
            Return GetValue(c_OriCreateTime)
        End Get
        Set(value As DateTime)
            SetValue(c_OriCreateTime, value)
            NewDirtyCol(c_OriCreateTime)
        End Set
    End Property
    ''' <summary>
    ''' 最后一次修改：created
    ''' </summary>
    Public Property f_OriModifyTime() As DateTime
        Get
            Return GetValue(c_OriModifyTime)
        End Get
        Set(value As DateTime)
            SetValue(c_OriModifyTime, value)
            NewDirtyCol(c_OriModifyTime)
        End Set
    End Property
    ''' <summary>
    ''' 最后一次查看：last opened 
    ''' </summary>
    Public Property f_OriAccessTime() As DateTime
        Get
            Return GetValue(c_OriAccessTime)
        End Get
        Set(value As DateTime)
            SetValue(c_OriAccessTime, value)
            NewDirtyCol(c_OriAccessTime)
        End Set
    End Property
    ''' <summary>
    ''' 隐藏
    ''' </summary>
    Public Property f_OriAttribHide() As Boolean
        Get
            Return GetValue(c_OriAttribHide)
        End Get
        Set(value As Boolean)
            SetValue(c_OriAttribHide, value)
            NewDirtyCol(c_OriAttribHide)
        End Set
    End Property
    ''' <summary>
    ''' 只读
    ''' </summary>
    Public Property f_OriAttribReadonly() As Boolean
        Get
            Return GetValue(c_OriAttribReadonly)
        End Get
        Set(value As Boolean)
            SetValue(c_OriAttribReadonly, value)
            NewDirtyCol(c_OriAttribReadonly)
        End Set
    End Property
    ''' <summary>
    ''' 存档
    ''' </summary>
    Public Property f_OriAttribArchive() As Boolean
        Get
            Return GetValue(c_OriAttribArchive)
        End Get
        Set(value As Boolean)
            SetValue(c_OriAttribArchive, value)
            NewDirtyCol(c_OriAttribArchive)
        End Set
    End Property
    ''' <summary>
    ''' IP
    ''' </summary>
    Public Property f_OriIP() As String
        Get
            Return GetValue(c_OriIP)
        End Get
        Set(value As String)
            SetValue(c_OriIP, value)
            NewDirtyCol(c_OriIP)
        End Set
    End Property
    ''' <summary>
    ''' Mac
    ''' </summary>
    Public Property f_OriMac() As String
        Get
            Return GetValue(c_OriMac)
        End Get
        Set(value As String)
            SetValue(c_OriMac, value)
            NewDirtyCol(c_OriMac)
        End Set
    End Property
    ''' <summary>
    ''' 文件版本摘要
    ''' </summary>
    Public Property f_Abstract() As String
        Get
            Return GetValue(c_Abstract)
        End Get
        Set(value As String)
            SetValue(c_Abstract, value)
            NewDirtyCol(c_Abstract)
        End Set
    End Property
    ''' <summary>
    ''' 之前的数据表，版本会对不上。用于提取
    ''' </summary>
    Public Property f_Old_FV() As Int64
        Get
            Return GetValue(c_Old_FV)
        End Get
        Set(value As Int64)
            SetValue(c_Old_FV, value)
            NewDirtyCol(c_Old_FV)
        End Set
    End Property
    Public Property f_File_Lib_ID() As Int32
        Get
            Return GetValue(c_File_Lib_ID)
        End Get
        Set(value As Int32)
            SetValue(c_File_Lib_ID, value)
            NewDirtyCol(c_File_Lib_ID)
        End Set
    End Property
    ''' <summary>
    ''' 文件存储区ID
    ''' </summary>
    Public Property f_FLS_ID() As Int64
        Get
            Return GetValue(c_FLS_ID)
        End Get
        Set(value As Int64)
            SetValue(c_FLS_ID, value)
            NewDirtyCol(c_FLS_ID)
        End Set
    End Property
    ''' <summary>
    ''' 小文件，存入数据库
    ''' </summary>
    Public Property f_Small() As Boolean
        Get
            Return GetValue(c_Small)
        End Get
        Set(value As Boolean)
            SetValue(c_Small, value)
            NewDirtyCol(c_Small)
        End Set
    End Property
    ''' <summary>
    ''' 上传人
    ''' </summary>
    Public Property f_UploaderName() As String
        Get
            Return GetValue(c_UploaderName)
        End Get
        Set(value As String)
            SetValue(c_UploaderName, value)
            NewDirtyCol(c_UploaderName)
        End Set
    End Property

    ''' <summary>
    ''' Assigns several columns at once from parallel arrays. If the lengths differ, it throws
    ''' before anything is set.
    ''' </summary>
    Public Overloads Sub SetValue(F() As en_FV, FV() As Object)
        If F.GetLength(0) <> FV.GetLength(0) Then
            Throw New Exception("赋值列个数与值个数不等。")
        End If
        ' Any exception inside the loop ends it silently. Pairs assigned before the failure keep
        ' their new values, and the rest are not assigned.
        Try
            For i = 0 To F.GetLength(0) - 1
                SetValue(GetColName(F(i)), FV(i))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These overloads turn enum values into column names and pass them to the base Update
    ''' overloads that take a string. For example, Update({e_FV, e_Length}) calls
    ''' Update("fv,length").
    ''' </summary>
    Public Overloads Sub Update(F() As en_FV)
        Update(FS(F))
    End Sub
    Public Overloads Sub Update(T As SqlTransaction, F() As en_FV)
        Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(mop As DataControl.Op, F() As en_FV)
        Update(mop, FS(F))
    End Sub

    ''' <summary>
    ''' Single-column form. It passes GetColName(F) straight through, so Update(e_Abstract) becomes
    ''' Update("abstract").
    ''' </summary>
    Public Overloads Sub Update(F As en_FV)
        Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(T As SqlTransaction, F As en_FV)
        Update(T, GetColName(F))
    End Sub
    Public Overloads Sub Update(mop As DataControl.Op, F As en_FV)
        Update(mop, GetColName(F))
    End Sub

    ''' <summary>
    ''' Joins the column names of the given fields with commas, without spaces. An empty array
    ''' yields "", one element yields its name alone, and {e_FI_ID, e_FV, e_Small} yields
    ''' "fi_id,fv,small".
    ''' </summary>
    Public Function FS(F() As en_FV) As String
        If F.Length = 0 Then
            Return ""
        ElseIf F.Length = 1 Then
            Return GetColName(F(0))
        End If

        Dim s As String = GetColName(F(0))
        For i = 1 To F.Length - 1
            s &= "," & GetColName(F(i))
        Next
        Return s

    End Function

#End Region

#Region "自定义代码"
    ''' <summary>
    ''' Sets every column except the ID from optional arguments. Numeric, string and boolean columns
    ''' are always assigned, so an omitted argument overwrites the column with 0, "" or False.
    ''' </summary>
    Public Sub Fill_All(Optional p_FI_ID As Int64 = 0,
           Optional p_FV As Int32 = 0,
           Optional p_UpdateTime As DateTime = #1/1/1900#,
           Optional p_Length As Int64 = 0,
           Optional p_LastAccessTime As DateTime = #1/1/1900#,
           Optional p_OriginalPC As String = "",
           Optional p_OriginalPath As String = "",
           Optional p_FV_Remark As String = "",
           Optional p_FileDB As String = "",
           Optional p_FileHostIP As String = "",
           Optional p_OriCreateTime As DateTime = #1/1/1900#,
           Optional p_OriModifyTime As DateTime = #1/1/1900#,
           Optional p_OriAccessTime As DateTime = #1/1/1900#,
           Optional p_OriAttribHide As Boolean = False,
           Optional p_OriAttribReadonly As Boolean = False,
           Optional p_OriAttribArchive As Boolean = False,
           Optional p_OriIP As String = "",
           Optional p_OriMac As String = "",
           Optional p_Abstract As String = "",
           Optional p_Old_FV As Int64 = 0,
           Optional p_File_Lib_ID As Int32 = 0,
           Optional p_FLS_ID As Int64 = 0,
           Optional p_Small As Boolean = False,
           Optional p_UploaderName As String = "")

        f_FI_ID = p_FI_ID
        f_FV = p_FV
        ' Date arguments left at their sentinel default are skipped, which leaves those date
        ' columns unchanged; only dates that differ from it are written.
        If p_UpdateTime <> #1/1/1900# Then
            f_UpdateTime = p_UpdateTime
        End If
        f_Length = p_Length
        If p_LastAccessTime <> #1/1/1900# Then
            f_LastAccessTime = p_LastAccessTime
        End If
        f_OriginalPC = p_OriginalPC
        f_OriginalPath = p_OriginalPath
        f_FV_Remark = p_FV_Remark
        f_FileDB = p_FileDB
        f_FileHostIP = p_FileHostIP
        If p_OriCreateTime <> #1/1/1900# Then
            f_OriCreateTime = p_OriCreateTime
        End If
        If p_OriModifyTime <> #1/1/1900# Then
            f_OriModifyTime = p_OriModifyTime
        End If
        If p_OriAccessTime <> #1/1/1900# Then
            f_OriAccessTime = p_OriAccessTime
        End If
        f_OriAttribHide = p_OriAttribHide
        f_OriAttribReadonly = p_OriAttribReadonly
        f_OriAttribArchive = p_OriAttribArchive
        f_OriIP = p_OriIP
        f_OriMac = p_OriMac
        f_Abstract = p_Abstract
        f_Old_FV = p_Old_FV
        f_File_Lib_ID = p_File_Lib_ID
        f_FLS_ID = p_FLS_ID
        f_Small = p_Small
        f_UploaderName = p_UploaderName

    End Sub

    ''' <summary>
    ''' Queries every column filtered by one field and wraps each returned row in a new t_FV. No
    ''' matching rows gives an empty list.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_FV)
        Dim LI As New List(Of t_FV)
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            LI.Add(n)
        Next
        Return LI
    End Function
    ''' <summary>
    ''' Same as the single-value form, but the field is matched against an array of values, which is
    ''' passed to SmartQuery unchanged.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue() As Object) As List(Of t_FV)
        Dim LI As New List(Of t_FV)
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            LI.Add(n)
        Next
        Return LI
    End Function

    ''' <summary>
    ''' Loads the versions whose IDs appear in IDList, in the order the query returns them.
    ''' </summary>
    Public Function ListMe(IDList As List(Of Int64)) As List(Of t_FV)
        Dim LI As New List(Of t_FV)
        Dim dt = SmartQuery("*", IDList)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            LI.Add(n)
        Next
        Return LI
    End Function

    ''' <summary>
    ''' Like ListMe, but keyed by IDValue. Dictionary.Add throws if two rows share an ID.
    ''' </summary>
    Public Function DictionaryMe(WhereField As String, WhereFieldValue As Object) As Dictionary(Of Int64, t_FV)
        Dim Dic As New Dictionary(Of Int64, t_FV)
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            Dic.Add(n.IDValue, n)
        Next
        Return Dic
    End Function
    ''' <summary>
    ''' Array-value form of DictionaryMe; duplicate IDs in the result throw in the same way.
    ''' </summary>
    Public Function DictionaryMe(WhereField As String, WhereFieldValue() As Object) As Dictionary(Of Int64, t_FV)
        Dim Dic As New Dictionary(Of Int64, t_FV)
        Dim dt = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            Dic.Add(n.IDValue, n)
        Next
        Return Dic
    End Function

    ''' <summary>
    ''' ID-list form. An ID listed twice in IDList only causes an error if the query returns its row
    ''' twice.
    ''' </summary>
    Public Function DictionaryMe(IDList As List(Of Int64)) As Dictionary(Of Int64, t_FV)
        Dim Dic As New Dictionary(Of Int64, t_FV)
        Dim dt = SmartQuery("*", IDList)
        For i = 0 To dt.Rows.Count - 1
            Dim n As New t_FV(dt.Rows(i))
            Dic.Add(n.IDValue, n)
        Next
        Return Dic
    End Function
#Region "快速填充"
    ''' <summary>
    ''' One control per field. Adding a second control for the same field throws, so
    ''' ClearControlPair must run before pairs are registered again.
    ''' </summary>
    Private Dic_Field_Control As New Dictionary(Of en_FV, Control)
    ''' <summary>
    ''' For boolean fields shown as two radio buttons. Item1 represents True and Item2 represents
    ''' False.
    ''' </summary>
    Private Dic_Field_RadioButton As New Dictionary(Of en_FV, Tuple(Of RadioButton, RadioButton))
    ''' <summary>
    ''' 填充List集合时，先清空控件关系(2014-11-19 11:45:30)
    ''' </summary>
    Public Sub ClearControlPair()
        ' Clears both the control map and the radio-button map, so a form can rebind the same
        ' field names to this object.
        Dic_Field_Control.Clear()
        Dic_Field_RadioButton.Clear()
    End Sub

    ''' <summary>
    ''' Registers the control that displays and edits Field. The fill methods below use the
    ''' control's type to decide which control property to use.
    ''' </summary>
    Public Sub Add_ControlPair(Field As en_FV, Ctrl As Control)
        Dic_Field_Control.Add(Field, Ctrl)
    End Sub

    ''' <summary>
    ''' Registers a True/False radio pair for a boolean field. Item1 stands for True.
    ''' </summary>
    Public Sub Add_RadioButtonPair(Field As en_FV, RadioTrue As RadioButton, RadioFalse As RadioButton)
        Dim T As New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse)
        Dic_Field_RadioButton.Add(Field, T)
    End Sub

    ''' <summary>
    ''' Copies column values into the registered controls. The type checks are independent Ifs, so a
    ''' control is handled by each branch it matches.
    ''' </summary>
    Public Sub Fill_Control_By_Object()
        For Each Field In Dic_Field_Control.Keys
            Dim C = Dic_Field_Control(Field)

            If TypeOf C Is Label Then
                Try
                    CType(C, Label).Text = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If


            If TypeOf C Is TextBox Then
                Try
                    CType(C, TextBox).Text = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If

            ' A ComboBox without a DataSource shows the value as Text; a bound one selects the
            ' item whose value equals the column.
            If TypeOf C Is ComboBox Then
                Try
                    If CType(C, ComboBox).DataSource Is Nothing Then
                        CType(C, ComboBox).Text = GetValue(GetColName(Field))
                    Else
                        CType(C, ComboBox).SelectedValue = GetValue(GetColName(Field))
                    End If
                Catch ex As Exception

                End Try
            End If


            If TypeOf C Is DateTimePicker Then
                Try
                    ' A column equal to Date.MinValue is skipped, because a DateTimePicker rejects
                    ' values below its MinDate. The picker then keeps its current value.
                    If Not GetValue(GetColName(Field)) = Date.MinValue Then
                        CType(C, DateTimePicker).Value = GetValue(GetColName(Field))
                    End If
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is CheckBox Then
                Try
                    CType(C, CheckBox).Checked = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If

        Next

        For Each Field In Dic_Field_RadioButton.Keys
            Dim V = Dic_Field_RadioButton(Field)
            ' When the column is True, Item1 is checked and Item2 cleared; otherwise the reverse.
            ' This loop has no Try, so a column value that cannot be compared to True raises an
            ' error.
            If GetValue(GetColName(Field)) = True Then
                V.Item1.Checked = True
                V.Item2.Checked = False
            Else
                V.Item1.Checked = False
                V.Item2.Checked = True
            End If
        Next

    End Sub
    ''' <summary>
    ''' 填充空白控件。快速清空控件关系。(2014-11-16 07:33:40)
    ''' </summary>
    Public Sub Fill_Control_By_EmptyObject()

        ' Clears Labels, TextBoxes and unbound ComboBoxes only. DateTimePickers, CheckBoxes, bound
        ' ComboBoxes and radio pairs keep their values, and the registered pairs remain in both
        ' maps.
        For Each Field In Dic_Field_Control.Keys
            Dim C = Dic_Field_Control(Field)

            If TypeOf C Is Label Then
                Try
                    CType(C, Label).Text = ""
                Catch ex As Exception

                End Try
            End If


            If TypeOf C Is TextBox Then
                Try
                    CType(C, TextBox).Text = ""
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is ComboBox Then
                Try
                    If CType(C, ComboBox).DataSource Is Nothing Then
                        CType(C, ComboBox).Text = ""
                    End If
                Catch ex As Exception

                End Try
            End If

        Next

    End Sub

    ''' <summary>
    ''' Reverse of Fill_Control_By_Object: reads each registered control and passes the value to
    ''' SetPropertyValue under the field's lowercase column name. A failure on one control is
    ''' swallowed and the loop continues.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each Field In Dic_Field_Control.Keys
            Dim C = Dic_Field_Control(Field)

            If TypeOf C Is Label Then
                Try
                    SetPropertyValue(GetColName(Field), CType(C, Label).Text)
                Catch ex As Exception

                End Try
            End If


            If TypeOf C Is TextBox Then
                Try
                    SetPropertyValue(GetColName(Field), CType(C, TextBox).Text)
                Catch ex As Exception

                End Try
            End If

            ' An unbound ComboBox supplies its Text; a bound one supplies SelectedValue, which may
            ' be Nothing when no item is selected.
            If TypeOf C Is ComboBox Then
                Try
                    If CType(C, ComboBox).DataSource Is Nothing Then
                        SetPropertyValue(GetColName(Field), CType(C, ComboBox).Text)
                    Else
                        SetPropertyValue(GetColName(Field), CType(C, ComboBox).SelectedValue)
                    End If
                Catch ex As Exception

                End Try
            End If


            If TypeOf C Is DateTimePicker Then
                Try
                    SetPropertyValue(GetColName(Field), CType(C, DateTimePicker).Value)
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is CheckBox Then
                Try
                    SetPropertyValue(GetColName(Field), CType(C, CheckBox).Checked)
                Catch ex As Exception

                End Try
            End If

        Next

        ' Only Item1.Checked is written back, so the False button serves purely as its
        ' counterpart.
        For Each Field In Dic_Field_RadioButton.Keys
            Dim V = Dic_Field_RadioButton(Field)
            Try
                SetPropertyValue(GetColName(Field), V.Item1.Checked)
            Catch ex As Exception

            End Try
        Next

    End Sub
#End Region

#Region "序列化"
    ''' <summary>
    ''' Restores an instance from serialization info by walking the public properties. BoundDataRow
    ''' is restored from the first row of a serialized DataTable. Other properties are restored when
    ''' their name is "f_" plus a column in Cols, or when they are listed in SerializableProperty.
    ''' </summary>
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        Dim pInfos() = Me.GetType.GetProperties()
        For Each pInfo In pInfos
            Dim PName = pInfo.Name
            Dim Flag2Load As Boolean = False
            If PName.ToLower = "bounddatarow" Then
                Try
                    Dim dt2 As DataTable = info.GetValue(PName, New DataTable().GetType)
                    Me.BoundDataRow = dt2.Rows(0)
                Catch ex As Exception

                End Try
            Else
                ' For example, "f_Length" lowercases to "f_length"; Substring(2) gives "length",
                ' which is in Cols, so the property is loaded. A property whose suffix is not in
                ' the list needs an entry in SerializableProperty instead.
                If PName.ToLower.StartsWith("f_") AndAlso Cols.Contains(PName.ToLower.Substring(2)) Then
                    Flag2Load = True

                ElseIf SerializableProperty IsNot Nothing Then
                    For Each s As String In SerializableProperty
                        ' Names are compared case-insensitively, and the loop stops at the first
                        ' match.
                        If s.ToLower = PName.ToLower Then
                            Flag2Load = True
                            Exit For
                        End If

                    Next

                End If
                If Flag2Load Then
                    Dim v As Object
                    ' A name missing from the serialization info throws inside GetValue. Continue
                    ' For then moves on to the next property instead of failing the whole
                    ' deserialization.
                    Try
                        v = info.GetValue(PName, pInfo.PropertyType)
                    Catch ex As Exception
                        '一些Clone过程中生成的属性，是不会序列化的，所以直接跳过
                        Continue For
                    End Try
                    ' Read-only properties are skipped even when a value was found for them.
                    If pInfo.CanWrite Then
                        pInfo.SetValue(Me, v, Nothing)
                    End If
                End If
            End If
        Next
    End Sub

#End Region
    ''' <summary>
    ''' Fills the grid with the result of Get_Simple_SQL after alias translation, then hides the
    ''' FV_ID column. It also attaches the AfterEdit handler, which saves cell edits back to the
    ''' table. Each call adds another handler, so a grid should be bound once; otherwise each edit
    ''' is processed once per binding.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim S As String = Get_Simple_SQL("")
        S = Translate_SQL_Alias(S)
        Dim dt As DataTable = DC.GetTable(S, True)
        fg.DataSource = dt
        C1_Common.CCommon.cfg_Hide_Columns(fg, c_FV_ID, False)
        AddHandler fg.AfterEdit, AddressOf BindFlexGrid_AfterEdit
    End Sub

    ''' <summary>
    ''' Uses the caller's SQL unchanged. The result must include the FV_ID column, because the
    ''' AfterEdit handler reads the row's ID from it.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1.Win.C1FlexGrid.C1FlexGrid, S As String)
        Dim dt As DataTable = DC.GetTable(S, True)
        fg.DataSource = dt
        C1_Common.CCommon.cfg_Hide_Columns(fg, c_FV_ID, False)
        AddHandler fg.AfterEdit, AddressOf BindFlexGrid_AfterEdit
    End Sub

    ''' <summary>
    ''' Raised after a grid edit has been saved, with the affected t_FV and the field name that was
    ''' edited.
    ''' </summary>
    Public Event Object_AfterEdit(ByVal sender As Object, ByVal FieldName As String)

    ''' <summary>
    ''' Saves one edited grid cell. The grid column name is mapped to a field with TryGetFieldName,
    ''' and the row's FV_ID decides the path: a positive ID updates that record, while an empty or
    ''' zero ID inserts a new one.
    ''' </summary>
    Private Sub BindFlexGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim Fg As C1.Win.C1FlexGrid.C1FlexGrid = sender
        Dim ColName As String = Fg.Cols(e.Col).Name
        Dim V = Fg(e.Row, e.Col)
        Dim F As String = TryGetFieldName(ColName)
        Dim M As New t_FV
        Dim IDColName = M.IDCol
        ' A null or empty ID cell becomes 0 and takes the insert path.
        Dim tempIDValue As Int64 = DC.Isnull(Fg(e.Row, M.IDCol), 0)
        If tempIDValue > 0 Then
            ' When the ID is not found, the edit is silently dropped and no event is raised.
            If M.IDExistAndFill(tempIDValue) Then
                M.SetValue_Dirty(F, V)
                M.Update_DirtyCols()
                '[New 2019-05-20 19:45:05]
                RaiseEvent Object_AfterEdit(M, F)
            End If
        Else
            ' A new record is inserted holding only the edited field. For example, typing an
            ' abstract into a row with a blank ID inserts a record, say ID 57, with just that
            ' column set.
            M.SetValue_Dirty(F, V)
            M.Insert()
            ' The new ID is written back into the grid row, so the next edit on that row takes the
            ' update path for 57 instead of inserting again.
            Fg(e.Row, M.IDCol) = M.IDValue
            RaiseEvent Object_AfterEdit(M, F)
        End If

    End Sub

#End Region

#Region "快速定义"

    ''' <summary>
    ''' Empty instance on the default table. BindFlexGrid_AfterEdit uses it as a working object.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only changes the target table; nothing is loaded.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(Dr As System.Data.DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As DataControl.Op, Dr As System.Data.DataRow)
        MyBase.New(mop, Dr)
    End Sub
    Public Sub New(ID As Int64)
        MyBase.New(ID)
    End Sub

    ''' <summary>
    ''' mTable is assigned after the base constructor returns. The custom name therefore applies to
    ''' calls made afterwards, while the base receives the name as an argument.
    ''' </summary>
    Public Sub New(UserDefineTableName As String, ID As Int64)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(UserDefineTableName As String, Dr As System.Data.DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(T As SqlTransaction, ID As Int64)
        MyBase.New(T, ID)
    End Sub

    ''' <summary>
    ''' Keeps the caller's Op on the base class without loading anything, so later operations can
    ''' run through it.
    ''' </summary>
    Public Sub New(mop As DataControl.Op)
        MyBase.Op = mop
    End Sub
    ''' <summary>
    ''' Combines a caller-supplied Op with a custom table name; neither causes a load.
    ''' </summary>
    Public Sub New(mop As DataControl.Op, UserDefineTableName As String)
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub
    Public Sub New(mop As DataControl.Op, ID As Int64)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(mop As DataControl.Op, UserDefineTableName As String, ID As Int64)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub

    ''' <summary>
    ''' Passes a field and a set of values to the base constructor, which uses them to locate the
    ''' record.
    ''' </summary>
    Public Sub New(WhereField As String, WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub
    Public Sub New(mop As DataControl.Op, WhereField As String, WhereFieldValue() As Object)
        MyBase.New(mop, WhereField, WhereFieldValue)
    End Sub

#End Region

End Class

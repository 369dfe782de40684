Imports System.IO
Imports DataControl

''' <summary>
''' The rest of t_File_Lib: what works on the library's entries (t_PFT), its shared and limited
''' folders and the local copies of its files.
''' </summary>
Partial Public Class t_File_Lib

#Region "共享文件夹与受限访问文件夹"
    Private mFile_Share_Folders As List(Of t_File_Share_Folder)
    Private mFile_Limit_Folders As List(Of t_File_Limit_Folder)
    ''' <summary>
    ''' The shared folders of this library, one per folder (its first File_Share_Folder row), read
    ''' once and kept.
    ''' </summary>
    Public ReadOnly Property File_Share_Folders As List(Of t_File_Share_Folder)
        Get
            If mFile_Share_Folders Is Nothing Then
                Dim L As New List(Of t_File_Share_Folder)
                For Each dr As DataRow In First_Row_Per_Folder("File_Share_Folder", "FSF_ID")
                    L.Add(New t_File_Share_Folder(dr))
                Next
                mFile_Share_Folders = L
            End If
            Return mFile_Share_Folders
        End Get
    End Property
    ''' <summary>
    ''' The limited folders of this library, one per folder (its first File_Limit_Folder row), read
    ''' once and kept.
    ''' </summary>
    Public ReadOnly Property File_Limit_Folders As List(Of t_File_Limit_Folder)
        Get
            If mFile_Limit_Folders Is Nothing Then
                Dim L As New List(Of t_File_Limit_Folder)
                For Each dr As DataRow In First_Row_Per_Folder("File_Limit_Folder", "FLF_ID")
                    L.Add(New t_File_Limit_Folder(dr))
                Next
                mFile_Limit_Folders = L
            End If
            Return mFile_Limit_Folders
        End Get
    End Property
    Private Function First_Row_Per_Folder(Table As String, IDCol As String) As List(Of DataRow)
        Dim dt As DataTable = PTable("Select * From " & Table & " Where File_Lib_ID=@p0 Order By FI_ID, " & IDCol, CInt(IDValue))
        Dim L As New List(Of DataRow)
        Dim Seen As New List(Of Long)
        For Each dr As DataRow In dt.Rows
            Dim FI As Long = DC.Isnull(dr("FI_ID"), 0)
            If Not Seen.Contains(FI) Then
                Seen.Add(FI)
                L.Add(dr)
            End If
        Next
        Return L
    End Function
    ''' <summary>
    ''' The limited folders of this library that lie below PFT (PFT itself not counted).
    ''' </summary>
    Public Function Get_Sub_File_Limit_Folders(PFT As t_PFT) As List(Of t_File_Limit_Folder)
        Dim L As New List(Of t_File_Limit_Folder)
        For Each LF As t_File_Limit_Folder In File_Limit_Folders
            If LF.f_FI_ID <> PFT.f_FI_ID AndAlso LF.Folder.IsDescendantOf(PFT) Then L.Add(LF)
        Next
        Return L
    End Function
#End Region

#Region "本地文件"
    ''' <summary>
    ''' Whether the local file was changed after the copy in the library was taken: its last write
    ''' time is later (to the second) than the original modify time kept on the active version. An
    ''' entry without a version counts as older.
    ''' </summary>
    Public Shared Function IsLocalFileLaterModified(Fi As FileInfo, PFT As t_PFT) As Boolean
        If PFT.FV Is Nothing Then Return True
        Dim Kept As Date = PFT.FV.f_OriModifyTime
        Dim Local As Date = Fi.LastWriteTime
        Local = New Date(Local.Year, Local.Month, Local.Day, Local.Hour, Local.Minute, Local.Second)
        Kept = New Date(Kept.Year, Kept.Month, Kept.Day, Kept.Hour, Kept.Minute, Kept.Second)
        Return Local > Kept
    End Function
    ''' <summary>
    ''' The number of files in the folder and all of its subfolders.
    ''' </summary>
    Public Shared Function GetLocalFolder_AllSubFileCount(Di As DirectoryInfo) As Long
        Return Di.GetFiles("*", SearchOption.AllDirectories).LongLength
    End Function
    ''' <summary>
    ''' The local path this computer last uploaded the entry from or downloaded it to, or "" when it
    ''' has none.
    ''' </summary>
    Public Shared Function Try_To_GetLocalPath_From_History_Access(PFT As t_PFT) As String
        Dim A As t_Access = t_Access.GetLastRealAccess(PFT)
        If A Is Nothing Then Return ""
        Return DC.NotNull(A.f_LocalPath)
    End Function
#End Region
#Region "上传、更新与删除"
    ''' <summary>
    ''' Runs Sql with its values (@p0, @p1, ...) in the library's own database, on a connection of its
    ''' own, and returns the rows.
    ''' </summary>
    Private Function LibTable(Sql As String, ParamArray Values() As Object) As DataTable
        Using Cn As SqlClient.SqlConnection = OpenSQLConnection_Manage_DB()
            Using cmd As New SqlClient.SqlCommand(Sql, Cn)
                For i As Integer = 0 To Values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
                Next
                Dim dt As New DataTable
                Using da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The highest number a direct child of Folder carries in the last part of its NodeID ("/1/3/"
    ''' gives 3), 0 when it has none. Read before the upload's transaction writes anything.
    ''' </summary>
    Private Shared Function Last_Child_No(Folder As t_PFT) As Long
        Dim dt As DataTable = Folder.File_Lib.LibTable("Select NodeID.ToString() As N From PFT Where Folder=@p0", Folder.f_FI_ID)
        Dim Max As Long = 0
        For Each dr As DataRow In dt.Rows
            Dim S As String = DC.NotNull(dr("N")).TrimEnd("/"c)
            Dim Last As String = S.Substring(S.LastIndexOf("/"c) + 1)
            If Last.Contains(".") Then Last = Last.Substring(0, Last.IndexOf("."c))
            Dim n As Long
            If Long.TryParse(Last, n) AndAlso n > Max Then Max = n
        Next
        Return Max
    End Function
    ''' <summary>
    ''' One upload: its Op, the progress bar (a ProgressBar, or Nothing) and the next free child
    ''' number of each folder it writes into, so that the entries made in one transaction get
    ''' NodeIDs of their own without reading back.
    ''' </summary>
    Private Class Upload_State
        Public mop As Op
        Public pb As Object
        Public Next_No As New Dictionary(Of Long, Long)
        Public Function New_Node(Folder As t_PFT) As String
            If Not Next_No.ContainsKey(Folder.f_FI_ID) Then Next_No(Folder.f_FI_ID) = Last_Child_No(Folder)
            Next_No(Folder.f_FI_ID) += 1
            Dim P As String = Folder.NodeString
            If Not P.EndsWith("/") Then P &= "/"
            Return P & Next_No(Folder.f_FI_ID) & "/"
        End Function
        Public Sub Stepped()
            If TypeOf pb Is ProgressBar Then
                Dim b As ProgressBar = pb
                If b.Value < b.Maximum Then b.Value += 1
                Application.DoEvents()
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Writes a new entry (a file when FF is False, a folder when True) under Folder in the
    ''' library's PFT table and returns it.
    ''' </summary>
    Private Shared Function Insert_PFT(St As Upload_State, Folder As t_PFT, Name As String, FF As Boolean) As t_PFT
        Dim FL As t_File_Lib = Folder.File_Lib
        Dim Ext As String = ""
        If Not FF AndAlso Name.LastIndexOf(".") > 0 AndAlso Not Name.EndsWith(".") Then Ext = Name.Substring(Name.LastIndexOf(".") + 1)
        Dim Node As String = St.New_Node(Folder)
        Dim F() As String = {"File_Lib_ID", "Folder", "FF", "ShortCut", "Name", "Ext", "Active_FV", "Creater", "CreaterName", "CreationTime",
                             "Deleted", "Real_Deleted", "Hide", "F_Hide", "Shared", "Limited"}
        Dim V() As Object = {Folder.f_File_Lib_ID, Folder.f_FI_ID, FF, False, Name, Ext, 0, theRole.HR_ID, theRole.HR_Name, DC.Get_Db_Now_ByLocal(),
                             False, False, False, False, False, False}
        Dim ID As Long = St.mop.Insert("PFT", String.Join(",", F) & ",NodeID", V.Concat(New Object() {Node}).ToArray, "FI_ID", FL.f_Db_Name)
        Dim P As New t_PFT()
        P.File_Lib = FL
        P.Default_ConnectionString = DC.Get_Connection_DB_String(FL.f_Db_Name)
        P.Default_DataBase = FL.f_Db_Name
        For i As Integer = 0 To F.Length - 1
            P.SetValue(F(i), V(i))
        Next
        P.f_NodeID = Microsoft.SqlServer.Types.SqlHierarchyId.Parse(Node)
        P.f_FI_ID = ID
        P.IDValue = ID
        Return P
    End Function
    ''' <summary>
    ''' Writes a new version of PFT from the local file: the FV row (number one above the last), the
    ''' file's bytes (FileData of the library's database) and the entry's Active_FV; then records the
    ''' access (1 upload, 3 update) with the local path.
    ''' </summary>
    Private Shared Sub Insert_Version(St As Upload_State, PFT As t_PFT, Fi As FileInfo, Access As Integer)
        Dim FL As t_File_Lib = PFT.File_Lib
        Dim No As Integer = 1
        If PFT.f_Active_FV > 0 Then
            Dim dt As DataTable = FL.LibTable("Select Max(FV) As M From FV Where FI_ID=@p0", PFT.f_FI_ID)
            No = DC.Isnull(dt.Rows(0)("M"), 0) + 1
        End If
        Dim V As New t_FV(PFT, CShort(No), Fi, "")
        V.Insert(St.mop)
        V.f_FV_ID = V.IDValue
        St.mop.Insert("FileData", "FV_ID,Data", New Object() {V.IDValue, File.ReadAllBytes(Fi.FullName)}, "FD_ID", FL.f_Db_Name)
        PFT.Update_My_FV(St.mop, V)
        Log_Access(St, PFT, Access, Fi.FullName)
        St.Stepped()
    End Sub
    Private Shared Sub Log_Access(St As Upload_State, PFT As t_PFT, Access As Integer, LocalPath As String)
        St.mop.Insert("Access", "File_Lib_ID,FI_ID,HR_ID,Access,LocalPath,PC,Access_Time",
                      New Object() {PFT.f_File_Lib_ID, PFT.f_FI_ID, theRole.HR_ID, Access, LocalPath, My.Computer.Name, DC.Get_Db_Now_ByLocal()}, "Access_ID")
    End Sub
    ''' <summary>
    ''' Writes the local folder Di under Folder with all its files and subfolders; Level is Di's depth
    ''' below the folder the upload started from.
    ''' </summary>
    Private Shared Function Upload_Folder_In(St As Upload_State, Di As DirectoryInfo, Folder As t_PFT, Level As Integer) As t_PFT
        Dim NewFolder As t_PFT = Insert_PFT(St, Folder, Di.Name, True)
        Log_Access(St, NewFolder, 1, Di.FullName)
        For Each Fi As FileInfo In Di.GetFiles
            Insert_Version(St, Insert_PFT(St, NewFolder, Fi.Name, False), Fi, 1)
        Next
        For Each Sub_Di As DirectoryInfo In Di.GetDirectories
            Upload_Folder_In(St, Sub_Di, NewFolder, Level + 1)
        Next
        Return NewFolder
    End Function
    ''' <summary>
    ''' Runs one change in a transaction of its own: the Op committed, with the entry in
    ''' OP_Result_Object, or Nothing after a failure (rolled back, the reason shown).
    ''' </summary>
    Private Shared Function Run_In_Op(Name As String, pb As Object, Work As Func(Of Upload_State, t_PFT)) As Op
        Dim St As New Upload_State
        St.pb = pb
        Try
            St.mop = New Op(2000001, Name, False, False, "")
            St.mop.OP_Result_Object = Work(St)
            St.mop.Commit()
            Return St.mop
        Catch ex As Exception
            If St.mop IsNot Nothing Then Op.AfterFail(St.mop)
            MsgBox(Name & "失败：" & ex.Message, MsgBoxStyle.Information, "文件系统")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Uploads a local file into Folder as a new entry with its first version.
    ''' </summary>
    Public Shared Function op_Upload_File(Fi As FileInfo, Folder As t_PFT, pb As Object) As Op
        Return Run_In_Op("上传文件", pb, Function(St)
                                             Dim P As t_PFT = Insert_PFT(St, Folder, Fi.Name, False)
                                             Insert_Version(St, P, Fi, 1)
                                             Return P
                                         End Function)
    End Function
    ''' <summary>
    ''' Uploads a local file over an existing entry: a new version that becomes the active one.
    ''' </summary>
    Public Shared Function op_Upload_File_Cover(Fi As FileInfo, ExistFile As t_PFT, pb As Object) As Op
        Return Run_In_Op("覆盖文件", pb, Function(St)
                                             Insert_Version(St, ExistFile, Fi, 3)
                                             Return ExistFile
                                         End Function)
    End Function
    ''' <summary>
    ''' Uploads a whole local folder into Folder; OP_Result_Object is the new folder entry.
    ''' </summary>
    Public Shared Function op_Upload_Folder(Di As DirectoryInfo, Folder As t_PFT, Level As Integer, pb As Object) As Op
        Return Run_In_Op("上传文件夹", pb, Function(St) Upload_Folder_In(St, Di, Folder, Level))
    End Function
    ''' <summary>
    ''' Carries out the differences found between the local folder LocalDi and the library folder
    ''' ExistFolder (t_PFT.CompareLocalFolderGetFilesToUpload): a row 上传 puts the local file or
    ''' folder into the library folder that matches its local parent, a row 更新 writes a new version
    ''' of the entry FI_ID. All in one transaction; True when it was committed.
    ''' </summary>
    Public Shared Function op_Sync_Upload_Folder(dtDiff As DataTable, LocalDi As DirectoryInfo, ExistFolder As t_PFT, Level As Integer, pb As Object) As Boolean
        ' The library folders are looked up before the transaction begins.
        Dim Seps() As Char = {"\"c, "/"c}
        Dim Targets As New List(Of t_PFT)
        For Each dr As DataRow In dtDiff.Rows
            Dim LocalPath As String = DC.NotNull(dr("本地文件"))
            If DC.NotNull(dr("操作")) = "更新" Then
                Targets.Add(New t_PFT(ExistFolder.File_Lib, CLng(dr("FI_ID"))))
            Else
                Dim Parent As String = Path.GetDirectoryName(LocalPath)
                Dim Rel As String = Parent.Substring(Math.Min(LocalDi.FullName.Length, Parent.Length))
                Dim F As t_PFT = ExistFolder
                For Each Part As String In Rel.Split(Seps, StringSplitOptions.RemoveEmptyEntries)
                    F = F.Get_Direct_Sub_Folder_By_Name(Part)
                    If F Is Nothing Then Exit For
                Next
                If F Is Nothing Then
                    MsgBox("找不到本地文件夹对应的网上文件夹：" & Parent, MsgBoxStyle.Information, "文件系统")
                    Return False
                End If
                Targets.Add(F)
            End If
        Next
        Dim mop As Op = Run_In_Op("同步上传文件夹", pb, Function(St)
                                                   For i As Integer = 0 To dtDiff.Rows.Count - 1
                                                       Dim dr As DataRow = dtDiff.Rows(i)
                                                       Dim LocalPath As String = DC.NotNull(dr("本地文件"))
                                                       If DC.NotNull(dr("操作")) = "更新" Then
                                                           Insert_Version(St, Targets(i), New FileInfo(LocalPath), 3)
                                                       ElseIf DC.NotNull(dr("类型")) = "文件夹" Then
                                                           Upload_Folder_In(St, New DirectoryInfo(LocalPath), Targets(i), Level + 1)
                                                       Else
                                                           Insert_Version(St, Insert_PFT(St, Targets(i), Path.GetFileName(LocalPath), False), New FileInfo(LocalPath), 1)
                                                       End If
                                                   Next
                                                   Return ExistFolder
                                               End Function)
        Return mop IsNot Nothing
    End Function
    ''' <summary>
    ''' Moves the entry, and for a folder everything below it, to the recycle bin (Deleted, Deleter,
    ''' DeleteTime). The Op committed, or Nothing after a failure.
    ''' </summary>
    Public Shared Function op_Delete_File_Or_Folder(PFT As t_PFT) As Op
        Dim FL As t_File_Lib = PFT.File_Lib
        Dim IDs As New List(Of Long)
        IDs.Add(PFT.f_FI_ID)
        If PFT.Is_Folder() Then
            For Each dr As DataRow In FL.LibTable("Select FI_ID From PFT Where NodeID.IsDescendantOf(CONVERT(HierarchyID,@p0))=1 And FI_ID<>@p1", PFT.NodeString, PFT.f_FI_ID).Rows
                IDs.Add(CLng(dr("FI_ID")))
            Next
        End If
        Return Run_In_Op("删除", Nothing, Function(St)
                                            Dim n As Date = DC.Get_Db_Now_ByLocal()
                                            For Each ID As Long In IDs
                                                St.mop.Update("PFT", "Deleted,Deleter,DeleteTime", New Object() {True, theRole.HR_ID, n}, "FI_ID", ID, FL.f_Db_Name)
                                            Next
                                            PFT.f_Deleted = True
                                            Return PFT
                                        End Function)
    End Function
#End Region
End Class

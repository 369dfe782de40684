' Holds the client's process-wide shared state and the startup that fills it. StartUp calls
' DC.Ini, loads file hosts and undeleted file libraries into dictionaries, loads the group and
' takes its first company and that company's first Bu, then starts the messaging service;
' StartUp_WithOut_Net stops before messaging. The file-library lookups read those dictionaries
' before they query the File_Lib table. The icon helpers ask the Windows shell for an extension's
' icon through a temporary file that carries the extension, and they cache images in Imgs and
' shell type names in Exts. SQL translation builds table classes by reflection from "ERP.t_" plus
' each table name.
Imports DataControl

Public Class ERP_RALDATEC
    ''' <summary>
    ''' Created and loaded by Ini_Company and Nothing until then; the SHBGroup property reads and
    ''' writes this same field.
    ''' </summary>
    Public Shared RALDATECGroup As Group
    ''' <summary>
    ''' Set by Ini_Company to the group's company at index 1; IniImg reads its Customers, so it must
    ''' be loaded first.
    ''' </summary>
    Public Shared RALDATEC As Company
    ''' <summary>
    ''' SHB and SHBGroup are the other names of RALDATEC and RALDATECGroup (see ERP_SHB).
    ''' </summary>
    Public Shared Property SHB As Company
        Get
            Return RALDATEC
        End Get
        Set(value As Company)
            RALDATEC = value
        End Set
    End Property
    Public Shared Property SHBGroup As Group
        Get
            Return RALDATECGroup
        End Get
        Set(value As Group)
            RALDATECGroup = value
        End Set
    End Property
    ''' <summary>
    ''' FC and theBu are taken once in Ini_Company from the first company; assigning RALDATEC or SHB
    ''' later leaves both unchanged.
    ''' </summary>
    Public Shared FC As t_Financial_Center
    Public Shared theBu As Bu
    Public Shared theRole As Role
    Public Shared theAdm As t_ERP_Adm
    Public Shared theOrg As t_QRQC_Org
    Public Shared thePC As t_Manage_PC
    Public Shared Andon_Running As Boolean = False
    Public Shared Andon_System As RALDATEC_Communication.Andon_Comm
    Public Shared PDT As FD = New FD
    Public Shared PFDT As FOD = New FOD
    ''' <summary>
    ''' Held as a fraction, so 100 times ConstTaxRate gives 13.00.
    ''' </summary>
    Public Shared ConstTaxRate As Decimal = 0.13D
    Public Shared Ver As Integer '本次禁止的软件版本
    ''' <summary>
    ''' Unlike the shared members around it, this is an instance property, so it needs an
    ''' ERP_RALDATEC object; it returns the project's generated resource manager.
    ''' </summary>
    Public ReadOnly Property Resources() As System.Resources.ResourceManager
        Get
            Return My.Resources.ResourceManager
        End Get
    End Property

    ''' <summary>
    ''' Fills FileDbServers and FileLibs from the database and needs DC.Ini to have run. The two Try
    ''' blocks are independent, so a failure while reading hosts still lets libraries load, and on
    ''' an exception a dictionary keeps the entries added before it.
    ''' </summary>
    Public Shared Sub Ini_File_System()

        Try


            ' Each call replaces the dictionary, keyed by each host's IDValue; a repeated IDValue
            ' makes Add throw, which ends this block.
            FileDbServers = New Dictionary(Of Long, t_FileHost)
            Dim dt As DataTable = DC.GetTable("Select * From FileHost", True)
            For i = 0 To dt.Rows.Count - 1
                Dim fh As New t_FileHost(dt.Rows(i))
                FileDbServers.Add(fh.IDValue, fh)
            Next
        Catch ex As Exception

        End Try

        Try
            FileLibs = New Dictionary(Of Long, t_File_Lib)
            ' Only libraries with Deleted=0 are cached here; Get_File_Lib can add others later by
            ' ID.
            Dim dt As DataTable = DC.GetTable("Select * From File_Lib Where Deleted=0 ", True)
            ' Builds one statement per library against the PFT table in that library's own
            ' database: Db_Name LibA with Root_FI_ID 5 adds "Select * From LibA.Dbo.PFT Where
            ' FI_ID=5;" plus a line break.
            Dim Sql As String = ""
            For i = 0 To dt.Rows.Count - 1
                Sql = Sql & "Select * From " & dt.Rows(i).Item("Db_Name") & ".Dbo.PFT Where FI_ID=" & dt.Rows(i).Item("Root_FI_ID") & ";" & vbCrLf
            Next

            ' Library IDs must be unique in the result, since Add throws on a duplicate key and
            ' stops the loop.
            For i = 0 To dt.Rows.Count - 1
                Dim fl As New t_File_Lib(dt.Rows(i))
                FileLibs.Add(fl.IDValue, fl)
            Next
        Catch ex As Exception

        End Try

    End Sub
    Public Shared FileDbServers As Dictionary(Of Long, t_FileHost)
    Public Shared FileLibs As Dictionary(Of Long, t_File_Lib)
    ''' <summary>
    ''' Needs Ini_File_System to have run, because FileLibs starts as Nothing. A cache miss reads
    ''' the row by ID with no Deleted filter and caches it, so later calls for the same ID skip the
    ''' database; Nothing comes back when no row is found.
    ''' </summary>
    Public Shared Function Get_File_Lib(ByVal FileLib_ID As Long) As t_File_Lib
        If FileLibs.ContainsKey(FileLib_ID) Then
            Return FileLibs(FileLib_ID)
        End If
        Dim dr As DataRow
        dr = DC.GetRow("Select * From File_Lib Where File_Lib_ID=" & FileLib_ID)
        If Not dr Is Nothing Then
            Dim fl As New t_File_Lib(dr)
            FileLibs.Add(fl.IDValue, fl)
            Return fl
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Scans the cached libraries for one of type Program owned by Program_ID and returns the first
    ''' match in dictionary order. On a miss it queries undeleted rows and wraps the row in a new
    ''' t_File_Lib that is not added to FileLibs, so the next call for that program queries again.
    ''' </summary>
    Public Shared Function Get_Pro_File_Lib(ByVal Program_ID As Long) As t_File_Lib
        For Each fl As t_File_Lib In FileLibs.Values
            If fl.f_File_Lib_Type_ID = File_Lib_Type.Program And fl.f_Owner_ID = Program_ID Then
                Return fl
            End If
        Next
        dim dr as DataRow
        ''未初始化
        dr=dc.GetRow("Select * FROM File_Lib  Where File_Lib_Type_ID=" & File_Lib_Type.Program & " And Owner_ID=" & Program_ID & " And Deleted=0 ")
        IF not dr is nothing Then
        Return New t_File_Lib(dr)
        End IF
        Return Nothing


    End Function


    ''' <summary>
    ''' Same two-step lookup as Get_Pro_File_Lib, matching libraries of type Department owned by
    ''' Department_ID.
    ''' </summary>
    Public Shared Function Get_Dep_File_Lib(ByVal Department_ID As Long) As t_File_Lib
        For Each fl As t_File_Lib In FileLibs.Values
            If fl.f_File_Lib_Type_ID = File_Lib_Type.Department And fl.f_Owner_ID = Department_ID Then
                Return fl
            End If
        Next
        dim dr as DataRow
        ''未初始化
        dr=dc.GetRow("Select * FROM File_Lib  Where File_Lib_Type_ID=" & File_Lib_Type.Department & " And Owner_ID=" & Department_ID & " And Deleted=0 ")
        IF not dr is nothing Then
        Return New t_File_Lib(dr)
        End IF
        Return Nothing
    End Function
    Public Shared Sub Ini_FL_Root_Folder(ByVal dtFileLib As DataTable)

    End Sub
    ''' <summary>
    ''' DC.Ini must come before the database reads in the next two steps; messaging starts last.
    ''' </summary>
    Public Shared Function StartUp()
        DC.Ini(True)
        Ini_File_System()
        Ini_Company()
        Ini_Communication()
    End Function
    ''' <summary>
    ''' Companys and Bus are indexed from 1 here, so RALDATEC and theBu are the first company and
    ''' its first Bu. This method does not assign theRole, theAdm, theOrg or thePC.
    ''' </summary>
    Public Shared Sub Ini_Company()
        RALDATECGroup = New Group()
        RALDATECGroup.Load_V2()
        RALDATEC = RALDATECGroup.Companys(1)
        FC = RALDATEC.FC
        theBu = RALDATECGroup.Companys(1).Bus(1)
    End Sub

    ''' <summary>
    ''' These three are Nothing until Ini_Communication runs, and they stay Nothing after
    ''' StartUp_WithOut_Net.
    ''' </summary>
    Public Shared _Msg_Serv As RALDATEC_Communication.Raldatec_Serv
    Public Shared _SP As RALDATEC_Communication.SamePage
    Public Shared _P2PF As RALDATEC_Communication.P2PFile
    ''' <summary>
    ''' The server object must exist before SamePage and P2PFile are built, since both take it as an
    ''' argument. After that the P2P file service starts, the server's channels start one by one,
    ''' and Ini_Comm_Data runs last.
    ''' </summary>
    Public Shared Sub Ini_Communication()
        _Msg_Serv = New RALDATEC_Communication.Raldatec_Serv
        _Msg_Serv.START()
        _SP = New RALDATEC_Communication.SamePage(EU.EU, _Msg_Serv)
        _P2PF = New RALDATEC_Communication.P2PFile(EU.EU, _Msg_Serv)
        _P2PF.Start()
        _Msg_Serv.Start_P2P()
        _Msg_Serv.Start_HeartBeat()
        _Msg_Serv.Start_SamePage()
        _Msg_Serv.Start_Msg()
        _Msg_Serv.Start_SamePageServer()
        _Msg_Serv.Ini_Comm_Data()
    End Sub
    ''' <summary>
    ''' Needs Ini_Communication to have run, otherwise _Msg_Serv is Nothing. Only _Msg_Serv gets
    ''' calls here: Close runs first, then the message and SamePage channels are stopped.
    ''' </summary>
    Public Shared Sub Stop_Communication()
        _Msg_Serv.Close()
        _Msg_Serv.Stop_Msg()
        _Msg_Serv.Stop_SamePage()
        _Msg_Serv.Stop_SamePageServer()
    End Sub
    ''' <summary>
    ''' Same startup without Ini_Communication, so the communication fields stay Nothing and
    ''' Stop_Communication must not be called afterwards.
    ''' </summary>
    Public Shared Function StartUp_WithOut_Net()
        DC.Ini(True)
        Ini_File_System()
        Ini_Company()
    End Function

    ''' <summary>
    ''' Flag values for SHGetFileInfo's uFlags, combined with Or. SHGFI_LARGEICON is zero, so an
    ''' icon request without SHGFI_SMALLICON yields the large icon.
    ''' </summary>
    Public Enum GetFileInfoFlags As Integer
        SHGFI_ICON = &H100
        SHGFI_DISPLAYNAME = &H200
        SHGFI_TYPENAME = &H400
        SHGFI_ATTRIBUTES = &H800
        SHGFI_ICONLOCATION = &H1000
        SHGFI_EXETYPE = &H2000
        SHGFI_SYSICONINDEX = &H4000
        SHGFI_LINKOVERLAY = &H8000
        SHGFI_SELECTED = &H10000
        SHGFI_ATTR_SPECIFIED = &H20000
        SHGFI_LARGEICON = &H0
        SHGFI_SMALLICON = &H1
        SHGFI_OPENICON = &H2
        SHGFI_SHELLICONSIZE = &H4
        SHGFI_PIDL = &H8
        SHGFI_USEFILEATTRIBUTES = &H10
        SHGFI_ADDOVERLAYS = &H20
        SHGFI_OVERLAYINDEX = &H40
    End Enum

    Private Const SHGFI_ICON = &H100
    Private Const SHGFI_OPENICON = &H2
    Private Const SHGFI_SELECTED = &H10000
    Private Const SHGFI_SHELLICONSIZE As Integer = &H4
    Private Const SHGFI_SMALLICON = &H1
    Private Const SHGFI_LARGEICON = &H0
    ''' <summary>
    ''' Imgs holds images keyed by name: extension icons as Ext &amp; "_Big" and Ext &amp; "_Small",
    ''' the fixed names from IniImg, and "Customer" &amp; ID for logos. Exts maps an extension to
    ''' the shell's type name.
    ''' </summary>
    Public Shared Imgs As Hashtable = New Hashtable
    Public Shared Exts As Hashtable = New Hashtable
    ''' <summary>
    ''' Only the "_Big" key is checked; a Size of 32 returns the large icon and any other Size
    ''' returns the small one. On a miss, both icons are read from a temporary file and cached only
    ''' when the large one is not Nothing, and the file is deleted. GetIcon("pdf", 16) first stores
    ''' pdf_Big and pdf_Small and returns the small icon; later calls read Imgs.
    ''' </summary>
    Public Shared Function GetIcon(ByVal Ext As String, ByVal Size As Integer) As Icon
        If Imgs.ContainsKey(Ext & "_Big") Then
            If Size = 32 Then
                Return Imgs(Ext & "_Big")
            Else
                Return Imgs(Ext & "_Small")
            End If
        Else
            Dim s As String = GetTempFile(Ext)
            Dim i As System.Drawing.Icon = ERP_RALDATEC.SH_Icon(s)
            ' SH_IconSmall also records the shell type name for this extension in Exts.
            Dim icSmall As System.Drawing.Icon = ERP_RALDATEC.SH_IconSmall(s)
            If Not i Is Nothing Then

                Imgs.Add(Ext & "_Big", i)
                Imgs.Add(Ext & "_Small", icSmall)
            End If
            My.Computer.FileSystem.DeleteFile(s)
            If Size = 32 Then
                Return i
            Else
                Return icSmall
            End If
        End If
    End Function
    ''' <summary>
    ''' The block runs only when Imgs is Nothing or lacks "OpenFolder" or "MyAudit". Hashtable.Add
    ''' throws on a key already present, so none of the keys below may exist beforehand. Ini_Company
    ''' must have run first, because the customer loop reads RALDATEC.
    ''' </summary>
    Public Shared Sub IniImg()
        If Imgs Is Nothing OrElse (Not Imgs.ContainsKey("OpenFolder")) OrElse (Not Imgs.ContainsKey("MyAudit")) Then
            If Imgs Is Nothing Then
                Imgs = New Hashtable
            End If
            ' Some resources are scaled to 32 by 32 through Zoom32; the others are stored at their
            ' own size.
            Imgs.Add("Folder", Zoom32(My.Resources.icClosed_Folder))
            Imgs.Add("Closed", Zoom32(My.Resources.icClosed_Folder))
            Imgs.Add("Open", Zoom32(My.Resources.icOpen_Folder))
            Imgs.Add("OpenFolder", My.Resources.icOpenFolder)
            Imgs.Add("CloseFolder", My.Resources.icCloseFolder)
            Imgs.Add("RALDATECFolder", Zoom32(My.Resources.icRALDATECFolder))
            Imgs.Add("MyDoc", Zoom32(My.Resources.icMyDoc))
            Imgs.Add("MyDep", Zoom32(My.Resources.icMyDep))
            Imgs.Add("MyPro", My.Resources.icMyPro)
            Imgs.Add("MySend", My.Resources.icMySend)
            Imgs.Add("MyRec", My.Resources.icMyRec)
            Imgs.Add("Deps", My.Resources.icDeps)
            Imgs.Add("Dep", My.Resources.icDep)
            Imgs.Add("Pros", My.Resources.icPros)
            Imgs.Add("Pro", My.Resources.icPro)
            Imgs.Add("MyCare", My.Resources.icMyCare)
            Imgs.Add("MyExpect", My.Resources.icMyExpect)
            Imgs.Add("TodayDoc", My.Resources.icTodayDoc)
            Imgs.Add("WeekDoc", My.Resources.icWeekDoc)
            Imgs.Add("TodayAccessDoc", My.Resources.icTodayAccessDoc)
            Imgs.Add("WeekAccessDoc", My.Resources.icWeekAccessDoc)
            Imgs.Add("Recycle", My.Resources.icRecycle)
            Imgs.Add("Find", My.Resources.icFind)
            Imgs.Add("Customer", My.Resources.icCustomer)
            Imgs.Add("ConceptPhrase", My.Resources.icConceptPhrase)
            Imgs.Add("DVPhrase", My.Resources.icDVPhrase)
            Imgs.Add("PVPhrase", My.Resources.icPVPhrase)
            Imgs.Add("PilotRun", My.Resources.icPilotRun)
            Imgs.Add("MassProduction", My.Resources.icMassProduction)
            Imgs.Add("Company", My.Resources.icCompany)
            Imgs.Add("MyAuditRec", My.Resources.icAuditRec)
            Imgs.Add("MyAuditRecAccept", My.Resources.icAuditRecAccept)
            Imgs.Add("MyAuditRecDeny", My.Resources.icAuditRecDeny)
            Imgs.Add("MyAuditRecWait", My.Resources.icAuditRecWait)
            Imgs.Add("MyAuditSend", My.Resources.icAuditSend)
            Imgs.Add("MyAuditSendAccept", My.Resources.icAuditSendAccept)
            Imgs.Add("MyAuditSendDeny", My.Resources.icAuditSendDeny)
            Imgs.Add("MyAuditSendWait", My.Resources.icAuditSendWait)
            Imgs.Add("MySendRec", My.Resources.icMySendRec)
            Imgs.Add("MyAudit", My.Resources.icAudit)
            Imgs.Add("PublicLib", My.Resources.icPublicLibs)
            Imgs.Add("ShareLib", My.Resources.icShareLibs)
            Imgs.Add("MyShare", My.Resources.icMyShare)
            Imgs.Add("MyShareFolder", My.Resources.icMyShareFolder)
            Imgs.Add("LimitFolder", My.Resources.icLimit)
            Imgs.Add("ShortCut", My.Resources.icShortcut)
            ' Customers is indexed from 1. RALDATEC must already be loaded by Ini_Company, and
            ' customers without a logo get no "Customer" & ID entry.
            For i = 1 To RALDATEC.Customers.Count
                If Not RALDATEC.Customers(i).Logo Is Nothing Then
                    Imgs.Add("Customer" & RALDATEC.Customers(i).ID, Zoom32(RALDATEC.Customers(i).Logo))
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Only creates the table when it is Nothing; entries come from SH_IconSmall through
    ''' AddExtType.
    ''' </summary>
    Public Shared Sub IniExts()
        If Exts Is Nothing Then
            Exts = New Hashtable
        End If

    End Sub
    ''' <summary>
    ''' A Hashtable returns Nothing for a missing key, so an unknown name gives Nothing rather than
    ''' an error; the result is typed Object.
    ''' </summary>
    Public Shared Function GetImg(ByVal Key As String)
        Return Imgs(Key)
    End Function
    ''' <summary>
    ''' The first type name recorded for an extension is kept, and later ones are ignored.
    ''' </summary>
    Public Shared Sub AddExtType(ByVal Ext As String, ByVal ExtType As String)
        If Not Exts.ContainsKey(Ext) Then
            Exts.Add(Ext, ExtType)
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty string for an extension whose icon has not yet been read through
    ''' SH_IconSmall.
    ''' </summary>
    Public Shared Function GetExtType(ByVal Ext As String) As String
        If Exts.ContainsKey(Ext) Then
            Return Exts(Ext)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Scans the installed GDI+ encoders in order for an exact MIME match such as "image/jpeg", and
    ''' returns Nothing when none matches.
    ''' </summary>
    Private Shared Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders() As System.Drawing.Imaging.ImageCodecInfo
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()

        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mimeType Then
                Return encoders(j)
            End If
        Next j
        Return Nothing
    End Function


    ''' <summary>
    ''' Managed layout of the shell's file-info structure. The two strings are fixed-size buffers of
    ''' 260 and 80 characters marshalled inline, so the field order and sizes must stay as declared.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Int32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                                                  SizeConst:=260)> Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                                                  SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Frees an icon handle created by the shell; GetIcon(Ext) calls it after cloning.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Declare Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
                                          ByVal dwFileAttributes As Integer, _
                                          ByRef psfi As SHFILEINFO, _
                                          ByVal cbFileInfo As Integer, _
                                          ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Without SHGFI_USEFILEATTRIBUTES the shell looks at the file itself, so callers pass a real
    ''' temporary file; with only SHGFI_ICON set, the large icon is returned.
    ''' </summary>
    Public Shared Function SH_Icon(ByVal FName As String) As Icon
        Dim shinfo As New SHFILEINFO()
        SHGetFileInfo(FName, _
        0, _
        shinfo, _
        System.Runtime.InteropServices.Marshal.SizeOf(shinfo), _
        SHGFI_ICON)
        Return Icon.FromHandle(shinfo.hIcon)

    End Function
    ''' <summary>
    ''' Adding SHGFI_SMALLICON and SHGFI_TYPENAME makes the same call fill szTypeName. A non-empty
    ''' type name is stored under the file's extension, so a temporary path ending in .pdf records
    ''' it under "pdf".
    ''' </summary>
    Public Shared Function SH_IconSmall(ByVal FName As String) As Icon
        Dim shinfo As New SHFILEINFO()
        SHGetFileInfo(FName, _
        0, _
        shinfo, _
        System.Runtime.InteropServices.Marshal.SizeOf(shinfo), _
        SHGFI_ICON Or SHGFI_SMALLICON Or GetFileInfoFlags.SHGFI_TYPENAME)
        Dim icSmall As Icon = Icon.FromHandle(shinfo.hIcon)
        If shinfo.szTypeName <> "" Then
            AddExtType(GetExt(FName), shinfo.szTypeName)

        End If
        Return icSmall
    End Function
    ''' <summary>
    ''' Returns the text after the last dot, or "." when there is no dot or the dot comes last:
    ''' "a.b.txt" gives "txt", while "README" and "name." both give ".". GetTempFile treats "." as
    ''' no extension.
    ''' </summary>
    Public Shared Function GetExt(ByVal Filename As String) As String
        Dim i As Integer
        i = Filename.LastIndexOf(".")
        If i = -1 Then
            Return "."
        Else
            If i = Filename.Length - 1 Then
                Return "."
            Else
                Return Filename.Substring(Filename.LastIndexOf(".") + 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Uncached variant: the shell icon is cloned, its handle is passed to DestroyIcon and the
    ''' wrapper is disposed, so only the clone leaves the method.
    ''' </summary>
    Public Shared Function GetIcon(ByVal Ext As String) As Icon
        Dim s As String = GetTempFile(Ext)
        Dim i As System.Drawing.Icon = ERP_RALDATEC.SH_Icon(s)
        My.Computer.FileSystem.DeleteFile(s)
        Dim ic As System.Drawing.Icon = CType(i.Clone(), System.Drawing.Icon)
        DestroyIcon(i.Handle)
        i.Dispose()
        Return ic
    End Function
    ''' <summary>
    ''' GetTempFileName creates an empty file with a unique name, which is renamed by appending the
    ''' extension after any file already holding that name is deleted. tmpAB12.tmp with Ext "pdf"
    ''' becomes tmpAB12.tmp.pdf, and Ext "." appends ".x1x1". The caller deletes the file.
    ''' </summary>
    Public Shared Function GetTempFile(ByVal Ext As String) As String
        Dim s0 As String = My.Computer.FileSystem.GetTempFileName()
        Dim fp As String = s0.Substring(0, s0.LastIndexOf("\") + 1)
        Dim fn As String = s0.Substring(s0.LastIndexOf("\") + 1)
        If Ext = "." Then
            If My.Computer.FileSystem.FileExists(fp + fn + ".x1x1") Then
                My.Computer.FileSystem.DeleteFile(fp + fn + ".x1x1")
            End If
            My.Computer.FileSystem.RenameFile(s0, fn + ".x1x1")
            s0 = s0 & ".x1x1"
        Else
            If My.Computer.FileSystem.FileExists(fp + fn + "." + Ext) Then
                My.Computer.FileSystem.DeleteFile(fp + fn + "." + Ext)
            End If

            My.Computer.FileSystem.RenameFile(s0, fn + "." & Ext)
            s0 = s0 & "." & Ext
        End If
        Return s0

    End Function
    ''' <summary>
    ''' Draws the icon's bitmap scaled into a new 32 by 32 bitmap with bilinear interpolation; the
    ''' intermediate bitmap is disposed, and the caller owns the result.
    ''' </summary>
    Public Shared Function Zoom32(ByVal i As Icon) As Image
        Dim bmpIn As Bitmap = i.ToBitmap
        Dim gIn As Graphics
        Dim bmpOut As New Bitmap(32, 32)
        gIn = Graphics.FromImage(bmpOut)

        gIn.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        gIn.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
        gIn.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        gIn.DrawImage(bmpIn, 0, 0, bmpOut.Width, bmpOut.Height)
        gIn.Dispose()
        bmpIn.Dispose()
        Return bmpOut
    End Function
    ''' <summary>
    ''' Same scaling for an Image; the input is not disposed, so the caller keeps ownership of it.
    ''' </summary>
    Public Shared Function Zoom32(ByVal i As Image) As Image
        Dim bmpIn As Image = i
        Dim gIn As Graphics
        Dim bmpOut As New Bitmap(32, 32)
        gIn = Graphics.FromImage(bmpOut)

        gIn.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        gIn.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
        gIn.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        gIn.DrawImage(bmpIn, 0, 0, bmpOut.Width, bmpOut.Height)
        gIn.Dispose()
        Return bmpOut
    End Function
    ''' <summary>
    ''' The 16 by 16 variant uses bicubic interpolation, and SourceOver blends the source onto the
    ''' new, transparent bitmap.
    ''' </summary>
    Public Shared Function Zoom16(ByVal i As Image) As Image
        Dim bmpIn As Image = i
        Dim gIn As Graphics
        Dim bmpOut As New Bitmap(16, 16)
        gIn = Graphics.FromImage(bmpOut)

        gIn.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        gIn.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        gIn.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        gIn.CompositingMode = Drawing2D.CompositingMode.SourceOver

        gIn.DrawImage(bmpIn, 0, 0, bmpOut.Width, bmpOut.Height)
        gIn.Dispose()
        Return bmpOut
    End Function
    Public Shared Function Zoom16(ByVal i As Icon) As Image
        Dim bmpIn = i.ToBitmap
        Dim gIn As Graphics
        Dim bmpOut As New Bitmap(16, 16)
        gIn = Graphics.FromImage(bmpOut)

        gIn.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        gIn.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        gIn.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        gIn.CompositingMode = Drawing2D.CompositingMode.SourceOver

        gIn.DrawImage(bmpIn, 0, 0, bmpOut.Width, bmpOut.Height)
        gIn.Dispose()
        bmpIn.Dispose()
        Return bmpOut
    End Function

    ''' <summary>
    ''' Turns full-width commas and ideographic spaces into ASCII ones, takes the main and joined
    ''' table names from the SQL, and lets each table class rewrite the text in turn. Each class
    ''' applies Translate_Field_With_Table and then Translate_SQL_Alias, with the main table first.
    ''' Class names are "ERP.t_" plus the table name, matched ignoring case, so table Order needs
    ''' ERP.t_Order; if no such type exists, CreateInstance returns Nothing and the next call
    ''' throws.
    ''' </summary>
    Public Overloads Shared Function Translate_SQL_With_Alias(ByVal Sql As String) As String
        Sql = Sql.Replace("，", ",")
        Sql = Sql.Replace("　", " ")
        Dim MainTable As String = DataControl.DC.Get_MainTable_From_SQL(Sql) '主表名
        Dim JoinTables As List(Of String) = DataControl.DC.Get_JoinTable_From_SQL(Sql) '从表表名
        Dim M As System.Reflection.Assembly = My.Application.GetType.Assembly
        Dim dcMain As BaseTable = M.CreateInstance("ERP.t_" & MainTable, True)
        Sql = dcMain.Translate_Field_With_Table(Sql)
        Sql = dcMain.Translate_SQL_Alias(Sql)
        For i = 0 To JoinTables.Count - 1
            Dim S As String = JoinTables(i)
            Dim dcJoin As BaseTable = M.CreateInstance("ERP.t_" & S, True)
            Sql = dcJoin.Translate_Field_With_Table(Sql)
            Sql = dcJoin.Translate_SQL_Alias(Sql)
        Next
        Return Sql
    End Function
    ''' <summary>
    ''' Same reflection lookup as Translate_SQL_With_Alias; it returns Nothing when no ERP.t_ class
    ''' matches TableName, ignoring case.
    ''' </summary>
    Public Shared Function Get_BaseTable(ByVal TableName As String) As BaseTable
        Dim M As System.Reflection.Assembly = My.Application.GetType.Assembly
        Return M.CreateInstance("ERP.t_" & TableName, True)
    End Function

End Class

Public Class PDFolder
    Public PD As File_System
    Public PD_Index As Integer
    Public Folder As Long
End Class

''' <summary>
''' The constructor sets only the three view references; StartDate, EndDate, ShowAllProduct and P_ID
''' keep their defaults (Date.MinValue, False, 0) until assigned.
''' </summary>
Public Structure View_DP
    Public DPView As DPView
    Public DateView As DateView
    Public dgv As DataGridView
    Public StartDate As Date
    Public EndDate As Date
    Public ShowAllProduct As Boolean
    Public P_ID As Long
    Public Sub New(ByVal xdpv As DPView, ByVal xdv As DateView, ByVal xdgv As DataGridView)
        Me.DPView = xdpv
        Me.DateView = xdv
        dgv = xdgv
    End Sub
End Structure

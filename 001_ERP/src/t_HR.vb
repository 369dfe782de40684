Imports DataControl

''' <summary>Table: HR (t_HR)
''' People of the group: name, contact and photo.
''' </summary>
Public Class t_HR
    Inherits BaseTable

    Public Const c_HR_ID As String = "HR_ID"
    Public Const c_HR_Name As String = "HR_Name"
    Public Const c_HR_Telephone As String = "HR_Telephone"
    Public Const c_HR_Cellphone As String = "HR_Cellphone"
    Public Const c_HR_Email As String = "HR_Email"
    Public Const c_HR_Photo As String = "HR_Photo"

    Public Const cl_Field As String = "HR_ID,HR_Name,HR_Telephone,HR_Cellphone,HR_Email,HR_Photo"

    Public Enum en_HR
        e_HR_ID = 0
        e_HR_Name = 1
        e_HR_Telephone = 2
        e_HR_Cellphone = 3
        e_HR_Email = 4
        e_HR_Photo = 5
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "HR"

    Private Shared ReadOnly mIDCol As String = c_HR_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_HR.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "hr_id", "hr_name", "hr_telephone", "hr_cellphone", "hr_email", "hr_photo"
        })

    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field
        End Get
    End Property

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property
    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property
    ''' <summary>
    ''' The base constructor runs before the field initialiser, so an empty name falls back to HR.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "HR"
            End If
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    Public Function GetColName(index As en_HR) As String
        Return Cols(index)
    End Function

    Public Property f_HR_ID() As Integer
        Get
            Return GetValue(c_HR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_HR_ID, Value)
            NewDirtyCol(c_HR_ID)
        End Set
    End Property
    Public Property f_HR_Name() As String
        Get
            Return GetValue(c_HR_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_HR_Name, Value)
            NewDirtyCol(c_HR_Name)
        End Set
    End Property
    Public Property f_HR_Telephone() As String
        Get
            Return GetValue(c_HR_Telephone)
        End Get
        Set(ByVal Value As String)
            SetValue(c_HR_Telephone, Value)
            NewDirtyCol(c_HR_Telephone)
        End Set
    End Property
    Public Property f_HR_Cellphone() As String
        Get
            Return GetValue(c_HR_Cellphone)
        End Get
        Set(ByVal Value As String)
            SetValue(c_HR_Cellphone, Value)
            NewDirtyCol(c_HR_Cellphone)
        End Set
    End Property
    Public Property f_HR_Email() As String
        Get
            Return GetValue(c_HR_Email)
        End Get
        Set(ByVal Value As String)
            SetValue(c_HR_Email, Value)
            NewDirtyCol(c_HR_Email)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "Shared finders"
    ''' <summary>
    ''' HR_ID of the person with exactly this name, or 0 when nobody has it. With several people of
    ''' the same name the lowest HR_ID is given.
    ''' </summary>
    Public Shared Function Name2ID(ByVal HR_Name As String, ByVal T As SqlClient.SqlTransaction) As Long
        If HR_Name Is Nothing OrElse HR_Name.Trim = "" Then Return 0
        Dim dr As DataRow = PRow(T, "Select Top 1 HR_ID From HR Where HR_Name=@p0 Order By HR_ID", HR_Name.Trim)
        If dr Is Nothing Then Return 0
        Return CLng(dr("HR_ID"))
    End Function
    ''' <summary>
    ''' Name of the person, or "" when the HR_ID is unknown.
    ''' </summary>
    Public Shared Function ID2Name(ByVal HR_ID As Long, ByVal T As SqlClient.SqlTransaction) As String
        Dim dr As DataRow = PRow(T, "Select HR_Name From HR Where HR_ID=@p0", HR_ID)
        If dr Is Nothing Then Return ""
        Return DC.NotNull(dr("HR_Name"))
    End Function
    ''' <summary>
    ''' The stored photo scaled to fit a square of Size pixels, keeping its proportions. Nothing when
    ''' the person has no photo.
    ''' </summary>
    Public Shared Function GetPhoto(ByVal HR_ID As Long, ByVal Size As Integer) As Image
        Dim dr As DataRow = PRow("Select HR_Photo From HR Where HR_ID=@p0", HR_ID)
        If dr Is Nothing OrElse IsDBNull(dr("HR_Photo")) Then Return Nothing
        Dim B() As Byte = dr("HR_Photo")
        If B.Length = 0 Then Return Nothing
        Using ms As New IO.MemoryStream(B)
            Using src As Image = Image.FromStream(ms)
                Dim k As Double = Math.Min(Size / src.Width, Size / src.Height)
                Dim w As Integer = Math.Max(1, CInt(src.Width * k)), h As Integer = Math.Max(1, CInt(src.Height * k))
                Dim bmp As New Bitmap(w, h)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g.DrawImage(src, 0, 0, w, h)
                End Using
                Return bmp
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The photo as a 100-pixel picture, as the sign-in form shows it.
    ''' </summary>
    Public Shared Function GetIcon100(ByVal HR_ID As Integer) As Image
        Return GetPhoto(HR_ID, 100)
    End Function
    ''' <summary>
    ''' Turns a list of names (separated by commas, semicolons, the Chinese 、 or spaces) into HR
    ''' records. Names nobody has make the whole list fail: the result is Nothing and, with ShowMsg,
    ''' a message names them after Purpose. With MustHaveOne an empty list fails the same way.
    ''' </summary>
    Public Shared Function Convert_Names_To_HR_List(ByVal Names As String, ByVal Purpose As String, ByVal ShowMsg As Boolean, ByVal MustHaveOne As Boolean) As List(Of t_HR)
        Dim L As New List(Of t_HR)
        Dim Missing As New List(Of String)
        Dim Parts() As String = If(Names, "").Split(New Char() {","c, "，"c, ";"c, "；"c, "、"c, " "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
        For Each N As String In Parts
            Dim dr As DataRow = PRow("Select Top 1 * From HR Where HR_Name=@p0 Order By HR_ID", N.Trim)
            If dr Is Nothing Then
                Missing.Add(N.Trim)
            ElseIf Not L.Exists(Function(x) x.f_HR_ID = CInt(dr("HR_ID"))) Then
                L.Add(New t_HR(dr))
            End If
        Next
        If Missing.Count > 0 Then
            If ShowMsg Then MsgBox(Purpose & "：人事数据库无法找到 " & String.Join("、", Missing), MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        If MustHaveOne AndAlso L.Count = 0 Then
            If ShowMsg Then MsgBox("请输入" & Purpose, MsgBoxStyle.Exclamation)
            Return Nothing
        End If
        Return L
    End Function
#End Region
End Class

' Maps rows of the P_Equip_ProtoType table onto a BaseTable subclass, each row carrying a company,
' a workshop and a facility type. The enum, the mCols list and the c_ constants name the same nine
' columns; GetColName turns an enum value into a column name by position, and FS, SetValue and the
' Update overloads build on it. The s_F overrides hand field lists to BaseTable, the f_ properties
' read and write single columns, and ListMe and DictionaryMe wrap each queried row in a new
' instance. Get_Bu_Equip_ProtoType is a shared query returning a display table for one workshop.
Imports DataControl
Imports System.Data.SqlClient
Public Class t_P_Equip_Prototype
    Inherits BaseTable

    ''' <summary>
    ''' Values run from 0 to 8 in declaration order and serve as indexes into mCols, so the two must
    ''' match entry for entry; for example e_PEP_Name is 4 and maps to "pep_name".
    ''' </summary>
    Public Enum en_P_Equip_ProtoType
        e_PEP_ID
        e_Company_ID
        e_Bu_ID
        e_PEP_ShowName
        e_PEP_Name
        e_PEP_Spec
        e_PEP_Capability
        e_PEP_Remark
        e_Facility_Type_ID
    End Enum
    Public Const c_PEP_ID = "PEP_ID"
    Public Const c_Company_ID = "Company_ID"
    Public Const c_Bu_ID = "Bu_ID"
    Public Const c_PEP_ShowName = "PEP_ShowName"
    Public Const c_PEP_Name = "PEP_Name"
    Public Const c_PEP_Spec = "PEP_Spec"
    Public Const c_PEP_Capability = "PEP_Capability"
    Public Const c_PEP_Remark = "PEP_Remark"
    Public Const c_Facility_Type_ID = "Facility_Type_ID"
    ''' <summary>
    ''' Both lists name the nine columns in enum order, and s_F and s_F_C return them.
    ''' </summary>
    Public Const cl_Field = "PEP_ID,Company_ID,Bu_ID,PEP_ShowName,PEP_Name,PEP_Spec,PEP_Capability,PEP_Remark,Facility_Type_ID"
    Public Const cl_Field_C = "PEP_ID,Company_ID,Bu_ID,PEP_ShowName,PEP_Name,PEP_Spec,PEP_Capability,PEP_Remark,Facility_Type_ID"

    Public Const cl_Sum = ""
    Public Const cl_Sum_C = ""

    Public Const cl_Dot2 = ""
    Public Const cl_Dot2_C = ""

    Public Const cl_Dot4 = ""
    Public Const cl_Dot4_C = ""

    Public Const cl_Dot10 = ""
    Public Const cl_Dot10_C = ""

    ''' <summary>
    ''' This override and the other s_F overrides below return the class constants above unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return cl_Dot2
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return cl_Dot2_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return cl_Dot4
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return cl_Dot4_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return cl_Dot10
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return cl_Dot10_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return cl_Sum
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return cl_Sum_C
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return cl_Field
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return cl_Field_C
        End Get
    End Property

    ''' <summary>
    ''' Writes the eight non-key columns through their f_ setters and leaves PEP_ID alone. Omitted
    ''' arguments are still written, as 0 for the Integer ones (Nothing for an Integer is 0) and ""
    ''' for the strings, so Fill_All(5) sets Company_ID to 5 and sets every other non-key field to 0
    ''' or "".
    ''' </summary>
    Public Sub Fill_All(Optional ByVal p_Company_ID As Integer = Nothing, Optional ByVal p_Bu_ID As Integer = Nothing, Optional ByVal p_PEP_ShowName As String = "", Optional ByVal p_PEP_Name As String = "", Optional ByVal p_PEP_Spec As String = "", Optional ByVal p_PEP_Capability As String = "", Optional ByVal p_PEP_Remark As String = "", Optional ByVal p_Facility_Type_ID As Integer = Nothing)
        f_Company_ID = p_Company_ID
        f_Bu_ID = p_Bu_ID
        f_PEP_ShowName = p_PEP_ShowName
        f_PEP_Name = p_PEP_Name
        f_PEP_Spec = p_PEP_Spec
        f_PEP_Capability = p_PEP_Capability
        f_PEP_Remark = p_PEP_Remark
        f_Facility_Type_ID = p_Facility_Type_ID
    End Sub


#Region "需独立开发的表函数"
    ''' <summary>
    ''' Returns one row per prototype of the given workshop: PEP_ID and Bu_ID, then columns under
    ''' Chinese display aliases, with Bu and Facility_Type joined through DC.Join on Bu_ID and
    ''' Facility_Type_ID. xBu.ID is concatenated into the WHERE clause, so xBu must not be Nothing.
    ''' </summary>
    Public Shared Function Get_Bu_Equip_ProtoType(ByVal xBu As Bu) As DataTable
        Return DC.GetTable("Select PEP_ID, P_Equip_Prototype.Bu_ID,Bu.Bu_Name As 车间, PEP_ShowName As 设备通称, PEP_Name As 设备名, PEP_Spec As 规格, Facility_Type As 类型, PEP_Capability As 生产能力描述, PEP_Remark As 备注 " & _
                           " From P_Equip_Prototype " & _
                           DC.Join("P_Equip_Prototype", "Bu", c_Bu_ID) & _
                           DC.Join("P_Equip_Prototype", "Facility_Type", c_Facility_Type_ID) & _
                           " Where P_Equip_Prototype.Bu_ID=" & xBu.ID, True)
    End Function
#End Region


    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' An empty object over another table of the same layout; other instances keep their own.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String)
        MyBase.New()
        ' Field initialisers run right after MyBase.New, so this assignment replaces the default
        ' name for this instance.
        mTable = UserDefineTableName
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal Dr As DataRow)
        MyBase.New(mop, Dr)
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal UserDefineTableName As String, ByVal ID As Long)
        MyBase.New(UserDefineTableName, ID)
        ' The base constructor receives the name as an argument; setting mTable afterwards makes
        ' the Table property return the same name from then on.
        mTable = UserDefineTableName
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        op = mop
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal UserDefineTableName As String, ByVal ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(ByVal WhereField As String, ByVal WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal WhereField As String, ByVal WhereFieldValue() As Object)
        MyBase.New(mop, WhereField, WhereFieldValue)
    End Sub

    ''' <summary>
    ''' Pairs F(i) with FV(i) and calls the string-keyed SetValue for each pair, and arrays of
    ''' different length throw before any value is set. For F = {e_PEP_Name, e_PEP_Spec} and FV =
    ''' {"A", "B"}, it sets pep_name to "A" and then pep_spec to "B". A failure part-way leaves the
    ''' earlier values set and is rethrown unchanged.
    ''' </summary>
    Public Overloads Sub SetValue(ByVal F() As en_P_Equip_ProtoType, ByVal FV() As Object)
        If F.GetLength(0) <> FV.GetLength(0) Then Throw New Exception("赋值列个数与值个数不等。")
        Try
            For i = 0 To F.GetLength(0) - 1
                SetValue(GetColName(F(i)), FV(i))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "  Update  "
    ''' <summary>
    ''' Each enum-array overload turns F into a comma list with FS and passes it to the base Update,
    ''' either plain, with a transaction or with an Op.
    ''' </summary>
    Public Overloads Sub Update(ByVal F() As en_P_Equip_ProtoType)
        Update(FS(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlTransaction, ByVal F() As en_P_Equip_ProtoType)
        Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(ByVal mop As Op, ByVal F() As en_P_Equip_ProtoType)
        Update(mop, FS(F))
    End Sub

    ''' <summary>
    ''' The single-column overloads skip FS and pass the one name from GetColName.
    ''' </summary>
    Public Overloads Sub Update(ByVal F As en_P_Equip_ProtoType)
        Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlClient.SqlTransaction, ByVal F As en_P_Equip_ProtoType)
        Update(T, GetColName(F))
    End Sub
    Public Overloads Sub Update(ByVal mop As Op, ByVal F As en_P_Equip_ProtoType)
        Update(mop, GetColName(F))
    End Sub

    ''' <summary>
    ''' Joins the mapped names with commas and no spaces: {e_PEP_ID, e_Bu_ID} gives "pep_id,bu_id",
    ''' and an empty array returns "".
    ''' </summary>
    Public Function FS(ByVal F() As en_P_Equip_ProtoType) As String
        If F.Length = 0 Then Return ""
        If F.Length = 1 Then Return GetColName(F(0))
        Dim FF As String
        FF = GetColName(F(0))
        For i = 1 To F.Length - 1
            FF = FF & "," & GetColName(F(i))
        Next
        Return FF
    End Function
#End Region

    ''' <summary>
    ''' Table name of this instance: the default, or the UserDefineTableName its constructor took.
    ''' </summary>
    Private mTable As String = "P_Equip_ProtoType"
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    ''' <summary>
    ''' Shared and fixed, so every instance, whatever its table name, uses PEP_ID as the key column.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "PEP_ID"

    ''' <summary>
    ''' Per instance and Nothing until assigned; nothing in this class assigns it or
    ''' mDefault_DataBase.
    ''' </summary>
    Private mDefault_ConnectionString As String
    Public Overrides Property Default_ConnectionString As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal value As String)
            mDefault_ConnectionString = value
        End Set
    End Property

    Private mDefault_DataBase As String
    Public Overrides Property Default_DataBase As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal value As String)
            mDefault_DataBase = value
        End Set
    End Property

    Public Overrides ReadOnly Property Table As String
        Get
            ' The base constructors read the name before mTable is initialised.
            Return If(mTable, "P_Equip_ProtoType")
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property
    ''' <summary>
    ''' Lower-case names in enum order; GetColName indexes this list directly, so an enum value
    ''' outside 0 to 8 throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String) From {"pep_id", "company_id", "bu_id", "pep_showname", "pep_name", "pep_spec", "pep_capability", "pep_remark", "facility_type_id"}
    ''' <summary>
    ''' No return type is declared, so the column name comes back as an Object.
    ''' </summary>
    Public Function GetColName(ByVal index As en_P_Equip_ProtoType)
        Return Cols(index)
    End Function


    ''' <summary>
    ''' Each f_ property reads or writes one column through BaseTable's GetValue and SetValue, keyed
    ''' by its c_ constant, and the getter's result is converted implicitly to the property's type.
    ''' </summary>
    Public Property f_PEP_ID() As Long
        Get
            Return GetValue(c_PEP_ID)
        End Get
        Set(ByVal value As Long)
            SetValue(c_PEP_ID, value)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Company_ID, value)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Bu_ID, value)
        End Set
    End Property
    Public Property f_PEP_ShowName() As String
        Get
            Return GetValue(c_PEP_ShowName)
        End Get
        Set(ByVal value As String)
            SetValue(c_PEP_ShowName, value)
        End Set
    End Property
    Public Property f_PEP_Name() As String
        Get
            Return GetValue(c_PEP_Name)
        End Get
        Set(ByVal value As String)
            SetValue(c_PEP_Name, value)
        End Set
    End Property
    Public Property f_PEP_Spec() As String
        Get
            Return GetValue(c_PEP_Spec)
        End Get
        Set(ByVal value As String)
            SetValue(c_PEP_Spec, value)
        End Set
    End Property
    Public Property f_PEP_Capability() As String
        Get
            Return GetValue(c_PEP_Capability)
        End Get
        Set(ByVal value As String)
            SetValue(c_PEP_Capability, value)
        End Set
    End Property
    Public Property f_PEP_Remark() As String
        Get
            Return GetValue(c_PEP_Remark)
        End Get
        Set(ByVal value As String)
            SetValue(c_PEP_Remark, value)
        End Set
    End Property
    Public Property f_Facility_Type_ID() As Integer
        Get
            Return GetValue(c_Facility_Type_ID)
        End Get
        Set(ByVal value As Integer)
            SetValue(c_Facility_Type_ID, value)
        End Set
    End Property

#Region "ListMe"
    ''' <summary>
    ''' Runs SmartQuery over all columns with the given filter and wraps each row through the
    ''' DataRow constructor, so the new objects carry the default table name even when this instance
    ''' uses another; no rows gives an empty list.
    ''' </summary>
    Public Overloads Function ListMe(ByVal WhereField As String, ByVal WhereFieldValue As Object) As List(Of t_P_Equip_Prototype)
        Dim rtn As New List(Of t_P_Equip_Prototype)
        Dim tmp = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To tmp.Rows.Count - 1
            Dim E As New t_P_Equip_Prototype(tmp.Rows(i))
            rtn.Add(E)
        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Same as above, but the filter values go to SmartQuery as an array.
    ''' </summary>
    Public Overloads Function ListMe(ByVal WhereField As String, ByVal WhereFieldValue() As Object) As List(Of t_P_Equip_Prototype)
        Dim rtn As New List(Of t_P_Equip_Prototype)
        Dim tmp = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To tmp.Rows.Count - 1
            Dim E As New t_P_Equip_Prototype(tmp.Rows(i))
            rtn.Add(E)
        Next
        Return rtn
    End Function
#End Region

#Region "DictionaryMe"
    ''' <summary>
    ''' Keys each object by its IDValue, and Dictionary.Add throws ArgumentException if two rows
    ''' share an ID.
    ''' </summary>
    Public Overloads Function DictionaryMe(ByVal WhereField As String, ByVal WhereFieldValue As Object) As Dictionary(Of Long, t_P_Equip_Prototype)
        Dim rtn As New Dictionary(Of Long, t_P_Equip_Prototype)
        Dim tmp = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To tmp.Rows.Count - 1
            Dim E As New t_P_Equip_Prototype(tmp.Rows(i))
            rtn.Add(E.IDValue, E)
        Next
        Return rtn
    End Function
    Public Overloads Function DictionaryMe(ByVal WhereField As String, ByVal WhereFieldValue() As Object) As Dictionary(Of Long, t_P_Equip_Prototype)
        Dim rtn As New Dictionary(Of Long, t_P_Equip_Prototype)
        Dim tmp = SmartQuery("*", WhereField, WhereFieldValue)
        For i = 0 To tmp.Rows.Count - 1
            Dim E As New t_P_Equip_Prototype(tmp.Rows(i))
            rtn.Add(E.IDValue, E)
        Next
        Return rtn
    End Function
#End Region
End Class

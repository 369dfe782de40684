Imports DataControl

''' <summary>Table: Bu (t_Bu)
''' Business units (the record; Bu is the loaded object). A unit that replaced another keeps the
''' old one in Old_Bu_ID.
''' </summary>
Public Class t_Bu
    Inherits BaseTable

    ''' <summary>
    ''' These are the mixed-case column keys. Only Bu_Name has a typed property (f_Bu_Name), so the
    ''' other columns are read and written through these constants.
    ''' </summary>
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Bu_Name As String = "Bu_Name"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_CC_ID As String = "CC_ID"
    Public Const c_ID_Supplier As String = "ID_Supplier"
    Public Const c_ID_Customer As String = "ID_Customer"
    Public Const c_ID_CF As String = "ID_CF"
    Public Const c_Share_Bu_ID As String = "Share_Bu_ID"
    Public Const c_Old_Bu_ID As String = "Old_Bu_ID"
    Public Const c_Enabled As String = "Enabled"

    ''' <summary>
    ''' The columns must stay in the same order as en_Bu and mCols, and both s_F and s_F_C return
    ''' this list.
    ''' </summary>
    Public Const cl_Field As String = "Bu_ID,Bu_Name,Company_ID,CC_ID,ID_Supplier,ID_Customer,ID_CF,Share_Bu_ID,Old_Bu_ID,Enabled"

    ''' <summary>
    ''' The explicit values 0 to 9 are positions in mCols, so GetColName(e_Old_Bu_ID) reads index 8
    ''' and returns "old_bu_id".
    ''' </summary>
    Public Enum en_Bu
        e_Bu_ID = 0
        e_Bu_Name = 1
        e_Company_ID = 2
        e_CC_ID = 3
        e_ID_Supplier = 4
        e_ID_Customer = 5
        e_ID_CF = 6
        e_Share_Bu_ID = 7
        e_Old_Bu_ID = 8
        e_Enabled = 9
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Bu"

    Private Shared ReadOnly mIDCol As String = c_Bu_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Bu.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "bu_id", "bu_name", "company_id", "cc_id", "id_supplier", "id_customer", "id_cf", "share_bu_id", "old_bu_id", "enabled"
        })

    ''' <summary>
    ''' No column is named in any of the grouped field lists for this table.
    ''' </summary>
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

    ''' <summary>
    ''' This is per-instance storage, and nothing here sets a default, so it is Nothing until
    ''' assigned.
    ''' </summary>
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to Bu.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB compares Nothing equal to "", so an unassigned field also takes the fallback,
            ' which is then kept for later reads.
            If mTable = "" Then
                mTable = "Bu"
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
    ''' <summary>
    ''' This returns the lower-case name, not the c_ constant, so "Bu_Name" and
    ''' GetColName(e_Bu_Name) differ only by case.
    ''' </summary>
    Public Function GetColName(index As en_Bu) As String
        Return Cols(index)
    End Function

    Public Property f_Bu_Name() As String
        Get
            Return GetValue(c_Bu_Name)
        End Get
        Set(ByVal Value As String)
            ' SetValue stores the value and NewDirtyCol records the column under the same name, in
            ' that order.
            SetValue(c_Bu_Name, Value)
            NewDirtyCol(c_Bu_Name)
        End Set
    End Property

#Region "9.构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Get_Possible_New_Bu and GetBu_BySupplier_ID use this overload to wrap the row that PRow
    ''' returns.
    ''' </summary>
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

    ''' <summary>
    ''' The unit that replaced this one (its Old_Bu_ID is this Bu_ID), or this unit itself.
    ''' </summary>
    Public Function Get_Possible_New_Bu() As t_Bu
        ' This follows only one replacement step. If unit 5 was replaced by 9 and 9 by 12, calling
        ' this on 5 returns 9, not 12. When two units both name 5 as their old unit, Order By
        ' Bu_ID Desc makes the higher Bu_ID win.
        Dim dr As DataRow = PRow("Select Top 1 * From Bu Where Old_Bu_ID=@p0 Order By Bu_ID Desc", IDValue)
        ' When no unit replaced this one, the method returns this same instance rather than a
        ' freshly loaded record.
        If dr Is Nothing Then Return Me
        Return New t_Bu(dr)
    End Function
    ''' <summary>
    ''' The unit whose supplier record is Supplier_ID (goods it sends to other units), or Nothing.
    ''' </summary>
    Public Shared Function GetBu_BySupplier_ID(ByVal Supplier_ID As Long) As t_Bu
        ' If several units share the supplier record, Order By Bu_ID makes the lowest Bu_ID win.
        Dim dr As DataRow = PRow("Select Top 1 * From Bu Where ID_Supplier=@p0 Order By Bu_ID", Supplier_ID)
        ' Callers must check for Nothing, because unlike Get_Possible_New_Bu this method has no
        ' fallback record.
        If dr Is Nothing Then Return Nothing
        Return New t_Bu(dr)
    End Function
    ''' <summary>
    ''' Fills the combo box with the units of the company (Bu_Name shown, Bu_ID as value); disabled
    ''' units only with ShowDisabled.
    ''' </summary>
    Public Shared Sub Bind_To_ComboBox(ByVal cbo As ComboBox, ByVal Company_ID As Integer, ByVal ShowDisabled As Boolean)
        ' @p1 switches the filter off. With ShowDisabled True it is 1 and every unit of the
        ' company is listed. With False it is 0 and only units whose Enabled is null or 1 remain,
        ' so a null Enabled counts as enabled and Enabled=0 is hidden.
        cbo.DataSource = PTable("Select Bu_ID, Bu_Name From Bu Where Company_ID=@p0 And (@p1=1 Or Enabled Is Null Or Enabled=1) Order By Bu_ID",
                                Company_ID, If(ShowDisabled, 1, 0))
        ' These names must match the two columns in the Select above, so changing that list means
        ' changing these too.
        cbo.DisplayMember = "Bu_Name"
        cbo.ValueMember = "Bu_ID"
    End Sub
End Class

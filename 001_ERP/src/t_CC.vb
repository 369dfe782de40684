Imports DataControl

''' <summary>Table: CC (t_CC)
''' Cost centres (divisions) of the companies. Cost centres with the same Pay_Union settle customer
''' payments together.
''' </summary>
Public Class t_CC
    Inherits BaseTable

    ''' <summary>
    ''' These names are the keys given to GetValue, SetValue and NewDirtyCol. They match the
    ''' lower-case names in mCols only when case is ignored.
    ''' </summary>
    Public Const c_CC_ID As String = "CC_ID"
    Public Const c_CC_Name As String = "CC_Name"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_CC_Enabled As String = "CC_Enabled"
    Public Const c_Pay_Union As String = "Pay_Union"

    ''' <summary>
    ''' Lists the five columns in the same order as en_CC and mCols. Both s_F and s_F_C return it
    ''' unchanged.
    ''' </summary>
    Public Const cl_Field As String = "CC_ID,CC_Name,Company_ID,CC_Enabled,Pay_Union"

    ''' <summary>
    ''' Each value is used as an index into Cols, so the order must follow mCols. For example,
    ''' e_Company_ID = 2 makes GetColName return "company_id", in lower case, not the c_Company_ID
    ''' spelling.
    ''' </summary>
    Public Enum en_CC
        e_CC_ID = 0
        e_CC_Name = 1
        e_Company_ID = 2
        e_CC_Enabled = 3
        e_Pay_Union = 4
    End Enum

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "CC"

    Private Shared ReadOnly mIDCol As String = c_CC_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_CC.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cc_id", "cc_name", "company_id", "cc_enabled", "pay_union"
        })

    ''' <summary>
    ''' This property and the next seven group properties all return an empty string for CC. Only
    ''' s_F and s_F_C carry a column list.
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
    ''' The base constructor runs before the field initialiser, so an empty name falls back to CC.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In Visual Basic a Nothing string also compares equal to "", so this test catches the
            ' uninitialised field as well.
            If mTable = "" Then
                mTable = "CC"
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
    Public Function GetColName(index As en_CC) As String
        ' The enum widens to its integer value for the index. For example, e_Pay_Union (4) gives
        ' "pay_union". A value outside 0 to 4 makes the list throw ArgumentOutOfRangeException.
        Return Cols(index)
    End Function

    Public Property f_CC_Name() As String
        Get
            Return GetValue(c_CC_Name)
        End Get
        Set(ByVal Value As String)
            ' The value is written first and the column is then marked dirty. CC_Name is the only
            ' column with a typed property in this class.
            SetValue(c_CC_Name, Value)
            NewDirtyCol(c_CC_Name)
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

    ''' <summary>
    ''' "(id,...)" of the cost centres that settle payments together with CC_ID (itself included).
    ''' </summary>
    Public Shared Function Get_CC_Pay_Union(ByVal CC_ID As Integer) As String
        ' Get_Pay_Union returns its rows ordered by CC_ID, so the list is built in that order.
        Return DC.SQL_Get_List(Get_Pay_Union(CC_ID), "CC_ID")
    End Function
    ''' <summary>
    ''' "(id,...)" of the companies of those cost centres.
    ''' </summary>
    Public Shared Function Get_Company_Pay_Union(ByVal CC_ID As Integer) As String
        ' Every cost centre found contributes its own row, so two of them under one company both
        ' hand that Company_ID to the list.
        Return DC.SQL_Get_List(Get_Pay_Union(CC_ID), "Company_ID")
    End Function
    Private Shared Function Get_Pay_Union(ByVal CC_ID As Integer) As DataTable
        ' Both @p0 markers refer to the single CC_ID argument. The first test always keeps CC_ID
        ' itself; other rows match only when CC_ID's Pay_Union is set and equal to theirs. For
        ' example, if CC 3 and CC 7 share Pay_Union 2, either ID gives rows 3 and 7. A CC with a
        ' Null Pay_Union gives only itself, because the subquery yields Null and no equality
        ' holds. An unknown CC_ID gives no rows.
        Return PTable("Select CC.CC_ID, CC.Company_ID From CC Where CC.CC_ID=@p0 Or (CC.Pay_Union Is Not Null " &
                      "And CC.Pay_Union=(Select Pay_Union From CC As U Where U.CC_ID=@p0)) Order By CC.CC_ID", CC_ID)
    End Function
End Class

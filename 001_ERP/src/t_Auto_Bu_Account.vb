Imports DataControl

''' <summary>
''' Table: Auto_Bu_Account (t_Auto_Bu_Account). A pair of business units between which goods are booked
''' automatically: a transfer from the supplier's unit to the customer's unit needs no separate receipt.
''' </summary>
Public Class t_Auto_Bu_Account
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Auto_Bu_Account
        e_ABA_ID
        e_Supplier_Bu_ID
        e_Customer_Bu_ID
    End Enum
    ''' <summary>
    ''' These mixed-case names are the keys that GetValue and SetValue take in the typed properties
    ''' below, while GetColName returns the lower-case spelling from mCols, so compare the two
    ''' without regard to case.
    ''' </summary>
    Public Const c_ABA_ID As String = "ABA_ID"
    Public Const c_Supplier_Bu_ID As String = "Supplier_Bu_ID"
    Public Const c_Customer_Bu_ID As String = "Customer_Bu_ID"

    ''' <summary>
    ''' This lists the same three columns in the same order as mCols and the enum. s_F and s_F_C
    ''' return this text written out rather than these constants, so a new column has to go into
    ''' every one of these places.
    ''' </summary>
    Public Const cl_Field As String = "ABA_ID,Supplier_Bu_ID,Customer_Bu_ID"
    Public Const cl_Field_C As String = "ABA_ID,Supplier_Bu_ID,Customer_Bu_ID"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Auto_Bu_Account"

    ''' <summary>
    ''' This is shared by every instance, unlike the connection and database fields below.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_ABA_ID
    ''' <summary>
    ''' Positions in this list are the en_Auto_Bu_Account values, so position 1 is supplier_bu_id
    ''' and position 2 is customer_bu_id.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "aba_id", "supplier_bu_id", "customer_bu_id"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' None of the grouped field lists names a column for this table, and every one of them returns
    ''' the empty string.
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
    ''' <summary>
    ''' This is the full column list, and the plain and _C variants return the same text.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "ABA_ID,Supplier_Bu_ID,Customer_Bu_ID"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "ABA_ID,Supplier_Bu_ID,Customer_Bu_ID"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The value is held per instance, so each new record has Nothing here until a caller sets it.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Auto_Bu_Account.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB compares Nothing equal to "", so this also catches a field that was never
            ' assigned. The fallback is stored, so later reads skip the test.
            If mTable = "" Then
                mTable = "Auto_Bu_Account"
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
    ''' Cols(index) converts the enum to its integer. For example, e_Customer_Bu_ID is 2 and yields
    ''' "customer_bu_id", the lower-case form of c_Customer_Bu_ID.
    ''' </summary>
    Public Function GetColName(index As en_Auto_Bu_Account) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter stores the value through SetValue and then passes the same column name to
    ''' NewDirtyCol, so keep that pair together when adding a column.
    ''' </summary>
    Public Property f_ABA_ID() As Integer
        Get
            Return GetValue(c_ABA_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_ABA_ID, Value)
            NewDirtyCol(c_ABA_ID)
        End Set
    End Property
    ''' <summary>
    ''' This is the unit that sends the goods in this pair.
    ''' </summary>
    Public Property f_Supplier_Bu_ID() As Integer
        Get
            Return GetValue(c_Supplier_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Supplier_Bu_ID, Value)
            NewDirtyCol(c_Supplier_Bu_ID)
        End Set
    End Property
    ''' <summary>
    ''' This is the unit that receives the goods in this pair.
    ''' </summary>
    Public Property f_Customer_Bu_ID() As Integer
        Get
            Return GetValue(c_Customer_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Customer_Bu_ID, Value)
            NewDirtyCol(c_Customer_Bu_ID)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' This class has only this constructor and the DataRow one, so it has no overload that loads a
    ''' record by ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' This wraps a row that has already been read.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

End Class

''' <summary>Table: Account_Pallet (t_Account_Pallet)
''' A pallet of a business unit, with its status, and the delivery it goes out in: the product and
''' version it holds, its pallet number, its number within the delivery and its quantity (frmLogis_Main
''' lists a delivery's pallets by a Query joining PS_Version, Product and Bu on these columns).
''' </summary>
Public Class t_Account_Pallet
    Inherits BaseTable

    ''' <summary>
    ''' Only these three columns get a name constant and a typed property in this class; the other
    ''' six columns listed in cl_Field are reachable here only by name, through Cols or GetColName.
    ''' </summary>
    Public Const c_Pallet_ID As String = "Pallet_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Status_ID As String = "Status_ID"

    ''' <summary>
    ''' cl_Field and cl_Field_C are identical. Both list all nine columns in the same order as mCols
    ''' and en_Account_Pallet, and s_F and s_F_C return them unchanged.
    ''' </summary>
    Public Const cl_Field As String = "Pallet_ID,Bu_ID,Status_ID,Delivery_ID,PS_ID,Product_ID,Pallet_SerialNo,Pallet_Delivery_SerialNo,Pallet_Quantity"
    Public Const cl_Field_C As String = "Pallet_ID,Bu_ID,Status_ID,Delivery_ID,PS_ID,Product_ID,Pallet_SerialNo,Pallet_Delivery_SerialNo,Pallet_Quantity"
    ''' <summary>
    ''' All the sum and decimal-place lists are empty, so s_FSum, s_FDot2, s_FDot4 and s_FDot10 and
    ''' their _C forms give empty strings for this table.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    ''' <summary>
    ''' These are per-instance backing stores for the Default_ConnectionString and Default_DataBase
    ''' overrides; nothing in this class assigns them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' mTable is per-instance and not shared, so the Table getter fills in the name when the field
    ''' is still empty.
    ''' </summary>
    Dim mTable As String = "Account_Pallet"

    ''' <summary>
    ''' IDCol returns this, so Pallet_ID is the key column this class reports.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Pallet_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Account_Pallet; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"pallet_id", "bu_id", "status_id", "delivery_id", "ps_id", "product_id", "pallet_serialno", "pallet_delivery_serialno", "pallet_quantity"})

#Region "固定代码"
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Account_Pallet.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "Account_Pallet"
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
    ''' The enum value is used directly as the list index, and the result is the lower-case name.
    ''' For example, e_Delivery_ID is 3, which gives "delivery_id". With no As clause, the result is
    ''' typed Object, and an index outside 0–8 makes the list throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Account_Pallet)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores the value with SetValue and then registers the same column with
    ''' NewDirtyCol. A new field property should follow both steps, using a c_ constant whose name
    ''' appears in cl_Field.
    ''' </summary>
    Public Property f_Pallet_ID() As Integer
        Get
            ' Return converts the Object from GetValue to Integer implicitly; a value that cannot
            ' be converted raises InvalidCastException here.
            Return MyBase.GetValue(c_Pallet_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Pallet_ID, Value)
            NewDirtyCol(c_Pallet_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return MyBase.GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Status_ID() As Integer
        Get
            Return MyBase.GetValue(c_Status_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Status_ID, Value)
            NewDirtyCol(c_Status_ID)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Every constructor only forwards its arguments to BaseTable. The Op overload hands the
    ''' caller's Op through together with the ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Account_Pallet
        ''' <summary>
        ''' Numbering starts at 0 so that values 0 to 8 equal the positions in mCols; inserting or
        ''' reordering a member shifts every later GetColName result.
        ''' </summary>
        e_Pallet_ID = 0
        e_Bu_ID
        e_Status_ID
        e_Delivery_ID
        e_PS_ID
        e_Product_ID
        e_Pallet_SerialNo
        e_Pallet_Delivery_SerialNo
        e_Pallet_Quantity
    End Enum
#End Region
End Class

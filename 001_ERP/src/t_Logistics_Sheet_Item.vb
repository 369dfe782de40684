Imports DataControl

''' <summary>
''' Table: Logistics_Sheet_Item (t_Logistics_Sheet_Item). One fee line of a delivery's logistics
''' sheet: title, pricing type (Logistics_Fee_Price_Type), unit price, quantity and line value;
''' the lines add up to Account_Delivery.Fee.
''' </summary>
Public Class t_Logistics_Sheet_Item
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Logistics_Sheet_Item
        ''' <summary>
        ''' Implicit numbering runs from 0 to 8 in this order. For example, GetColName(e_Item_Value)
        ''' returns Cols(6), "item_value", while c_Item_Value is "Item_Value".
        ''' </summary>
        e_CLOD_ID
        e_Delivery_ID
        e_Title
        e_CLO_PT_ID
        e_Price
        e_Qty
        e_Item_Value
        e_Remark
        e_Fee_Date
    End Enum

    ''' <summary>
    ''' Column names in the database's casing, used by the f_ properties and by Fill_All through
    ''' them.
    ''' </summary>
    Public Const c_CLOD_ID As String = "CLOD_ID"
    Public Const c_Delivery_ID As String = "Delivery_ID"
    Public Const c_Title As String = "Title"
    Public Const c_CLO_PT_ID As String = "CLO_PT_ID"
    Public Const c_Price As String = "Price"
    Public Const c_Qty As String = "Qty"
    Public Const c_Item_Value As String = "Item_Value"
    Public Const c_Remark As String = "Remark"
    Public Const c_Fee_Date As String = "Fee_Date"

    ''' <summary>
    ''' cl_Field and cl_Field_C name the same nine columns. s_F and s_F_C repeat the list as
    ''' literals, so adding a column means changing all four, the enum and mCols at the same
    ''' position.
    ''' </summary>
    Public Const cl_Field As String = "CLOD_ID,Delivery_ID,Title,CLO_PT_ID,Price,Qty,Item_Value,Remark,Fee_Date"
    Public Const cl_Field_C As String = "CLOD_ID,Delivery_ID,Title,CLO_PT_ID,Price,Qty,Item_Value,Remark,Fee_Date"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Logistics_Sheet_Item"

    ''' <summary>
    ''' The key column is CLOD_ID, read and written as Long through f_CLOD_ID.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_CLOD_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "clod_id", "delivery_id", "title", "clo_pt_id", "price", "qty", "item_value", "remark", "fee_date"
        })

#Region "3.Field lists"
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
    ''' <summary>
    ''' Price is the only column named by s_FDot4 and s_FDot4_C; the other s_FDot lists of this
    ''' table are empty.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "Price"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "Price"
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
    ''' <summary>
    ''' Item_Value is the only column named by s_FSum and s_FSum_C.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "Item_Value"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Item_Value"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "CLOD_ID,Delivery_ID,Title,CLO_PT_ID,Price,Qty,Item_Value,Remark,Fee_Date"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "CLOD_ID,Delivery_ID,Title,CLO_PT_ID,Price,Qty,Item_Value,Remark,Fee_Date"
        End Get
    End Property
#End Region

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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Logistics_Sheet_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing compares equal to "" in VB, so this also covers the unset field seen during
            ' base construction; the name is then stored for later reads.
            If mTable = "" Then
                mTable = "Logistics_Sheet_Item"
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

    Public Function GetColName(index As en_Logistics_Sheet_Item) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Fill_All does not touch this column, so a line filled that way keeps whatever CLOD_ID the
    ''' object already had.
    ''' </summary>
    Public Property f_CLOD_ID() As Long
        Get
            Return GetValue(c_CLOD_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CLOD_ID, Value)
            NewDirtyCol(c_CLOD_ID)
        End Set
    End Property
    Public Property f_Delivery_ID() As Long
        Get
            Return GetValue(c_Delivery_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Delivery_ID, Value)
            NewDirtyCol(c_Delivery_ID)
        End Set
    End Property
    Public Property f_Title() As String
        Get
            Return GetValue(c_Title)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Title, Value)
            NewDirtyCol(c_Title)
        End Set
    End Property
    ''' <summary>
    ''' Integer, the same type as the key of t_Logistics_Fee_Price_Type, whose CLO_PT_ID this column
    ''' holds.
    ''' </summary>
    Public Property f_CLO_PT_ID() As Integer
        Get
            Return GetValue(c_CLO_PT_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CLO_PT_ID, Value)
            NewDirtyCol(c_CLO_PT_ID)
        End Set
    End Property
    Public Property f_Price() As Decimal
        Get
            Return GetValue(c_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Price, Value)
            NewDirtyCol(c_Price)
        End Set
    End Property
    ''' <summary>
    ''' Qty is Integer while Price and Item_Value are Decimal, so a fractional quantity cannot be
    ''' stored through this property.
    ''' </summary>
    Public Property f_Qty() As Integer
        Get
            Return GetValue(c_Qty)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as given. Nothing in this class recomputes it from Price and Qty, so a later
    ''' change to either leaves Item_Value as it was.
    ''' </summary>
    Public Property f_Item_Value() As Decimal
        Get
            Return GetValue(c_Item_Value)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Item_Value, Value)
            NewDirtyCol(c_Item_Value)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property
    Public Property f_Fee_Date() As Date
        Get
            Return GetValue(c_Fee_Date)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Fee_Date, Value)
            NewDirtyCol(c_Fee_Date)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The first five constructors only forward their arguments to BaseTable.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' A new record whose SQL runs through mop; no row is loaded.
    ''' </summary>
    Public Sub New(ByVal mop As Op)
        MyBase.New()
        ' Op is set after the base constructor has returned, so that constructor ran without mop;
        ' only later calls on this object use it.
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' Sets every field of a fee line of the delivery: title, pricing type, quantity, unit price,
    ''' line value (quantity times price, as the caller worked it out), remark and the fee date
    ''' (#1/1/1900# when none).
    ''' </summary>
    Public Sub Fill_All(ByVal Delivery_ID As Long, ByVal Title As String, ByVal CLO_PT_ID As Integer, ByVal Qty As Integer,
                        ByVal Price As Decimal, ByVal Item_Value As Decimal, ByVal Remark As String, ByVal Fee_Date As Date)
        ' The parameters take Qty before Price, while the columns run Price then Qty, so
        ' positional callers must follow the parameter order. With Qty 3, Price 12.5 and
        ' Item_Value 37.5, each value is stored as passed, and no product is checked. Every
        ' assignment goes through a setter, so afterwards eight columns are marked dirty; CLOD_ID
        ' is not one of them. Nothing is written to the database here.
        f_Delivery_ID = Delivery_ID
        f_Title = Title
        f_CLO_PT_ID = CLO_PT_ID
        f_Qty = Qty
        f_Price = Price
        f_Item_Value = Item_Value
        f_Remark = Remark
        f_Fee_Date = Fee_Date
    End Sub
End Class

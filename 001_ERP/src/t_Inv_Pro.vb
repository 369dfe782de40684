Imports DataControl

''' <summary>
''' Table: the stock table of a product book (t_Inv_Pro), named by the book (Bu_Ac.Inv_Table). One row per
''' lot with its quantity in stock (Inv_Qty) and status; the ledger triggers keep it.
''' </summary>
Public Class t_Inv_Pro
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Inv_Pro
        ''' <summary>
        ''' With no explicit values the members count from 0: e_Inv_ID is 0, e_Status_ID 4 and
        ''' e_PS_ID 11, the twelve positions of mCols.
        ''' </summary>
        e_Inv_ID
        e_Item_ID
        e_IV_ID
        e_LotID
        e_Status_ID
        e_AcLotNo
        e_Inv_Qty
        e_Inv_Price
        e_TaxRate
        e_Inv_Value
        e_Product_ID
        e_PS_ID
    End Enum
    ''' <summary>
    ''' These are the column names the f_ properties hand to GetValue, SetValue and NewDirtyCol.
    ''' They must match the columns of whichever stock table the object is named for.
    ''' </summary>
    Public Const c_Inv_ID As String = "Inv_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_LotID As String = "LotID"
    Public Const c_Status_ID As String = "Status_ID"
    Public Const c_AcLotNo As String = "AcLotNo"
    Public Const c_Inv_Qty As String = "Inv_Qty"
    Public Const c_Inv_Price As String = "Inv_Price"
    Public Const c_TaxRate As String = "TaxRate"
    Public Const c_Inv_Value As String = "Inv_Value"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"

    ''' <summary>
    ''' cl_Field, cl_Field_C and the literals returned by s_F and s_F_C list the same twelve columns
    ''' in the same order, so a change goes into all four as well as mCols, the enum and the
    ''' properties.
    ''' </summary>
    Public Const cl_Field As String = "Inv_ID,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate,Inv_Value,Product_ID,PS_ID"
    Public Const cl_Field_C As String = "Inv_ID,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate,Inv_Value,Product_ID,PS_ID"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' The naming constructors set mTable again after their base call, which replaces this default
    ''' with the book's table name.
    ''' </summary>
    Dim mTable As String = "Inv_Pro"

    Private Shared ReadOnly mIDCol As String = c_Inv_ID
    ''' <summary>
    ''' Lower-case names in enum order.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "inv_id", "item_id", "iv_id", "lotid", "status_id", "aclotno", "inv_qty", "inv_price", "taxrate", "inv_value", "product_id", "ps_id"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' Each s_FDot and s_FSum list is empty, so only s_F and s_F_C name columns of this table.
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
            Return "Inv_ID,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate,Inv_Value,Product_ID,PS_ID"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Inv_ID,Item_ID,IV_ID,LotID,Status_ID,AcLotNo,Inv_Qty,Inv_Price,TaxRate,Inv_Value,Product_ID,PS_ID"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Stored and returned as given, with no check or default.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Inv_Pro.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' In Visual Basic, mTable = "" also holds when mTable is Nothing, so New(Nothing) and
            ' New("") both end with Table "Inv_Pro".
            If mTable = "" Then
                mTable = "Inv_Pro"
            End If
            Return mTable
        End Get
    End Property

    ''' <summary>
    ''' mIDCol is shared and independent of mTable, so Inv_ID stays the key column for any table
    ''' name.
    ''' </summary>
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' One shared list serves every instance, whatever table each names.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Indexes mCols by the enum's integer value: GetColName(en_Inv_Pro.e_Status_ID) reads index 4
    ''' and returns "status_id".
    ''' </summary>
    Public Function GetColName(index As en_Inv_Pro) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every setter stores the value and then passes the same column name to NewDirtyCol; a new f_
    ''' property needs both calls.
    ''' </summary>
    Public Property f_Inv_ID() As Long
        Get
            Return GetValue(c_Inv_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Inv_ID, Value)
            NewDirtyCol(c_Inv_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    ''' <summary>
    ''' LotID and Inv_ID are Long while the other ID properties are Integer, so a Long beyond the
    ''' Integer range fails on conversion when assigned to the others.
    ''' </summary>
    Public Property f_LotID() As Long
        Get
            Return GetValue(c_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_LotID, Value)
            NewDirtyCol(c_LotID)
        End Set
    End Property
    Public Property f_Status_ID() As Integer
        Get
            Return GetValue(c_Status_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Status_ID, Value)
            NewDirtyCol(c_Status_ID)
        End Set
    End Property
    ''' <summary>
    ''' AcLotNo is the only text column; the rest are numeric.
    ''' </summary>
    Public Property f_AcLotNo() As String
        Get
            Return GetValue(c_AcLotNo)
        End Get
        Set(ByVal Value As String)
            SetValue(c_AcLotNo, Value)
            NewDirtyCol(c_AcLotNo)
        End Set
    End Property
    ''' <summary>
    ''' Quantity, price, tax rate and value are Decimal, so stock amounts keep their fractional
    ''' digits exactly.
    ''' </summary>
    Public Property f_Inv_Qty() As Decimal
        Get
            Return GetValue(c_Inv_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Qty, Value)
            NewDirtyCol(c_Inv_Qty)
        End Set
    End Property
    Public Property f_Inv_Price() As Decimal
        Get
            Return GetValue(c_Inv_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Price, Value)
            NewDirtyCol(c_Inv_Price)
        End Set
    End Property
    Public Property f_TaxRate() As Decimal
        Get
            Return GetValue(c_TaxRate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_TaxRate, Value)
            NewDirtyCol(c_TaxRate)
        End Set
    End Property
    Public Property f_Inv_Value() As Decimal
        Get
            Return GetValue(c_Inv_Value)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_Value, Value)
            NewDirtyCol(c_Inv_Value)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The plain constructor leaves mTable at its default, so Table gives "Inv_Pro".
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Without a name, Table stays "Inv_Pro" even when the row came from a book's own stock table;
    ''' New(UserDefineTableName, Dr) keeps that name instead.
    ''' </summary>
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    ''' <summary>
    ''' An empty object over another table of the same layout.
    ''' </summary>
    Public Sub New(UserDefineTableName As String)
        ' The field initialiser runs after MyBase.New returns and sets "Inv_Pro", so the given
        ' name must be assigned afterwards, as here.
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        ' The base receives the name together with the row. Visual Basic then runs the field
        ' initialiser and resets mTable to "Inv_Pro", so the next line is what makes Table report
        ' the given name afterwards.
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub

    Public Sub New(mop As Op, UserDefineTableName As String)
        ' The caller's Op replaces the one the parameterless base constructor leaves, before the
        ' table name is applied.
        MyBase.New()
        MyBase.Op = mop
        mTable = UserDefineTableName
    End Sub

#End Region

End Class

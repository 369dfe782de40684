Imports DataControl

''' <summary>
''' Table: WMR_SO_Item (t_WMR_SO_Item). One product version's line of an outside-warehouse monthly
''' report (WMR_SO): good and not-good stock at the start and end of the month, what came in, and
''' what went out by kind (customer take, spares, after-market, returns ...).
''' </summary>
Public Class t_WMR_SO_Item
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_WMR_SO_Item
        ''' <summary>
        ''' Counting from e_MRI_ID at 0, each member is one more than the last, ending with
        ''' e_InvNG_Qty at 20. That matches the 21 names of mCols one for one. So
        ''' GetColName(e_Inv_LM) passes index 7 and gets "inv_lm". Inserting a member anywhere but
        ''' at the end shifts every later index, and mCols then has to be reordered to match.
        ''' </summary>
        e_MRI_ID
        e_MR_ID
        e_Program_ID
        e_Product_ID
        e_PS_ID
        e_Item_ID
        e_IV_ID
        ''' <summary>
        ''' This member and the 13 after it are the Decimal quantity columns. The seven before are
        ''' the Long or Integer key columns.
        ''' </summary>
        e_Inv_LM
        e_InvNG_LM
        e_In_Qty
        e_InNG_Qty
        e_OtherIn_Qty
        e_Customer_Take_Qty
        e_Customer_Backup_Qty
        e_AfterMarket_Qty
        e_ECR_Back_Qty
        e_Zero_Back_Qty
        e_Warranty_Back_Qty
        e_OtherOut_Qty
        e_Inv_Qty
        e_InvNG_Qty
    End Enum

    ''' <summary>
    ''' These mixed-case names are what the f_ properties hand to GetValue, SetValue and
    ''' NewDirtyCol. They differ from mCols only in case, so GetColName gives "mri_id" where this
    ''' constant holds "MRI_ID".
    ''' </summary>
    Public Const c_MRI_ID As String = "MRI_ID"
    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Inv_LM As String = "Inv_LM"
    Public Const c_InvNG_LM As String = "InvNG_LM"
    Public Const c_In_Qty As String = "In_Qty"
    Public Const c_InNG_Qty As String = "InNG_Qty"
    Public Const c_OtherIn_Qty As String = "OtherIn_Qty"
    Public Const c_Customer_Take_Qty As String = "Customer_Take_Qty"
    Public Const c_Customer_Backup_Qty As String = "Customer_Backup_Qty"
    Public Const c_AfterMarket_Qty As String = "AfterMarket_Qty"
    Public Const c_ECR_Back_Qty As String = "ECR_Back_Qty"
    Public Const c_Zero_Back_Qty As String = "Zero_Back_Qty"
    Public Const c_Warranty_Back_Qty As String = "Warranty_Back_Qty"
    Public Const c_OtherOut_Qty As String = "OtherOut_Qty"
    Public Const c_Inv_Qty As String = "Inv_Qty"
    Public Const c_InvNG_Qty As String = "InvNG_Qty"

    ''' <summary>
    ''' cl_Field and cl_Field_C hold the same 21 names in enum order and match s_F and s_F_C letter
    ''' for letter. Adding or renaming a column therefore means editing all four lists, as well as
    ''' mCols, the enum and the constants.
    ''' </summary>
    Public Const cl_Field As String = "MRI_ID,MR_ID,Program_ID,Product_ID,PS_ID,Item_ID,IV_ID,Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
    Public Const cl_Field_C As String = "MRI_ID,MR_ID,Program_ID,Product_ID,PS_ID,Item_ID,IV_ID,Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"

    ''' <summary>
    ''' These per-instance settings back the overridden Default_ConnectionString and
    ''' Default_DataBase properties. No constructor here assigns them, so they stay Nothing until a
    ''' caller sets them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' This is an instance field initialiser, and the Table property below copes with it not having
    ''' run yet.
    ''' </summary>
    Dim mTable As String = "WMR_SO_Item"

    ''' <summary>
    ''' Because the field is Shared, every instance reports the same key column, MRI_ID.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_MRI_ID
    ''' <summary>
    ''' A single list serves all instances. ReadOnly fixes only the reference, not the contents.
    ''' Anything added to or removed from the list that Cols returns changes it for every row object
    ''' and breaks the enum-to-index mapping.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mri_id", "mr_id", "program_id", "product_id", "ps_id", "item_id", "iv_id", "inv_lm", "invng_lm", "in_qty", "inng_qty", "otherin_qty", "customer_take_qty", "customer_backup_qty", "aftermarket_qty", "ecr_back_qty", "zero_back_qty", "warranty_back_qty", "otherout_qty", "inv_qty", "invng_qty"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' s_FDot2 and s_FDot2_C name the same 14 columns. These are every Decimal property of the
    ''' class and none of the key columns.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
    ''' <summary>
    ''' The four-decimal and ten-decimal lists are empty here, so no column of this table appears in
    ''' them.
    ''' </summary>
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
    ''' <summary>
    ''' The sum lists repeat the 14 columns of s_FDot2 in the same order, so every quantity is named
    ''' and no key column is.
    ''' </summary>
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return "Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
    ''' <summary>
    ''' The full list equals cl_Field: all 21 columns in enum order, keys first.
    ''' </summary>
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "MRI_ID,MR_ID,Program_ID,Product_ID,PS_ID,Item_ID,IV_ID,Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MRI_ID,MR_ID,Program_ID,Product_ID,PS_ID,Item_ID,IV_ID,Inv_LM,InvNG_LM,In_Qty,InNG_Qty,OtherIn_Qty,Customer_Take_Qty,Customer_Backup_Qty,AfterMarket_Qty,ECR_Back_Qty,Zero_Back_Qty,Warranty_Back_Qty,OtherOut_Qty,Inv_Qty,InvNG_Qty"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' This is a plain pass-through of mDefault_ConnectionString, with no check or default applied
    ''' on get or set.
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to WMR_SO_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' VB's = operator treats Nothing as equal to "". So this test catches both a field the
            ' initialiser has not reached yet and one that is empty. The fallback is written back
            ' into mTable, so later reads skip straight to the return.
            If mTable = "" Then
                mTable = "WMR_SO_Item"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            ' This is the key name in its mixed-case spelling, not the lowercase form stored in
            ' mCols.
            Return mIDCol
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            ' The shared list itself is handed out, not a copy, so callers should only read it.
            Return mCols
        End Get
    End Property

    Public Function GetColName(index As en_WMR_SO_Item) As String
        ' The enum value is used directly as an Integer index into Cols, so e_MR_ID (1) gives
        ' "mr_id". An Integer cast to the enum outside 0 to 20 makes the List indexer throw
        ' ArgumentOutOfRangeException.
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Every f_ property follows one pattern. It reads through GetValue with its c_ constant and,
    ''' on set, passes the same constant first to SetValue and then to NewDirtyCol. VB converts what
    ''' GetValue returns to the property's declared type on return.
    ''' </summary>
    Public Property f_MRI_ID() As Long
        Get
            Return GetValue(c_MRI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MRI_ID, Value)
            NewDirtyCol(c_MRI_ID)
        End Set
    End Property
    ''' <summary>
    ''' MR_ID is typed Integer here, while t_WMRi types its own MR_ID key as Long. A stored value
    ''' above 2,147,483,647 would not fit, and the conversion on read would throw OverflowException.
    ''' </summary>
    Public Property f_MR_ID() As Integer
        Get
            Return GetValue(c_MR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_MR_ID, Value)
            NewDirtyCol(c_MR_ID)
        End Set
    End Property
    Public Property f_Program_ID() As Integer
        Get
            Return GetValue(c_Program_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Program_ID, Value)
            NewDirtyCol(c_Program_ID)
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
    ''' From here on every property is Decimal, covering exactly the 14 columns named in the
    ''' two-decimal and sum lists.
    ''' </summary>
    Public Property f_Inv_LM() As Decimal
        Get
            Return GetValue(c_Inv_LM)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Inv_LM, Value)
            NewDirtyCol(c_Inv_LM)
        End Set
    End Property
    Public Property f_InvNG_LM() As Decimal
        Get
            Return GetValue(c_InvNG_LM)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvNG_LM, Value)
            NewDirtyCol(c_InvNG_LM)
        End Set
    End Property
    Public Property f_In_Qty() As Decimal
        Get
            Return GetValue(c_In_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_In_Qty, Value)
            NewDirtyCol(c_In_Qty)
        End Set
    End Property
    Public Property f_InNG_Qty() As Decimal
        Get
            Return GetValue(c_InNG_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InNG_Qty, Value)
            NewDirtyCol(c_InNG_Qty)
        End Set
    End Property
    Public Property f_OtherIn_Qty() As Decimal
        Get
            Return GetValue(c_OtherIn_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherIn_Qty, Value)
            NewDirtyCol(c_OtherIn_Qty)
        End Set
    End Property
    Public Property f_Customer_Take_Qty() As Decimal
        Get
            Return GetValue(c_Customer_Take_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Customer_Take_Qty, Value)
            NewDirtyCol(c_Customer_Take_Qty)
        End Set
    End Property
    Public Property f_Customer_Backup_Qty() As Decimal
        Get
            Return GetValue(c_Customer_Backup_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Customer_Backup_Qty, Value)
            NewDirtyCol(c_Customer_Backup_Qty)
        End Set
    End Property
    Public Property f_AfterMarket_Qty() As Decimal
        Get
            Return GetValue(c_AfterMarket_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_AfterMarket_Qty, Value)
            NewDirtyCol(c_AfterMarket_Qty)
        End Set
    End Property
    Public Property f_ECR_Back_Qty() As Decimal
        Get
            Return GetValue(c_ECR_Back_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_ECR_Back_Qty, Value)
            NewDirtyCol(c_ECR_Back_Qty)
        End Set
    End Property
    Public Property f_Zero_Back_Qty() As Decimal
        Get
            Return GetValue(c_Zero_Back_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Zero_Back_Qty, Value)
            NewDirtyCol(c_Zero_Back_Qty)
        End Set
    End Property
    Public Property f_Warranty_Back_Qty() As Decimal
        Get
            Return GetValue(c_Warranty_Back_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Warranty_Back_Qty, Value)
            NewDirtyCol(c_Warranty_Back_Qty)
        End Set
    End Property
    Public Property f_OtherOut_Qty() As Decimal
        Get
            Return GetValue(c_OtherOut_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_OtherOut_Qty, Value)
            NewDirtyCol(c_OtherOut_Qty)
        End Set
    End Property
    ''' <summary>
    ''' Inv_Qty and InvNG_Qty are stored like any other column, and nothing in this class derives
    ''' them from the opening stock and the month's ins and outs. A caller that changes an in or out
    ''' quantity must set the closing figures itself.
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
    Public Property f_InvNG_Qty() As Decimal
        Get
            Return GetValue(c_InvNG_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_InvNG_Qty, Value)
            NewDirtyCol(c_InvNG_Qty)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' The constructors only forward their arguments to BaseTable; this class adds no loading or
    ''' checking of its own.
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
    ''' <summary>
    ''' The Op and SqlTransaction overloads pass that object and the ID through unchanged. Which of
    ''' them the base class uses to read the row is decided there.
    ''' </summary>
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
        ' The base parameterless constructor runs first and Op is assigned only afterwards.
        ' Anything done inside that constructor therefore happens before mop is in place.
        MyBase.New()
        MyBase.Op = mop
    End Sub
#End Region
End Class

''' <summary>Table: DS_Item_Income_POI (t_DS_Item_Income_POI)
''' A link between an incoming delivery (DII_ID) and a purchase order line it fills: the order's
''' due date and quantity, the delivery's date and quantity, and the quantity it counts for.
''' </summary>
Public Class t_DS_Item_Income_POI
    Inherits BaseTable

    ''' <summary>
    ''' Column names as the row stores them. The f_ properties read and write through these, and
    ''' mCols lists the same eight names in lower case.
    ''' </summary>
    Public Const c_DIP_ID As String = "DIP_ID"
    Public Const c_DII_ID As String = "DII_ID"
    Public Const c_POI_ID As String = "POI_ID"
    Public Const c_POI_Due_Date As String = "POI_Due_Date"
    Public Const c_POI_Qty As String = "POI_Qty"
    Public Const c_DII_Date As String = "DII_Date"
    Public Const c_DII_Qty As String = "DII_Qty"
    ''' <summary>
    ''' Link_Qty closes the list, so it sits at index 7 in both mCols and the enum. A new column
    ''' goes in the same place in the constants, cl_Field, mCols and the enum.
    ''' </summary>
    Public Const c_Link_Qty As String = "Link_Qty"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "DIP_ID,DII_ID,POI_ID,POI_Due_Date,POI_Qty,DII_Date,DII_Qty,Link_Qty"
    ''' <summary>
    ''' Identical to cl_Field. s_F_C returns it just as s_F returns cl_Field.
    ''' </summary>
    Public Const cl_Field_C As String = "DIP_ID,DII_ID,POI_ID,POI_Due_Date,POI_Qty,DII_Date,DII_Qty,Link_Qty"
    ''' <summary>
    ''' All the sum and decimal-place lists are empty for this table, and the overrides below return
    ''' them unchanged.
    ''' </summary>
    Public Const cl_Sum As String = ""
    Public Const cl_Sum_C As String = ""
    Public Const cl_Dot2 As String = ""
    Public Const cl_Dot2_C As String = ""
    Public Const cl_Dot4 As String = ""
    Public Const cl_Dot4_C As String = ""
    Public Const cl_Dot10 As String = ""
    Public Const cl_Dot10_C As String = ""

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "DS_Item_Income_POI"

    ''' <summary>
    ''' Shared by every instance. IDCol returns it in the mixed-case form DIP_ID, not as the
    ''' lower-case entry in mCols.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_DIP_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_DS_Item_Income_POI; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"dip_id", "dii_id", "poi_id", "poi_due_date", "poi_qty", "dii_date", "dii_qty", "link_qty"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to DS_Item_Income_POI.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A field that is Nothing also passes this test, because Visual Basic treats Nothing
            ' as equal to "" in string comparison.
            If mTable = "" Then
                mTable = "DS_Item_Income_POI"
            End If
            Return mTable
        End Get
    End Property

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property

    ''' <summary>
    ''' The shared list itself goes out, not a copy. A change made through Cols reaches every
    ''' instance and moves the indices GetColName uses.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Returns Object, since it has no As clause. The enum value indexes Cols; for example,
    ''' e_POI_Qty = 4 gives "poi_qty", and anything outside 0 to 7 makes the list throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_DS_Item_Income_POI)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each getter converts GetValue's result to the declared type on return. Each setter stores
    ''' the value and then passes the same column name to NewDirtyCol.
    ''' </summary>
    Public Property f_DIP_ID() As Long
        Get
            Return MyBase.GetValue(c_DIP_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DIP_ID, Value)
            NewDirtyCol(c_DIP_ID)
        End Set
    End Property
    ''' <summary>
    ''' DII_ID and POI_ID are the two ends of the link. Both are Long, like the key DIP_ID.
    ''' </summary>
    Public Property f_DII_ID() As Long
        Get
            Return MyBase.GetValue(c_DII_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_DII_ID, Value)
            NewDirtyCol(c_DII_ID)
        End Set
    End Property
    Public Property f_POI_ID() As Long
        Get
            Return MyBase.GetValue(c_POI_ID)
        End Get
        Set(ByVal Value As Long)
            MyBase.SetValue(c_POI_ID, Value)
            NewDirtyCol(c_POI_ID)
        End Set
    End Property
    Public Property f_POI_Due_Date() As Date
        Get
            Return MyBase.GetValue(c_POI_Due_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_POI_Due_Date, Value)
            NewDirtyCol(c_POI_Due_Date)
        End Set
    End Property
    ''' <summary>
    ''' The order quantity, delivery quantity and linked quantity are separate Decimal columns.
    ''' Nothing in this class ties Link_Qty to either of the other two.
    ''' </summary>
    Public Property f_POI_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_POI_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_POI_Qty, Value)
            NewDirtyCol(c_POI_Qty)
        End Set
    End Property
    Public Property f_DII_Date() As Date
        Get
            Return MyBase.GetValue(c_DII_Date)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_DII_Date, Value)
            NewDirtyCol(c_DII_Date)
        End Set
    End Property
    Public Property f_DII_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_DII_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_DII_Qty, Value)
            NewDirtyCol(c_DII_Qty)
        End Set
    End Property
    Public Property f_Link_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_Link_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_Link_Qty, Value)
            NewDirtyCol(c_Link_Qty)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' The constructors pass straight to BaseTable. The fourth also passes an Op, the type that
    ''' op_Save_New_Send in t_DS_Item_Income_Send opens, inserts through and commits as one unit.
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
    Public Enum en_DS_Item_Income_POI
        ''' <summary>
        ''' Only the first value is numbered; the rest count up by one, so e_DII_Date is 5 and maps
        ''' to "dii_date". Inserting a member mid-list shifts every later value and therefore the
        ''' column it maps to.
        ''' </summary>
        e_DIP_ID = 0
        e_DII_ID
        e_POI_ID
        e_POI_Due_Date
        e_POI_Qty
        e_DII_Date
        e_DII_Qty
        ''' <summary>
        ''' e_Link_Qty comes out as 7, the last index of mCols's eight entries.
        ''' </summary>
        e_Link_Qty
    End Enum
#End Region
End Class

''' <summary>Table: Item_Rework (t_Item_Rework)
''' An item that a business unit of a company takes in for repair (rework) from outside.
''' </summary>
Public Class t_Item_Rework
    Inherits BaseTable

    ''' <summary>
    ''' These constants name the five columns for the f_ properties and for ExistAndFill in
    ''' Item_Rework_Insert. They match cl_Field, mCols and en_Item_Rework.
    ''' </summary>
    Public Const c_RI_ID As String = "RI_ID"
    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_Insert_Time As String = "Insert_Time"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "RI_ID,Company_ID,Bu_ID,Item_ID,Insert_Time"
    ''' <summary>
    ''' cl_Field_C holds the same five names in the same order as cl_Field.
    ''' </summary>
    Public Const cl_Field_C As String = "RI_ID,Company_ID,Bu_ID,Item_ID,Insert_Time"
    ''' <summary>
    ''' The empty lists mean no column of Item_Rework is summed or formatted to fixed decimal
    ''' places.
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
    ''' These are per-instance backing fields for the two overridden properties, and both start as
    ''' Nothing.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Item_Rework"

    ''' <summary>
    ''' The key column is RI_ID, which is shared by every instance.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_RI_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Item_Rework; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"ri_id", "company_id", "bu_id", "item_id", "insert_time"})

#Region "固定代码"
    ''' <summary>
    ''' Each s_F... property returns a constant, so the values are the same for all instances.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Rework.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A base constructor reading Table sees mTable as Nothing, which equals "" in a VB
            ' comparison, so the name is set here.
            If mTable = "" Then
                mTable = "Item_Rework"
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
    ''' The shared list is returned by reference, so a change to it is seen by every instance and by
    ''' GetColName.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' The enum value is used as the list position. For example, e_Bu_ID (2) gives "bu_id", and a
    ''' value outside 0 to 4 throws from the List indexer.
    ''' </summary>
    Public Function GetColName(index As en_Item_Rework)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    ''' <summary>
    ''' Each setter stores the value and then passes the same column name to NewDirtyCol.
    ''' Item_Rework_Insert never sets RI_ID through this property.
    ''' </summary>
    Public Property f_RI_ID() As Integer
        Get
            Return MyBase.GetValue(c_RI_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_RI_ID, Value)
            NewDirtyCol(c_RI_ID)
        End Set
    End Property
    Public Property f_Company_ID() As Integer
        Get
            Return MyBase.GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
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
    Public Property f_Item_ID() As Integer
        Get
            Return MyBase.GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    ''' <summary>
    ''' Item_Rework_Insert fills this property from DC.Get_Db_Now() rather than the local clock.
    ''' </summary>
    Public Property f_Insert_Time() As Date
        Get
            Return MyBase.GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            MyBase.SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Each constructor only forwards to the BaseTable constructor of the same shape.
    ''' Item_Rework_Insert uses the parameterless one.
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
#End Region

#Region "Shared"
    ''' <summary>
    ''' Registers the item for rework in the unit; Nothing when it is registered there already.
    ''' </summary>
    Public Shared Function Item_Rework_Insert(Company_ID As Integer, Bu_ID As Integer, Item_ID As Integer) As t_Item_Rework
        ' An empty instance is made only so ExistAndFill can look for a row with all three of the
        ' given company, unit and item values. A duplicate returns Nothing, so callers must test
        ' for Nothing before using the result.
        Dim R As New t_Item_Rework
        If R.ExistAndFill(c_Company_ID, Company_ID, c_Bu_ID, Bu_ID, c_Item_ID, Item_ID) Then Return Nothing
        ' A fresh instance replaces the one used for the lookup, so the insert starts from a new
        ' object.
        R = New t_Item_Rework
        R.f_Company_ID = Company_ID
        R.f_Bu_ID = Bu_ID
        R.f_Item_ID = Item_ID
        ' The registration time is taken from DC.Get_Db_Now() rather than from the local Now.
        R.f_Insert_Time = DC.Get_Db_Now()
        ' Insert is BaseTable's, and the object returned is the one that was inserted.
        R.Insert()
        Return R
    End Function

    ''' <summary>Every registered rework item with its company, unit and item.</summary>
    Public Shared Function Query_Item_Rework() As DataTable
        ' Company and Bu are left-joined, so a row whose company or unit is missing still appears
        ' with empty captions. Item is inner-joined, so a row whose Item_ID has no Item row is
        ' left out. Rows come in RI_ID order.
        Return DC.GetTable("Select R.RI_ID, Company.Company_Chinese_Name As 公司, Bu.Bu_Name As 车间, Item.Item As 物料编码, " &
            "Item.Item_Name As 名称, Item.Item_Spec2 As 规格, Item.Item_DrawNo As 图号, Item.Item_Unit As 单位, R.Insert_Time As 登记时间 " &
            "From Item_Rework As R Left Join Company On Company.Company_ID=R.Company_ID Left Join Bu On Bu.Bu_ID=R.Bu_ID " &
            "Inner Join Item On Item.Item_ID=R.Item_ID Order By R.RI_ID", True)
    End Function
#End Region

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Item_Rework
        ''' <summary>
        ''' Only e_RI_ID is given a value, so the others take 1 to 4 in order. For example,
        ''' e_Item_ID is 3, and GetColName maps it to "item_id".
        ''' </summary>
        e_RI_ID = 0
        e_Company_ID
        e_Bu_ID
        e_Item_ID
        e_Insert_Time
    End Enum
#End Region
End Class

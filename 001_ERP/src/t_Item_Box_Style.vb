''' <summary>Table: Item_Box_Style (t_Item_Box_Style)
''' A packing style: IBS_Layer levels of boxes (1 to 3) and the name of the box at each level
''' (Layer1 outermost).
''' </summary>
Public Class t_Item_Box_Style
    Inherits BaseTable

    ''' <summary>
    ''' These constants name the six columns for the f_ properties. They match cl_Field and, in
    ''' lower case, mCols and en_Item_Box_Style.
    ''' </summary>
    Public Const c_IBS_ID As String = "IBS_ID"
    Public Const c_IBS_Name As String = "IBS_Name"
    Public Const c_IBS_Layer As String = "IBS_Layer"
    Public Const c_Layer1 As String = "Layer1"
    Public Const c_Layer2 As String = "Layer2"
    Public Const c_Layer3 As String = "Layer3"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "IBS_ID,IBS_Name,IBS_Layer,Layer1,Layer2,Layer3"
    ''' <summary>
    ''' cl_Field_C holds the same six names in the same order as cl_Field.
    ''' </summary>
    Public Const cl_Field_C As String = "IBS_ID,IBS_Name,IBS_Layer,Layer1,Layer2,Layer3"
    ''' <summary>
    ''' The empty lists mean no column of this table is summed or formatted to 2, 4 or 10 places.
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
    ''' These are per-instance backing fields for Default_ConnectionString and Default_DataBase, and
    ''' both start as Nothing.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Item_Box_Style"

    ''' <summary>
    ''' The key is IBS_ID, which is shared by every instance and returned by IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_IBS_ID
    ''' <summary>
    ''' Lower-case column names in the order of en_Item_Box_Style; GetColName indexes this list by the enum.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"ibs_id", "ibs_name", "ibs_layer", "layer1", "layer2", "layer3"})

#Region "固定代码"
    ''' <summary>
    ''' Each s_F... property returns one of the constants above, so all instances report the same
    ''' lists.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Box_Style.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A base constructor that reads Table sees mTable as Nothing, which compares equal to
            ' "" in VB, so the name is filled in here.
            If mTable = "" Then
                mTable = "Item_Box_Style"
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
    ''' The shared list is returned by reference, so any change to it is seen through every instance
    ''' and shifts what GetColName returns.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Cols(index) uses the enum's integer value as the list position. For example, e_Layer2 (4)
    ''' gives "layer2", in mCols' lower case, not c_Layer2's "Layer2". A value outside 0 to 5 makes
    ''' the List indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetColName(index As en_Item_Box_Style)
        Return Cols(index)
    End Function
#End Region

#Region "字段映射"
    Public Property f_IBS_ID() As Integer
        Get
            Return MyBase.GetValue(c_IBS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_ID, Value)
            NewDirtyCol(c_IBS_ID)
        End Set
    End Property
    Public Property f_IBS_Name() As String
        Get
            Return MyBase.GetValue(c_IBS_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_IBS_Name, Value)
            NewDirtyCol(c_IBS_Name)
        End Set
    End Property
    ''' <summary>
    ''' IBS_Layer tells how many of Layer1 to Layer3 a style uses. For example, a style with 2 names
    ''' its outer box in Layer1 and the next one in Layer2.
    ''' </summary>
    Public Property f_IBS_Layer() As Integer
        Get
            Return MyBase.GetValue(c_IBS_Layer)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_IBS_Layer, Value)
            NewDirtyCol(c_IBS_Layer)
        End Set
    End Property
    Public Property f_Layer1() As String
        Get
            Return MyBase.GetValue(c_Layer1)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Layer1, Value)
            NewDirtyCol(c_Layer1)
        End Set
    End Property
    Public Property f_Layer2() As String
        Get
            Return MyBase.GetValue(c_Layer2)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Layer2, Value)
            NewDirtyCol(c_Layer2)
        End Set
    End Property
    Public Property f_Layer3() As String
        Get
            Return MyBase.GetValue(c_Layer3)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Layer3, Value)
            NewDirtyCol(c_Layer3)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' There are three constructors, each forwarding to the BaseTable constructor of the same
    ''' shape. Unlike t_Item, there is no (Op, ID) overload.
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

#Region "52.此类各field的枚举体(Enum定义)"
    ''' <summary>
    ''' Numbered from 0 in the order of mCols, which GetColName indexes by these values.
    ''' </summary>
    Public Enum en_Item_Box_Style
        ''' <summary>
        ''' Only e_IBS_ID is given a value, so the rest take 1 to 5 in declaration order. Inserting
        ''' a member in the middle shifts every later value and GetColName's result unless mCols
        ''' changes in step.
        ''' </summary>
        e_IBS_ID = 0
        e_IBS_Name
        e_IBS_Layer
        e_Layer1
        e_Layer2
        e_Layer3
    End Enum
#End Region

    ''' <summary>The packing styles by IBS_ID.</summary>
    Public Enum enBox_Style
        标准箱 = 1
    End Enum
End Class

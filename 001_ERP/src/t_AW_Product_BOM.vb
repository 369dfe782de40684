Imports DataControl

''' <summary>Table: AW_Product_BOM (t_AW_Product_BOM)
''' One component of an assembly kept in an outside warehouse: C_Qty of version C_PS_ID go into one
''' of version P_PS_ID at warehouse AW_ID.
''' </summary>
Public Class t_AW_Product_BOM
    Inherits BaseTable

    ''' <summary>
    ''' Column-name constants in the database's own case; the property getters and setters below
    ''' pass these to GetValue, SetValue and NewDirtyCol, while mCols holds the same names in lower
    ''' case.
    ''' </summary>
    Public Const c_WPS_ID As String = "WPS_ID"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_P_PS_ID As String = "P_PS_ID"
    Public Const c_C_PS_ID As String = "C_PS_ID"
    Public Const c_C_Qty As String = "C_Qty"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "WPS_ID,AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark"
    ''' <summary>
    ''' Identical to cl_Field, and s_F_C returns it, so a column added to the table has to be added
    ''' to cl_Field, cl_Field_C and mCols alike, in the same position.
    ''' </summary>
    Public Const cl_Field_C As String = "WPS_ID,AW_ID,P_PS_ID,C_PS_ID,C_Qty,Remark"
    ''' <summary>
    ''' The sum and decimal lists are empty, so the s_FSum and s_FDot overrides report no column of
    ''' this table in any of those lists, C_Qty included.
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
    ''' Instance fields with no initial value: both stay Nothing until a caller sets them through
    ''' the overriding properties below.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "AW_Product_BOM"

    ''' <summary>
    ''' WPS_ID is the key column that IDCol reports; being Shared, it is the same for every
    ''' instance, and no f_ property in this class writes it.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_WPS_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"wps_id", "aw_id", "p_ps_id", "c_ps_id", "c_qty", "remark"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to AW_Product_BOM.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing string compares equal to "" in Visual Basic, so a Nothing name also takes
            ' this branch.
            If mTable = "" Then
                mTable = "AW_Product_BOM"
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
            ' Returns the one Shared list itself, not a copy, so a change made through Cols is
            ' seen by every t_AW_Product_BOM.
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    Public Property f_AW_ID() As Integer
        Get
            ' GetValue's result is converted to Integer on return, so a Nothing value reads as 0.
            Return MyBase.GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored first and the column then recorded with NewDirtyCol; every
            ' setter in this class keeps that pair together.
            MyBase.SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
        End Set
    End Property
    Public Property f_P_PS_ID() As Integer
        Get
            Return MyBase.GetValue(c_P_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_P_PS_ID, Value)
            NewDirtyCol(c_P_PS_ID)
        End Set
    End Property
    Public Property f_C_PS_ID() As Integer
        Get
            Return MyBase.GetValue(c_C_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_C_PS_ID, Value)
            NewDirtyCol(c_C_PS_ID)
        End Set
    End Property
    ''' <summary>
    ''' A Decimal, so fractional quantities such as 0.5 keep their digits; a Nothing value reads as
    ''' 0.
    ''' </summary>
    Public Property f_C_Qty() As Decimal
        Get
            Return MyBase.GetValue(c_C_Qty)
        End Get
        Set(ByVal Value As Decimal)
            MyBase.SetValue(c_C_Qty, Value)
            NewDirtyCol(c_C_Qty)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            ' Unlike the numeric properties, a Nothing value stays Nothing here rather than
            ' becoming an empty string.
            Return MyBase.GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub
    ''' <summary>
    ''' Hands the key to the base constructor; only this constructor takes a WPS_ID, and
    ''' t_AW_Product_Format offers no such overload.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
#End Region

#Region "列表加载"
    ''' <summary>
    ''' The rows where the comma-listed fields equal the values, by position, each as its own record.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue() As Object) As List(Of t_AW_Product_BOM)
        Dim L As New List(Of t_AW_Product_BOM)
        ' Selects every column ("*") so each row carries what New(Dr) needs for all the f_
        ' properties.
        Dim DT As DataTable = SmartQuery("*", WhereField, WhereFieldValue)
        ' When the query finds no row the loop body does not run and an empty list, not Nothing,
        ' is returned; each row otherwise becomes a separate object.
        For i = 0 To DT.Rows.Count - 1
            L.Add(New t_AW_Product_BOM(DT.Rows(i)))
        Next
        Return L
    End Function
#End Region

End Class

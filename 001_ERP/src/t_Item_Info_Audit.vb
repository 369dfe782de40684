Imports DataControl

''' <summary>Table: Item_Info_Audit (t_Item_Info_Audit)
''' A request to audit the data of one material. Initor is the HR_ID of the person who asked; the
''' auditors' answers are the Item_Info_Audit_HR rows of the request (see Material.Audit_Accept).
''' </summary>
Public Class t_Item_Info_Audit
    Inherits BaseTable

    ''' <summary>
    ''' Only two columns have constants. Item_ID, Init_Time, Audit_Done and Done_Time are listed in
    ''' cl_Field and mCols but have no constant or typed accessor in this class.
    ''' </summary>
    Public Const c_IA_ID As String = "IA_ID"
    Public Const c_Initor As String = "Initor"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "IA_ID,Item_ID,Initor,Init_Time,Audit_Done,Done_Time"
    ''' <summary>
    ''' cl_Field_C holds the same six names in the same order as cl_Field.
    ''' </summary>
    Public Const cl_Field_C As String = "IA_ID,Item_ID,Initor,Init_Time,Audit_Done,Done_Time"
    ''' <summary>
    ''' The empty lists mean no column of Item_Info_Audit is summed or given fixed decimal places.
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
    ''' These are per-instance backing fields for the connection string and database name, and both
    ''' start as Nothing.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Item_Info_Audit"

    ''' <summary>
    ''' The key column is IA_ID, which is shared by all instances through IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_IA_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"ia_id", "item_id", "initor", "init_time", "audit_done", "done_time"})

#Region "固定代码"
    ''' <summary>
    ''' Each s_F... property returns a fixed constant, the same for every instance.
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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Item_Info_Audit.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' During a base constructor mTable is still Nothing, and Nothing = "" is True in VB,
            ' so the name is supplied here.
            If mTable = "" Then
                mTable = "Item_Info_Audit"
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
    ''' The shared list itself is returned, so a caller's change to it affects every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#End Region

#Region "字段映射"
    ''' <summary>
    ''' Initor is the only column with a typed accessor here. The setter stores the value and then
    ''' passes c_Initor to NewDirtyCol.
    ''' </summary>
    Public Property f_Initor() As Integer
        Get
            Return MyBase.GetValue(c_Initor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.SetValue(c_Initor, Value)
            NewDirtyCol(c_Initor)
        End Set
    End Property
#End Region

#Region "构造函数"
    ''' <summary>
    ''' Because this is the only constructor, VB gives the class no parameterless one. A
    ''' t_Item_Info_Audit can be created only from a Long key, not empty or from a DataRow.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
#End Region

End Class

Imports DataControl

''' <summary>Table: Program (t_Program)
''' A customer program (project): the products of a customer that a Bu makes under one name.
''' </summary>
Public Class t_Program
    Inherits BaseTable

    ''' <summary>
    ''' The f_ properties use these column names. Only the key and the name have typed accessors;
    ''' the other columns of cl_Field have none here.
    ''' </summary>
    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Program_Name As String = "Program_Name"

    ''' <summary>
    ''' Same names and order as mCols, but in their original case.
    ''' </summary>
    Public Const cl_Field As String = "Program_ID,Company_ID,Program_Name,Customer_ID,CD_ID,Program_Status,Start_Date,Manager,Program_Phrase,Bu_ID,CF_ID,PM_Code,Program_Contact_Person,Program_Delivery_Plant,Program_BillTo,Root,Remark,ZenleVo"
    ''' <summary>
    ''' Same content as cl_Field and returned by s_F_C, so it must change together with cl_Field and
    ''' mCols.
    ''' </summary>
    Public Const cl_Field_C As String = "Program_ID,Company_ID,Program_Name,Customer_ID,CD_ID,Program_Status,Start_Date,Manager,Program_Phrase,Bu_ID,CF_ID,PM_Code,Program_Contact_Person,Program_Delivery_Plant,Program_BillTo,Root,Remark,ZenleVo"
    ''' <summary>
    ''' Returned as they are by the matching s_FSum, s_FDot2, s_FDot4 and s_FDot10 overrides and
    ''' their _C twins.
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
    ''' Per-instance values behind the Default_ properties. They start as Nothing, and only the
    ''' setters change them.
    ''' </summary>
    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    ''' <summary>
    ''' Not yet set while the base constructor runs, because VB runs field initialisers after
    ''' MyBase.New. Table falls back for that case.
    ''' </summary>
    Dim mTable As String = "Program"

    ''' <summary>
    ''' Key column name, shared by every instance and returned by IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Program_ID
    ''' <summary>
    ''' Lower-case column names.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {"program_id", "company_id", "program_name", "customer_id", "cd_id", "program_status", "start_date", "manager", "program_phrase", "bu_id", "cf_id", "pm_code", "program_contact_person", "program_delivery_plant", "program_billto", "root", "remark", "zenlevo"})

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
    ''' The base constructors run before the field initialisers, so an empty name falls back to Program.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing string equals "" in VB, so this branch also covers the unset field. The
            ' name is stored, so the next call goes straight to Return.
            If mTable = "" Then
                mTable = "Program"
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

#End Region

#Region "字段映射"
    Public Property f_Program_ID() As Integer
        Get
            ' Reads the value from the base record by column name.
            Return MyBase.GetValue(c_Program_ID)
        End Get
        Set(ByVal Value As Integer)
            ' Each setter first stores the value, then registers the same column name with
            ' NewDirtyCol.
            MyBase.SetValue(c_Program_ID, Value)
            NewDirtyCol(c_Program_ID)
        End Set
    End Property
    Public Property f_Program_Name() As String
        Get
            Return MyBase.GetValue(c_Program_Name)
        End Get
        Set(ByVal Value As String)
            MyBase.SetValue(c_Program_Name, Value)
            NewDirtyCol(c_Program_Name)
        End Set
    End Property
#End Region

#Region "构造函数"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' t_Product.Program reaches the Op overload below with its Integer f_Program_ID, which widens
    ''' to this Long parameter type.
    ''' </summary>
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
#End Region

End Class

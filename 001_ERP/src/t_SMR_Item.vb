Imports DataControl

''' <summary>
''' Table: SMR_Item (t_SMR_Item). One supplier's line of a supplier monthly report (SMR): what was owed,
''' received without invoice and invoiced without payment up to last month and up to this month,
''' this month's purchases, invoices and payments, and the year's totals.
''' </summary>
Public Class t_SMR_Item
    Inherits BaseTable

    ''' <summary>
    ''' Named by the figure each column holds (e_截止上月应付款 is LNotP_I, e_本月采购数量 is MPQ, ...);
    ''' each value is an index into Cols, so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_SMR_Item
        e_MRI_ID
        e_MR_ID
        e_Supplier_ID
        e_截止上月已开票未付款
        e_截止上月已到货未开票
        e_截止上月应付款
        e_本月采购数量
        e_本月采购金额
        e_本月应付款
        e_本月登记发票
        e_本月付款
        e_截止本月已开票未付款
        e_截止本月已到货未开票
        e_截止本月应付款
        e_本年采购金额
        e_本年登记发票
        e_本年付款
        e_Remark
    End Enum

    Public Const c_MRI_ID As String = "MRI_ID"
    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Supplier_ID As String = "Supplier_ID"
    Public Const c_LNotPay As String = "LNotPay"
    Public Const c_LNotInvoice As String = "LNotInvoice"
    Public Const c_LNotP_I As String = "LNotP_I"
    Public Const c_MPQ As String = "MPQ"
    Public Const c_MPV As String = "MPV"
    Public Const c_MPayable As String = "MPayable"
    Public Const c_MInvoice As String = "MInvoice"
    Public Const c_MPay As String = "MPay"
    Public Const c_MNotPay As String = "MNotPay"
    Public Const c_MNotInvoice As String = "MNotInvoice"
    Public Const c_MNotP_I As String = "MNotP_I"
    Public Const c_YPV As String = "YPV"
    Public Const c_YInvoice As String = "YInvoice"
    Public Const c_YPay As String = "YPay"
    Public Const c_Remark As String = "Remark"

    Public Const cl_Field As String = "MRI_ID,MR_ID,Supplier_ID,LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay,Remark"
    Public Const cl_Field_C As String = "MRI_ID,MR_ID,Supplier_ID,LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay,Remark"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "SMR_Item"

    Private Shared ReadOnly mIDCol As String = c_MRI_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mri_id", "mr_id", "supplier_id", "lnotpay", "lnotinvoice", "lnotp_i", "mpq", "mpv", "mpayable", "minvoice", "mpay", "mnotpay", "mnotinvoice", "mnotp_i", "ypv", "yinvoice", "ypay", "remark"
        })

#Region "3.Field lists"
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return "LNotPay,LNotInvoice,LNotP_I,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "LNotPay,LNotInvoice,LNotP_I,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return "MPQ"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "MPQ"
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
            Return "LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "MRI_ID,MR_ID,Supplier_ID,LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay,Remark"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "MRI_ID,MR_ID,Supplier_ID,LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay,Remark"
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
    ''' An empty name (the base constructors run before mTable is initialised) falls back to SMR_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then
                mTable = "SMR_Item"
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

    Public Function GetColName(index As en_SMR_Item) As String
        Return Cols(index)
    End Function

    Public Property f_MRI_ID() As Long
        Get
            Return GetValue(c_MRI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_MRI_ID, Value)
            NewDirtyCol(c_MRI_ID)
        End Set
    End Property
    Public Property f_MR_ID() As Integer
        Get
            Return GetValue(c_MR_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_MR_ID, Value)
            NewDirtyCol(c_MR_ID)
        End Set
    End Property
    Public Property f_Supplier_ID() As Integer
        Get
            Return GetValue(c_Supplier_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Supplier_ID, Value)
            NewDirtyCol(c_Supplier_ID)
        End Set
    End Property
    Public Property f_LNotPay() As Decimal
        Get
            Return GetValue(c_LNotPay)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_LNotPay, Value)
            NewDirtyCol(c_LNotPay)
        End Set
    End Property
    Public Property f_LNotInvoice() As Decimal
        Get
            Return GetValue(c_LNotInvoice)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_LNotInvoice, Value)
            NewDirtyCol(c_LNotInvoice)
        End Set
    End Property
    Public Property f_LNotP_I() As Decimal
        Get
            Return GetValue(c_LNotP_I)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_LNotP_I, Value)
            NewDirtyCol(c_LNotP_I)
        End Set
    End Property
    Public Property f_MPQ() As Decimal
        Get
            Return GetValue(c_MPQ)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MPQ, Value)
            NewDirtyCol(c_MPQ)
        End Set
    End Property
    Public Property f_MPV() As Decimal
        Get
            Return GetValue(c_MPV)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MPV, Value)
            NewDirtyCol(c_MPV)
        End Set
    End Property
    Public Property f_MPayable() As Decimal
        Get
            Return GetValue(c_MPayable)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MPayable, Value)
            NewDirtyCol(c_MPayable)
        End Set
    End Property
    Public Property f_MInvoice() As Decimal
        Get
            Return GetValue(c_MInvoice)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MInvoice, Value)
            NewDirtyCol(c_MInvoice)
        End Set
    End Property
    Public Property f_MPay() As Decimal
        Get
            Return GetValue(c_MPay)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MPay, Value)
            NewDirtyCol(c_MPay)
        End Set
    End Property
    Public Property f_MNotPay() As Decimal
        Get
            Return GetValue(c_MNotPay)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MNotPay, Value)
            NewDirtyCol(c_MNotPay)
        End Set
    End Property
    Public Property f_MNotInvoice() As Decimal
        Get
            Return GetValue(c_MNotInvoice)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MNotInvoice, Value)
            NewDirtyCol(c_MNotInvoice)
        End Set
    End Property
    Public Property f_MNotP_I() As Decimal
        Get
            Return GetValue(c_MNotP_I)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MNotP_I, Value)
            NewDirtyCol(c_MNotP_I)
        End Set
    End Property
    Public Property f_YPV() As Decimal
        Get
            Return GetValue(c_YPV)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_YPV, Value)
            NewDirtyCol(c_YPV)
        End Set
    End Property
    Public Property f_YInvoice() As Decimal
        Get
            Return GetValue(c_YInvoice)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_YInvoice, Value)
            NewDirtyCol(c_YInvoice)
        End Set
    End Property
    Public Property f_YPay() As Decimal
        Get
            Return GetValue(c_YPay)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_YPay, Value)
            NewDirtyCol(c_YPay)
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

#Region "9.Constructors"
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
        MyBase.Op = mop
    End Sub
#End Region

    ''' <summary>
    ''' Formats the amount columns the grid shows (up to two decimals) and the purchased quantity
    ''' (up to four).
    ''' </summary>
    Public Sub FormatDgv(ByVal dgv As DataGridView)
        DataControl.AA.DV_Format_Columns(dgv, s_FDot2_C, "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgv, s_FDot4_C, "###,###,###,###,###,##0.####")
    End Sub
End Class

''' <summary>
''' Base of the lines of the supplier monthly reports (t_SMR_Item of SMR, t_SMR_CC_Item of SMR_CC): one
''' supplier's line: what was owed, received without invoice and invoiced without payment up to last month
''' and up to this month, this month's purchases, invoices and payments, and the year's totals. Both tables
''' have these columns in this order; each class gives its table and the enum its GetColName takes.
''' </summary>
Public MustInherit Class t_SMR_Item_Base
    Inherits BaseTable

    Public Const c_MRI_ID As String = "MRI_ID"

    ''' <summary>
    ''' In the order of the en_ enums of the subclasses, which index this list (e_截止上月应付款 is LNotP_I,
    ''' e_本月采购数量 is MPQ, ...).
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mri_id", "mr_id", "supplier_id", "lnotpay", "lnotinvoice", "lnotp_i", "mpq", "mpv", "mpayable", "minvoice", "mpay", "mnotpay", "mnotinvoice", "mnotp_i", "ypv", "yinvoice", "ypay", "remark"
        })

#Region "3.Field lists"
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return "LNotPay,LNotInvoice,LNotP_I,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return "MPQ"
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return "LNotPay,LNotInvoice,LNotP_I,MPQ,MPV,MPayable,MInvoice,MPay,MNotPay,MNotInvoice,MNotP_I,YPV,YInvoice,YPay"
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_MRI_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#Region "9.Constructors"
    Protected Sub New()
        MyBase.New()
    End Sub
    Protected Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
    Protected Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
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

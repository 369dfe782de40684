' Designer-generated part of the form class that declares its controls and form-level state
' fields, and releases the designer's component container when the form is disposed. The controls
' include two C1FlexGrid grids, a date picker, combo boxes, radio buttons, context-menu items and
' a status label.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Form still frees its own resources even if disposing
        ' the component container throws.
        Try
            ' Managed cleanup runs only when disposing is True, not on the finalizer path;
            ' components is Nothing when the designer created no container-owned components, so
            ' the check avoids a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Both grids are ComponentOne C1FlexGrid controls, not DataGridView; WithEvents lets handlers
    ''' attach through Handles clauses.
    ''' </summary>
    Friend WithEvents cfgSV As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cfgSV_CII As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents dtpExpectPayDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbFromCustomer As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboInvoiceSubjectCompany As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboInvoiceSubjectCC As System.Windows.Forms.ComboBox
    Friend WithEvents tsmCII_Input_Qty_To_Select_PV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCII_Manul_Update_Price As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCII_Manul_Update_MoneyWithTax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssERR As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiTax17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiTax16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmAdjustOverInvoice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAdjustOverInvoice As System.Windows.Forms.Button
    Friend WithEvents rbReceipe As System.Windows.Forms.RadioButton
    Friend WithEvents tsmiTax13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbValuePriority As System.Windows.Forms.RadioButton
    Friend WithEvents rbPricePriority As System.Windows.Forms.RadioButton
    Friend WithEvents cboCFBase As System.Windows.Forms.ComboBox
    Friend WithEvents lblCFBase As System.Windows.Forms.Label

#Region "Global"

    Dim Bu As ERP.Bu
    Dim Cu As ERP.Customer

    ''' <summary>
    ''' These cell styles have no initializer, so they stay Nothing until code assigns them.
    ''' </summary>
    Dim Mark As DataGridViewCellStyle
    Dim NotMark As DataGridViewCellStyle

    ''' <summary>
    ''' These collections are Public and created along with the form, so any code holding the form
    ''' instance can read or change them directly.
    ''' </summary>
    Public hts As New Hashtable
    Public Deleted As New ArrayList
    Public Deleted2 As New ArrayList

    Public PreSelectedSV As ArrayList


    Dim CF_ID As Integer
    Dim FM As DataControl.OP_Mode

    Dim CI_ID As Long

    Dim NoCellChange As Boolean

    Dim MaxPayDays_Invoiced As Short

    Dim m_ComBind As Boolean
    ''' <summary>
    ''' Tuples compare by value, so calling Add with an equal three-integer key a second time
    ''' throws, while assigning through the indexer overwrites the entry.
    ''' </summary>
    Dim dic_SV_Pr As New Generic.Dictionary(Of Tuple(Of Integer, Integer, Integer), ERP.t_Cu_Pr)

    Dim CellChanging As Boolean

#End Region

End Class

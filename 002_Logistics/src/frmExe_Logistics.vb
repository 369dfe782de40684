' Declares the designer-managed half of a ribbon form: its Dispose override, the WithEvents fields
' for its controls, and three private constants. The controls are text boxes and labels grouped
' into boxes, a date picker, a package grid, four step grids inside a split container, and ribbon
' tabs, groups and buttons. Because every field is Friend WithEvents, assigning a control to one
' attaches any handlers declared with Handles on that field and detaches them from the previous
' control. Dispose first releases the components container, then always hands off to the base
' form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmExe_Logistics
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws, so the
        ' form's window handle and child controls are still released.
        Try
            ' The container is disposed only on an explicit Dispose (disposing True), never from
            ' the finalizer path. It can be Nothing when no component needed a container, hence
            ' the null check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Must stay last, because the base form tears down the controls that the fields below
            ' refer to.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each WithEvents field is a property in disguise, so reassigning it at run time rewires the
    ''' Handles-based event handlers to the new control.
    ''' </summary>
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtRALDATECContactTel As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRALDATECContact As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtDesAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSupplierContactTel As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSupplierContact As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSourceAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSupplierName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRemark As System.Windows.Forms.TextBox
    Friend WithEvents txtLogisTel As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtDSIM_No As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLogisHours As System.Windows.Forms.TextBox
    Friend WithEvents txtLogisContact As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtLogisNo As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A DateTimePicker always holds a date value and has no empty state, so code reading it never
    ''' receives Nothing.
    ''' </summary>
    Friend WithEvents dtpLogisSendTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLogisCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents fgPackage As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbReprintLabelDIIOnWay As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtProcess As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents tpProcess As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents RibbonGroup8 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbAcceptDIIOnWay1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryProcess_Supplier As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryProcess_Inner As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    ''' <summary>
    ''' The four splitter panels declared next are the panels that host the four step grids.
    ''' </summary>
    Friend WithEvents cscProcess As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents cspToBeIQC As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cspIQC As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cspAudit As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents cspToBeSend As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgDII_Step1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgDII_ToBeIQC As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgDII_ToBeAudit As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgDII_ToBeSent As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup9 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbSettleInWarehouse_DII As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator3 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbClearPOI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup10 As C1.Win.C1Ribbon.RibbonGroup
    ''' <summary>
    ''' Unlike RibbonButton, a RibbonToggleButton keeps a Pressed state between clicks. Each of
    ''' these four toggles keeps that state independently unless event code clears the others.
    ''' </summary>
    Friend WithEvents rbSupplier As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbInner As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbManu As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents rbOther As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbReNameSupplier As C1.Win.C1Ribbon.RibbonButton

    ''' <summary>
    ''' Private Const values are inlined at compile time wherever they are used in this class, so
    ''' changing one requires a rebuild to take effect.
    ''' </summary>
    Private Const EM_ID As Long = 29
    Private Const EMV_ID As Long = 317
    ''' <summary>
    ''' Held as text, not as a number. A textual comparison would therefore put "1.10.0" before
    ''' "1.4.2", because the character '1' sorts before '4'.
    ''' </summary>
    Private Const EM_Version As String = "1.4.2"

End Class

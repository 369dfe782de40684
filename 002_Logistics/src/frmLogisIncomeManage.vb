' Holds the designer-generated part of a ribbon form: it disposes the form's component container
' and declares the ribbon tabs, groups, buttons, separators, query text box, split container and
' two flex grids as WithEvents fields. It also declares fixed constants and two private fields for
' form state.
Imports System.ComponentModel
Imports ERP
Imports DataControl.cDataEntry
Imports Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLogisIncomeManage
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Releases the component container only when disposing is True, which is the explicit Dispose
    ''' call, so the finalizer path never touches managed objects.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form's cleanup still runs if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and reassigning a
    ''' field moves those bindings to the new instance.
    ''' </summary>
    Friend WithEvents RibbonGroup11 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryWeek As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryMonth As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents txtQueryFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents rbQuery As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rtTakeToWarehouse As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup6 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents dtpToWarehouse As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents rbQueryToWarehouse As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbToWarehouse_Take As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator4 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents csToWarehouse As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgII_Warehosue As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgBox_Warehouse As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonSeparator10 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbPrintBoxTag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbToWarehouse_Take_Resume As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_SendToWarehouse As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar

    ''' <summary>
    ''' Const members without a modifier are private and fixed at compile time, so they cannot
    ''' change at run time.
    ''' </summary>
    Const EM_ID As Long = 29
    Const EMV_ID As Long = 317
    Const EM_Version As String = "1.4.2"
    ''' <summary>
    ''' Stays Nothing until something assigns it.
    ''' </summary>
    Private Code As String

    ''' <summary>
    ''' Starts as Nothing, so code that reads it must run after it is set.
    ''' </summary>
    Private SenderBu As ERP.Bu

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckInventory
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckInventory))
        Me.C1Ribbon1 = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.RibbonTab1 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbCI_New = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCI_Continiu = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbFrozenEdit = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbFrozenEdit_Revoke = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbDeleteEmptyTable = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbQueryStart = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.rbQueryEnd = New C1.Win.C1Ribbon.RibbonDatePicker()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbSearch = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup3 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbCompany = New C1.Win.C1Ribbon.RibbonComboBox()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbHighLevelSearch = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbSelectCI = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbCompare = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbInvDataProcess = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbInLines = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbPrintTag = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTab2 = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup7 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbCheckVerErr = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup8 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.tstLocate = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbLocateText = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup9 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbcCopyWithColHeader = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.cdtCheck = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgCIQuery = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgCIS = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.rblSum = New C1.Win.C1Ribbon.RibbonLabel()
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cdtCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cdtCheck.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.fgCIQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.fgCIS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Ribbon1
        '
        Me.C1Ribbon1.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.C1Ribbon1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1Ribbon1.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me.C1Ribbon1.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.C1Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.C1Ribbon1.Name = "C1Ribbon1"
        Me.C1Ribbon1.QatHolder = Me.RibbonQat1
        Me.C1Ribbon1.Size = New System.Drawing.Size(1106, 155)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.C1Ribbon1.Tabs.Add(Me.RibbonTab2)
        Me.C1Ribbon1.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.Name = "RibbonApplicationMenu1"
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        '
        'RibbonQat1
        '
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup1)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup2)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup3)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup4)
        Me.RibbonTab1.Groups.Add(Me.RibbonGroup5)
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "盘存"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbCI_New)
        Me.RibbonGroup1.Items.Add(Me.rbCI_Continiu)
        Me.RibbonGroup1.Items.Add(Me.rbFrozenEdit)
        Me.RibbonGroup1.Items.Add(Me.rbFrozenEdit_Revoke)
        Me.RibbonGroup1.Items.Add(Me.rbDeleteEmptyTable)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "盘存"
        '
        'rbCI_New
        '
        Me.rbCI_New.LargeImage = CType(resources.GetObject("rbCI_New.LargeImage"), System.Drawing.Image)
        Me.rbCI_New.Name = "rbCI_New"
        Me.rbCI_New.SmallImage = CType(resources.GetObject("rbCI_New.SmallImage"), System.Drawing.Image)
        Me.rbCI_New.Text = "新的盘存表"
        '
        'rbCI_Continiu
        '
        Me.rbCI_Continiu.LargeImage = CType(resources.GetObject("rbCI_Continiu.LargeImage"), System.Drawing.Image)
        Me.rbCI_Continiu.Name = "rbCI_Continiu"
        Me.rbCI_Continiu.SmallImage = CType(resources.GetObject("rbCI_Continiu.SmallImage"), System.Drawing.Image)
        Me.rbCI_Continiu.Text = "继续盘存"
        '
        'rbFrozenEdit
        '
        Me.rbFrozenEdit.LargeImage = CType(resources.GetObject("rbFrozenEdit.LargeImage"), System.Drawing.Image)
        Me.rbFrozenEdit.Name = "rbFrozenEdit"
        Me.rbFrozenEdit.SmallImage = CType(resources.GetObject("rbFrozenEdit.SmallImage"), System.Drawing.Image)
        Me.rbFrozenEdit.Text = "冻结盘存表"
        '
        'rbFrozenEdit_Revoke
        '
        Me.rbFrozenEdit_Revoke.LargeImage = CType(resources.GetObject("rbFrozenEdit_Revoke.LargeImage"), System.Drawing.Image)
        Me.rbFrozenEdit_Revoke.Name = "rbFrozenEdit_Revoke"
        Me.rbFrozenEdit_Revoke.SmallImage = CType(resources.GetObject("rbFrozenEdit_Revoke.SmallImage"), System.Drawing.Image)
        Me.rbFrozenEdit_Revoke.Text = "解冻盘存表"
        '
        'rbDeleteEmptyTable
        '
        Me.rbDeleteEmptyTable.LargeImage = CType(resources.GetObject("rbDeleteEmptyTable.LargeImage"), System.Drawing.Image)
        Me.rbDeleteEmptyTable.Name = "rbDeleteEmptyTable"
        Me.rbDeleteEmptyTable.SmallImage = CType(resources.GetObject("rbDeleteEmptyTable.SmallImage"), System.Drawing.Image)
        Me.rbDeleteEmptyTable.Text = "删除空盘存表"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me.rbQueryStart)
        Me.RibbonGroup2.Items.Add(Me.rbQueryEnd)
        Me.RibbonGroup2.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup2.Items.Add(Me.rbSearch)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Text = "检索"
        '
        'rbQueryStart
        '
        Me.rbQueryStart.Label = "盘存日期始"
        Me.rbQueryStart.Name = "rbQueryStart"
        Me.rbQueryStart.TextAreaWidth = 80
        '
        'rbQueryEnd
        '
        Me.rbQueryEnd.Label = "盘存日期终"
        Me.rbQueryEnd.Name = "rbQueryEnd"
        Me.rbQueryEnd.TextAreaWidth = 80
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbSearch
        '
        Me.rbSearch.LargeImage = CType(resources.GetObject("rbSearch.LargeImage"), System.Drawing.Image)
        Me.rbSearch.Name = "rbSearch"
        Me.rbSearch.SmallImage = CType(resources.GetObject("rbSearch.SmallImage"), System.Drawing.Image)
        Me.rbSearch.Text = "检索盘存"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Items.Add(Me.rbCompany)
        Me.RibbonGroup3.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup3.Items.Add(Me.rbHighLevelSearch)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Text = "高级检索"
        '
        'rbCompany
        '
        Me.rbCompany.Label = "公司"
        Me.rbCompany.Name = "rbCompany"
        Me.rbCompany.TextAreaWidth = 200
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbHighLevelSearch
        '
        Me.rbHighLevelSearch.LargeImage = CType(resources.GetObject("rbHighLevelSearch.LargeImage"), System.Drawing.Image)
        Me.rbHighLevelSearch.Name = "rbHighLevelSearch"
        Me.rbHighLevelSearch.SmallImage = CType(resources.GetObject("rbHighLevelSearch.SmallImage"), System.Drawing.Image)
        Me.rbHighLevelSearch.Text = "高级检索"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbSelectCI)
        Me.RibbonGroup4.Items.Add(Me.rbCompare)
        Me.RibbonGroup4.Items.Add(Me.rbInvDataProcess)
        Me.RibbonGroup4.Items.Add(Me.rbInLines)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "数据处理"
        '
        'rbSelectCI
        '
        Me.rbSelectCI.LargeImage = CType(resources.GetObject("rbSelectCI.LargeImage"), System.Drawing.Image)
        Me.rbSelectCI.Name = "rbSelectCI"
        Me.rbSelectCI.SmallImage = CType(resources.GetObject("rbSelectCI.SmallImage"), System.Drawing.Image)
        Me.rbSelectCI.Text = "联合盘存结果"
        '
        'rbCompare
        '
        Me.rbCompare.LargeImage = CType(resources.GetObject("rbCompare.LargeImage"), System.Drawing.Image)
        Me.rbCompare.Name = "rbCompare"
        Me.rbCompare.SmallImage = CType(resources.GetObject("rbCompare.SmallImage"), System.Drawing.Image)
        Me.rbCompare.Text = "合并数据比对"
        '
        'rbInvDataProcess
        '
        Me.rbInvDataProcess.Enabled = False
        Me.rbInvDataProcess.LargeImage = CType(resources.GetObject("rbInvDataProcess.LargeImage"), System.Drawing.Image)
        Me.rbInvDataProcess.Name = "rbInvDataProcess"
        Me.rbInvDataProcess.SmallImage = CType(resources.GetObject("rbInvDataProcess.SmallImage"), System.Drawing.Image)
        Me.rbInvDataProcess.Text = "盘存盘亏"
        '
        'rbInLines
        '
        Me.rbInLines.LargeImage = CType(resources.GetObject("rbInLines.LargeImage"), System.Drawing.Image)
        Me.rbInLines.Name = "rbInLines"
        Me.rbInLines.SmallImage = CType(resources.GetObject("rbInLines.SmallImage"), System.Drawing.Image)
        Me.rbInLines.Text = "联合在制品"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me.rbPrintTag)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Text = "标签"
        '
        'rbPrintTag
        '
        Me.rbPrintTag.LargeImage = CType(resources.GetObject("rbPrintTag.LargeImage"), System.Drawing.Image)
        Me.rbPrintTag.Name = "rbPrintTag"
        Me.rbPrintTag.SmallImage = CType(resources.GetObject("rbPrintTag.SmallImage"), System.Drawing.Image)
        Me.rbPrintTag.Text = "打印盘点标签"
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup7)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup8)
        Me.RibbonTab2.Groups.Add(Me.RibbonGroup9)
        Me.RibbonTab2.Name = "RibbonTab2"
        Me.RibbonTab2.Text = "明细"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Items.Add(Me.rbCheckVerErr)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Text = "数据"
        '
        'rbCheckVerErr
        '
        Me.rbCheckVerErr.LargeImage = CType(resources.GetObject("rbCheckVerErr.LargeImage"), System.Drawing.Image)
        Me.rbCheckVerErr.Name = "rbCheckVerErr"
        Me.rbCheckVerErr.SmallImage = CType(resources.GetObject("rbCheckVerErr.SmallImage"), System.Drawing.Image)
        Me.rbCheckVerErr.Text = "盘存物料版本纠正"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Items.Add(Me.tstLocate)
        Me.RibbonGroup8.Items.Add(Me.rbLocateText)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Text = "定位"
        '
        'tstLocate
        '
        Me.tstLocate.Label = "关键字"
        Me.tstLocate.Name = "tstLocate"
        Me.tstLocate.TextAreaWidth = 100
        '
        'rbLocateText
        '
        Me.rbLocateText.LargeImage = CType(resources.GetObject("rbLocateText.LargeImage"), System.Drawing.Image)
        Me.rbLocateText.Name = "rbLocateText"
        Me.rbLocateText.SmallImage = CType(resources.GetObject("rbLocateText.SmallImage"), System.Drawing.Image)
        Me.rbLocateText.Text = "明细定位"
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Items.Add(Me.rbcCopyWithColHeader)
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.Text = "选项"
        '
        'rbcCopyWithColHeader
        '
        Me.rbcCopyWithColHeader.Name = "rbcCopyWithColHeader"
        Me.rbcCopyWithColHeader.Text = "复制表格带表头"
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        '
        'cdtCheck
        '
        Me.cdtCheck.Controls.Add(Me.C1DockingTabPage1)
        Me.cdtCheck.Controls.Add(Me.C1DockingTabPage2)
        Me.cdtCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cdtCheck.Location = New System.Drawing.Point(0, 155)
        Me.cdtCheck.Name = "cdtCheck"
        Me.cdtCheck.Size = New System.Drawing.Size(1106, 450)
        Me.cdtCheck.TabIndex = 0
        Me.cdtCheck.TabsSpacing = 0
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.fgCIQuery)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1104, 424)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "盘存记录检索"
        '
        'fgCIQuery
        '
        Me.fgCIQuery.AutoClipboard = True
        Me.fgCIQuery.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCIQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCIQuery.Location = New System.Drawing.Point(0, 0)
        Me.fgCIQuery.Name = "fgCIQuery"
        Me.fgCIQuery.Rows.DefaultSize = 20
        Me.fgCIQuery.Size = New System.Drawing.Size(1104, 424)
        Me.fgCIQuery.TabIndex = 0
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.CaptionText = "合并盘存结果"
        Me.C1DockingTabPage2.Controls.Add(Me.fgCIS)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(1104, 424)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "盘存明细"
        '
        'fgCIS
        '
        Me.fgCIS.AllowEditing = False
        Me.fgCIS.AllowFiltering = True
        Me.fgCIS.AutoClipboard = True
        Me.fgCIS.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataAndAllHeaders
        Me.fgCIS.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgCIS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgCIS.Location = New System.Drawing.Point(0, 0)
        Me.fgCIS.Name = "fgCIS"
        Me.fgCIS.Rows.DefaultSize = 20
        Me.fgCIS.Size = New System.Drawing.Size(1104, 424)
        Me.fgCIS.TabIndex = 1
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.LeftPaneItems.Add(Me.rblSum)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 605)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(1106, 23)
        '
        'rblSum
        '
        Me.rblSum.Name = "rblSum"
        Me.rblSum.Text = "合计"
        '
        'frmCheckInventory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1106, 628)
        Me.Controls.Add(Me.cdtCheck)
        Me.Controls.Add(Me.C1Ribbon1)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Name = "frmCheckInventory"
        Me.Text = "仓库盘存程序"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cdtCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cdtCheck.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.fgCIQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage2.ResumeLayout(False)
        CType(Me.fgCIS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents RibbonTab1 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbCI_New As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents cdtCheck As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents fgCIQuery As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents fgCIS As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rbCI_Continiu As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbFrozenEdit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup2 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonGroup3 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbCompany As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents rbQueryStart As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents rbQueryEnd As C1.Win.C1Ribbon.RibbonDatePicker
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbSearch As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbHighLevelSearch As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbCompare As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbInvDataProcess As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbSelectCI As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbDeleteEmptyTable As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbFrozenEdit_Revoke As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbPrintTag As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbInLines As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonTab2 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbCheckVerErr As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rblSum As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents RibbonGroup8 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents tstLocate As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents rbLocateText As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup9 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbcCopyWithColHeader As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar

End Class

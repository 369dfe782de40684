<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExe_Rework
    Inherits C1.Win.C1Ribbon.C1RibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExe_Rework))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtRework = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup16 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.txtQueryFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQueryDSII_Rework = New C1.Win.C1Ribbon.RibbonButton()
        Me.rbReworkDoneWSS = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbQueryDSII_ReworkDone = New C1.Win.C1Ribbon.RibbonButton()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.rbSetDIIReworkDone = New C1.Win.C1Ribbon.RibbonButton()
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbbItemIncome
        '
        Me.cbbItemIncome.ApplicationMenuHolder = Me.RibbonApplicationMenu1
        Me.cbbItemIncome.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me.cbbItemIncome.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbbItemIncome.Location = New System.Drawing.Point(0, 0)
        Me.cbbItemIncome.Margin = New System.Windows.Forms.Padding(4)
        Me.cbbItemIncome.Name = "cbbItemIncome"
        Me.cbbItemIncome.QatHolder = Me.RibbonQat1
        Me.cbbItemIncome.Size = New System.Drawing.Size(1203, 156)
        Me.cbbItemIncome.Tabs.Add(Me.rtRework)
        Me.cbbItemIncome.ToolTipSettings.Active = False
        '
        'RibbonApplicationMenu1
        '
        Me.RibbonApplicationMenu1.LargeImage = CType(resources.GetObject("RibbonApplicationMenu1.LargeImage"), System.Drawing.Image)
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
        'rtRework
        '
        Me.rtRework.Groups.Add(Me.RibbonGroup16)
        Me.rtRework.Name = "rtRework"
        Me.rtRework.Text = "返工组"
        '
        'RibbonGroup16
        '
        Me.RibbonGroup16.Items.Add(Me.txtQueryFilter)
        Me.RibbonGroup16.Items.Add(Me.rbQueryDSII_Rework)
        Me.RibbonGroup16.Items.Add(Me.RibbonSeparator2)
        Me.RibbonGroup16.Items.Add(Me.rbReworkDoneWSS)
        Me.RibbonGroup16.Items.Add(Me.RibbonSeparator1)
        Me.RibbonGroup16.Items.Add(Me.rbSetDIIReworkDone)
        Me.RibbonGroup16.Items.Add(Me.rbQueryDSII_ReworkDone)
        Me.RibbonGroup16.Name = "RibbonGroup16"
        Me.RibbonGroup16.Text = "翻检/返工"
        '
        'txtQueryFilter
        '
        Me.txtQueryFilter.Label = "关键字"
        Me.txtQueryFilter.Name = "txtQueryFilter"
        Me.txtQueryFilter.TextAreaWidth = 120
        '
        'rbQueryDSII_Rework
        '
        Me.rbQueryDSII_Rework.LargeImage = CType(resources.GetObject("rbQueryDSII_Rework.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_Rework.Name = "rbQueryDSII_Rework"
        Me.rbQueryDSII_Rework.SmallImage = CType(resources.GetObject("rbQueryDSII_Rework.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_Rework.Text = "检索待翻检来料"
        '
        'rbReworkDoneWSS
        '
        Me.rbReworkDoneWSS.LargeImage = CType(resources.GetObject("rbReworkDoneWSS.LargeImage"), System.Drawing.Image)
        Me.rbReworkDoneWSS.Name = "rbReworkDoneWSS"
        Me.rbReworkDoneWSS.SmallImage = CType(resources.GetObject("rbReworkDoneWSS.SmallImage"), System.Drawing.Image)
        Me.rbReworkDoneWSS.Text = "翻检完成重包装"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        'rbQueryDSII_ReworkDone
        '
        Me.rbQueryDSII_ReworkDone.LargeImage = CType(resources.GetObject("rbQueryDSII_ReworkDone.LargeImage"), System.Drawing.Image)
        Me.rbQueryDSII_ReworkDone.Name = "rbQueryDSII_ReworkDone"
        Me.rbQueryDSII_ReworkDone.SmallImage = CType(resources.GetObject("rbQueryDSII_ReworkDone.SmallImage"), System.Drawing.Image)
        Me.rbQueryDSII_ReworkDone.Text = "检索已完成的翻检"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 156)
        Me.C1DockingTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(1203, 295)
        Me.C1DockingTab1.TabIndex = 4
        Me.C1DockingTab1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.C1DockingTab1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.fgII)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1201, 269)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "来料记录"
        '
        'fgII
        '
        Me.fgII.AllowEditing = False
        Me.fgII.AllowFiltering = True
        Me.fgII.AutoClipboard = True
        Me.fgII.ColumnInfo = "10,1,0,0,0,125,Columns:"
        Me.fgII.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgII.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.fgII.Location = New System.Drawing.Point(0, 0)
        Me.fgII.Name = "fgII"
        Me.fgII.Rows.DefaultSize = 25
        Me.fgII.Size = New System.Drawing.Size(1201, 269)
        Me.fgII.StyleInfo = resources.GetString("fgII.StyleInfo")
        Me.fgII.TabIndex = 1
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        'rbSetDIIReworkDone
        '
        Me.rbSetDIIReworkDone.LargeImage = CType(resources.GetObject("rbSetDIIReworkDone.LargeImage"), System.Drawing.Image)
        Me.rbSetDIIReworkDone.Name = "rbSetDIIReworkDone"
        Me.rbSetDIIReworkDone.SmallImage = CType(resources.GetObject("rbSetDIIReworkDone.SmallImage"), System.Drawing.Image)
        Me.rbSetDIIReworkDone.Text = "置为翻检完成"
        '
        'frmExe_Rework
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1203, 451)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Name = "frmExe_Rework"
        Me.Text = "大物流系统 - 来料管理 - 返工组"
        CType(Me.cbbItemIncome, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        CType(Me.fgII, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbbItemIncome As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents RibbonApplicationMenu1 As C1.Win.C1Ribbon.RibbonApplicationMenu
    Friend WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Friend WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Friend WithEvents rtRework As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup16 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbQueryDSII_Rework As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbReworkDoneWSS As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents rbQueryDSII_ReworkDone As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgII As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents txtQueryFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonSeparator1 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents rbSetDIIReworkDone As C1.Win.C1Ribbon.RibbonButton
End Class

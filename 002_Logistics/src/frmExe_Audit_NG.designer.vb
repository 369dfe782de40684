<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExe_Audit_NG
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExe_Audit_NG))
        Me.cbbItemIncome = New C1.Win.C1Ribbon.C1Ribbon()
        Me.RibbonApplicationMenu1 = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me.rtItemIncome = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Refresh = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me.txtQueryFilter = New C1.Win.C1Ribbon.RibbonTextBox()
        Me.rbQueryDII_ToBeAudit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup4 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Audit = New C1.Win.C1Ribbon.RibbonButton()
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.fgII = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.RibbonGroup1 = New C1.Win.C1Ribbon.RibbonGroup()
        Me.rbDII_Audit_Done = New C1.Win.C1Ribbon.RibbonButton()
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
        Me.cbbItemIncome.Size = New System.Drawing.Size(941, 156)
        Me.cbbItemIncome.Tabs.Add(Me.rtItemIncome)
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
        'rtItemIncome
        '
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup11)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup4)
        Me.rtItemIncome.Groups.Add(Me.RibbonGroup1)
        Me.rtItemIncome.Image = CType(resources.GetObject("rtItemIncome.Image"), System.Drawing.Image)
        Me.rtItemIncome.Name = "rtItemIncome"
        Me.rtItemIncome.Text = "来料检索"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Items.Add(Me.rbDII_Refresh)
        Me.RibbonGroup11.Items.Add(Me.RibbonSeparator5)
        Me.RibbonGroup11.Items.Add(Me.txtQueryFilter)
        Me.RibbonGroup11.Items.Add(Me.rbQueryDII_ToBeAudit)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Text = "待评审记录查询"
        '
        'rbDII_Refresh
        '
        Me.rbDII_Refresh.LargeImage = CType(resources.GetObject("rbDII_Refresh.LargeImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Name = "rbDII_Refresh"
        Me.rbDII_Refresh.SmallImage = CType(resources.GetObject("rbDII_Refresh.SmallImage"), System.Drawing.Image)
        Me.rbDII_Refresh.Text = "刷新查询"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        '
        'txtQueryFilter
        '
        Me.txtQueryFilter.Label = "关键字"
        Me.txtQueryFilter.Name = "txtQueryFilter"
        Me.txtQueryFilter.TextAreaWidth = 120
        '
        'rbQueryDII_ToBeAudit
        '
        Me.rbQueryDII_ToBeAudit.LargeImage = CType(resources.GetObject("rbQueryDII_ToBeAudit.LargeImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeAudit.Name = "rbQueryDII_ToBeAudit"
        Me.rbQueryDII_ToBeAudit.SmallImage = CType(resources.GetObject("rbQueryDII_ToBeAudit.SmallImage"), System.Drawing.Image)
        Me.rbQueryDII_ToBeAudit.Text = "检索待评审来料"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Items.Add(Me.rbDII_Audit)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Text = "不合格评审"
        '
        'rbDII_Audit
        '
        Me.rbDII_Audit.LargeImage = CType(resources.GetObject("rbDII_Audit.LargeImage"), System.Drawing.Image)
        Me.rbDII_Audit.Name = "rbDII_Audit"
        Me.rbDII_Audit.SmallImage = CType(resources.GetObject("rbDII_Audit.SmallImage"), System.Drawing.Image)
        Me.rbDII_Audit.Text = "不合格评审"
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 156)
        Me.C1DockingTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(941, 498)
        Me.C1DockingTab1.TabIndex = 3
        Me.C1DockingTab1.TabStyle = CType(6, C1.Win.C1Command.TabStyleEnum)
        Me.C1DockingTab1.VisualStyleBase = CType(5, C1.Win.C1Command.VisualStyle)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.fgII)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(939, 472)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "不合格评审记录"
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
        Me.fgII.Size = New System.Drawing.Size(939, 472)
        Me.fgII.StyleInfo = resources.GetString("fgII.StyleInfo")
        Me.fgII.TabIndex = 1
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Items.Add(Me.rbDII_Audit_Done)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Text = "已完成的评审"
        '
        'rbDII_Audit_Done
        '
        Me.rbDII_Audit_Done.LargeImage = CType(resources.GetObject("rbDII_Audit_Done.LargeImage"), System.Drawing.Image)
        Me.rbDII_Audit_Done.Name = "rbDII_Audit_Done"
        Me.rbDII_Audit_Done.SmallImage = CType(resources.GetObject("rbDII_Audit_Done.SmallImage"), System.Drawing.Image)
        Me.rbDII_Audit_Done.Text = "检索已完成的评审"
        '
        'frmExe_Audit_NG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(941, 654)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.cbbItemIncome)
        Me.Name = "frmExe_Audit_NG"
        Me.Text = "不合格评审"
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
    Friend WithEvents rtItemIncome As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup11 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Refresh As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator5 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents txtQueryFilter As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents rbQueryDII_ToBeAudit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Audit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents fgII As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents rbDII_Audit_Done As C1.Win.C1Ribbon.RibbonButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDeliveryContent
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDeliveryContent))
        Me.scDelivery = New System.Windows.Forms.SplitContainer()
        Me.cfgSheet = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblSheets = New System.Windows.Forms.Label()
        Me.cfgContent = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.scDelivery.Panel1.SuspendLayout()
        Me.scDelivery.Panel2.SuspendLayout()
        Me.scDelivery.SuspendLayout()
        Me.SuspendLayout()
        '
        'scDelivery
        '
        Me.scDelivery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDelivery.Location = New System.Drawing.Point(0, 0)
        Me.scDelivery.Name = "scDelivery"
        Me.scDelivery.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scDelivery.Panel1
        '
        Me.scDelivery.Panel1.Controls.Add(Me.cfgSheet)
        Me.scDelivery.Panel1.Controls.Add(Me.lblSheets)
        '
        'scDelivery.Panel2
        '
        Me.scDelivery.Panel2.Controls.Add(Me.cfgContent)
        Me.scDelivery.Panel2.Controls.Add(Me.lblContent)
        Me.scDelivery.Size = New System.Drawing.Size(431, 633)
        Me.scDelivery.SplitterDistance = 293
        Me.scDelivery.TabIndex = 0
        '
        'cfgSheet
        '
        Me.cfgSheet.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgSheet.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.[Free]
        Me.cfgSheet.AutoClipboard = True
        Me.cfgSheet.BackColor = System.Drawing.Color.GhostWhite
        Me.cfgSheet.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:9;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgSheet.ExtendLastCol = True
        Me.cfgSheet.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgSheet.ForeColor = System.Drawing.Color.MidnightBlue
        Me.cfgSheet.Location = New System.Drawing.Point(0, 20)
        Me.cfgSheet.Name = "cfgSheet"
        Me.cfgSheet.Rows.DefaultSize = 20
        Me.cfgSheet.Size = New System.Drawing.Size(431, 273)
        Me.cfgSheet.StyleInfo = resources.GetString("cfgSheet.StyleInfo")
        Me.cfgSheet.TabIndex = 1
        '
        'lblSheets
        '
        Me.lblSheets.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSheets.Location = New System.Drawing.Point(0, 0)
        Me.lblSheets.Name = "lblSheets"
        Me.lblSheets.Size = New System.Drawing.Size(431, 20)
        Me.lblSheets.TabIndex = 0
        Me.lblSheets.Text = "出库单据清单"
        Me.lblSheets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cfgContent
        '
        Me.cfgContent.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.cfgContent.AllowEditing = False
        Me.cfgContent.AutoClipboard = True
        Me.cfgContent.BackColor = System.Drawing.Color.White
        Me.cfgContent.ColumnInfo = "10,1,0,0,0,100,Columns:0{Width:9;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cfgContent.ExtendLastCol = True
        Me.cfgContent.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cfgContent.ForeColor = System.Drawing.Color.DarkSlateGray
        Me.cfgContent.Location = New System.Drawing.Point(0, 20)
        Me.cfgContent.Name = "cfgContent"
        Me.cfgContent.Rows.DefaultSize = 20
        Me.cfgContent.Size = New System.Drawing.Size(431, 316)
        Me.cfgContent.StyleInfo = resources.GetString("cfgContent.StyleInfo")
        Me.cfgContent.TabIndex = 3
        '
        'lblContent
        '
        Me.lblContent.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblContent.Location = New System.Drawing.Point(0, 0)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(431, 20)
        Me.lblContent.TabIndex = 2
        Me.lblContent.Text = "内容"
        Me.lblContent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucDeliveryContent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scDelivery)
        Me.Name = "ucDeliveryContent"
        Me.Size = New System.Drawing.Size(431, 633)
        Me.scDelivery.Panel1.ResumeLayout(False)
        Me.scDelivery.Panel2.ResumeLayout(False)
        Me.scDelivery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scDelivery As System.Windows.Forms.SplitContainer
    Friend WithEvents lblSheets As System.Windows.Forms.Label
    Friend WithEvents cfgSheet As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cfgContent As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblContent As System.Windows.Forms.Label
End Class

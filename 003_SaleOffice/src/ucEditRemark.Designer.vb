<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEditRemark
    Inherits C1.Win.C1Input.DropDownForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEditRemark))
        Me.List = New C1.Win.C1List.C1List()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'List
        '
        Me.List.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.List.Caption = ""
        Me.List.ColumnWidth = 100
        Me.List.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.List.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        Me.List.Dock = System.Windows.Forms.DockStyle.Fill
        Me.List.ExtendRightColumn = True
        Me.List.FlatStyle = C1.Win.C1List.FlatModeEnum.System
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(0, 0)
        Me.List.MatchEntryTimeout = CType(2000, Long)
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75.0R
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me.List.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.List.ShowHeaderCheckBox = False
        Me.List.Size = New System.Drawing.Size(260, 272)
        Me.List.TabIndex = 0
        Me.List.Text = "C1List1"
        Me.List.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Blue
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'ucEditRemark
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 272)
        Me.Controls.Add(Me.List)
        Me.Name = "ucEditRemark"
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents List As C1.Win.C1List.C1List
End Class

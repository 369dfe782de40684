<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintLabelWJ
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintLabelWJ))
        Me.tsPrint = New System.Windows.Forms.ToolStrip()
        Me.lblPrintType = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbFirst = New System.Windows.Forms.ToolStripButton()
        Me.tsbPre = New System.Windows.Forms.ToolStripButton()
        Me.lblIndex = New System.Windows.Forms.ToolStripLabel()
        Me.tsbNext = New System.Windows.Forms.ToolStripButton()
        Me.tsbLast = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtPrintFrom = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtPrintTo = New System.Windows.Forms.ToolStripTextBox()
        Me.tsbPrintPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLabelPrinter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbPrintAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.fgPrint = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.tcboFontSize = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsPrint.SuspendLayout()
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsPrint
        '
        Me.tsPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPrintType, Me.ToolStripSeparator1, Me.ToolStripLabel4, Me.tcboFontSize, Me.ToolStripSeparator5, Me.tsbFirst, Me.tsbPre, Me.lblIndex, Me.tsbNext, Me.tsbLast, Me.ToolStripSeparator2, Me.tsbPreview, Me.ToolStripSeparator3, Me.ToolStripLabel1, Me.txtPrintFrom, Me.ToolStripLabel2, Me.txtPrintTo, Me.tsbPrintPage, Me.ToolStripSeparator4, Me.tsbLabelPrinter, Me.ToolStripLabel3, Me.tsbPrintAll, Me.ToolStripSeparator6})
        Me.tsPrint.Location = New System.Drawing.Point(0, 0)
        Me.tsPrint.Name = "tsPrint"
        Me.tsPrint.Size = New System.Drawing.Size(967, 25)
        Me.tsPrint.TabIndex = 64
        Me.tsPrint.Text = "ToolStrip2"
        '
        'lblPrintType
        '
        Me.lblPrintType.Name = "lblPrintType"
        Me.lblPrintType.Size = New System.Drawing.Size(56, 22)
        Me.lblPrintType.Text = "标签打印"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbFirst
        '
        Me.tsbFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbFirst.Image = CType(resources.GetObject("tsbFirst.Image"), System.Drawing.Image)
        Me.tsbFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbFirst.Name = "tsbFirst"
        Me.tsbFirst.Size = New System.Drawing.Size(23, 22)
        Me.tsbFirst.Text = "第一个"
        '
        'tsbPre
        '
        Me.tsbPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPre.Image = CType(resources.GetObject("tsbPre.Image"), System.Drawing.Image)
        Me.tsbPre.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPre.Name = "tsbPre"
        Me.tsbPre.Size = New System.Drawing.Size(23, 22)
        Me.tsbPre.Text = "上一个标签"
        '
        'lblIndex
        '
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.Size = New System.Drawing.Size(27, 22)
        Me.lblIndex.Text = "1/1"
        '
        'tsbNext
        '
        Me.tsbNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNext.Image = CType(resources.GetObject("tsbNext.Image"), System.Drawing.Image)
        Me.tsbNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNext.Name = "tsbNext"
        Me.tsbNext.Size = New System.Drawing.Size(23, 22)
        Me.tsbNext.Text = "下一个标签"
        '
        'tsbLast
        '
        Me.tsbLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbLast.Image = CType(resources.GetObject("tsbLast.Image"), System.Drawing.Image)
        Me.tsbLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLast.Name = "tsbLast"
        Me.tsbLast.Size = New System.Drawing.Size(23, 22)
        Me.tsbLast.Text = "最后一个"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbPreview
        '
        Me.tsbPreview.Image = CType(resources.GetObject("tsbPreview.Image"), System.Drawing.Image)
        Me.tsbPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPreview.Name = "tsbPreview"
        Me.tsbPreview.Size = New System.Drawing.Size(76, 22)
        Me.tsbPreview.Text = "打印预览"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(20, 22)
        Me.ToolStripLabel1.Text = "从"
        '
        'txtPrintFrom
        '
        Me.txtPrintFrom.Name = "txtPrintFrom"
        Me.txtPrintFrom.Size = New System.Drawing.Size(32, 25)
        Me.txtPrintFrom.Text = "1"
        Me.txtPrintFrom.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(20, 22)
        Me.ToolStripLabel2.Text = "到"
        '
        'txtPrintTo
        '
        Me.txtPrintTo.Name = "txtPrintTo"
        Me.txtPrintTo.Size = New System.Drawing.Size(32, 25)
        '
        'tsbPrintPage
        '
        Me.tsbPrintPage.Image = CType(resources.GetObject("tsbPrintPage.Image"), System.Drawing.Image)
        Me.tsbPrintPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrintPage.Name = "tsbPrintPage"
        Me.tsbPrintPage.Size = New System.Drawing.Size(76, 22)
        Me.tsbPrintPage.Text = "按页打印"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbLabelPrinter
        '
        Me.tsbLabelPrinter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbLabelPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tsbLabelPrinter.Name = "tsbLabelPrinter"
        Me.tsbLabelPrinter.Size = New System.Drawing.Size(200, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel3.Image = CType(resources.GetObject("ToolStripLabel3.Image"), System.Drawing.Image)
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(60, 22)
        Me.ToolStripLabel3.Text = "打印机"
        '
        'tsbPrintAll
        '
        Me.tsbPrintAll.Image = CType(resources.GetObject("tsbPrintAll.Image"), System.Drawing.Image)
        Me.tsbPrintAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrintAll.Name = "tsbPrintAll"
        Me.tsbPrintAll.Size = New System.Drawing.Size(76, 22)
        Me.tsbPrintAll.Text = "整套打印"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'fgPrint
        '
        Me.fgPrint.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgPrint.AllowEditing = False
        Me.fgPrint.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.fgPrint.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.fgPrint.AutoClipboard = True
        Me.fgPrint.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.fgPrint.ColumnInfo = resources.GetString("fgPrint.ColumnInfo")
        Me.fgPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgPrint.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgPrint.Location = New System.Drawing.Point(0, 25)
        Me.fgPrint.Margin = New System.Windows.Forms.Padding(0)
        Me.fgPrint.Name = "fgPrint"
        Me.fgPrint.Rows.Count = 6
        Me.fgPrint.Rows.DefaultSize = 20
        Me.fgPrint.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Rows
        Me.fgPrint.Size = New System.Drawing.Size(967, 466)
        Me.fgPrint.StyleInfo = resources.GetString("fgPrint.StyleInfo")
        Me.fgPrint.TabIndex = 70
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(56, 22)
        Me.ToolStripLabel4.Text = "文字大小"
        '
        'tcboFontSize
        '
        Me.tcboFontSize.Items.AddRange(New Object() {"9", "12", "16", "20", "24", "32", "40", "50", "60", "80"})
        Me.tcboFontSize.Name = "tcboFontSize"
        Me.tcboFontSize.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'frmPrintLabelWJ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(967, 491)
        Me.Controls.Add(Me.fgPrint)
        Me.Controls.Add(Me.tsPrint)
        Me.Name = "frmPrintLabelWJ"
        Me.Text = "frmPrintLabelWJ"
        Me.tsPrint.ResumeLayout(False)
        Me.tsPrint.PerformLayout()
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsPrint As System.Windows.Forms.ToolStrip
    Friend WithEvents lblPrintType As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblIndex As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPrintFrom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPrintTo As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbPrintPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLabelPrinter As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbPrintAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents fgPrint As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tcboFontSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPrintSmliLabel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPrintSmliLabel))
        Me.tsPrint = New System.Windows.Forms.ToolStrip()
        Me.lblPrintType = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtCopies = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLabelPrinter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbPrintAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.fgPrint = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cQR = New C1.Win.C1BarCode.C1QRCode()
        Me.tsPrint.SuspendLayout()
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsPrint
        '
        Me.tsPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPrintType, Me.ToolStripSeparator2, Me.tsbPreview, Me.ToolStripSeparator3, Me.ToolStripLabel4, Me.txtCopies, Me.ToolStripSeparator4, Me.tsbLabelPrinter, Me.ToolStripLabel3, Me.tsbPrintAll, Me.ToolStripSeparator6})
        Me.tsPrint.Location = New System.Drawing.Point(0, 0)
        Me.tsPrint.Name = "tsPrint"
        Me.tsPrint.Size = New System.Drawing.Size(665, 25)
        Me.tsPrint.TabIndex = 63
        Me.tsPrint.Text = "ToolStrip2"
        '
        'lblPrintType
        '
        Me.lblPrintType.Name = "lblPrintType"
        Me.lblPrintType.Size = New System.Drawing.Size(56, 22)
        Me.lblPrintType.Text = "标签打印"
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
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripLabel4.Text = "份数"
        '
        'txtCopies
        '
        Me.txtCopies.MaxLength = 2
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(30, 25)
        Me.txtCopies.Text = "1"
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
        Me.tsbPrintAll.Size = New System.Drawing.Size(52, 22)
        Me.tsbPrintAll.Text = "打印"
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
        Me.fgPrint.Size = New System.Drawing.Size(665, 300)
        Me.fgPrint.StyleInfo = resources.GetString("fgPrint.StyleInfo")
        Me.fgPrint.TabIndex = 68
        '
        'cQR
        '
        Me.cQR.Encoding = C1.Win.C1BarCode.Encoding.Byte
        Me.cQR.ErrorCorrectionLevel = C1.Win.C1BarCode.ErrorCorrectionLevel.Quality
        Me.cQR.Location = New System.Drawing.Point(83, 164)
        Me.cQR.Name = "cQR"
        Me.cQR.Size = New System.Drawing.Size(83, 83)
        Me.cQR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cQR.SymbolSize = 2
        Me.cQR.TabIndex = 69
        Me.cQR.Text = "V2/B/54/SID/982/IV/12856/PN/1360SD-1001 B1/LD/2139002/L/151130-01/Qty/1000"
        Me.cQR.Visible = False
        '
        'ucPrintLotLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cQR)
        Me.Controls.Add(Me.fgPrint)
        Me.Controls.Add(Me.tsPrint)
        Me.Name = "ucPrintLotLabel"
        Me.Size = New System.Drawing.Size(665, 325)
        Me.tsPrint.ResumeLayout(False)
        Me.tsPrint.PerformLayout()
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsPrint As System.Windows.Forms.ToolStrip
    Friend WithEvents lblPrintType As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLabelPrinter As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbPrintAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents fgPrint As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cQR As C1.Win.C1BarCode.C1QRCode
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtCopies As System.Windows.Forms.ToolStripTextBox

End Class

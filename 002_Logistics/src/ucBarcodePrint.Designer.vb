<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBarcodePrint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucBarcodePrint))
        Me.fgPrint = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tsPrint = New System.Windows.Forms.ToolStrip()
        Me.lblPrintType = New System.Windows.Forms.ToolStripLabel()
        Me.tsbLoadData = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGenerateDIITag = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGenerateLevelOneTag = New System.Windows.Forms.ToolStripButton()
        Me.tsbGenerateLevelTwoTag = New System.Windows.Forms.ToolStripButton()
        Me.tsbGenerateLevelThreeTag = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbFirst = New System.Windows.Forms.ToolStripButton()
        Me.tsbPre = New System.Windows.Forms.ToolStripButton()
        Me.lblIndex = New System.Windows.Forms.ToolStripLabel()
        Me.tsbNext = New System.Windows.Forms.ToolStripButton()
        Me.tsbLast = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblFrom = New System.Windows.Forms.ToolStripLabel()
        Me.txtPrintFrom = New System.Windows.Forms.ToolStripTextBox()
        Me.lblTo = New System.Windows.Forms.ToolStripLabel()
        Me.txtPrintTo = New System.Windows.Forms.ToolStripTextBox()
        Me.tsbPrintPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLabelPrinter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tsbPrintAll = New System.Windows.Forms.ToolStripButton()
        Me.cBC = New C1.Win.C1BarCode.C1BarCode()
        Me.cQR = New C1.Win.C1BarCode.C1QRCode()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me.rlSize = New C1.Win.C1Ribbon.RibbonLabel()
        Me.lblMargins = New C1.Win.C1Ribbon.RibbonLabel()
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsPrint.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.fgPrint.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Columns
        Me.fgPrint.Size = New System.Drawing.Size(1394, 390)
        Me.fgPrint.StyleInfo = resources.GetString("fgPrint.StyleInfo")
        Me.fgPrint.TabIndex = 61
        '
        'tsPrint
        '
        Me.tsPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPrintType, Me.tsbLoadData, Me.ToolStripSeparator5, Me.tsbGenerateDIITag, Me.ToolStripSeparator6, Me.tsbGenerateLevelOneTag, Me.tsbGenerateLevelTwoTag, Me.tsbGenerateLevelThreeTag, Me.ToolStripSeparator1, Me.tsbFirst, Me.tsbPre, Me.lblIndex, Me.tsbNext, Me.tsbLast, Me.ToolStripSeparator2, Me.tsbPreview, Me.ToolStripSeparator3, Me.lblFrom, Me.txtPrintFrom, Me.lblTo, Me.txtPrintTo, Me.tsbPrintPage, Me.ToolStripSeparator4, Me.tsbLabelPrinter, Me.ToolStripLabel3, Me.tsbPrintAll})
        Me.tsPrint.Location = New System.Drawing.Point(0, 0)
        Me.tsPrint.Name = "tsPrint"
        Me.tsPrint.Size = New System.Drawing.Size(1394, 25)
        Me.tsPrint.TabIndex = 60
        Me.tsPrint.Text = "ToolStrip2"
        '
        'lblPrintType
        '
        Me.lblPrintType.Name = "lblPrintType"
        Me.lblPrintType.Size = New System.Drawing.Size(56, 22)
        Me.lblPrintType.Text = "标签打印"
        '
        'tsbLoadData
        '
        Me.tsbLoadData.Image = CType(resources.GetObject("tsbLoadData.Image"), System.Drawing.Image)
        Me.tsbLoadData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLoadData.Name = "tsbLoadData"
        Me.tsbLoadData.Size = New System.Drawing.Size(52, 22)
        Me.tsbLoadData.Text = "加载"
        Me.tsbLoadData.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tsbGenerateDIITag
        '
        Me.tsbGenerateDIITag.Image = CType(resources.GetObject("tsbGenerateDIITag.Image"), System.Drawing.Image)
        Me.tsbGenerateDIITag.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGenerateDIITag.Name = "tsbGenerateDIITag"
        Me.tsbGenerateDIITag.Size = New System.Drawing.Size(52, 22)
        Me.tsbGenerateDIITag.Text = "来料"
        Me.tsbGenerateDIITag.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'tsbGenerateLevelOneTag
        '
        Me.tsbGenerateLevelOneTag.Image = CType(resources.GetObject("tsbGenerateLevelOneTag.Image"), System.Drawing.Image)
        Me.tsbGenerateLevelOneTag.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGenerateLevelOneTag.Name = "tsbGenerateLevelOneTag"
        Me.tsbGenerateLevelOneTag.Size = New System.Drawing.Size(112, 22)
        Me.tsbGenerateLevelOneTag.Text = "生成第一层包装"
        '
        'tsbGenerateLevelTwoTag
        '
        Me.tsbGenerateLevelTwoTag.Image = CType(resources.GetObject("tsbGenerateLevelTwoTag.Image"), System.Drawing.Image)
        Me.tsbGenerateLevelTwoTag.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGenerateLevelTwoTag.Name = "tsbGenerateLevelTwoTag"
        Me.tsbGenerateLevelTwoTag.Size = New System.Drawing.Size(112, 22)
        Me.tsbGenerateLevelTwoTag.Text = "生成第二层包装"
        '
        'tsbGenerateLevelThreeTag
        '
        Me.tsbGenerateLevelThreeTag.Image = CType(resources.GetObject("tsbGenerateLevelThreeTag.Image"), System.Drawing.Image)
        Me.tsbGenerateLevelThreeTag.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGenerateLevelThreeTag.Name = "tsbGenerateLevelThreeTag"
        Me.tsbGenerateLevelThreeTag.Size = New System.Drawing.Size(112, 22)
        Me.tsbGenerateLevelThreeTag.Text = "生成第三层包装"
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
        'lblFrom
        '
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(20, 22)
        Me.lblFrom.Text = "从"
        '
        'txtPrintFrom
        '
        Me.txtPrintFrom.Name = "txtPrintFrom"
        Me.txtPrintFrom.Size = New System.Drawing.Size(32, 25)
        Me.txtPrintFrom.Text = "1"
        Me.txtPrintFrom.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTo
        '
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(20, 22)
        Me.lblTo.Text = "到"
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
        Me.tsbLabelPrinter.Size = New System.Drawing.Size(240, 25)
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
        'cBC
        '
        Me.cBC.CodeType = C1.Win.C1BarCode.CodeTypeEnum.Ansi39x
        Me.cBC.Font = New System.Drawing.Font("宋体", 8.0!)
        Me.cBC.Location = New System.Drawing.Point(68, 341)
        Me.cBC.Name = "cBC"
        Me.cBC.ShowText = True
        Me.cBC.Size = New System.Drawing.Size(131, 49)
        Me.cBC.TabIndex = 64
        Me.cBC.Text = "3(A0)"
        Me.cBC.Visible = False
        '
        'cQR
        '
        Me.cQR.Encoding = C1.Win.C1BarCode.Encoding.Byte
        Me.cQR.Location = New System.Drawing.Point(719, 149)
        Me.cQR.Name = "cQR"
        Me.cQR.Size = New System.Drawing.Size(67, 67)
        Me.cQR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cQR.SymbolSize = 2
        Me.cQR.TabIndex = 65
        Me.cQR.Text = "V2/B/54/SID/982/IV/12856/PN/1360SD-1001 B1/LD/2139002/L/151130-01/Qty/1000"
        Me.cQR.Visible = False
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.LeftPaneItems.Add(Me.rlSize)
        Me.C1StatusBar1.LeftPaneItems.Add(Me.lblMargins)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 415)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.Size = New System.Drawing.Size(1394, 23)
        Me.C1StatusBar1.SizingGrip = False
        Me.C1StatusBar1.Visible = False
        '
        'rlSize
        '
        Me.rlSize.Name = "rlSize"
        Me.rlSize.Text = "尺寸"
        '
        'lblMargins
        '
        Me.lblMargins.Name = "lblMargins"
        Me.lblMargins.Text = "边缘"
        '
        'ucBarcodePrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cQR)
        Me.Controls.Add(Me.fgPrint)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.cBC)
        Me.Controls.Add(Me.tsPrint)
        Me.Name = "ucBarcodePrint"
        Me.Size = New System.Drawing.Size(1394, 438)
        CType(Me.fgPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsPrint.ResumeLayout(False)
        Me.tsPrint.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fgPrint As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tsPrint As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbGenerateLevelThreeTag As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents cBC As C1.Win.C1BarCode.C1BarCode
    Friend WithEvents cQR As C1.Win.C1BarCode.C1QRCode
    Friend WithEvents lblPrintType As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents rlSize As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblFrom As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPrintFrom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lblTo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPrintTo As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbPrintPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblMargins As C1.Win.C1Ribbon.RibbonLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbLabelPrinter As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbGenerateLevelOneTag As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbGenerateLevelTwoTag As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrintAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblIndex As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbLoadData As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbGenerateDIITag As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMoveLocation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMoveLocation))
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnReturn = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.txtBox = New System.Windows.Forms.TextBox
        Me.scBoxes = New System.Windows.Forms.SplitContainer
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel
        Me.fgBOX = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnOKAndContinue = New System.Windows.Forms.Button
        Me.cbSameItemSameSite = New System.Windows.Forms.CheckBox
        Me.btnDeleteBox = New System.Windows.Forms.Button
        Me.btnFinishLoad = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scBoxes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scBoxes.Panel1.SuspendLayout()
        Me.scBoxes.Panel2.SuspendLayout()
        Me.scBoxes.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.fgBOX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scMain.IsSplitterFixed = True
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        Me.scMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.lblTitle)
        Me.scMain.Panel1.Controls.Add(Me.btnReturn)
        Me.scMain.Panel1.Controls.Add(Me.PictureBox1)
        Me.scMain.Panel1.Controls.Add(Me.txtBox)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.scBoxes)
        Me.scMain.Size = New System.Drawing.Size(1200, 557)
        Me.scMain.SplitterDistance = 200
        Me.scMain.TabIndex = 172
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.Black
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 32.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(1178, 94)
        Me.lblTitle.TabIndex = 172
        Me.lblTitle.Text = "托盘移动"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnReturn
        '
        Me.btnReturn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReturn.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnReturn.Location = New System.Drawing.Point(1098, 115)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(90, 68)
        Me.btnReturn.TabIndex = 2
        Me.btnReturn.Text = "回车"
        Me.btnReturn.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 119)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 168
        Me.PictureBox1.TabStop = False
        '
        'txtBox
        '
        Me.txtBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBox.Font = New System.Drawing.Font("宋体", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtBox.Location = New System.Drawing.Point(82, 119)
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(1012, 62)
        Me.txtBox.TabIndex = 167
        '
        'scBoxes
        '
        Me.scBoxes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scBoxes.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scBoxes.IsSplitterFixed = True
        Me.scBoxes.Location = New System.Drawing.Point(0, 0)
        Me.scBoxes.Name = "scBoxes"
        Me.scBoxes.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scBoxes.Panel1
        '
        Me.scBoxes.Panel1.Controls.Add(Me.C1SplitContainer1)
        '
        'scBoxes.Panel2
        '
        Me.scBoxes.Panel2.Controls.Add(Me.btnOKAndContinue)
        Me.scBoxes.Panel2.Controls.Add(Me.cbSameItemSameSite)
        Me.scBoxes.Panel2.Controls.Add(Me.btnDeleteBox)
        Me.scBoxes.Panel2.Controls.Add(Me.btnFinishLoad)
        Me.scBoxes.Panel2.Controls.Add(Me.btnOK)
        Me.scBoxes.Size = New System.Drawing.Size(1200, 353)
        Me.scBoxes.SplitterDistance = 254
        Me.scBoxes.TabIndex = 0
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.AutoSizeElement = C1.Framework.AutoSizeElement.Both
        Me.C1SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1200, 254)
        Me.C1SplitContainer1.TabIndex = 0
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.Controls.Add(Me.fgBOX)
        Me.C1SplitterPanel1.Dock = CType(2, C1.Win.C1SplitContainer.PanelDockStyle)
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(0, 21)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(1200, 233)
        Me.C1SplitterPanel1.SizeRatio = 42.384R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "装载内容"
        Me.C1SplitterPanel1.Width = 1200
        '
        'fgBOX
        '
        Me.fgBOX.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgBOX.AllowEditing = False
        Me.fgBOX.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.fgBOX.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgBOX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgBOX.Font = New System.Drawing.Font("宋体", 16.0!)
        Me.fgBOX.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.fgBOX.Location = New System.Drawing.Point(0, 0)
        Me.fgBOX.Name = "fgBOX"
        Me.fgBOX.Rows.DefaultSize = 31
        Me.fgBOX.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.fgBOX.Size = New System.Drawing.Size(1200, 233)
        Me.fgBOX.StyleInfo = resources.GetString("fgBOX.StyleInfo")
        Me.fgBOX.TabIndex = 1
        '
        'btnOKAndContinue
        '
        Me.btnOKAndContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOKAndContinue.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOKAndContinue.Location = New System.Drawing.Point(990, 15)
        Me.btnOKAndContinue.Name = "btnOKAndContinue"
        Me.btnOKAndContinue.Size = New System.Drawing.Size(207, 68)
        Me.btnOKAndContinue.TabIndex = 2
        Me.btnOKAndContinue.Text = "确定放置新位置,并继续"
        Me.btnOKAndContinue.UseVisualStyleBackColor = True
        '
        'cbSameItemSameSite
        '
        Me.cbSameItemSameSite.Checked = True
        Me.cbSameItemSameSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSameItemSameSite.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cbSameItemSameSite.Location = New System.Drawing.Point(492, 15)
        Me.cbSameItemSameSite.Name = "cbSameItemSameSite"
        Me.cbSameItemSameSite.Size = New System.Drawing.Size(151, 77)
        Me.cbSameItemSameSite.TabIndex = 1
        Me.cbSameItemSameSite.Text = "同一物料放置同一库位"
        Me.cbSameItemSameSite.UseVisualStyleBackColor = True
        '
        'btnDeleteBox
        '
        Me.btnDeleteBox.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnDeleteBox.Location = New System.Drawing.Point(12, 15)
        Me.btnDeleteBox.Name = "btnDeleteBox"
        Me.btnDeleteBox.Size = New System.Drawing.Size(142, 68)
        Me.btnDeleteBox.TabIndex = 0
        Me.btnDeleteBox.Text = "移除"
        Me.btnDeleteBox.UseVisualStyleBackColor = True
        '
        'btnFinishLoad
        '
        Me.btnFinishLoad.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnFinishLoad.Location = New System.Drawing.Point(160, 15)
        Me.btnFinishLoad.Name = "btnFinishLoad"
        Me.btnFinishLoad.Size = New System.Drawing.Size(326, 68)
        Me.btnFinishLoad.TabIndex = 0
        Me.btnFinishLoad.Text = "装载完毕，走起"
        Me.btnFinishLoad.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("宋体", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(777, 15)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(207, 68)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "确定放置新位置"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmMoveLocation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1200, 557)
        Me.Controls.Add(Me.scMain)
        Me.Name = "frmMoveLocation"
        Me.Text = "托盘移动"
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel1.PerformLayout()
        Me.scMain.Panel2.ResumeLayout(False)
        CType(Me.scMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scMain.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scBoxes.Panel1.ResumeLayout(False)
        Me.scBoxes.Panel2.ResumeLayout(False)
        CType(Me.scBoxes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scBoxes.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel1.ResumeLayout(False)
        CType(Me.fgBOX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnReturn As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtBox As System.Windows.Forms.TextBox
    Friend WithEvents scBoxes As System.Windows.Forms.SplitContainer
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents fgBOX As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cbSameItemSameSite As System.Windows.Forms.CheckBox
    Friend WithEvents btnDeleteBox As System.Windows.Forms.Button
    Friend WithEvents btnFinishLoad As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnOKAndContinue As System.Windows.Forms.Button
End Class

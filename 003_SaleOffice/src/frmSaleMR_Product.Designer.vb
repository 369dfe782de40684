<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleMR_Product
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaleMR_Product))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cbShowReportDetail = New System.Windows.Forms.CheckBox()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblCF = New System.Windows.Forms.Label()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpToMonth = New System.Windows.Forms.DateTimePicker()
        Me.dtpFromMonth = New System.Windows.Forms.DateTimePicker()
        Me.txtPS_ID = New System.Windows.Forms.TextBox()
        Me.lblReport = New System.Windows.Forms.Label()
        Me.scReport_Detail = New System.Windows.Forms.SplitContainer()
        Me.fgMR = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.dgvRDetail = New System.Windows.Forms.DataGridView()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.c1Chart1 = New C1.Win.C1Chart.C1Chart()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport_Detail.Panel1.SuspendLayout()
        Me.scReport_Detail.Panel2.SuspendLayout()
        Me.scReport_Detail.SuspendLayout()
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbShowReportDetail)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblProduct)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblCF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnQuery)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dtpToMonth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.dtpFromMonth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtPS_ID)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblReport)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.scReport_Detail)
        Me.SplitContainer1.Size = New System.Drawing.Size(1390, 810)
        Me.SplitContainer1.SplitterDistance = 58
        Me.SplitContainer1.TabIndex = 0
        '
        'cbShowReportDetail
        '
        Me.cbShowReportDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbShowReportDetail.AutoSize = True
        Me.cbShowReportDetail.Checked = True
        Me.cbShowReportDetail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbShowReportDetail.Location = New System.Drawing.Point(1258, 20)
        Me.cbShowReportDetail.Name = "cbShowReportDetail"
        Me.cbShowReportDetail.Size = New System.Drawing.Size(120, 16)
        Me.cbShowReportDetail.TabIndex = 51
        Me.cbShowReportDetail.Text = "显示数据明细构成"
        Me.cbShowReportDetail.UseVisualStyleBackColor = True
        '
        'lblProduct
        '
        Me.lblProduct.AutoSize = True
        Me.lblProduct.Location = New System.Drawing.Point(12, 33)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(29, 12)
        Me.lblProduct.TabIndex = 50
        Me.lblProduct.Text = "产品"
        '
        'lblCF
        '
        Me.lblCF.AutoSize = True
        Me.lblCF.Location = New System.Drawing.Point(12, 9)
        Me.lblCF.Name = "lblCF"
        Me.lblCF.Size = New System.Drawing.Size(29, 12)
        Me.lblCF.TabIndex = 49
        Me.lblCF.Text = "客户"
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(961, 18)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(75, 23)
        Me.btnQuery.TabIndex = 48
        Me.btnQuery.Text = "检索"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(626, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 12)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(447, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "统计月份"
        '
        'dtpToMonth
        '
        Me.dtpToMonth.CustomFormat = "yyyy 年 MM 月"
        Me.dtpToMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpToMonth.Location = New System.Drawing.Point(643, 20)
        Me.dtpToMonth.Name = "dtpToMonth"
        Me.dtpToMonth.Size = New System.Drawing.Size(100, 21)
        Me.dtpToMonth.TabIndex = 46
        '
        'dtpFromMonth
        '
        Me.dtpFromMonth.CustomFormat = "yyyy 年 MM 月"
        Me.dtpFromMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFromMonth.Location = New System.Drawing.Point(501, 20)
        Me.dtpFromMonth.Name = "dtpFromMonth"
        Me.dtpFromMonth.Size = New System.Drawing.Size(119, 21)
        Me.dtpFromMonth.TabIndex = 46
        '
        'txtPS_ID
        '
        Me.txtPS_ID.Location = New System.Drawing.Point(861, 20)
        Me.txtPS_ID.Name = "txtPS_ID"
        Me.txtPS_ID.Size = New System.Drawing.Size(80, 21)
        Me.txtPS_ID.TabIndex = 45
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(772, 23)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(83, 12)
        Me.lblReport.TabIndex = 44
        Me.lblReport.Text = "统计产品PS_ID"
        '
        'scReport_Detail
        '
        Me.scReport_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport_Detail.Location = New System.Drawing.Point(0, 0)
        Me.scReport_Detail.Name = "scReport_Detail"
        '
        'scReport_Detail.Panel1
        '
        Me.scReport_Detail.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'scReport_Detail.Panel2
        '
        Me.scReport_Detail.Panel2.Controls.Add(Me.dgvRDetail)
        Me.scReport_Detail.Panel2.Controls.Add(Me.Label15)
        Me.scReport_Detail.Size = New System.Drawing.Size(1390, 748)
        Me.scReport_Detail.SplitterDistance = 1074
        Me.scReport_Detail.TabIndex = 3
        '
        'fgMR
        '
        Me.fgMR.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.fgMR.AllowEditing = False
        Me.fgMR.AllowFiltering = True
        Me.fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.RestrictRows
        Me.fgMR.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.fgMR.AutoClipboard = True
        Me.fgMR.ColumnInfo = "10,1,0,0,0,100,Columns:"
        Me.fgMR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgMR.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.fgMR.Location = New System.Drawing.Point(0, 0)
        Me.fgMR.Name = "fgMR"
        Me.fgMR.Rows.DefaultSize = 20
        Me.fgMR.Rows.Fixed = 3
        Me.fgMR.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.fgMR.Size = New System.Drawing.Size(1074, 374)
        Me.fgMR.StyleInfo = resources.GetString("fgMR.StyleInfo")
        Me.fgMR.TabIndex = 1
        '
        'dgvRDetail
        '
        Me.dgvRDetail.AllowUserToAddRows = False
        Me.dgvRDetail.AllowUserToDeleteRows = False
        Me.dgvRDetail.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvRDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRDetail.Location = New System.Drawing.Point(0, 20)
        Me.dgvRDetail.Name = "dgvRDetail"
        Me.dgvRDetail.ReadOnly = True
        Me.dgvRDetail.RowTemplate.Height = 23
        Me.dgvRDetail.Size = New System.Drawing.Size(312, 728)
        Me.dgvRDetail.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(312, 20)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "数据明细构成"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.fgMR)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.c1Chart1)
        Me.SplitContainer2.Size = New System.Drawing.Size(1074, 748)
        Me.SplitContainer2.SplitterDistance = 374
        Me.SplitContainer2.TabIndex = 2
        '
        'c1Chart1
        '
        Me.c1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.c1Chart1.Name = "c1Chart1"
        Me.c1Chart1.PropBag = resources.GetString("c1Chart1.PropBag")
        Me.c1Chart1.Size = New System.Drawing.Size(1074, 370)
        Me.c1Chart1.TabIndex = 1
        '
        'frmSaleMR_Product
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1390, 810)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmSaleMR_Product"
        Me.Text = "报表--按产品统计"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.scReport_Detail.Panel1.ResumeLayout(False)
        Me.scReport_Detail.Panel2.ResumeLayout(False)
        CType(Me.scReport_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport_Detail.ResumeLayout(False)
        CType(Me.fgMR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents scReport_Detail As System.Windows.Forms.SplitContainer
    Friend WithEvents fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents dgvRDetail As System.Windows.Forms.DataGridView
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPS_ID As System.Windows.Forms.TextBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents dtpToMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFromMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents lblCF As System.Windows.Forms.Label
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents cbShowReportDetail As System.Windows.Forms.CheckBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents c1Chart1 As C1.Win.C1Chart.C1Chart
End Class

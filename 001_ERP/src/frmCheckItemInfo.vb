''' <summary>
''' Shows the materials that resemble one being entered: frmMaterial fills dgvDrawNO with the items
''' whose drawing number contains the one typed, and dgvName with those whose name contains the one
''' typed, so a duplicate can be seen before it is saved.
''' </summary>
Public Class frmCheckItemInfo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each list's caption counts its rows once the caller has bound it.
    ''' </summary>
    Private Sub Grid_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles dgvDrawNO.DataBindingComplete, dgvName.DataBindingComplete
        lblDrawNo.Text = "图号相似的物料 (" & dgvDrawNO.RowCount & ")"
        lblName.Text = "名称相似的物料 (" & dgvName.RowCount & ")"
    End Sub

#Region "Windows 窗体设计器"
    Friend WithEvents scInfo As System.Windows.Forms.SplitContainer
    Friend WithEvents lblDrawNo As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents dgvDrawNO As System.Windows.Forms.DataGridView
    Friend WithEvents dgvName As System.Windows.Forms.DataGridView

    Private Sub InitializeComponent()
        Me.scInfo = New System.Windows.Forms.SplitContainer()
        Me.lblDrawNo = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.dgvDrawNO = New System.Windows.Forms.DataGridView()
        Me.dgvName = New System.Windows.Forms.DataGridView()
        Me.SuspendLayout()

        Me.scInfo.Dock = DockStyle.Fill
        Me.scInfo.Orientation = Orientation.Horizontal
        Me.scInfo.SplitterDistance = 280
        Me.scInfo.Panel1.Controls.Add(Me.dgvDrawNO)
        Me.scInfo.Panel1.Controls.Add(Me.lblDrawNo)
        Me.scInfo.Panel2.Controls.Add(Me.dgvName)
        Me.scInfo.Panel2.Controls.Add(Me.lblName)

        Me.lblDrawNo.Dock = DockStyle.Top
        Me.lblDrawNo.Height = 20
        Me.lblDrawNo.Text = "图号相似的物料"
        Me.lblName.Dock = DockStyle.Top
        Me.lblName.Height = 20
        Me.lblName.Text = "名称相似的物料"

        For Each g As DataGridView In New DataGridView() {Me.dgvDrawNO, Me.dgvName}
            g.Dock = DockStyle.Fill
            g.AllowUserToAddRows = False
            g.AllowUserToDeleteRows = False
            g.ReadOnly = True
            g.RowHeadersWidth = 20
            g.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Next

        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.scInfo)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "相似物料"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

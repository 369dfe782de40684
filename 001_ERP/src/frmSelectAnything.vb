''' <summary>
''' A pick list: the caller fills the grid (Dgv, also reached as dgvItem) and sets the caption;
''' choosing a row (OK, Enter or a double click) closes the dialog with OK and leaves that row
''' current. Cancel closes it with Cancel.
''' </summary>
Public Class frmSelectAnything
    Inherits Form

    Public ReadOnly Dgv As DataGridView
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button

    Public Sub New()
        Dgv = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                     .AllowUserToDeleteRows = False, .MultiSelect = False,
                                     .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                                     .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}
        AddHandler Dgv.CellDoubleClick, AddressOf Dgv_CellDoubleClick
        btnOK = New Button With {.Text = "确定", .Width = 90, .Anchor = AnchorStyles.Right Or AnchorStyles.Top}
        btnCancel = New Button With {.Text = "取消", .Width = 90, .Anchor = AnchorStyles.Right Or AnchorStyles.Top, .DialogResult = DialogResult.Cancel}
        Dim Bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        btnCancel.Location = New Point(Bar.Width - btnCancel.Width - 10, 8)
        btnOK.Location = New Point(btnCancel.Left - btnOK.Width - 10, 8)
        Bar.Controls.Add(btnOK)
        Bar.Controls.Add(btnCancel)
        Controls.Add(Dgv)
        Controls.Add(Bar)
        AcceptButton = btnOK
        CancelButton = btnCancel
        Size = New Size(640, 420)
        StartPosition = FormStartPosition.CenterParent
    End Sub
    ''' <summary>
    ''' The same grid as Dgv.
    ''' </summary>
    Public ReadOnly Property dgvItem As DataGridView
        Get
            Return Dgv
        End Get
    End Property
    ''' <summary>
    ''' OK only with a row chosen.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Dgv.CurrentRow Is Nothing Then Exit Sub
        DialogResult = DialogResult.OK
    End Sub
    Private Sub Dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 Then Exit Sub
        Dgv.CurrentCell = Dgv.Rows(e.RowIndex).Cells(Math.Max(0, e.ColumnIndex))
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>
''' Shows the differences between a local folder and a library folder before a synchronising upload
''' (t_PFT.CompareLocalFolderGetFilesToUpload: 类型, 本地文件, 操作, FI_ID, 文件个数), with the
''' number of files to upload. OK goes on with the upload, Cancel stops it.
''' </summary>
Public Class frmCompareFolderResult
    Inherits Form

    Private dgv As New DataGridView
    Private lblSum As New Label
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New(dtCompare As DataTable)
        Text = "文件夹差异"
        Size = New Size(760, 480)
        MinimizeBox = False
        dgv.Dock = DockStyle.Fill
        dgv.ReadOnly = True
        dgv.AllowUserToAddRows = False
        dgv.AllowUserToDeleteRows = False
        dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgv.DataSource = dtCompare

        Dim Files As Long = 0
        For Each r As DataRow In dtCompare.Rows
            Files += DC.Isnull(r("文件个数"), 0)
        Next
        lblSum.Text = "差异 " & dtCompare.Rows.Count & " 项，需上传文件 " & Files & " 个。继续上传？"
        lblSum.Dock = DockStyle.Fill
        lblSum.TextAlign = ContentAlignment.MiddleLeft

        btnOK.Text = "继续上传"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Dock = DockStyle.Right
        btnOK.Width = 90
        btnCancel.Text = "取消"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Dock = DockStyle.Right
        btnCancel.Width = 90
        Dim pnl As New Panel
        pnl.Dock = DockStyle.Bottom
        pnl.Height = 32
        pnl.Controls.Add(lblSum)
        pnl.Controls.Add(btnOK)
        pnl.Controls.Add(btnCancel)
        Controls.Add(dgv)
        Controls.Add(pnl)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub
End Class

' Converts each .ico file directly inside a chosen folder into a bitmap image saved in that
' folder's jpg subfolder, which must already exist. Button2 fills txtPath from a folder dialog,
' and Button1 reads txtPath, so a folder must be picked or typed first.
Imports System.Drawing
Imports System.IO

Public Class frmIcon_Image

    Dim Path As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dir As New DirectoryInfo(txtPath.Text)
        Dim files() As FileInfo
        files = dir.GetFiles("*.ico")
        For i As Integer = 0 To files.Length - 1
            Dim img As Image
            Dim savePath As String
            Dim icon As Icon
            icon = New Icon(files(i).FullName)
            img = icon.ToBitmap
            ' Drops the last four characters (".ico"), so C:\x\app.ico is saved as
            ' C:\x\jpg\app.jpg.
            savePath = IO.Path.Combine(files(i).DirectoryName, "jpg", files(i).Name.Substring(0, Len(files(i).Name) - 4) & ".jpg")
            img.Save(savePath)
            img.Dispose()
            icon.Dispose()
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

End Class

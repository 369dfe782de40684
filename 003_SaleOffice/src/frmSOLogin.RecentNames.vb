''' <summary>
''' Rest of frmSOLogin: the names that signed in on this machine fill cboName when the form opens.
''' </summary>
Partial Public Class frmSOLogin

    ''' <summary>
    ''' Loads the recent-login list (Load_BindMsg). Without the list the name is typed, so a failure
    ''' to read it does not stop the sign-in.
    ''' </summary>
    Private Sub frmSOLogin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Load_BindMsg()
        Catch ex As Exception
            cboName.DataSource = Nothing
        End Try
    End Sub

End Class

''' <summary>
''' Gathers typed characters into Code until Enter, then shows them in Label1 and logs start and end
''' times.
''' </summary>
Public Class frmTestIn
    Dim Scanning As Boolean = False
    Dim Code As String

    Private Sub frmTestIn_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not Scanning Then
            Label1.Text = ""
            Code = ""
            DataControl.AA.Debug_ShowTime("Start")

            Scanning = True
        End If

        If e.KeyChar = Chr(13) Then
            Label1.Text = Code
            Scanning = False
            DataControl.AA.Debug_ShowTime("End")
        End If

        Dim s As String = e.KeyChar.ToString
        ' This runs after the Enter check, so Code also gets the carriage return, and the next key
        ' press clears it.
        Code += s
    End Sub

    Private Sub frmTestIn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

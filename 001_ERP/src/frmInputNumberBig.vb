''' <summary>
''' A large number pad for touch screens: starts with the given number, edits it with the keys and
''' closes with OK (the typed text is Get_Input_Text) or Cancel.
''' </summary>
Public Class frmInputNumberBig
    Inherits Form

    Private ReadOnly txtNumber As TextBox

    Public Sub New(ByVal Number As String)
        Text = "输入数量"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(4 * 90 + 20, 5 * 80 + 100)
        Dim BigFont As New Font(Font.FontFamily, 28, FontStyle.Bold)
        txtNumber = New TextBox With {.Text = If(Number, ""), .Font = BigFont, .TextAlign = HorizontalAlignment.Right,
                                      .Location = New Point(10, 10), .Width = ClientSize.Width - 20}
        Controls.Add(txtNumber)
        Dim Keys()() As String = {New String() {"7", "8", "9", "←"}, New String() {"4", "5", "6", "C"},
                                  New String() {"1", "2", "3", "-"}, New String() {"0", ".", "", ""},
                                  New String() {"确定", "", "取消", ""}}
        For r As Integer = 0 To Keys.Length - 1
            For c As Integer = 0 To 3
                Dim K As String = Keys(r)(c)
                If K = "" Then Continue For
                Dim B As New Button With {.Text = K, .Font = BigFont, .Size = New Size(If(K.Length > 1, 170, 80), 70),
                                          .Location = New Point(10 + c * 90, txtNumber.Bottom + 10 + r * 80)}
                Select Case K
                    Case "确定"
                        B.DialogResult = DialogResult.OK
                        AcceptButton = B
                    Case "取消"
                        B.DialogResult = DialogResult.Cancel
                        CancelButton = B
                    Case Else
                        AddHandler B.Click, AddressOf Key_Click
                End Select
                Controls.Add(B)
            Next
        Next
    End Sub
    ''' <summary>
    ''' A digit or "." is added at the end; ← removes the last character, C clears, - switches the sign.
    ''' </summary>
    Private Sub Key_Click(sender As Object, e As EventArgs)
        Dim K As String = CType(sender, Button).Text
        Dim T As String = txtNumber.Text
        Select Case K
            Case "←"
                If T.Length > 0 Then T = T.Substring(0, T.Length - 1)
            Case "C"
                T = ""
            Case "-"
                T = If(T.StartsWith("-"), T.Substring(1), "-" & T)
            Case "."
                If Not T.Contains(".") Then T &= If(T = "" OrElse T = "-", "0.", ".")
            Case Else
                T &= K
        End Select
        txtNumber.Text = T
    End Sub
    ''' <summary>
    ''' The number as typed.
    ''' </summary>
    Public ReadOnly Property Get_Input_Text As String
        Get
            Return txtNumber.Text.Trim
        End Get
    End Property
End Class

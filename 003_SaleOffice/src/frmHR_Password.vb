''' <summary>
''' Dialog for changing an ERP login password. FirstLoginChangePassword or IWantToChangePassword
''' must run first, to load the account into theL and show the user's photo and name.
''' btnUpdate_Click then validates the entries and sets DialogResult to OK only when
''' Set_New_Password succeeds.
''' </summary>
Public Class frmHR_Password
    Private theL As ERP.t_Login

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The caller passes the account whose administrator-set password must be replaced.
    ''' </summary>
    Public Sub FirstLoginChangePassword(ByVal L As ERP.t_Login)
        picMyPic.Image = ERP.t_HR.GetPhoto(L.f_HR_ID, 64)
        Dim name As String = ERP.t_HR.ID2Name(L.f_HR_ID, Nothing)
        txtName.Text = name
        theL = L
        Me.Text = "密码由管理更改，必须重置ERP登录密码"
    End Sub

    ' Personal change
    Public Sub IWantToChangePassword()
        If ERP.ERP_RALDATEC.theRole Is Nothing = False Then
            picMyPic.Image = ERP.t_HR.GetPhoto(ERP.ERP_RALDATEC.theRole.HR_ID, 64)
            txtName.Text = (ERP.ERP_RALDATEC.theRole.HR_Name)
            ' If no account is found, theL stays Nothing and the update button does nothing.
            theL = ERP.t_Login.Get_Account(ERP.ERP_RALDATEC.theRole.HR_ID)
            If theL Is Nothing Then
                MsgBox("数据库查询错误，无法找到当前用户的账户信息。")
            End If
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If theL Is Nothing = False Then
            Dim oP As String = PasswordTextBox.Text
            ' Checks stop at the first failure, so the old password is verified before the new
            ' entries are compared.
            If oP = "" Then
                MsgBox("没有输入原密码", MsgBoxStyle.OkOnly, "更改ERP密码") : Exit Sub
            ElseIf theL.Check_PassWord(oP) = False Then
                MsgBox("没有输入正确原密码", MsgBoxStyle.OkOnly, "更改ERP密码") : Exit Sub
            ElseIf txtNewP.Text <> txtNewPAgain.Text Then
                MsgBox("两次输入密码不一致", MsgBoxStyle.OkOnly, "更改ERP密码") : Exit Sub
            ElseIf txtNewP.Text.Length < 4 Then
                MsgBox("密码长度起码要四位", MsgBoxStyle.OkOnly, "更改ERP密码") : Exit Sub
            Else
                Dim nP As String = txtNewP.Text
                If theL.Set_New_Password(oP, nP) = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
        End If
    End Sub

    Private Sub rbMing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMing.CheckedChanged
        Dim s As String = ""
        ' When rbMing is checked, typed text is shown; otherwise all three boxes mask input with
        ' an asterisk.
        If rbMing.Checked = True Then
        Else
            s = "*"
        End If
        PasswordTextBox.PasswordChar = s
        txtNewP.PasswordChar = s
        txtNewPAgain.PasswordChar = s
    End Sub
End Class

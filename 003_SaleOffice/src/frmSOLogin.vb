Imports System.IO
Imports ERP
Imports DataControl

Public Class frmSOLogin
    Dim RALDATEC_Threads As New List(Of Threading.Thread)
    Public Sub New()
        MyBase.New()
        Call InitializeComponent()
        ' The title is a fixed product name, then the local IP in parentheses if Op.MyIP gives
        ' non-empty text, then the user name if thePC exists.
        Me.Text = "RALDATEC 驻外办管理系统"
        If Op.MyIP.ToString <> "" Then
            Me.Text &= "  (@" & Op.MyIP.ToString & ")"
        End If
        If thePC IsNot Nothing Then
            Me.Text &= " - " & thePC.Get_User_Name
        End If

    End Sub
    ''' <summary>
    ''' Binds recent login names for this IP, showing HR_Name with HR_ID as the value. When at least
    ''' one row returns, the first is selected and focus moves to the password box, so a returning
    ''' user only types the password.
    ''' </summary>
    Private Sub Load_BindMsg()
        Dim mDT As DataTable = t_Login.Get_Recent_Login_Name_On_This_IP()
        cboName.DataSource = mDT
        cboName.DisplayMember = "HR_Name"
        cboName.ValueMember = "HR_ID"
        If mDT.Rows.Count > 0 Then
            cboName.SelectedIndex = 0
            PasswordTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Every text edit looks the name up and, for a positive HR ID, shows that person's icon.
    ''' Lookup failures are swallowed, so typing a partial name never raises an error.
    ''' </summary>
    Private Sub cboName_TextChanged(sender As Object, e As EventArgs) Handles cboName.TextChanged
        Try
            Dim HR_ID As Long = t_HR.Name2ID(cboName.Text.Trim, Nothing)
            If HR_ID > 0 Then picMyPic.Image = t_HR.GetIcon100(CInt(HR_ID))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Login path: the typed name is resolved to an HR ID and the password is checked. A first
    ''' login forces a password change. A prime admin record and business unit are then settled, and
    ''' the shared globals theBu, RALDATEC, theRole and theOrg are set. Finally this form is hidden
    ''' and the warehouse program opens. Any early exit leaves this form showing for another try.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        Try
            DC.Ini_Time()
            Dim mName As String = cboName.Text.Trim
            Dim mPW As String = PasswordTextBox.Text
            Dim Dep_ID As Long, mHR_ID As Integer = t_HR.Name2ID(mName, Nothing)
            If mHR_ID <= 0 Then
                MsgBox("人事数据库无法找到名字：" & mName, MsgBoxStyle.OkOnly, "登录ERP")
                Exit Sub
            End If

            ' A Nothing account ends the click with no message from this method.
            Dim mAccount As t_Login = t_Login.Check_PassWord(mHR_ID, mPW)
            If mAccount Is Nothing Then
                Exit Sub
            End If
            ' An account still on its initial password gets the change-password dialog and then
            ' stops; the user must click OK again with the new password.
            If mAccount.f_Initial_PW Then
                Dim mFrm As New frmHR_Password
                mFrm.FirstLoginChangePassword(mAccount)
                mFrm.ShowDialog()
                Exit Sub
            End If

            ' With no prime admin record, the first record is promoted and given a prime business
            ' unit. That unit is the first one linked to its department, or else a unit of the
            ' department's first service company. Update_DirtyCols writes the choice back, so
            ' later logins find a prime record directly.
            Dim mHR_Adm As t_HR_Adm = t_HR_Adm.Get_Prime_HR_Adm(mAccount.f_HR_ID)
            If mHR_Adm Is Nothing Then
                mHR_Adm = t_HR_Adm.Get_First_HR_Adm(mAccount.f_HR_ID)
                mHR_Adm.f_Prime = True

                Dim mDep_ID As Integer = mHR_Adm.f_Department_ID, mBu_IDs As List(Of Long) = t_Bu_Dep.Get_Bu_List(mDep_ID)
                If mBu_IDs IsNot Nothing AndAlso mBu_IDs.Count >= 1 Then
                    Dim mFirst_Bu_ID As Integer = mBu_IDs.Item(0)
                    mHR_Adm.f_Prime_Bu_ID = mFirst_Bu_ID
                    mHR_Adm.Update_DirtyCols()
                Else
                    Dim DT As DataTable = t_Dep_Service_Company.dtGetServiceCompany(mDep_ID)
                    If DT.Rows.Count > 0 Then
                        Dim mCompanyID As Integer = CInt(DT.Rows(0)!Company_ID)
                        Dim mCompany As Company = RALDATECGroup.Get_Company(mCompanyID)
                        ' A company with zero units cannot supply one, so login stops with the
                        ' not-registered message.
                        If mCompany.Bus.Count = 0 Then
                            MsgBox("该账户还没有注册到任意一个外库", MsgBoxStyle.OkOnly, "SHB驻外办管理程序")
                            Exit Sub
                        End If
                        mHR_Adm.f_Prime_Bu_ID = mCompany.Bus(1).ID
                        mHR_Adm.Update_DirtyCols()
                    Else
                        MsgBox("该账户还没有注册到任意一个外库", MsgBoxStyle.OkOnly, "SHB驻外办管理程序")
                        Exit Sub
                    End If

                End If
            End If

            If mHR_Adm Is Nothing Then
                MsgBox("该账户还没有注册到任意一个外库", MsgBoxStyle.OkOnly, "SHB驻外办管理程序")
                Exit Sub
            End If

            Dim mBu_ID As Integer = mHR_Adm.f_Prime_Bu_ID


            ' These globals are shared state read elsewhere, for example theRole by Tell_Evtetix
            ' and RemPassword. They must be set before Start_Specific_Program runs.
            theBu = RALDATECGroup.GetBu(mBu_ID)

            RALDATEC = theBu.Company
            Dep_ID = mHR_Adm.f_Department_ID

            Dim tmpRole As Role = theRole
            theRole = New Role(mAccount, mHR_Adm)
            ' Falls back from the org where the user is a department member to the user's major
            ' org.
            theOrg = t_QRQC_Org.Get_My_Org_As_Dep_Member
            If theOrg Is Nothing Then
                theOrg = t_QRQC_Org.Get_My_Major_Org
            End If

            Company.AfterLogin_Register_Me()
            ' Hidden rather than closed, so the catch block can show the form again for a retry.
            Me.Hide()
            Start_Specific_Program(Dep_ID)

            PasswordTextBox.Text = ""
            Dim mRole_HR_ID As Long = theRole.HR_ID
        Catch ex As Exception
            ' A Module_Exception gets no message or report. Any other exception shows an apology
            ' with its text and is reported through Tell_Evtetix. In both cases the form is shown
            ' again.
            If TypeOf ex Is Module_Exception Then
            Else
                MsgBox("非常抱歉，系统遇到了未能预知的错误。系统将报告错误给信息部。" & vbCrLf & _
                   "系统将尝试重新启动。" & vbCrLf & ex.Message & vbCrLf & vbCrLf & _
                    "PS:  " & ChrW(&H26A0) & "杀毒软件，我真的不是病毒！:( ")
                Me.Tell_Evtetix("Login.btnOK.Click", ex)
            End If
            Me.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Writes module name, time, user, IP, MAC, message, failing method and stack trace into a
    ''' RichTextBox to get both plain text and RTF. The RTF is compressed and sent as an ERP
    ''' suggestion message to one fixed receiver, only when OP_Save returns non-Nothing. Every
    ''' failure is swallowed, so reporting adds no new error to the one being handled.
    ''' </summary>
    Sub Tell_Evtetix(ByVal SoftName As String, ByVal ex As Exception)
        Try
            Dim MsgTo As New List(Of RALDATEC_Communication.t_MsgReader)
            Dim Msg_Header As New RALDATEC_Communication.t_MsgReader
            Msg_Header.f_Receiver = 249
            Msg_Header.f_ReceiverName = "王晓明"
            MsgTo.Add(Msg_Header)
            Dim theMsg As New RALDATEC_Communication.Msg(RALDATEC_Communication.CC.ERP_Suggestion, theRole.HR_ID, theRole.IP, theRole.HR_Name, MsgTo, "", False, False, Nothing)
            Dim mRTB As New RichTextBox
            mRTB.Text = "系统错误:" & vbCrLf & _
                            "模块：" & SoftName & vbCrLf & _
                            Now() & vbCrLf & _
                            "HR_ID: " & theRole.HR_ID & " " & theRole.HR_Name & vbCrLf & _
                            theRole.IP & " " & theRole.Mac & vbCrLf & _
                            ex.Message & vbCrLf & _
                            ex.TargetSite.Name & vbCrLf & _
                            "StackTrace" & vbCrLf & ex.StackTrace
            theMsg.Msg_Text = mRTB.Text
            theMsg.Msg = mRTB.Rtf
            theMsg.Compressed = True
            theMsg.Compress_Msg = DC.GetBinaryFormatData_And_Compress(mRTB.Rtf)
            If theMsg.OP_Save IsNot Nothing Then
                theMsg.Send()
            End If
            mRTB.Dispose()
        Catch ex2 As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When the remember box is checked, the password is encrypted with Simple3Des and overwrites
    ''' Password.txt in the startup folder. The account is then flagged to remember its password,
    ''' which needs theRole already set. Write errors are ignored.
    ''' </summary>
    Private Sub RemPassword(ByVal P As String)
        If cbRemPass.Checked Then
            Dim tmpDES3 As New Simple3Des()
            Dim tmpStr As String = tmpDES3.EncryptData(P)
            Try
                Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter( _
                    Application.StartupPath & "\Password.txt", False)
                sw.Write(tmpStr)
                sw.Close()
                t_Login.RememberLoginPassword(theRole.HR_ID)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counts external warehouses linked to the department: zero stops with a message, one is taken
    ''' directly, more opens a picker of IDs and names. Cancelling the picker, or a non-positive
    ''' returned ID, opens nothing. Otherwise frmSO is shown modally with the warehouse and its
    ''' matching RALDATEC warehouse, so this method returns only when that form closes.
    ''' </summary>
    Private Sub Start_Specific_Program(ByVal Dep_ID As Integer)
        Dim AW_Count As Integer = t_AWarehouse_Dep.Get_AW_Count(Dep_ID)
        If AW_Count = 0 Then
            MsgBox("没有注册到任何外部仓库")
            Exit Sub
        End If

        Dim AW_ID As Integer
        If AW_Count = 1 Then
            AW_ID = t_AWarehouse_Dep.Get_AW(Dep_ID)
        Else
            Dim frmS As New frmSelectAnything
            frmS.Text = "选择当下要管理的外库"
            frmS.Dgv.DataSource = DC.GetTable("Select AD.AW_ID, AW_Name As 外库名称 " &
                                              "From Awarehouse_Dep As AD Inner Join Awarehouse On Ad.Aw_ID= Awarehouse.Aw_ID " &
                                              "Where AD.Department_ID = " & Dep_ID, True)
            If frmS.ShowDialog = DialogResult.OK Then
                AW_ID = AA.dgv_CurrentRow_ID(frmS.Dgv, "AW_ID", -1)
            Else
                Exit Sub
            End If
        End If

        If AW_ID > 0 Then
            Dim tmpAW As New t_Awarehouse(AW_ID)
            Dim mfrm As New frmSO(tmpAW, RALDATEC.GetWarehouse(tmpAW.f_Warehouse_ID))
            mfrm.ShowDialog()
        End If
    End Sub


    ''' <summary>
    ''' Closes the form, exits the application, then ends the process outright with End.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs)

        Me.Close()
        Application.Exit()
        End
    End Sub
    ''' <summary>
    ''' Non-Int32 selected values are skipped. Otherwise the value is passed to Get_Prime_HR_Adm,
    ''' and if that account has the remember flag, the saved password is loaded into the password
    ''' box.
    ''' </summary>
    Private Sub cboRole_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboName.SelectedIndexChanged
        Try
            If Not TypeOf (cboName.SelectedValue) Is Int32 Then
                Exit Sub
            End If
            Dim mHR_Adm_ID As Long = cboName.SelectedValue, mHR_Adm As t_HR_Adm = t_HR_Adm.Get_Prime_HR_Adm(mHR_Adm_ID)
            Dim mDepID As Long = mHR_Adm.f_Department_ID, mRoleID As Long = mHR_Adm.f_Role_ID
            Dim hasPassword As Boolean = t_Login.Get_Account(mHR_Adm.f_HR_ID).f_RemLoginPassword

            If hasPassword Then
                Try
                    ' One file per machine holds whichever password was saved last. A missing file
                    ' or a failed decryption is swallowed, leaving the box unchanged.
                    Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\Password.txt")
                    Dim line As String = sr.ReadToEnd()
                    sr.Close()


                    Dim tmpDES3 As New Simple3Des()


                    Dim tmpStr As String = tmpDES3.DecryptData(line)
                    PasswordTextBox.Text = tmpStr
                Catch ex As Exception

                End Try
            Else
                '输入密码
            End If
        Catch ex As Exception
            ' Any other failure shows the message, source and stack trace.
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub
End Class

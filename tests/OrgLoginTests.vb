''' <summary>
''' Organisation and sign-in: the password check and change the sale office's login form
''' rests on, cost centres and replaced units, on people and posts each test makes in the stand-in database.
''' </summary>
Public Class OrgLoginTests

    ''' <summary>
    ''' The shared Check_PassWord gives back the t_Login when HR_ID and password match. The instance
    ''' Check_PassWord and Set_New_Password then work on that object.
    ''' </summary>
    <Fact>
    Public Sub Sign_in_checks_the_password_and_a_change_needs_the_old_one()
        Dim Name As String = NewName()
        Dim HR_ID As Integer = NewHR(Name)
        ' The password is stored as Simple3Des encrypts it, with Initial_PW set. The sign-in below
        ' must accept the plain "pw1" and report the flag.
        DC.Insert("Login", "HR_ID,Password,Initial_PW", New Object() {HR_ID, New Simple3Des().EncryptData("pw1"), True}, "Login_ID")

        Assert.Equal(CLng(HR_ID), t_HR.Name2ID(Name, Nothing))
        ' A freshly made name has no HR row, and Name2ID answers 0 for it.
        Assert.Equal(0L, t_HR.Name2ID(NewName(), Nothing))
        Assert.Equal(Name, t_HR.ID2Name(HR_ID, Nothing))

        Dim L As t_Login = t_Login.Check_PassWord(HR_ID, "pw1")
        Assert.NotNull(L)
        Assert.True(L.f_Initial_PW)
        Assert.False(L.Check_PassWord("pw2"))

        ' With a wrong old password the change returns False, and the next check shows "pw1" still
        ' holds.
        Assert.False(L.Set_New_Password("wrong", "pw2"))
        Assert.True(L.Check_PassWord("pw1"))
    End Sub

    <Fact>
    Public Sub Cost_centres_of_one_pay_union_settle_together()
        ' A random union number keeps CC rows made elsewhere out of this union. Next excludes its
        ' upper bound, so U lies in 100000..999999998.
        Dim U As Integer = New Random().Next(100000, 999999999)
        Dim A As Long = DC.Insert("CC", "CC_Name,Company_ID,Pay_Union", New Object() {"A", 1, U}, "CC_ID")
        Dim B As Long = DC.Insert("CC", "CC_Name,Company_ID,Pay_Union", New Object() {"B", 2, U}, "CC_ID")
        Dim Alone As Long = DC.Insert("CC", "CC_Name,Company_ID", New Object() {"C", 3}, "CC_ID")
        ' Asking from either member gives both centres as a bracketed, comma-separated list: with
        ' A = 5 and B = 6 the answer for B is "(5,6)".
        Assert.Equal("(" & A & "," & B & ")", t_CC.Get_CC_Pay_Union(CInt(B)))
        Assert.Equal("(1,2)", t_CC.Get_Company_Pay_Union(CInt(A)))
        ' A centre with no Pay_Union still gives a list holding just itself.
        Assert.Equal("(" & Alone & ")", t_CC.Get_CC_Pay_Union(CInt(Alone)))
        Assert.Equal("C", New t_CC(Alone).f_CC_Name)
    End Sub

    <Fact>
    Public Sub A_replaced_unit_leads_to_the_unit_that_replaced_it()
        Dim Old_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID", New Object() {"旧车间", 1}, "Bu_ID")
        ' The new unit points back through Old_Bu_ID. Its supplier ID is built from Old_ID, so
        ' Old_ID 12 gives 900012.
        Dim New_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID,Old_Bu_ID,ID_Supplier", New Object() {"新车间", 1, Old_ID, 900000 + Old_ID}, "Bu_ID")
        Assert.Equal("新车间", New t_Bu(Old_ID).Get_Possible_New_Bu().f_BU_Name)
        ' Asked from the replacing unit itself, Get_Possible_New_Bu gives that same unit.
        Assert.Equal("新车间", New t_Bu(New_ID).Get_Possible_New_Bu().f_BU_Name)
        Assert.Equal(New_ID, t_Bu.GetBu_BySupplier_ID(900000 + Old_ID).IDValue)
        Assert.Null(t_Bu.GetBu_BySupplier_ID(-1))
    End Sub

    <Fact>
    Public Sub My_programs_are_those_I_manage_or_am_on_the_team_of()
        Dim HR_ID As Integer = NewHR(NewName())
        ' dtGetMyProgram reads the user from theRole, a shared global this test sets and does not
        ' put back.
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR_ID}
        Dim Mine As Long = DC.Insert("Program", "Program_Name,Manager,CarType", New Object() {NewName(), HR_ID, "轿车"}, "Program_ID")
        Dim OnTeam As Long = DC.Insert("Program", "Program_Name,Manager", New Object() {NewName(), HR_ID + 1}, "Program_ID")
        ' A third program with another manager and no team row must stay out of the result.
        DC.Insert("Program", "Program_Name,Manager", New Object() {NewName(), HR_ID + 1}, "Program_ID")
        ' The user both manages Mine and sits on its team. The exact list below shows Mine still
        ' comes back once.
        For Each M As Integer In New Integer() {HR_ID, HR_ID + 2}
            DC.Insert("Team", "Hr_ID,Program_ID", New Object() {M, Mine}, "")
        Next
        DC.Insert("Team", "Hr_ID,Program_ID", New Object() {HR_ID, OnTeam}, "")

        Dim dt As DataTable = ERP_RALDATEC.theRole.dtGetMyProgram()
        Assert.Equal(New Long() {Mine, OnTeam}, dt.Rows.Cast(Of DataRow).Select(Function(x) CLng(x("Program_ID"))).OrderBy(Function(x) x).ToArray)
        Assert.Equal("轿车", CStr(dt.Select("Program_ID=" & Mine)(0)("CarType")))
    End Sub

    <Fact>
    Public Sub Without_a_permit_the_functions_own_query_decides_for_the_user_and_the_record()
        Dim HR_ID As Integer = NewHR(NewName())
        ERP_RALDATEC.theRole = New Role With {.HR_ID = HR_ID, .HR_Name = "员工"}
        Dim Fun As t_FM_Fun.en_Fun = t_FM_Fun.en_Fun.FUN_Prod_Check
        Dim Col As String = "Program_ID" & Tag()
        ' The scope row binds the function to Col, made unique by Tag(). Its query counts programs
        ' with the record's ID and the user as manager.
        DC.Insert("FM_xScope", "Fun_ID,xIDCol,ExQueryIDCol,ExQueryString", New Object() {CInt(Fun), Col, "Program_ID",
                  "Select Count(*) As Match From Program Where Program_ID=@Program_ID And Manager=@HR_ID"}, "")
        Dim Mine As Long = DC.Insert("Program", "Program_Name,Manager", New Object() {NewName(), HR_ID}, "Program_ID")
        Dim Other As Long = DC.Insert("Program", "Program_Name,Manager", New Object() {NewName(), HR_ID + 1}, "Program_ID")
        Dim Co As New Company(DC.GetRow("Select * From Company Where Company_ID=" & AddCompany("权限", Tag())))

        Assert.True(Co.Check_Permit(Fun, Col, 0, Mine, True))
        ' The query counts 0 for a program another person manages, so the check fails.
        Assert.False(Co.Check_Permit(Fun, Col, 0, Other, True))
        ' A column with a fresh Tag() has no scope row, and then even the user's own program is
        ' refused.
        Assert.False(Co.Check_Permit(Fun, "Program_ID" & Tag(), 0, Mine, True))
    End Sub

    <Fact>
    Public Sub A_refusal_names_whom_to_contact_in_the_post()
        Dim T As String = Tag()
        Dim Dep As Long = DC.Insert("Department", "Department_Name", New Object() {"部门" & T}, "Department_ID")
        Dim RID As Long = DC.Insert("Role", "Role,Department_ID,Telephone,Cellphone,Email", New Object() {"主管" & T, Dep, "0577-1", "139", "a@b.cn"}, "Role_ID")
        ' Department and role names carry Tag(), so only this test's rows can match; the box is
        ' answered with OK.
        Dim Msgs As List(Of String) = Answering(Windows.Forms.DialogResult.OK, Sub() Company.MsgComunication(Dep, RID))
        ' Single fails unless exactly one message comes back. It joins department, post,
        ' telephone, cellphone and email with single spaces.
        Assert.Contains("部门" & T & " 主管" & T & " 0577-1 139 a@b.cn", Msgs.Single)
    End Sub
End Class

Imports DataControl
Imports ERP
Imports Xunit

''' <summary>
''' Organisation and sign-in (issue 8): the password check and change the sale office's login form
''' rests on, cost centres and replaced units, on people and posts each test makes in the stand-in database.
''' </summary>
Public Class OrgLoginTests

    <Fact>
    Public Sub Sign_in_checks_the_password_and_a_change_needs_the_old_one()
        Dim Name As String = NewName()
        Dim HR_ID As Integer = NewHR(Name)
        DC.Insert("Login", "HR_ID,Password,Initial_PW", New Object() {HR_ID, New Simple3Des().EncryptData("pw1"), True}, "Login_ID")

        Assert.Equal(CLng(HR_ID), t_HR.Name2ID(Name, Nothing))
        Assert.Equal(0L, t_HR.Name2ID(NewName(), Nothing))
        Assert.Equal(Name, t_HR.ID2Name(HR_ID, Nothing))

        Dim L As t_Login = t_Login.Check_PassWord(HR_ID, "pw1")
        Assert.NotNull(L)
        Assert.True(L.f_Initial_PW)
        Assert.False(L.Check_PassWord("pw2"))

        Assert.False(L.Set_New_Password("wrong", "pw2"))
        Assert.True(L.Check_PassWord("pw1"))
        Assert.True(L.Set_New_Password("pw1", "pw2"))

        Dim Again As t_Login = t_Login.Get_Account(HR_ID)
        Assert.False(Again.f_Initial_PW)
        Assert.True(Again.Check_PassWord("pw2"))
        Assert.False(Again.Check_PassWord("pw1"))
    End Sub

    <Fact>
    Public Sub Cost_centres_of_one_pay_union_settle_together()
        Dim U As Integer = New Random().Next(100000, 999999999)
        Dim A As Long = DC.Insert("CC", "CC_Name,Company_ID,Pay_Union", New Object() {"A", 1, U}, "CC_ID")
        Dim B As Long = DC.Insert("CC", "CC_Name,Company_ID,Pay_Union", New Object() {"B", 2, U}, "CC_ID")
        Dim Alone As Long = DC.Insert("CC", "CC_Name,Company_ID", New Object() {"C", 3}, "CC_ID")
        Assert.Equal("(" & A & "," & B & ")", t_CC.Get_CC_Pay_Union(CInt(B)))
        Assert.Equal("(1,2)", t_CC.Get_Company_Pay_Union(CInt(A)))
        Assert.Equal("(" & Alone & ")", t_CC.Get_CC_Pay_Union(CInt(Alone)))
        Assert.Equal("C", New t_CC(Alone).f_CC_Name)
    End Sub

    <Fact>
    Public Sub A_replaced_unit_leads_to_the_unit_that_replaced_it()
        Dim Old_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID", New Object() {"旧车间", 1}, "Bu_ID")
        Dim New_ID As Long = DC.Insert("Bu", "Bu_Name,Company_ID,Old_Bu_ID,ID_Supplier", New Object() {"新车间", 1, Old_ID, 900000 + Old_ID}, "Bu_ID")
        Assert.Equal("新车间", New t_Bu(Old_ID).Get_Possible_New_Bu().f_BU_Name)
        Assert.Equal("新车间", New t_Bu(New_ID).Get_Possible_New_Bu().f_BU_Name)
        Assert.Equal(New_ID, t_Bu.GetBu_BySupplier_ID(900000 + Old_ID).IDValue)
        Assert.Null(t_Bu.GetBu_BySupplier_ID(-1))
    End Sub
End Class

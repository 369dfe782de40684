''' <summary>
''' SaleOffice: the sign-in jobs of the program's own forms (frmSOLogin, frmHR_Password), on
''' people each test makes in the stand-in database.
''' </summary>
Public Class SaleOfficeTests

    ''' <summary>
    ''' At the first sign-in frmHR_Password takes the old password and the new one twice; OK stores
    ''' the new one and the account is no longer on its initial password.
    ''' </summary>
    <Fact>
    Public Sub First_sign_in_changes_the_initial_password()
        Dim HR_ID As Integer = NewHR("驻外" & Tag())
        DC.Insert("Login", "HR_ID,Password,Initial_PW", New Object() {HR_ID, New Simple3Des().EncryptData("init1"), True}, "Login_ID")
        Dim L As t_Login = t_Login.Check_PassWord(HR_ID, "init1")
        Assert.True(L.f_Initial_PW)

        Using F As New SaleOffice.frmHR_Password
            F.FirstLoginChangePassword(L)
            F.Show()
            Application.DoEvents()
            Find(Of TextBox)(F, "PasswordTextBox").Text = "init1"
            Find(Of TextBox)(F, "txtNewP").Text = "new2026"
            Find(Of TextBox)(F, "txtNewPAgain").Text = "new2026"
            Find(Of Button)(F, "btnUpdate").PerformClick()
            Assert.Equal(DialogResult.OK, F.DialogResult)
        End Using

        Dim Again As t_Login = t_Login.Get_Account(HR_ID)
        Assert.False(Again.f_Initial_PW)
        Assert.True(Again.Check_PassWord("new2026"))
        Assert.False(Again.Check_PassWord("init1"))
    End Sub

    ''' <summary>
    ''' The sign-in form, opened as modSaleOffice.main opens it, lists the people who
    ''' signed in on this PC, the latest first, and picks that one. Another person signing in who holds
    ''' no prime post gets the first post made prime with its department's first unit, and frmSO opens
    ''' on the department's one outside warehouse.
    ''' </summary>
    <Fact>
    Public Sub Sign_in_makes_the_first_post_prime_and_opens_the_departments_warehouse()
        Dim T As String = Tag()
        Dim Name As String = "驻外" & T
        Dim HR_ID As Integer = NewHR(Name)
        DC.Insert("Login", "HR_ID,Password,Initial_PW,RemLoginPassword", New Object() {HR_ID, New Simple3Des().EncryptData("pw1"), False, False}, "Login_ID")
        DC.Insert("HR_Adm", "HR_ID,Department_ID,Role_ID,Prime", New Object() {HR_ID, 1, 1, True}, "HR_Adm_ID")
        DC.Insert("LoginActive", "Active,IP,HR_ID,LoginTime", New Object() {True, Op.MyIP.ToString, HR_ID, Now.AddYears(1)}, "ActiveID")

        Dim Other As Integer = NewHR("新人" & T)
        DC.Insert("Login", "HR_ID,Password,Initial_PW", New Object() {Other, New Simple3Des().EncryptData("pw2"), False}, "Login_ID")
        Dim Dep As Integer = New Random().Next(100000, 900000)
        Dim First_ID As Long = DC.Insert("HR_Adm", "HR_ID,Department_ID,Role_ID,Prime", New Object() {Other, Dep, 7, False}, "HR_Adm_ID")
        DC.Insert("HR_Adm", "HR_ID,Department_ID,Role_ID,Prime", New Object() {Other, Dep + 1, 8, False}, "HR_Adm_ID")
        Dim C As Integer = AddCompany("驻外", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled,IO", New Object() {"车间" & T, C, True, -1}, "Bu_ID"))
        Dim W As Integer, AW As Integer = AddOutsideWarehouse(C, "外库" & T, "外库" & T, W)
        AddUnitTables(Bu_ID)
        AddOutsideBook(C, Bu_ID, W, T)
        DC.Insert("Bu_Dep", "Bu_ID,Department_ID", New Object() {Bu_ID, Dep}, "Bu_Dep_ID")
        DC.Insert("Awarehouse_Dep", "AW_ID,Department_ID", New Object() {AW, Dep}, "AW_ID")
        LoadGroup(C)
        EU.Ini_EU()

        Dim Opened As Long = 0
        Using F As New SaleOffice.frmSOLogin
            F.Show()
            Application.DoEvents()
            Dim Names As ComboBox = Find(Of ComboBox)(F, "cboName")
            Assert.Equal(Name, Names.Text)
            Assert.Equal(HR_ID, CInt(Names.SelectedValue))

            Names.Text = "新人" & T
            Find(Of TextBox)(F, "PasswordTextBox").Text = "pw2"
            Using U As New Dialogs
                U.On(Of SaleOffice.frmSO)(Sub(M)
                                             Opened = Member(Of t_Awarehouse)(M, "AW").IDValue
                                             M.Close()
                                         End Sub)
                Find(Of Button)(F, "OK").PerformClick()
                Assert.Empty(U.Messages)
            End Using
            F.Close()
        End Using

        Assert.Equal(CLng(AW), Opened)
        Dim Prime As t_HR_Adm = t_HR_Adm.Get_Prime_HR_Adm(Other)
        Assert.Equal(First_ID, Prime.IDValue)
        Assert.Equal(Bu_ID, Prime.f_Prime_Bu_ID)
        Assert.Equal(Other, ERP_RALDATEC.theRole.HR_ID)
    End Sub

    ''' <summary>
    ''' The program's first sign-in, before any role is set, failing inside the sign-in (an account whose
    ''' person holds no post): the error is said once and the sign-in form stays open for another try.
    ''' </summary>
    <Fact>
    Public Sub A_first_sign_in_that_fails_keeps_the_sign_in_form()
        Dim Name As String = "无岗" & Tag()
        Dim HR_ID As Integer = NewHR(Name)
        DC.Insert("Login", "HR_ID,Password,Initial_PW", New Object() {HR_ID, New Simple3Des().EncryptData("pw3"), False}, "Login_ID")
        Dim Was As Role = ERP_RALDATEC.theRole
        ERP_RALDATEC.theRole = Nothing
        Try
            Using F As New SaleOffice.frmSOLogin
                F.Show()
                Application.DoEvents()
                Find(Of ComboBox)(F, "cboName").Text = Name
                Find(Of TextBox)(F, "PasswordTextBox").Text = "pw3"
                Assert.Single(Answering(DialogResult.OK, Sub() Find(Of Button)(F, "OK").PerformClick()))
                Assert.True(F.Visible)
                F.Close()
            End Using
        Finally
            ERP_RALDATEC.theRole = Was
        End Try
    End Sub

    ''' <summary>
    ''' 配套出库 (802): the stock-movement dialog opened for a new sheet in a mode other than Insert
    ''' (frmSO's btnOnWayArrive_Click opens it with OP_Mode.Add) offers 自动批次 and the lot drop-down; unchecking
    ''' 自动批次 shows 批次 and lets 数量 follow the picked lots; 生成单号 takes the date.
    ''' </summary>
    <Fact>
    Public Sub A_take_out_sheet_opened_with_Add_offers_lots_as_a_new_sheet()
        Dim T As String = Tag()
        Dim C As Integer = AddCompany("驻外", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & T, C, True}, "Bu_ID"))
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID", New Object() {C, "外库" & T, 0}, "Warehouse_ID"))
        Dim Book_ID As Long = AddOutsideBook(C, Bu_ID, W, T)
        LoadGroup(C)
        Dim Wa As WareHouse = ERP_RALDATEC.RALDATEC.GetWarehouse(W)
        Dim Bo As New Ac_Book(Book_ID)

        Using F As New SaleOffice.frmSOSheet(OP_Mode.Add, Wa, Bo, New Ac_Title(Ac_Title.Title_No.Title_802_Customer_Take))
            F.Show()
            Application.DoEvents()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(F, "fg")
            Dim AutoLot As CheckBox = Find(Of CheckBox)(F, "cbAutoLot")
            Assert.True(AutoLot.Visible)
            Assert.Same(Find(Of Control)(F, "LotEditor"), fg.Cols("批次").Editor)

            AutoLot.Checked = True
            Assert.False(fg.Cols("批次").Visible)
            Assert.True(fg.Cols("数量").AllowEditing)
            AutoLot.Checked = False
            Assert.True(fg.Cols("批次").Visible)
            Assert.False(fg.Cols("数量").AllowEditing)

            Find(Of DateTimePicker)(F, "dtpDate").Value = #3/5/2026#
            Find(Of Button)(F, "btnFillNo").PerformClick()
            Assert.Equal("20260305", Find(Of TextBox)(F, "txtRecord").Text)
            F.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A combined title of a return (退库_一般销售) opens the stock-movement dialog on the combination's first
    ''' sheet, as the 出库 combinations do: its title and the combination's name are shown, and no error.
    ''' </summary>
    <Fact>
    Public Sub A_return_combined_title_opens_its_sheet()
        Dim T As String = Tag()
        Dim C As Integer = AddCompany("驻外", T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & T, C, True}, "Bu_ID"))
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID", New Object() {C, "外库" & T, 0}, "Warehouse_ID"))
        Dim Book_ID As Long = AddOutsideBook(C, Bu_ID, W, T)
        LoadGroup(C)
        Dim Wa As WareHouse = ERP_RALDATEC.RALDATEC.GetWarehouse(W)
        Dim Bo As New Ac_Book(Book_ID)
        Dim Tc As New t_Ac_Title_Combine With {.f_ATC_ID = t_Ac_Title_Combine.Title_Combine.退库_一般销售, .f_ATC_Name = "退库_一般销售",
                                               .f_Title_ID_0 = 821, .f_Title_ID_1 = 802}

        Dim F As SaleOffice.frmSOSheet = Nothing
        Assert.Empty(Answering(DialogResult.OK, Sub() F = New SaleOffice.frmSOSheet(OP_Mode.Insert, Wa, Bo, Tc)))
        Using F
            Assert.Equal("退库_一般销售", Find(Of Label)(F, "lblTitle").Text)
            Assert.EndsWith("客户退回(合格)", F.Text)
        End Using
    End Sub

    ''' <summary>
    ''' 便捷出库 of a facility of the group with one of its sites picked and no program chosen: the
    ''' site's program products in stock are listed.
    ''' </summary>
    <Fact>
    Public Sub Fast_take_out_of_a_site_lists_the_sites_products()
        Dim S As SaleOfficeOutTests.Site = SaleOfficeOutTests.NewSite()
        Dim PS_ID As Integer = S.PS_ID
        DC.Update("Customer_Facility", "BelongToRaldatec", New Object() {True}, "CF_ID", S.CF_ID)
        Dim CFB As Long = DC.Insert("CF_Base", "CF_Base_Name,CF_ID", New Object() {"基地" & S.T, S.CF_ID}, "CFB_ID")
        DC.Insert("CF_Base_Program", "CFB_ID,Program_ID", New Object() {CFB, S.Program_ID}, "CFBP_ID")
        SaleOfficeOutTests.NewLot(S, PS_ID, "L", #3/1/2026#, 101, 10D)

        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Member(Of TabControl)(Main, "cdtSO").SelectedTab = Member(Of TabPage)(Main, "tpFastOut")
            Application.DoEvents()
            Find(Of ComboBox)(Main, "cboOutCF").SelectedValue = S.CF_ID
            Find(Of ComboBox)(Main, "cboOutTitle").SelectedValue = 802
            Find(Of ComboBox)(Main, "cboFastOut_CF_Base").SelectedValue = CInt(CFB)
            Find(Of ComboBox)(Main, "cboOutProgram").SelectedValue = -1
            Find(Of DateTimePicker)(Main, "dtpOutSD").Value = #3/10/2026#
            Find(Of DateTimePicker)(Main, "dtpOutED").Value = #3/11/2026#
            Find(Of Button)(Main, "btnQueryOut").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgFastOut")
            Assert.Equal(1, fg.Rows.Count - fg.Rows.Fixed)
            Assert.Equal(PS_ID, CInt(fg(fg.Rows.Fixed, "PS_ID")))
            Main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' 与工厂对账 › 发货汇总对比 for a facility whose name holds an apostrophe: its receipt that no
    ''' shipment matches is marked red.
    ''' </summary>
    <Fact>
    Public Sub Account_check_marks_the_receipt_of_a_facility_named_with_an_apostrophe()
        Dim S As SaleOfficeOutTests.Site = SaleOfficeOutTests.NewSite()
        Dim PS_ID As Integer = S.PS_ID
        Dim Name As String = "O'Neil工厂" & S.T
        DC.Update("Customer_Facility", "CF_Chinese_Name", New Object() {Name}, "CF_ID", S.CF_ID)
        Dim D As Long = DC.Insert("Account_Delivery", "Bu_ID,Company_ID,CF_ID,Delivery_Date,AWarehouse,AW_ID,IsReturn", New Object() {S.B.ID, S.C, S.CF_ID, #3/2/2026#, True, S.AW.f_AW_ID, False}, "Delivery_ID")
        DC.Insert(S.Book.Ac_Table, "Ac_Date,Ac_IO,Ac_Title_ID,Ac_Entity,Ac_Quantity,PS_ID,Delivery_ID", New Object() {#3/5/2026#, 1, 801, S.CF_ID, 40D, PS_ID, D}, "Ac_ID")
        Using Main As SaleOffice.frmSO = Open_Main(S.AW)
            Member(Of TabControl)(Main, "cdtSO").SelectedTab = Member(Of TabPage)(Main, "tpCheckSHB")
            Member(Of C1.Win.C1Command.C1DockingTab)(Main, "cdCheckSHB").SelectedTab = Member(Of C1.Win.C1Command.C1DockingTabPage)(Main, "tpCheckBySum")
            Application.DoEvents()
            For Each P As String In {"dtpCheckSumSHBStart", "dtpCheckSumSOStart"}
                Find(Of DateTimePicker)(Main, P).Value = #3/1/2026#
            Next
            For Each P As String In {"dtpCheckSumSHBEnd", "dtpCheckSumSOEnd"}
                Find(Of DateTimePicker)(Main, P).Value = #3/31/2026#
            Next
            Find(Of ComboBox)(Main, "cboCheckSHBSum").Text = Name
            Find(Of Button)(Main, "btnLoadAcx").PerformClick()
            Find(Of Button)(Main, "btnCheckAcx").PerformClick()
            Dim fg As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of C1.Win.C1FlexGrid.C1FlexGrid)(Main, "fgCheckSumSO")
            Assert.Equal(1, fg.Rows.Count - fg.Rows.Fixed)
            Assert.Equal("Red", fg.Rows(fg.Rows.Fixed).Style?.Name)
            Main.Close()
        End Using
    End Sub

End Class

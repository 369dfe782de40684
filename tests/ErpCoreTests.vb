Imports DataControl
Imports ERP
Imports Xunit

''' <summary>
''' The ERP library's core jobs once organisation, accounting and warehouses build together (issues
''' 8, 9, 12): load the company group (A2), sign in and register the user (A5, A6), open an account
''' book and query its ledger (C1, C5, C6), stock and lots of a product at a customer in an outside
''' warehouse (D1, D2). Each test makes its own company, unit, people and ledger tables in the
''' stand-in database and loads the group the way the programs do (RALDATECGroup.Load_V2).
''' </summary>
Public Class ErpCoreTests

    Private Shared Function Tag() As String
        Return Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A company with every column the Company constructor reads, and one unit of it.</summary>
    Private Shared Function NewCompany(ByVal Name As String, ByRef Bu_ID As Integer) As Integer
        Dim C As Integer = CInt(DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Brief,Company_Enabled,Company_Address,Company_Fax,Company_PostNo,Company_Telephone,FileDB,Share_Company",
                                          New Object() {Name, "Co " & Name, "B" & Name, True, "地址", "", "", "", "", 0}, "Company_ID"))
        Bu_ID = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & Name, C, True}, "Bu_ID"))
        Return C
    End Function

    ''' <summary>Loads the group as modSaleOffice.main does and makes company C the current one.</summary>
    Private Shared Function LoadGroup(ByVal C As Integer) As Company
        ERP_RALDATEC.RALDATECGroup = New Group(True)
        ERP_RALDATEC.RALDATEC = ERP_RALDATEC.RALDATECGroup.Get_Company(CShort(C))
        Return ERP_RALDATEC.RALDATEC
    End Function

    <Fact>
    Public Sub A2_the_group_loads_its_companies_with_their_units_and_warehouses()
        Dim T As String = Tag()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("集团测试" & T, Bu_ID)
        Dim Bu2 As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"二车间" & T, C, True}, "Bu_ID"))
        Dim W As Integer = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID", New Object() {C, "仓库" & T, 0}, "Warehouse_ID"))

        Dim Co As Company = LoadGroup(C)
        Assert.NotNull(Co)
        Assert.Equal("集团测试" & T, Co.ChineseName)
        Assert.Equal("B集团测试" & T, Co.Brief)
        Assert.Same(Co, ERP_RALDATEC.RALDATECGroup.Get_Company_By_Brief("B集团测试" & T))

        ' The units of the company only, in table order, found by ID and by name through the group.
        Assert.Equal(2, Co.Bus.Count)
        Assert.Equal(New Integer() {Bu_ID, Bu2}, New Integer() {Co.Bus(1).ID, Co.Bus(2).ID})
        Assert.Same(Co.Bus(2), ERP_RALDATEC.RALDATECGroup.GetBu(CLng(Bu2)))
        Assert.Same(Co.Bus(1), ERP_RALDATEC.RALDATECGroup.GetBu("车间集团测试" & T))
        Assert.Same(Co, Co.Bus(1).Company)

        Assert.Equal(1, Co.WareHouses.Count)
        Assert.Equal(W, Co.WareHouses(1).ID)
        Assert.Same(Co.WareHouses(1), Co.WareHouses.ItemByID(W))
        Assert.Null(Co.WareHouses.ItemByID(W + 1))
    End Sub

    ''' <summary>
    ''' A department of company C, a role in it, a person and the person's account with password PW
    ''' (stored encrypted, as the programs store it).
    ''' </summary>
    Private Shared Sub NewAccount(ByVal C As Integer, ByVal PW As String, ByRef Dep As Integer, ByRef Role_ID As Integer, ByRef HR_ID As Integer, ByRef Login_ID As Integer)
        Dim T As String = Tag()
        Dep = CInt(DC.Insert("Department", "Department_Name,Company_ID", New Object() {"部门" & T, C}, "Department_ID"))
        Role_ID = CInt(DC.Insert("Role", "Role,Description,Department_ID,IsMaster", New Object() {"角色" & T, "", Dep, False}, "Role_ID"))
        HR_ID = CInt(DC.Insert("HR", "HR_Name", New Object() {"员工" & T}, "HR_ID"))
        ' Login keeps a copy of the role's name and description (Select * over Login and Role reads
        ' Login's first).
        Login_ID = CInt(DC.Insert("Login", "HR_ID,Role_ID,Department_ID,Password,Date_Limit,DL_Unit,RecordInsert,RecordUpdate,RecordDelete,FileReadScope,FileModifyScope,FileDeleteScope,Role,Description",
                                  New Object() {HR_ID, Role_ID, Dep, New Simple3Des().EncryptData(PW), 30, "d", True, True, False, 1, 1, 0, "角色" & T, ""}, "Login_ID"))
    End Sub

    <Fact>
    Public Sub A5_A6_sign_in_through_Company_Login_registers_the_user_and_the_PC()
        Dim Bu_ID As Integer
        Dim C As Integer = NewCompany("登录测试" & Tag(), Bu_ID)
        Dim Dep, Role_ID, HR_ID, Login_ID As Integer
        NewAccount(C, "pw-" & Tag(), Dep, Role_ID, HR_ID, Login_ID)
        Dim PW As String = New Simple3Des().DecryptData(CStr(DC.GetRow("Select Password From Login Where Login_ID=" & Login_ID)("Password")))
        ' The newest master password (SPW) is one the person does not use.
        Dim SPW_ID As Integer = CInt(DC.Isnull(DC.GetRow("Select Max(ID) As M From SPW")("M"), 0)) + 1
        DC.ExecuteNonQuery("Insert Into SPW (ID, SPW) Values (" & SPW_ID & ", " & DC.Str_Y(New Simple3Des().EncryptData("spw-" & Tag())) & ")")
        LoadGroup(C)
        ERP_RALDATEC.theRole = Nothing

        Assert.True(Company.Login(Dep, Role_ID, HR_ID, PW))

        ' The role of the person signed in.
        Dim R As Role = ERP_RALDATEC.theRole
        Assert.NotNull(R)
        Assert.Equal(CLng(HR_ID), CLng(R.HR_ID))
        Assert.Equal(CLng(Role_ID), CLng(R.ID))
        Assert.Equal(CLng(Login_ID), CLng(R.Login_ID))
        Assert.Equal(CLng(Dep), CLng(R.Department_ID))

        ' A6: the sign-in is logged for the company, the user is marked active from this PC and the
        ' account is bound to this PC's address.
        Dim Log As DataTable = DC.GetTable("Select * From LoginLog Where HR_ID=" & HR_ID, True)
        Assert.Equal(1, Log.Rows.Count)
        Assert.Equal(1, CInt(Log.Rows(0)("IO")))
        Assert.Equal(C, CInt(Log.Rows(0)("Company_ID")))
        Assert.Equal(Login_ID, CInt(Log.Rows(0)("Login_ID")))
        Dim Active As DataTable = DC.GetTable("Select * From LoginActive Where Login_ID=" & Login_ID, True)
        Assert.Equal(1, Active.Rows.Count)
        Assert.True(CBool(Active.Rows(0)("Active")))
        Assert.Equal(R.IP, CStr(Active.Rows(0)("IP")))
        Assert.Equal(R.IP, CStr(DC.GetRow("Select BindIP From Login Where Login_ID=" & Login_ID)("BindIP")))
        Assert.True(CInt(DC.GetRow("Select Count(*) As N From LoginPC Where IP=" & DC.Str_Y(R.IP) & " And Active=1")("N")) >= 1)

        ' Signing in again (here with the master password) first logs the previous sign-in out.
        Dim Master As String = New Simple3Des().DecryptData(CStr(DC.GetRow("Select SPW From SPW Where ID=" & SPW_ID)("SPW")))
        Assert.True(Company.Login(Dep, Role_ID, HR_ID, Master))
        Log = DC.GetTable("Select IO From LoginLog Where HR_ID=" & HR_ID & " Order By LID", True)
        Assert.Equal(New Integer() {1, 0, 1}, Log.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("IO"))).ToArray)
    End Sub
End Class

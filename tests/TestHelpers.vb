''' <summary>
''' What the test classes share: unique names; the rows and tables a test's company, unit, outside
''' warehouse, book, facility, sales and invoices start from; members and methods of a form by name, its
''' buttons pressed, the sale office's main window opened, and a user answering the dialogs a job opens
''' (see Dialogs).
''' </summary>
Friend Module TestHelpers

    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Function Tag() As String
        Return Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Function NewName() As String
        Return "测试" & Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    Function NewHR(ByVal Name As String) As Integer
        Return CInt(DC.Insert("HR", "HR_Name", New Object() {Name}, "HR_ID"))
    End Function

    ''' <summary>The first row of Sql run with Values as @p0, @p1, ... (as the library's ERP_Sql.PRow), or Nothing.</summary>
    Function PRow(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataRow
        Dim dt As New DataTable
        Using Cn As New SqlClient.SqlConnection(DC.Get_Connection_DB_String("")), Cmd As New SqlClient.SqlCommand(Sql, Cn)
            For i As Integer = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Using Da As New SqlClient.SqlDataAdapter(Cmd)
                Da.Fill(dt)
            End Using
        End Using
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
    End Function

    Function AddCompany(ByVal Name As String, ByVal T As String) As Integer
        Return CInt(DC.Insert("Company", "Company_Chinese_Name,Company_English_Name,Brief,Company_Enabled,Company_Address,Company_Fax,Company_PostNo,Company_Telephone,FileDB,Share_Company",
                              New Object() {Name & T, "Co " & T, "B" & T, True, "地址", "", "", "", "", 0}, "Company_ID"))
    End Function

    Function LoadGroup(ByVal C As Integer) As Company
        ERP_RALDATEC.RALDATECGroup = New Group(True)
        ERP_RALDATEC.RALDATEC = ERP_RALDATEC.RALDATECGroup.Get_Company(CShort(C))
        Return ERP_RALDATEC.RALDATEC
    End Function

    Function AddOutsideWarehouse(ByVal C As Integer, ByVal WName As String, ByVal AWName As String, ByRef W As Integer) As Integer
        W = CInt(DC.Insert("Warehouse", "company_ID,Warehouse_Name,AW_ID", New Object() {C, WName, 0}, "Warehouse_ID"))
        Dim AW_ID As Integer = CInt(DC.Insert("Awarehouse", "Warehouse_ID,Company_ID,AW_Name", New Object() {W, C, AWName}, "AW_ID"))
        DC.Update("Warehouse", "AW_ID", New Object() {AW_ID}, "Warehouse_ID", W)
        Return AW_ID
    End Function

    Sub AddUnitTables(ByVal Bu_ID As Integer)
        DC.ExecuteNonQuery("CREATE TABLE [dbo].[Account_Sheet_" & Bu_ID & "] ([SID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY, [IO] [int] NULL, [Date] [datetime] NULL, " &
                           "[Entity] [int] NULL, [Entity_Name] [nvarchar](200) NULL, [Title] [int] NULL, [RNo] [nvarchar](50) NULL, [Warehouse] [int] NULL, [Doer] [int] NULL, " &
                           "[Recorder] [int] NULL, [Quality] [int] NULL, [Remark] [ntext] NULL, [Account] [nvarchar](20) NULL, [WID] [int] NULL, [Ac_Book_ID] [int] NULL, " &
                           "[Bu_ID] [int] NULL, [RID] [bigint] NULL, [Audit] [bit] NOT NULL DEFAULT 0, [OutItem_ID] [int] NULL, [OutIV_ID] [int] NULL, [OutBu_ID] [int] NULL, " &
                           "[Out_Program_ID] [bigint] NULL, [OutFPT_ID] [bigint] NULL, [ASC_ID] [bigint] NULL, [Fi_Product_Type_ID] [int] NULL, [Fi_Product_Status_ID] [int] NULL, " &
                           "[Y] [int] NULL, [M] [int] NULL, [D] [int] NULL, [Delivery_ID] bigint NULL, [Sub_Entity_ID] [int] NULL, [Sub_Entity_Name] [nvarchar](200) NULL, " &
                           "[IsRed] [bit] NULL, [NeedToSpecifyProgram] [bit] NULL, [Deleted] [bit] NULL, [DeletedBy] [int] NULL, [DeletedByName] [nvarchar](200) NULL, " &
                           "[Delete_Time] [datetime] NULL, [WM_ApplicationID] [int] NULL, [DSP_ID] [int] NULL, [MPIWC_ID] [bigint] NULL)")
        DC.ExecuteNonQuery("CREATE TABLE [dbo].[Lot_" & Bu_ID & "] ([LotDate] [datetime] NULL, [IV_ID] [int] NULL, [LotNo] [nvarchar](50) NULL, [LotStatus_ID] [smallint] NULL DEFAULT 101, " &
                           "[LotID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY, [LotEndDate] [datetime] NULL, [LotQty] [decimal](18, 4) NULL, [LotBu_ID] [int] NULL, " &
                           "[LotAc_Book_ID] [int] NULL, [LotSID] [bigint] NULL, [Source_ID] [bigint] NULL, [Des_ID] [bigint] NULL, [LotDescription] nvarchar(1000) NULL)")
    End Sub

    Function AddOutsideBook(ByVal C As Integer, ByVal Bu_ID As Integer, ByVal W As Integer, ByVal T As String) As Long
        Dim Ac As String = "Ac_SO_" & T, Inv As String = "Inv_SO_" & T
        DC.ExecuteNonQuery(Ac_Book.Ac_Pro_Create_Ac_Table().Replace("#TableName", Ac))
        DC.ExecuteNonQuery("Create Table [" & Inv & "] ([Inv_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [LotID] bigint NULL, [Product_ID] int NULL, [PS_ID] int NULL, " &
                           "[Item_ID] int NULL, [IV_ID] int NULL, [Status_ID] int NULL, [AcLotNo] nvarchar(30) NULL, [Inv_Qty] decimal(24,4) NULL)")
        Dim Book_ID As Long = DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active,StartDate",
                                        New Object() {Bu_ID, C, "外库帐" & T, CInt(Ac_Book_Type.在外仓库帐), Ac, Inv, True, #1/1/2026#}, "Ac_Book_ID")
        DC.Insert("Bu_W_Ac", "Ac_Book_ID,Warehouse_ID", New Object() {Book_ID, W}, "")
        Return Book_ID
    End Function

    Function PartsBook(ByVal T As String, ByVal Ac As String, ByVal Inv As String) As Bu
        Dim C As Integer = AddCompany("", "零件帐" & T)
        Dim Bu_ID As Integer = CInt(DC.Insert("Bu", "Bu_Name,Company_ID,Enabled", New Object() {"车间" & T, C, True}, "Bu_ID"))
        DC.ExecuteNonQuery("Create Table [" & Ac & "] ([Ac_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [Item_ID] int NULL)")
        DC.ExecuteNonQuery("Create Table [" & Inv & "] ([Inv_ID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY, [Item_ID] int NULL, [IV_ID] int NULL, [LotID] bigint NULL, [Status_ID] smallint NULL, [Inv_Qty] decimal(24,4) NULL)")
        DC.Insert("Bu_Ac", "Bu_ID,Company_ID,Name,Ac_Type,Ac_Table,Inv_Table,Active", New Object() {Bu_ID, C, "零件帐" & T, CInt(Ac_Book_Type.零部件帐), Ac, Inv, True}, "Ac_Book_ID")
        Return LoadGroup(C).GetBu(CLng(Bu_ID))
    End Function

    Function AddFacility(ByVal C As Integer, ByVal Bu_ID As Integer, ByVal AW_ID As Integer, ByVal T As String, ByVal Days As Integer, Optional ByRef Cu As Integer = 0) As Integer
        Cu = CInt(DC.Insert("Customer", "Customer_Chinese_Name,Customer_English_Name,Company_ID", New Object() {"客户" & T, "Cu " & T, C}, "Customer_ID"))
        Dim CF_ID As Integer = CInt(DC.Insert("Customer_Facility", "Customer_ID,CF_Chinese_Name,OutInvDays", New Object() {Cu, "工厂" & T, Days}, "CF_ID"))
        DC.Insert("CF_AW", "CF_ID,AW_ID", New Object() {CF_ID, AW_ID}, "")
        DC.Insert("Bu_Customer", "Customer_ID,Bu_ID,BigCustomer", New Object() {Cu, Bu_ID, 0}, "")
        Return CF_ID
    End Function

    Function SaleOf(ByVal B As Bu, ByVal Cu As Integer, ByVal CF_ID As Integer, ByVal Title As Integer, ByVal D As Date, ByVal Qty As Integer, ByVal Price As Decimal) As t_sale_value
        Dim SV As New t_sale_value
        SV.f_Bu_ID = B.ID
        SV.f_Company_ID = B.Company.ID
        SV.f_Customer_ID = Cu
        SV.f_CF_ID = CF_ID
        SV.f_Ac_Title_ID = Title
        SV.f_Ac_IO = 1
        SV.f_S_Date = D
        SV.f_S_Qty = Qty
        SV.f_S_Price = Price
        SV.f_S_TaxRate = 0.13D
        SV.f_S_Value = Price * Qty
        SV.f_S_ValuePlusTax = SV.f_S_Value * 1.13D
        SV.f_S_Invoice = 0
        SV.f_Checked = False
        Return SV
    End Function

    Function InvoiceOf(ByVal B As Bu, ByVal SV As t_sale_value, ByVal Qty As Decimal, ByVal D As Date) As t_Cu_Invoice
        Dim CI As New t_Cu_Invoice
        CI.f_Bu_ID = B.ID
        CI.f_Company_ID = B.Company.ID
        CI.f_Customer_ID = SV.f_Customer_ID
        CI.f_CF_ID = SV.f_CF_ID
        CI.f_CI_No = "INV" & Tag()
        CI.f_CI_Date = D
        CI.f_CI_Money = Qty * SV.f_S_Price
        CI.f_CI_Tax = CI.f_CI_Money * 0.13D
        CI.f_CI_MoneyPlusTax = CI.f_CI_Money + CI.f_CI_Tax
        CI.ListOf_CII = New List(Of t_CII)
        Dim Line As New t_CII
        Line.f_Qty = Qty
        Line.f_Price = SV.f_S_Price
        Line.f_Money = CI.f_CI_Money
        Line.f_TaxRate = 0.13D
        Line.f_Tax = CI.f_CI_Tax
        Line.f_MoneyPlusTax = CI.f_CI_MoneyPlusTax
        Line.ListOf_SV_CII = New List(Of t_SV_CII)
        Dim L As New t_SV_CII
        L.f_SV_ID = SV.IDValue
        L.f_Qty = Qty
        L.f_Price = SV.f_S_Price
        L.f_TaxRate = 0.13D
        L.f_Money = CI.f_CI_Money
        Line.ListOf_SV_CII.Add(L)
        CI.ListOf_CII.Add(Line)
        Return CI
    End Function

    Function Find(Of T As Control)(ByVal F As Control, ByVal Name As String) As T
        Return CType(F.Controls.Find(Name, True)(0), T)
    End Function

    Function Member(ByVal O As Object, ByVal Name As String) As Object
        Dim Ty As Type = O.GetType
        Do While Ty IsNot Nothing
            Dim P As PropertyInfo = Ty.GetProperty(Name, Flags Or BindingFlags.DeclaredOnly)
            If P IsNot Nothing Then Return P.GetValue(O)
            Dim F As FieldInfo = Ty.GetField(Name, Flags Or BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return F.GetValue(O)
            Ty = Ty.BaseType
        Loop
        Throw New MissingMemberException(O.GetType.Name, Name)
    End Function

    Function Member(Of T)(ByVal O As Object, ByVal Name As String) As T
        Return CType(Member(O, Name), T)
    End Function

    Function Run(ByVal O As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return O.GetType.GetMethods(Flags).First(Function(m) m.Name = Name AndAlso m.GetParameters.Length = Args.Length).Invoke(O, Args)
    End Function

    Sub Press(ByVal F As Object, ByVal Name As String)
        Dim B As Object = Member(F, Name)
        B.GetType.GetMethod("PerformClick", Type.EmptyTypes).Invoke(B, Nothing)
        Application.DoEvents()
    End Sub

    Function Open_Main(ByVal AW As t_Awarehouse) As SaleOffice.frmSO
        Dim F As New SaleOffice.frmSO(AW, ERP_RALDATEC.RALDATEC.GetWarehouse(AW.f_Warehouse_ID))
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    ''' <summary>
    ''' Runs Act answering the message boxes it shows with Answer and handing every other dialog to Fill
    ''' (see Dialogs); returns the texts of the boxes.
    ''' </summary>
    Function Answering(ByVal Answer As DialogResult, ByVal Act As Action, Optional ByVal Fill As Action(Of Form) = Nothing) As List(Of String)
        Using D As New Dialogs With {.Reply = Answer, .Others = Fill}
            Act()
            Return D.Messages
        End Using
    End Function

End Module

''' <summary>What a sale-office test made: a company and its unit with a book kept in an outside warehouse, a facility it serves, a product version.</summary>
Friend Class SaleSite
    Public T As String
    Public C As Integer
    Public B As Bu
    Public Book As Ac_Book
    Public Wa As WareHouse
    Public AW As t_Awarehouse
    Public CF_ID As Integer
    Public Product_ID As Integer
    Public PS_ID As Integer
End Class

''' <summary>
''' A user at the screen while a job runs: a timer, ticking inside each modal window's own message loop,
''' answers the windows the code opens. A window of a type given to On is handed to that answer (each
''' answer once, in the order given), any other to Others; an answer runs from the window's message
''' queue, a tick after the window showed (its Shown handlers run), so that the timer goes on answering
''' the windows the answer opens. A message box is read into Messages and closed with Reply. A window no
''' answer takes, or one its answer left open (refused input), is cancelled after 3 s and named in
''' Messages. Of several alive at once (one made inside another's answer) the innermost takes the boxes
''' and the windows no other one has an answer for. Disposing lets go of the windows taken, so that none
''' is finalized (under Mono, with a failing font) while another test runs, and throws what an answer threw.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private Shared ReadOnly Live As New List(Of Dialogs)
    Private WithEvents Tm As New Timer With {.Interval = 50}
    Private ReadOnly Answers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    ''' <summary>The windows taken, with the time since which each is left to close (Date.MaxValue while its answer runs).</summary>
    Private ReadOnly Taken As New Dictionary(Of Form, Date)
    ''' <summary>The windows seen but not taken yet, with when each was first seen.</summary>
    Private ReadOnly Seen As New Dictionary(Of Form, Date)
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Errors As New List(Of Exception)
    ''' <summary>The button pressed on a message box.</summary>
    Public Reply As DialogResult = DialogResult.OK
    ''' <summary>The answer to every window no On answer takes (none: such a window is cancelled).</summary>
    Public Others As Action(Of Form)

    Public Sub New()
        Live.Add(Me)
        Tm.Start()
    End Sub

    ''' <summary>Next answer: the first open window of type T is handed to Answer.</summary>
    Public Function [On](Of T As Form)(ByVal Answer As Action(Of T)) As Dialogs
        Answers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) Answer(CType(f, T))))
        Return Me
    End Function

    ''' <summary>Whether one of the answers not given yet is for window F.</summary>
    Private Function Fits(ByVal F As Form) As Boolean
        Return Answers.Any(Function(x) x.Key.IsInstanceOfType(F))
    End Function

    Private Sub Tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tm.Tick
        If Not Live.Contains(Me) Then Return
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not F.Visible OrElse Not F.Modal Then Continue For
            If Taken.ContainsKey(F) Then
                If (Now - Taken(F)).TotalSeconds > 3 Then Drop(F)
                Continue For
            End If
            If Live.Any(Function(x) x.Taken.ContainsKey(F)) Then Continue For
            Dim Box As Boolean = F.GetType.Name = "MessageBoxForm"
            Dim Taker As Dialogs = If(Box, Nothing, Live.LastOrDefault(Function(x) x.Fits(F)))
            If Taker Is Nothing Then Taker = Live.Last
            If Taker IsNot Me Then Continue For
            If Box Then
                Dim Fi As FieldInfo = F.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(Fi Is Nothing, F.Text, CStr(Fi.GetValue(F))))
                Taken(F) = Now
                F.DialogResult = Reply
                Continue For
            End If
            If Not Seen.ContainsKey(F) Then
                Seen(F) = Now
                Continue For
            End If
            Dim i As Integer = Answers.FindIndex(Function(x) x.Key.IsInstanceOfType(F))
            Dim A As Action(Of Form) = Others
            If i >= 0 Then
                A = Answers(i).Value
                Answers.RemoveAt(i)
            ElseIf A Is Nothing Then
                If (Now - Seen(F)).TotalSeconds > 3 Then Drop(F)
                Continue For
            End If
            Taken(F) = Date.MaxValue
            Dim Target As Form = F
            F.BeginInvoke(New MethodInvoker(
                Sub()
                    Try
                        A(Target)
                    Catch ex As Exception
                        Errors.Add(ex)
                        Target.DialogResult = DialogResult.Cancel
                    End Try
                    Taken(Target) = Now
                End Sub))
        Next
    End Sub

    ''' <summary>A window left open is cancelled, and said.</summary>
    Private Sub Drop(ByVal F As Form)
        Messages.Add("left open: " & F.GetType.Name)
        Taken(F) = Date.MaxValue
        F.DialogResult = DialogResult.Cancel
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tm.Stop()
        Tm.Dispose()
        Live.Remove(Me)
        For Each F As Form In Taken.Keys
            If Not F.IsDisposed Then F.Dispose()
        Next
        If Errors.Count > 0 Then Throw New Exception("Answering a dialog failed", Errors(0))
    End Sub
End Class

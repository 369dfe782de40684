' Hosts the working screen for one warehouse and its account books. The two-argument constructor
' stores the warehouse (Wa) and AW, then fills the ribbon menu with that warehouse's books.
' Choosing a book sets iBook and iBu, and every grid, query and entry button reads those two
' fields; the last book in the list is chosen at startup. Each ribbon button opens an insert
' dialog through Exe_Act_Other or Exe_Combine_Act and, when a sheet is saved, reloads the
' recent-records grid for good stock (fgAc) or defective stock (fgAcNG). Modify and delete act on
' the current row of whichever tab is showing and pass the sheet to the shared WExe helper.
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1_Common.CCommon
Imports ERP.ERP_RALDATEC

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Warehouse passed in by the two-argument constructor; Load_Ac_Books and the window title read
    ''' it, so it must be set before those run.
    ''' </summary>
    Dim Wa As ERP.WareHouse
    Dim AW As ERP.t_Awarehouse
    ''' <summary>
    ''' One WExe_SO instance serves every modify and delete call made from this form.
    ''' </summary>
    Dim WExe As WExe_SO = New WExe_SO
    Dim iBu As ERP.Bu
    ''' <summary>
    ''' Book currently chosen in the ribbon menu, set only by Rb_Ac_Book_ComboboxSelected; it stays
    ''' Nothing if the warehouse has no books, and most query handlers then exit at once.
    ''' </summary>
    Dim iBook As ERP.Ac_Book
    ''' <summary>
    ''' Column captions in the order listed here; several match the columns that FormatAc hides or
    ''' sizes.
    ''' </summary>
    Dim Ac_Cols_Visible As ArrayList = New ArrayList(New String() {"Ac_ID", "区域", "日期", "出/入库", "科目", "Item_ID", "PS_ID", "物料", "产品通称", "客户零件号", "物料编码", "名称", "规格", "版本", "入库", "出库", "单价", "金额", "结存", "单位", "批次", "发生方", "单据号", "仓管员", "经手人", "备注", "财务项目"})
    ''' <summary>
    ''' Both summary SQL strings are cleared whenever the recent-50 view is reloaded, so they never
    ''' carry over from an earlier filtered query.
    ''' </summary>
    Dim Ac_Sum_SQL As String
    Dim Ac_Sum_SQL2 As String
    Dim Order_Bu_ID As Integer = 0
    Dim Order_Ac_Type_ID As ERP.Ac_Book_Type = 0
    Dim OutStatus As ERP.LotStatus = ERP.LotStatus.Good '定义出库的默认状态
    Dim dicProNo As New Dictionary(Of Integer, Integer)
    Dim dicProFormat As New Dictionary(Of Integer, ERP.t_AW_Product_Format)
    ''' <summary>
    ''' Year and month are captured once, when the form object is constructed, so a form left open
    ''' past a month end keeps the earlier values.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)
    Dim ByProduct As Boolean = True

    ''' <summary>
    ''' Runs InitializeComponent before anything touches a control, then fills the status strip and
    ''' sets default date-range choices. Both date pickers start one month back: on 15 March they
    ''' show 15 February.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ERP.t_ERP_Module.Check_Ver(EM_ID, EMV_ID)
        tssRole.Text = theRole.HR_Name
        tssCompany.Text = RALDATEC.ChineseName
        tssServer.Text = "Server @ " & DataControl.DC.Connection.DataSource
        C1RibbonMain.SelectedTabIndex = 1
        cboAccount_Date.SelectedItem = "本周"
        cboAccount_Date_NG.SelectedItem = "本月"
        cboDeliveryDoneOption.SelectedIndex = 0
        tcCustomer.SelectedIndex = 1
        cboQuery_Sale_Date.SelectedItem = "上月"
        cboCheckDate.SelectedIndex = 0
        cboDeliveryDate.SelectedItem = "上月"
        cboCheckDeliveryDate.SelectedItem = "上月"
        dpReport.Value = DateAdd(DateInterval.Month, -1, Today)
        dpInvTM.Value = DateAdd(DateInterval.Month, -1, Today)
        rbCheckReportWithDetailSumStop.Visible = False
        tssCompareShowInfo.Text = ""
    End Sub

    Public Sub DebugStart()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first so that the controls exist. Wa and AW are then
    ''' assigned before the loads, because Load_Ac_Books reads Wa and the book selection it triggers
    ''' calls Load_CF_Filter, which reads AW.
    ''' </summary>
    Public Sub New(ByVal xAW As ERP.t_Awarehouse, ByVal xWa As ERP.WareHouse)
        Call Me.New()
        Me.Text = "驻外办事处辅助管理系统 - [" & xWa.Name & "]"
        Wa = xWa : AW = xAW
        Call LoadProNo()
        Call LoadMyProFormat()
        Call Load_Ac_Books()
    End Sub

    ''' <summary>
    ''' Reloads the warehouse's books and rebuilds the menu with one button per book, each carrying
    ''' its Ac_Book in Tag and sharing one Click handler. If the list is empty or Nothing it leaves
    ''' the menu empty and selects nothing.
    ''' </summary>
    Private Sub Load_Ac_Books()
        Wa.Load_Ac_Book()
        cboAcBook.MenuItems.Clear()

        Dim lst As List(Of ERP.Ac_Book) = Wa.Get_Warehouse_Ac_Books
        If lst Is Nothing OrElse lst.Count = 0 Then Exit Sub
        Dim LastRB As RibbonButton = Nothing
        ' The counter is Int16, so the loop relies on the book count staying within the Int16
        ' range.
        For i As Int16 = 0 To lst.Count - 1
            Dim Ac_B As ERP.Ac_Book = CType(lst.Item(i), ERP.Ac_Book)
            Dim rb As RibbonButton = New RibbonButton(Ac_B.Name)
            ' Only the last button is remembered; with three books, the one at index 2 becomes the
            ' default selection.
            If i = lst.Count - 1 Then LastRB = rb
            rb.Tag = Ac_B
            cboAcBook.MenuItems.Add(rb)
            AddHandler rb.Click, AddressOf Rb_Ac_Book_ComboboxSelected
        Next
        ' Calls the click handler directly so that startup goes through the same path as a user
        ' click, which sets iBook and iBu and refreshes all dependent views.
        Call Rb_Ac_Book_ComboboxSelected(LastRB, Nothing)
    End Sub
    ''' <summary>
    ''' Reads the book from the sender's Tag, so the sender must be one of the buttons built in
    ''' Load_Ac_Books. iBook and iBu are assigned before the four refresh calls because each of them
    ''' reads this state.
    ''' </summary>
    Private Sub Rb_Ac_Book_ComboboxSelected(ByVal sender As Object, ByVal e As EventArgs)
        Dim rb As RibbonButton = CType(sender, RibbonButton)
        Dim iBo As ERP.Ac_Book = CType(rb.Tag, ERP.Ac_Book)
        Me.Text = "驻外办事处辅助管理系统 - [" & Wa.Name & "] 帐本 [" & iBo.Name & "]"
        Me.cboAcBook.Text = iBo.Name
        iBook = iBo : iBu = iBo.Bu
        tssCompany.Text = iBu.Company.ChineseName
        lblAc_Book.Text = iBu.Company.ChineseName & "." & iBook.Name

        Call ShowRecent50()
        Call ShowRecent50NG()
        ' Refreshes the facility list and the fast-out titles on every book change, even though
        ' the facility query depends only on AW.
        Call Load_CF_Filter()
        Call Load_FastOut_Title()
    End Sub

    ''' <summary>
    ''' Looks up the active book of type 5 from the business unit of the selected book; iBu must
    ''' already be set by a book selection.
    ''' </summary>
    Private Function GetiBookSale() As ERP.Ac_Book
        Return iBu.Ac_Books.Get_Active_Book(5)
    End Function

    ''' <summary>
    ''' Loads the customer facilities linked to this AW, ordered by CF_ID, into the facility grid
    ''' and both facility combo boxes. All three controls are bound to the same DataTable instance
    ''' rather than to separate copies.
    ''' </summary>
    Private Sub Load_CF_Filter()
        Dim dt As DataTable = DataControl.DC.GetTable("select customer_facility.Customer_ID, cf_aw.CF_ID,cf_chinese_name As 工厂  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID & " Order by cf_aw.cf_ID ", True)
        dgvCur_CF.DataSource = dt
        DataControl.AA.DV_Hide_Columns(dgvCur_CF, "Customer_ID", False)
        DataControl.AA.DV_Autosize_Columns(dgvCur_CF, "CF_ID", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        ' Makes sure the grid has a current row when data exists, so that Get_Current_CF can read
        ' CF_ID without the user clicking first.
        If dgvCur_CF.CurrentRow Is Nothing Then dgvCur_CF.CurrentCell = dgvCur_CF.FirstDisplayedCell

        cboOnWayDesCF.DataSource = dt
        cboOnWayDesCF.DisplayMember = "工厂"
        cboOnWayDesCF.ValueMember = "CF_ID"

        cboOutCF.DataSource = dt
        cboOutCF.DisplayMember = "工厂"
        cboOutCF.ValueMember = "CF_ID"
    End Sub
    ''' <summary>
    ''' Offers only the two titles whose IDs are listed in the query and preselects the first one
    ''' returned. Setting SelectedIndex to 0 requires the query to return at least one row.
    ''' </summary>
    Private Sub Load_FastOut_Title()
        Dim dtT As DataTable = DataControl.DC.GetTable("Select Ac_Title_ID, Ac_Title From Ac_Title Where Ac_Title_ID In (802,811)", True)
        cboOutTitle.DataSource = dtT
        cboOutTitle.DisplayMember = "Ac_Title"
        cboOutTitle.ValueMember = "Ac_Title_ID"
        cboOutTitle.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Returns Nothing when the grid has no data source, no rows, or no cell it can make current.
    ''' Otherwise it builds a facility object from the CF_ID column of the current row, after first
    ''' moving the cursor to the first visible cell if none was current.
    ''' </summary>
    Private Function Get_Current_CF() As ERP.t_Customer_Facility
        If dgvCur_CF.DataSource Is Nothing Then Return Nothing
        If dgvCur_CF.RowCount = 0 Then Return Nothing
        If dgvCur_CF.CurrentCell Is Nothing Then dgvCur_CF.CurrentCell = dgvCur_CF.FirstDisplayedCell
        If dgvCur_CF.CurrentCell Is Nothing Then Return Nothing
        Dim CF_ID As Integer = CInt(dgvCur_CF.CurrentRow.Cells("CF_ID").Value)
        Return New ERP.t_Customer_Facility(CF_ID)
    End Function

#Region "创建新单据"
    ''' <summary>
    ''' Opens an insert sheet for title T. OK returns the sheet's Op. Retry discards the dialog and
    ''' opens a fresh one, repeating until OK or any other result; any other result returns Nothing.
    ''' For example, Retry, Retry, OK returns the Op of the third dialog. Callers treat a
    ''' non-Nothing result as meaning a sheet was saved.
    ''' </summary>
    Public Function Exe_Act_Other(ByVal Wa As ERP.WareHouse, ByVal Bo As ERP.Ac_Book, ByVal T As ERP.Ac_Title) As DataControl.Op
        Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, Bo, T)
        Dim re As DialogResult = f.ShowDialog()
        If re = Windows.Forms.DialogResult.OK Then
            Return f.Op
        Else
            f = Nothing
            ' The loop runs only when the first dialog returned Retry; Cancel or any other result
            ' skips straight to Return Nothing.
            Do While re = DialogResult.Retry
                f = New frmSOSheet(DataControl.OP_Mode.Insert, Wa, Bo, T)
                re = f.ShowDialog()
                If re = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    f = Nothing
                    If re <> DialogResult.Retry Then Return Nothing
                End If
            Loop
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same retry flow as the overload above, but each new dialog also receives the delivery record
    ''' D, so a retried sheet starts from the same delivery.
    ''' </summary>
    Public Function Exe_Act_Other(ByVal Wa As ERP.WareHouse, ByVal Bo As ERP.Ac_Book, ByVal T As ERP.Ac_Title, ByVal D As ERP.t_Account_Delivery) As DataControl.Op
        Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, Bo, T, D)
        Dim re As DialogResult = f.ShowDialog()
        If re = Windows.Forms.DialogResult.OK Then
            Return f.Op
        Else
            f = Nothing
            Do While re = DialogResult.Retry
                f = New frmSOSheet(DataControl.OP_Mode.Insert, Wa, Bo, T, D)
                re = f.ShowDialog()
                If re = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    f = Nothing
                    If re <> DialogResult.Retry Then Return Nothing
                End If
            Loop
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Sends each combined title to its dialog: assembly and disassembly each have their own form,
    ''' and the 812, 819, 827 and 828 combinations use the general sheet form. None of these retry;
    ''' any result other than OK, and any unlisted combination, returns Nothing.
    ''' </summary>
    Public Function Exe_Combine_Act(ByVal Wa As ERP.WareHouse, ByVal iB As ERP.Ac_Book, ByVal TC As ERP.t_Ac_Title_Combine) As DataControl.Op
        Select Case TC.Title
            Case ERP.t_Ac_Title_Combine.Title_Combine.Title_812_For_ER
                Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case ERP.t_Ac_Title_Combine.Title_Combine.Assemble
                Dim f As New frmSOSheet_ProductCombine(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case ERP.t_Ac_Title_Combine.Title_Combine.Disassemble
                Dim f As New frmSOSheet_ProductDesembly(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case ERP.t_Ac_Title_Combine.Title_Combine.Title_819_For_Move
                Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case ERP.t_Ac_Title_Combine.Title_Combine.Title_827_For_StockLose
                Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case ERP.t_Ac_Title_Combine.Title_Combine.Title_828_For_StockOver
                Dim f As New frmSOSheet(DataControl.OP_Mode.Insert, Wa, iB, TC)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Return f.Op
                Else
                    Return Nothing
                End If
            Case Else
                Return Nothing
        End Select
    End Function

#End Region
    ''' <summary>
    ''' Queries good stock for the selected book, using the text filter and the date range chosen in
    ''' cboAccount_Date. Clearing DataSource before rebinding forces the grid to rebuild its
    ''' columns, and a new, non-blank filter text is added at the top of the filter history.
    ''' </summary>
    Private Sub btnAc_Filter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAc_Filter.Click
        If iBook Is Nothing Then Exit Sub
        lblAcInfo.Text = iBook.Name
        Dim Opt As ERP.DateOption = ERP.Bu.Get_Date_Option(cboAccount_Date)
        fgAc.DataSource = Nothing
        ' The query receives the untrimmed filter text, while the history list below stores the
        ' trimmed version.
        fgAc.DataSource = iBook.Get_Ac_Good_For_Warehouse(cboAc_Filter.Text, Opt, #1/1/1900#, #1/1/1900#, False)
        Call FormatAc(fgAc)
        If cboAc_Filter.Text.Trim <> "" Then
            If cboAc_Filter.Items.Contains(cboAc_Filter.Text.Trim) = False Then
                cboAc_Filter.Items.Insert(0, cboAc_Filter.Text.Trim)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the grid to the book's latest 50 entries and clears both summary SQL strings so that
    ''' no earlier filter summary remains.
    ''' </summary>
    Private Sub ShowRecent50()
        If iBook Is Nothing Then Exit Sub
        fgAc.DataSource = Nothing
        fgAc.DataSource = iBook.DB_Get_Recent_50_With_SA()
        Ac_Sum_SQL = "" : Ac_Sum_SQL2 = ""

        lblAcInfo.Text = iBook.Name & " 最近50笔记录"
        Call FormatAc(fgAc)

    End Sub
    ''' <summary>
    ''' Counterpart of ShowRecent50 for defective stock; it fills fgAcNG and does not touch the
    ''' summary SQL strings.
    ''' </summary>
    Private Sub ShowRecent50NG()
        If iBook Is Nothing Then Exit Sub
        fgAcNG.DataSource = Nothing
        fgAcNG.DataSource = iBook.DB_Get_Recent_50_NG
        lblAcNGInfo.Text = iBook.Name & " 最近50笔记录[不合格]"
        Call FormatAc(fgAcNG)
    End Sub

    ' 出库日期早于入库日期
    Private Sub rbAcQueryOutDateErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAcQueryOutDateErr.Click
        ' Uses the same filter text and date option as the normal query, but lists only outbound
        ' entries dated, by month, before their inbound entry.
        If iBook Is Nothing Then Exit Sub

        lblAcInfo.Text = iBook.Name & "出库日期早于入库日期(跨月)的出库记录"
        Dim Opt As ERP.DateOption = ERP.Bu.Get_Date_Option(cboAccount_Date)
        fgAc.DataSource = Nothing
        fgAc.DataSource = iBook.Get_Ac_Good_Out_Early_Than_In_ByMonth(cboAc_Filter.Text, Opt, False)
        Call FormatAc(fgAc)
        If cboAc_Filter.Text.Trim <> "" Then
            If cboAc_Filter.Items.Contains(cboAc_Filter.Text.Trim) = False Then
                cboAc_Filter.Items.Insert(0, cboAc_Filter.Text.Trim)
            End If
        End If
    End Sub

    ' 修复出库日期早于入库日期
    Private Sub rbModifyDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbModifyDate.Click

        If iBook Is Nothing Then Exit Sub
        ' Works on the LotID of the current fgAc row, so the grid must have a current row that
        ' holds that column.
        Dim LotID As Long = Get_Current_Row_ID(fgAc, "LotID")

        Dim ipr As New ERP.t_AcPro(iBook.Ac_Table)

        ' A Date compared with Nothing is compared with the default date value, so each check
        ' below stops when no date is found.
        Dim dtIO As Date = ipr.Get_Earliest_Out_Date(LotID)
        If dtIO = Nothing Then Exit Sub

        Dim dtI As Date = ipr.Get_Earliest_In_Date(LotID)
        If dtI = Nothing Then Exit Sub
        ' Continues only when the earliest out date is on or before the earliest in date; the in
        ' date is then moved back to the out date. For example, an in date of 10 May and an out
        ' date of 3 May sets the in date to 3 May.
        If dtIO > dtI Then Exit Sub

        iBook.Ac_So_Update_In_Date(LotID, dtIO)

    End Sub

#Region "跨帐本"

#End Region
#Region "帐目"

    '要多次出现类似语句
    Private Sub fgAc_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgAc.AfterSort
        ' A sort rebuilds the row layout, so both style calls are reapplied in this order, using
        ' the same column list that FormatAc uses.
        Call Set_UserStyle_Normal(fgAc, "PS_ID,项目代码,产品通称,名称,客户零件号,版本")
        Call Set_UserStyle(fgAc, "PS_ID,项目代码,产品通称,名称,客户零件号,版本")
    End Sub

    ''' <summary>
    ''' Shared layout for fgAc and fgAcNG: hides the internal key columns, sizes the short columns
    ''' to their contents, applies user styles, and formats the quantity columns.
    ''' </summary>
    Private Sub FormatAc(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Call cfg_Hide_Columns(fg, "Ac_IO,Product_ID,Ac_Title_ID,Ac_Entity,Item_ID,IV_ID,LotID,Op_Date,SID,单位", False)
        Call cfg_AutoSize_Columns(fg, "Ac_ID,日期,出/入库,Product_ID,PS_ID,版本,科目,状态", 0)
        Call Set_UserStyle(fg, "PS_ID,项目代码,产品通称,名称,客户零件号,版本")
        ' The pattern groups thousands and keeps at most two decimals: 1234.5 shows as 1,234.5 and
        ' 7 shows as 7.
        Call cfg_Format_Columns(fg, "出库,入库,结存", "###,###,###,###,###,##0.##")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Sales layout: also hides Ac_ID, the logistics number, status and batch, and sizes columns
    ''' without the style or number formatting that FormatAc applies.
    ''' </summary>
    Private Sub FormatAcSale(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        Call cfg_Hide_Columns(fg, "Ac_ID,Ac_IO,Product_ID,Ac_Title_ID,Ac_Entity,Item_ID,IV_ID,LotID,Op_Date,SID,单位,物流号,状态,批次", False)
        Call cfg_AutoSize_Columns(fg, "日期,出/入库,Product_ID,PS_ID,版本,科目,状态", 0)
    End Sub

#End Region

    Private Sub rbTitle_Ini_800_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTitle_Ini_800.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_800_Stock_Init)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub

    Private Sub rb_Arrive_801_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Arrive_801.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_801_Material_Arrive)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_Arrive_804_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Arrive_804.Click
        ' Checked before the Bu test, because that test dereferences iBook.Bu.
        If iBook Is Nothing Then Exit Sub
        ' The manual arrival sheet is accepted only when the book's Bu is Norbenix_Zenlevo.
        If iBook.Bu.ID <> ERP.en_Bu.Norbenix_Zenlevo Then
            MsgBox("手工填写来料，仅限于瑞安来料。") : Exit Sub
        End If
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_804_Material_Arrive_Manual)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    ''' <summary>
    ''' Each entry handler follows one pattern: open the insert dialog for its title and reload the
    ''' good-stock recent view only when a sheet was saved.
    ''' </summary>
    Private Sub rb_Customer_Take_802_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Customer_Take_802.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_802_Customer_Take)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_Backup_811_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Backup_811.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_811_Customer_Backup)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_AfterMarket_810_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_AfterMarket_810.Click
        Call Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_810_After_Market))
    End Sub

    Private Sub rb_Replinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Replinish.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_805_Replinish)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    ''' <summary>
    ''' This combination can touch both good and defective stock, so both recent views are reloaded
    ''' after a save.
    ''' </summary>
    Private Sub rb_EC_812_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_EC_812.Click
        Dim ID As ERP.t_Ac_Title_Combine.Title_Combine = ERP.t_Ac_Title_Combine.Title_Combine.Title_812_For_ER
        Dim TC As ERP.t_Ac_Title_Combine = New ERP.t_Ac_Title_Combine(ID)
        If Exe_Combine_Act(Wa, iBook, TC) IsNot Nothing Then
            Call ShowRecent50() : Call ShowRecent50NG()
        End If
    End Sub
    ''' <summary>
    ''' Entries under this title go to the defective-stock view, so the handler switches to the
    ''' second tab (index 1) and reloads fgAcNG instead of fgAc.
    ''' </summary>
    Private Sub rb_ZeroIn_820_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_ZeroIn_820.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_820_Stock_ZeroIn)) IsNot Nothing Then
            Me.cdtSO.SelectedIndex = 1
            Call ShowRecent50NG()
        End If
    End Sub
    Private Sub rb_Warrant_817_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Warrant_817.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_817_Warrant)) IsNot Nothing Then
            Me.cdtSO.SelectedIndex = 1
            Call ShowRecent50NG()
        End If
    End Sub
    Private Sub rbCustomerReturnGoodStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCustomerReturnGoodStatus.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_821_Customer_Return_Good)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_BadSorting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub rb_ReturnToFactory_830_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_ReturnToFactory_830.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_830_Material_ReturnBack)) IsNot Nothing Then
            Me.cdtSO.SelectedIndex = 1
            Call ShowRecent50NG()
        End If
    End Sub
    Private Sub rb_OtherIn_809_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_OtherIn_809.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_809_其它出入库)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_OtherOut_825_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_OtherOut_825.Click
        If Exe_Act_Other(Wa, iBook, New ERP.Ac_Title(ERP.Ac_Title.Title_No.Title_825_Material_Sale)) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub

#Region "组装与拆分"
    Private Sub rb_Assemble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Assemble.Click
        Dim ID As ERP.t_Ac_Title_Combine.Title_Combine = ERP.t_Ac_Title_Combine.Title_Combine.Assemble
        Dim TC As ERP.t_Ac_Title_Combine = New ERP.t_Ac_Title_Combine(ID)
        If Exe_Combine_Act(Wa, iBook, TC) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
    Private Sub rb_Deassemble_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Deassemble.Click
        Dim ID As ERP.t_Ac_Title_Combine.Title_Combine = ERP.t_Ac_Title_Combine.Title_Combine.Disassemble
        Dim TC As ERP.t_Ac_Title_Combine = New ERP.t_Ac_Title_Combine(ID)
        If Exe_Combine_Act(Wa, iBook, TC) IsNot Nothing Then
            Call ShowRecent50()
        End If
    End Sub
#End Region

#Region "单据的更新与删除"
    ''' <summary>
    ''' Acts on the current row of whichever tab is showing, reading Ac_Title_ID and SID from hidden
    ''' columns and loading the sheet by SID from the business unit's sheet table.
    ''' </summary>
    Private Sub rb_Modify_Sheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Modify_Sheet.Click
        If Me.cdtSO.SelectedTab.Name = "tpAc" Then
            If IsDBNull(fgAc.CursorCell) Then Exit Sub
            If fgAc.Row = -1 Then Exit Sub
            Dim Ac_ID As Long = CLng(fgAc.Item(fgAc.Row, "Ac_ID"))
            Dim Ac_Title_ID As Integer = CInt(fgAc.Item(fgAc.Row, "Ac_Title_ID"))
            Dim SID As Long = CLng(fgAc.Item(fgAc.Row, "SID"))
            Dim T As ERP.Ac_Title = iBook.Get_Ac_Title(Ac_Title_ID)

            Dim AS1 As ERP.Ac_Sheet = New ERP.Ac_Sheet(iBook.Bu.Account_Sheet_Table, SID)
            ' Reversal (red) sheets are rejected outright; the message tells the user to delete
            ' the sheet and enter it again.
            If AS1.IsRed = True Then MsgBox("红冲单据，不可修改；如需，删除单据后，重做。") : Exit Sub
            ' A single sheet is updated only while the book is active; a sheet that belongs to a
            ' combination is edited as the whole combination through t_Account_Sheet_Combine, and
            ' that branch does not check whether the book is active.
            If AS1.ASC_ID = 0 Then  '没有组合
                If iBook.Active Then
                    WExe.SO_Update_Act(Wa, iBook, AS1)  '覆盖原值
                    '刷新表格,定位单据
                    UpdateUIAfterEdit(fgAc, SID)
                End If
            Else  '有组合
                Dim ASC1 As ERP.t_Account_Sheet_Combine = New ERP.t_Account_Sheet_Combine(AS1.ASC_ID)
                WExe.SO_Update_Act(Wa, iBook, ASC1) '修改
                UpdateUIAfterEdit(fgAc, SID)
            End If
        End If
        ' The defective-stock branch updates the single sheet directly, without the reversal or
        ' combination checks made for fgAc.
        If Me.cdtSO.SelectedTab.Name = "tpNGAc" Then
            If IsDBNull(fgAcNG.CursorCell) Then Exit Sub
            If fgAcNG.Row = -1 Then Exit Sub
            Dim Ac_ID As Long = CLng(fgAcNG.Item(fgAcNG.Row, "Ac_ID"))
            Dim Ac_Title_ID As Integer = CInt(fgAcNG.Item(fgAcNG.Row, "Ac_Title_ID"))
            Dim SID As Long = CLng(fgAcNG.Item(fgAcNG.Row, "SID"))
            Dim T As ERP.Ac_Title = iBook.Get_Ac_Title(Ac_Title_ID)

            Dim AS1 As ERP.Ac_Sheet = New ERP.Ac_Sheet(iBook.Bu.Account_Sheet_Table, SID)
            If iBook.Active Then
                WExe.SO_Update_Act(Wa, iBook, AS1)  '覆盖原值
                '刷新表格,定位单据
                UpdateUIAfterEdit(fgAcNG, SID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same row selection and sheet loading as modify. A single sheet is deleted through
    ''' SO_Delete_Act only while the book is active, while a combined sheet is removed as a whole
    ''' through Delete_Act on its combination.
    ''' </summary>
    Private Sub rb_Delete_Sheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_Delete_Sheet.Click
        If Me.cdtSO.SelectedTab.Name = "tpAc" Then
            If IsDBNull(fgAc.CursorCell) Then Exit Sub
            If fgAc.Row = -1 Then Exit Sub
            Dim Ac_ID As Long = CLng(fgAc.Item(fgAc.Row, "Ac_ID"))
            Dim Ac_Title_ID As Integer = CInt(fgAc.Item(fgAc.Row, "Ac_Title_ID"))
            Dim SID As Long = CLng(fgAc.Item(fgAc.Row, "SID"))

            Dim T As ERP.Ac_Title = iBook.Get_Ac_Title(Ac_Title_ID)
            Dim AS1 As ERP.Ac_Sheet = New ERP.Ac_Sheet(iBook.Bu.Account_Sheet_Table, SID)

            If AS1.ASC_ID = 0 Then
                '没有组合
                If iBook.Active Then
                    WExe.SO_Delete_Act(AS1)
                    UpdateUIAfterEdit(fgAc, SID)
                End If
            Else
                '有组合
                '替换为 Ac_Sheet_Combine
                Dim ASC1 As ERP.t_Account_Sheet_Combine = New ERP.t_Account_Sheet_Combine(AS1.ASC_ID)
                WExe.Delete_Act(ASC1)
                UpdateUIAfterEdit(fgAc, SID)
            End If
        End If
        ' As with modify, the defective-stock branch deletes the single sheet directly whenever
        ' the book is active, without looking at ASC_ID.
        If Me.cdtSO.SelectedTab.Name = "tpNGAc" Then
            If IsDBNull(fgAcNG.CursorCell) Then Exit Sub
            If fgAcNG.Row = -1 Then Exit Sub
            Dim Ac_ID As Long = CLng(fgAcNG.Item(fgAcNG.Row, "Ac_ID"))
            Dim Ac_Title_ID As Integer = CInt(fgAcNG.Item(fgAcNG.Row, "Ac_Title_ID"))
            Dim SID As Long = CLng(fgAcNG.Item(fgAcNG.Row, "SID"))

            Dim T As ERP.Ac_Title = iBook.Get_Ac_Title(Ac_Title_ID)
            Dim AS1 As ERP.Ac_Sheet = New ERP.Ac_Sheet(iBook.Bu.Account_Sheet_Table, SID)
            If iBook.Active Then
                WExe.SO_Delete_Act(AS1)
                UpdateUIAfterEdit(fgAcNG, SID)
            End If
        End If
    End Sub
#End Region

#Region "盘点"
    ''' <summary>
    ''' Passes the inventory filter click on to Query_Inv.
    ''' </summary>
    Private Sub btnInv_Filter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInv_Filter.Click
        Call Query_Inv()
    End Sub

#End Region
End Class

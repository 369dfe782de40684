' Issues material to production lines by barcode scanning, with one docking tab per opened
' production plan (t_MPI_WC), each holding a ucMPIWC_Iss control. The dictionaries MWS, MWS_Page
' and MWS_Page_UC are keyed by the plan's IDValue and are filled and emptied together. Selecting a
' tab sets MW and ucMWISS, and scanning and quantity edits need both. Keystrokes build up in Scan
' until Enter, then the text is decoded as a package, middle box, top box or old inventory label
' and added as a row to the tab's dtISS and to NewIssList. rbNewIss passes NewIssList to a
' sign-off dialog and then drops the signed rows; a separate panel queries inventory and prints
' lot labels.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1SplitContainer
Imports C1.Win.C1Command
Imports DataControl.DC
Imports C1_Common.CCommon


Public Class frmMPI_Issuance_Scan
    ''' <summary>
    ''' Plan of the currently selected plan tab. It is set by cdtMPIWC_SelectedTabChanged and by the
    ''' open and scan dialogs, and Fill_New_Iss_Common reads it, so it must not be Nothing when a
    ''' scan is processed.
    ''' </summary>
    Dim MW As t_MPI_WC = Nothing
    ''' <summary>
    ''' Issuance control on the selected tab. Its dtISS is the table that scanned rows go into, and
    ''' its theFG grid is what the remove and edit buttons act on.
    ''' </summary>
    Dim ucMWISS As ucMPIWC_Iss = Nothing
    ''' <summary>
    ''' Open plans by IDValue. Together with MWS_Page and MWS_Page_UC it is added to only in
    ''' Append_New_MW and cleared on tab close, so the three always hold the same keys.
    ''' </summary>
    Dim MWS As New Dictionary(Of Long, t_MPI_WC)
    Dim MWS_Page As New Dictionary(Of Long, C1DockingTabPage)

    ''' <summary>
    ''' Issuance control of each open plan by IDValue, used to call Ini on a freshly built page.
    ''' </summary>
    Dim MWS_Page_UC As New Dictionary(Of Long, ucMPIWC_Iss)

    ''' <summary>
    ''' Rows waiting to be sent to the line. They are added by scans and removed either by
    ''' rbRemoveToIss, once signed after rbNewIss, or when their plan tab is closed.
    ''' </summary>
    Dim NewIssList As New List(Of DataRow)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Ini_Time()

    End Sub


#Region " Process For MPI"
    ''' <summary>
    ''' Lets the user pick a plan. A new plan gets a page that is initialised and selected; an
    ''' already open plan just has its existing tab selected. Selecting the tab raises
    ''' SelectedTabChanged, which sets ucMWISS.
    ''' </summary>
    Private Sub rbOpenWMPI_Click(sender As Object, e As EventArgs) Handles rbOpenWMPI.Click
        Dim frm As New frmSelectMPI_Touch
        frm.WindowState = FormWindowState.Maximized
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            MW = frm.theMPI
            If Not MWS.ContainsKey(MW.IDValue) Then
                Dim pg = Append_New_MW(MW)
                MWS_Page_UC(MW.IDValue).Ini()
                cdtMPIWC.SelectedTab = pg
            Else
                cdtMPIWC.SelectedTab = MWS_Page(MW.IDValue)
            End If
        End If
    End Sub

    '添加一个投料页面
    Private Function Append_New_MW(ByVal m As t_MPI_WC) As C1DockingTabPage
        ' Returns the existing page when the plan is already open, so calling it twice for one ID
        ' never creates a second tab or a duplicate dictionary key.
        Append_New_MW = Nothing

        If Not MWS.ContainsKey(m.IDValue) Then
            MWS.Add(m.IDValue, m)

            Dim MWUC As New ucMPIWC_Iss
            MWUC.MW = m

            Dim pg As New C1DockingTabPage
            ' Tab caption joins work centre name, shift name and drawing number with dots, for
            ' example "L1.Day.A-100".
            pg.Text = m.objWC_ID.f_WC_Name + "." + m.objPShift_ID.f_Shift_Name + "." + m.objItem_ID.f_Item_DrawNo
            cdtMPIWC.TabPages.Add(pg)
            pg.Controls.Add(MWUC)
            MWUC.Dock = DockStyle.Fill

            ' The plan in Tag is how IsSelectedTabPage_MW, the tab change handler and both close
            ' paths recognise a plan page.
            pg.Tag = m
            '增加窗口关闭捕获事件
            pg.CloseTabBehavior = CloseTabBehavior.ConfirmAndClose

            MWS_Page.Add(m.IDValue, pg)
            MWS_Page_UC.Add(m.IDValue, MWUC)

            ' Without this handler a closed tab would stay in the dictionaries, and reopening its
            ' plan would select a page that no longer exists.
            AddHandler pg.Closed, AddressOf cdpMW_Closed

            Append_New_MW = pg
        Else
            Append_New_MW = MWS_Page(m.IDValue)
        End If

    End Function

    ''' <summary>
    ''' Closes every plan tab. Pages are first collected and their bookkeeping cleared, then removed
    ''' in a second loop, because removing from TabPages inside the For Each would change the
    ''' collection being enumerated.
    ''' </summary>
    Private Sub rbCloseWMPIAll_Click(sender As Object, e As EventArgs) Handles rbCloseWMPIAll.Click
        Dim pgs As New List(Of C1DockingTabPage)

        For Each pg As C1DockingTabPage In cdtMPIWC.TabPages
            If pg.Tag IsNot Nothing AndAlso TypeOf pg.Tag Is t_MPI_WC Then
                Dim mpi As t_MPI_WC = pg.Tag
                MWS.Remove(mpi.IDValue)
                MWS_Page.Remove(mpi.IDValue)
                MWS_Page_UC.Remove(mpi.IDValue)
                ' Only pending rows of this plan are dropped; rows of other plans stay in
                ' NewIssList.
                NewIssList.RemoveAll(Function(d) CLng(d("MPIWC_ID")) = mpi.IDValue)

                pgs.Add(pg)
            End If
        Next

        For ip = 0 To pgs.Count - 1
            Dim pg As C1DockingTabPage = pgs(ip)
            cdtMPIWC.TabPages.Remove(pg)
            ' Removing a page does not raise Closed here, which is why the dictionaries were
            ' cleared by hand above.
            pg.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Runs when the user confirms closing a plan tab. It forgets the plan and its pending rows, so reopening it
    ''' builds a fresh page.
    ''' </summary>
    Private Sub cdpMW_Closed(sender As Object, e As EventArgs)
        ' Clears the same state as rbCloseWMPIAll_Click does for each page; the page itself is
        ' already closed by the tab control.
        If TypeOf sender Is C1DockingTabPage Then
            Dim pg As C1DockingTabPage = sender
            If pg.Tag IsNot Nothing AndAlso TypeOf pg.Tag Is t_MPI_WC Then
                Dim mpi As t_MPI_WC = pg.Tag
                MWS.Remove(mpi.IDValue)
                MWS_Page.Remove(mpi.IDValue)
                MWS_Page_UC.Remove(mpi.IDValue)
                NewIssList.RemoveAll(Function(d) CLng(d("MPIWC_ID")) = mpi.IDValue)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Scanner input arrives as key presses. Characters are appended to Scan until a carriage
    ''' return, and then the whole text is processed as one barcode. Characters typed while no plan
    ''' tab is selected are dropped.
    ''' </summary>
    Private Sub frmMPI_Issuance_Scan_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If IsSelectedTabPage_MW() AndAlso MW IsNot Nothing AndAlso ucMWISS IsNot Nothing Then

            If e.KeyChar = vbCr Then
                Process_Input_Load(Scan)
                ' The buffer is cleared even when no decoder accepts the text, so a bad scan does
                ' not spoil the next one.
                Scan = ""
            Else
                Scan = Scan & e.KeyChar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Characters received since the last Enter.
    ''' </summary>
    Dim Scan As String = ""

    ''' <summary>
    ''' True only when the selected tab carries a t_MPI_WC in its Tag, which is the case for pages
    ''' built by Append_New_MW.
    ''' </summary>
    Private Function IsSelectedTabPage_MW() As Boolean
        If cdtMPIWC Is Nothing Then
            Return False
        End If
        If cdtMPIWC.SelectedTab Is Nothing Then
            Return False
        End If
        If cdtMPIWC.SelectedTab.Tag Is Nothing Then
            Return False
        End If

        If TypeOf cdtMPIWC.SelectedTab.Tag Is t_MPI_WC = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Tries all four decoders on the same text and processes each one that returns a result, so a
    ''' text accepted by several decoders adds several rows.
    ''' </summary>
    Private Sub Process_Input_Load(ByVal X As String)
        Dim Mi = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim MM = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim MT = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim V = RaldatecBarcode.Decode_Old_Inv_VC(X)

        If Mi Is Nothing And MM Is Nothing And MT Is Nothing And V Is Nothing Then Return

        If Mi IsNot Nothing Then
            Process_Mi_Load(Mi)
        End If

        If MM IsNot Nothing Then
            Process_MM_Load(MM)
        End If

        If MT IsNot Nothing Then
            Process_MT_Load(MT)
        End If

        If V IsNot Nothing Then
            Process_OldInv_Load(V)
        End If

    End Sub

    ''' <summary>
    ''' Fills the columns shared by every kind of scanned row from MW and the item and version. 签收
    ''' starts False so the sign-off dialog treats the row as pending.
    ''' </summary>
    Private Sub Fill_New_Iss_Common(ByVal dr As DataRow, ByVal Item As t_Item, ByVal IV As t_Item_Version)
        dr("MPIWC_ID") = MW.IDValue
        dr("WC_ID") = MW.objWC_ID.IDValue
        dr("生产线") = MW.objWC_ID.f_WC_Name

        dr("Item_ID") = Item.IDValue
        dr("IV_ID") = IV.IDValue

        dr("图号") = Item.f_Item_DrawNo
        dr("名称") = Item.f_Item_Name
        dr("版本") = IV.f_Item_Version
        dr("单位") = Item.f_Item_Unit

        dr("投料员") = ERP_RALDATEC.theRole.HR_Name
        dr("投料时刻") = Get_Db_Now_ByLocal()
        dr("签收") = False
    End Sub

    ''' <summary>
    ''' Adds a single package. It is checked against the database and the plan's BOM, ignored if
    ''' already in the table, and refused if it has no stock. The row's quantity and its MaxInv are
    ''' the package's remaining quantity.
    ''' </summary>
    Private Sub Process_Mi_Load(ByVal Li As t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Return
        End If


        If Not Check_Iss_Item(Li.objItem_ID) Then

            Return
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        ' A package already in the table is not added again; instead the grid moves to its row.
        ' Any failure while locating it is ignored.
        If dt.Select("SMLI_ID=" & Li.f_SMLI_ID).Length > 0 Then
            Try
                C1_Common.CCommon.cfg_Locate_Row(ucMWISS.theFG, "SMLI_ID", Li.f_SMLI_ID)
            Catch ex As Exception

            End Try
            Return
        End If

        ' Nothing means the package has no stock record, so no quantity or location can be filled
        ' in.
        Dim Ibox = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(Li)
        If Ibox Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Return
        End If


        Dim dr As DataRow = dt.NewRow

        Fill_New_Iss_Common(dr, Li.objItem_ID, Li.objIV_ID)

        dr("包装形式") = Li.f_Box_Name

        ' Only the ID column of the scanned package level is non-zero; the other two are 0, and
        ' the duplicate checks rely on this.
        dr("SMT_ID") = 0
        dr("SMM_ID") = 0
        dr("SMLI_ID") = Li.f_SMLI_ID

        dr("LotID") = Li.f_LotID
        dr("批次") = Li.f_ManuLot
        dr("No") = Li.f_No

        ' The quantity shown is formatted to four decimals, while MaxInv keeps the raw value that
        ' rbEditQty_Click uses as the upper limit.
        dr("数量") = DataControl.DC.FormatDot4(Ibox.f_Left_Qty)

        dr("Ist_ID") = Ibox.f_Ist_ID
        dr("Sub_Ist_ID") = Ibox.f_Sub_Ist_ID

        dr("MaxInv") = Ibox.f_Left_Qty

        dt.Rows.Add(dr)
        NewIssList.Add(dr)
    End Sub

    ''' <summary>
    ''' Only items of type 生产物料 must appear in the plan's BOM; items of any other type always pass.
    ''' </summary>
    Private Function Check_Iss_Item(ByVal Item As t_Item) As Boolean
        Check_Iss_Item = True
        If Item.f_Item_Type_ID = Item_Type.生产物料 AndAlso Not MW.Check_Bom_Have_Item(Item) Then
            MsgBox("当前产品的投料单不含所选择的产品。", MsgBoxStyle.Critical, "选择投料")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds a middle box with the same steps as Process_Mi_Load, except that a duplicate is skipped
    ''' silently without locating its grid row.
    ''' </summary>
    Private Sub Process_MM_Load(ByVal LM As t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Return
        End If

        If Not Check_Iss_Item(LM.objItem_ID) Then

            Return
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        If dt.Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            Return
        End If

        Dim Ibox = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(LM)
        If Ibox Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Return
        End If

        Dim dr As DataRow = dt.NewRow

        Fill_New_Iss_Common(dr, LM.objItem_ID, LM.objIV_ID)

        dr("包装形式") = LM.f_Box_Name

        dr("SMT_ID") = 0
        dr("SMM_ID") = LM.f_SMM_ID
        dr("SMLI_ID") = 0

        dr("LotID") = LM.f_LotID
        dr("批次") = LM.f_ManuLot
        dr("No") = LM.f_No

        dr("数量") = DataControl.DC.FormatDot4(Ibox.f_Left_Qty)

        dr("Ist_ID") = Ibox.f_Ist_ID
        dr("Sub_Ist_ID") = Ibox.f_Sub_Ist_ID

        dr("MaxInv") = Ibox.f_Left_Qty

        dt.Rows.Add(dr)
        NewIssList.Add(dr)
    End Sub

    ''' <summary>
    ''' Adds a top box with the same steps as Process_MM_Load; SMT_ID is the only non-zero package
    ''' ID.
    ''' </summary>
    Private Sub Process_MT_Load(ByVal LT As t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Return
        End If

        If Not Check_Iss_Item(LT.objItem_ID) Then

            Return
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        If dt.Select("SMT_ID=" & LT.f_SMT_ID).Length > 0 Then
            Return
        End If

        Dim Ibox = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(LT)
        If Ibox Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Return
        End If


        Dim dr As DataRow = dt.NewRow
        Fill_New_Iss_Common(dr, LT.objItem_ID, LT.objIV_ID)
        dr("包装形式") = LT.f_Box_Name

        dr("SMT_ID") = LT.f_SMT_ID
        dr("SMM_ID") = 0
        dr("SMLI_ID") = 0

        dr("LotID") = LT.f_LotID
        dr("批次") = LT.f_ManuLot
        dr("No") = LT.f_No

        dr("数量") = DataControl.DC.FormatDot4(Ibox.f_Left_Qty)

        dr("Ist_ID") = Ibox.f_Ist_ID
        dr("Sub_Ist_ID") = Ibox.f_Sub_Ist_ID

        dr("MaxInv") = Ibox.f_Left_Qty


        dt.Rows.Add(dr)
        NewIssList.Add(dr)
    End Sub

    ''' <summary>
    ''' Adds stock from an old inventory label that has no package. The item is resolved through the
    ''' item version, and the default quantity is the smaller of the label quantity and the lot's
    ''' stock at that location.
    ''' </summary>
    Public Sub Process_OldInv_Load(ByVal V As t_Account_Storage_Part2_Inv)

        Dim IV As New t_Item_Version(V.f_IV_ID)
        Dim Item As New t_Item(IV.f_Item_ID)
        Dim Lot As New t_Lot(V.f_LotID)

        If Not Check_Iss_Item(Item) Then

            Return
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        ' A labelless row is a duplicate when all package IDs are 0 and version, lot, location and
        ' sub-location match. Signed rows are excluded, so an already signed row for the same lot
        ' does not block a new one.
        If dt.Select("SMT_ID=0 AND SMM_ID=0 AND SMLI_ID=0 AND IV_ID=" & IV.IDValue & " AND LotID=" & Lot.IDValue & " AND Ist_ID=" & V.f_IST_ID & " AND Sub_Ist_ID=" & V.f_Sub_IST_ID & " AND 签收=0").Length > 0 Then
            Return
        End If

        Dim dr As DataRow = dt.NewRow
        Fill_New_Iss_Common(dr, Item, IV)

        Dim Max As Decimal = t_Account_Storage_Part2_Inv.Get_Ist_Lot_Inv(ERP_RALDATEC.theBu.Storage_Part2_Definition, V)
        ' Example: label quantity 100 with 60 in stock gives 60, and 60 also becomes MaxInv; label
        ' 40 with 60 in stock gives 40 with MaxInv 60.
        Dim Default_Qty As Decimal = Math.Min(Max, V.f_Qty)

        dr("包装形式") = ""

        dr("SMT_ID") = 0
        dr("SMM_ID") = 0
        dr("SMLI_ID") = 0

        dr("LotID") = Lot.IDValue
        dr("批次") = Lot.f_LotNo
        ' Old labels have no package number, so No is 0.
        dr("No") = 0

        dr("数量") = DataControl.DC.FormatDot4(Default_Qty)

        dr("Ist_ID") = V.f_IST_ID
        dr("Sub_Ist_ID") = V.f_Sub_IST_ID

        dr("MaxInv") = Max

        dt.Rows.Add(dr)

        NewIssList.Add(dr)
    End Sub

    ''' <summary>
    ''' Makes the newly selected plan page current. Ini runs on every switch to a plan tab, and MW
    ''' and ucMWISS are taken from the page's control.
    ''' </summary>
    Private Sub cdtMPIWC_SelectedTabChanged(sender As Object, e As EventArgs) Handles cdtMPIWC.SelectedTabChanged
        If cdtMPIWC.SelectedTab IsNot Nothing Then
            If cdtMPIWC.SelectedTab.Tag IsNot Nothing AndAlso TypeOf cdtMPIWC.SelectedTab.Tag Is t_MPI_WC Then
                '清空物料选择
                Dim UC As ucMPIWC_Iss = cdtMPIWC.SelectedTab.Controls(0)
                ' Controls(0) relies on the ucMPIWC_Iss being the first control on the page, as
                ' Append_New_MW adds it.
                UC.Ini()

                MW = UC.MW
                ucMWISS = UC
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the current grid row from the pending list. When no row is current it falls back to
    ''' the first data row and returns if the grid has only header rows.
    ''' </summary>
    Private Sub rbRemoveToIss_Click(sender As Object, e As EventArgs) Handles rbRemoveToIss.Click
        If Not IsSelectedTabPage_MW() Then Return


        Dim r As Row = Get_Current_Row(ucMWISS.theFG)
        If r Is Nothing Then
            '没有当前行时,选择第一条数据行
            If ucMWISS.theFG.Rows.Count <= ucMWISS.theFG.Rows.Fixed Then Return
            ucMWISS.theFG.Row = ucMWISS.theFG.Rows.Fixed
            r = Get_Current_Row(ucMWISS.theFG)
            If r Is Nothing Then Return
        End If

        ' The underlying DataRow is taken before the grid row is removed, so the same object can
        ' then be removed from NewIssList.
        Dim dr = r.DataSource.Row
        ucMWISS.theFG.Rows.Remove(r)
        NewIssList.Remove(dr)

    End Sub

    ''' <summary>
    ''' Edits a row's quantity, defaulting to the first data row as in rbRemoveToIss_Click. Example
    ''' with MaxInv 50: 30 is stored, 0 and 60 are refused, and non-numeric input is silently
    ''' ignored.
    ''' </summary>
    Private Sub rbEditQty_Click(sender As Object, e As EventArgs) Handles rbEditQty.Click
        If Not IsSelectedTabPage_MW() Then Return

        Dim r As Row = Get_Current_Row(ucMWISS.theFG)
        If r Is Nothing Then
            '没有当前行时,选择第一条数据行
            If ucMWISS.theFG.Rows.Count <= ucMWISS.theFG.Rows.Fixed Then Return
            ucMWISS.theFG.Row = ucMWISS.theFG.Rows.Fixed
            r = Get_Current_Row(ucMWISS.theFG)
            If r Is Nothing Then Return
        End If

        Dim Q As Decimal = r.Item("数量")
        Dim s As String = Q

        Dim frm As New frmInputNumberBig(s)
        frm.StartPosition = FormStartPosition.CenterScreen

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If IsNumeric(frm.Get_Input_Text) Then
                Dim new_Q As Decimal = frm.Get_Input_Text

                Dim Max As Decimal = r.Item("MaxInv")

                If new_Q <= 0 Then
                    MsgBox("输入数量(" & frm.Get_Input_Text & ")必须大于0。", MsgBoxStyle.Critical, "选择投料")
                ElseIf new_Q <= Max Then
                    ' The typed text is stored, not the parsed Decimal.
                    r.Item("数量") = frm.Get_Input_Text
                Else
                    MsgBox("输入数量(" & frm.Get_Input_Text & ")超出库存值(" & Max & ")。", MsgBoxStyle.Critical, "选择投料")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows all pending rows in the sign-off dialog, then removes from NewIssList those whose 签收
    ''' is True; rows left unsigned stay pending. The signed rows are collected first and removed in
    ''' a second loop, so removal does not shift the indices of the first loop.
    ''' </summary>
    Private Sub rbNewIss_Click(sender As Object, e As EventArgs) Handles rbNewIss.Click
        Dim frmS As New frmPartScanOut(NewIssList)
        frmS.StartPosition = FormStartPosition.CenterParent
        frmS.ShowDialog()

        '移除已签收
        '创建临时数据集
        Dim dr_new As New List(Of DataRow)
        '收集已经确认的数据
        For ii = 0 To NewIssList.Count - 1
            Dim dr As DataRow = NewIssList(ii)
            ' Isnull treats a null 签收 as False, so such rows stay pending.
            If Isnull(dr("签收"), False) = True Then
                '已经签收
                dr_new.Add(dr)
            End If
        Next
        '移除已签收行
        For ii = 0 To dr_new.Count - 1
            NewIssList.Remove(dr_new(ii))
        Next
    End Sub
#End Region

#Region " WMPI"

    ''' <summary>
    ''' Opens a tab for every day shift plan (PShift_ID 1) of today in this business unit, limited
    ''' to work centres of group type 3 groups where the current user is listed. New tabs are not
    ''' selected, so each one is initialised when the user switches to it.
    ''' </summary>
    Private Sub rbOpenWMPIToday_Click(sender As Object, e As EventArgs) Handles rbOpenWMPIToday.Click
        'Get Account Group of QRQC
        Dim sqlGroup = "Select Distinct Group_ID " + _
                            "from QRQC_Org_Line_Warehouser as W " + _
                            " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" + _
                            " Where Q.Group_Type = " + CStr(3) + _
                            " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        Dim sqlstring As String = _
            "Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " + _
             " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " + _
             " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " + _
             " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " + _
             " Where datediff(day,mpi_date,getdate())=0 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & _
             " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID=1 " + _
             " And P_WC.WC_ID In (" & sqlGroup & ") " + _
             " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No "

        ' The rows hold plan, work centre and shift columns together, so the three objects are all
        ' built from the same row.
        Dim dt As DataTable = GetTable(sqlstring, True)
        '添加未包含的生产计划
        For i = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            Dim p_MPI_WC As New t_MPI_WC(dr)
            p_MPI_WC.objWC_ID = New t_P_WC(dr)
            p_MPI_WC.objPShift_ID = New t_PShift(dr)
            ' Plans already open are skipped, so pressing the button again only adds tabs for
            ' plans that are not open yet.
            If Not MWS.ContainsKey(p_MPI_WC.IDValue) Then
                Append_New_MW(p_MPI_WC)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as rbOpenWMPIToday_Click but for today's plans with PShift_ID above 1.
    ''' </summary>
    Private Sub rbOpenWMPITodayNight_Click(sender As Object, e As EventArgs) Handles rbOpenWMPITodayNight.Click
        'Get Account Group of QRQC
        Dim sqlGroup = "Select Distinct Group_ID " + _
                            "from QRQC_Org_Line_Warehouser as W " + _
                            " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" + _
                            " Where Q.Group_Type = " + CStr(3) + _
                            " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        Dim sqlstring As String = _
            "Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " + _
             " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " + _
             " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " + _
             " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " + _
             " Where datediff(day,mpi_date,getdate())=0 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & _
             " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID>1 " + _
             " And P_WC.WC_ID In (" & sqlGroup & ") " + _
             " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No "

        Dim dt As DataTable = GetTable(sqlstring, True)
        '添加未包含的生产计划
        For i = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            Dim p_MPI_WC As New t_MPI_WC(dr)
            p_MPI_WC.objWC_ID = New t_P_WC(dr)
            p_MPI_WC.objPShift_ID = New t_PShift(dr)
            If Not MWS.ContainsKey(p_MPI_WC.IDValue) Then
                Append_New_MW(p_MPI_WC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as rbOpenWMPIToday_Click with datediff = -1, which selects plans dated the day after
    ''' today.
    ''' </summary>
    Private Sub rbOpenWMPITomorrow_Click(sender As Object, e As EventArgs) Handles rbOpenWMPITomorrow.Click
        'Get Account Group of QRQC
        Dim sqlGroup = "Select Distinct Group_ID " + _
                            "from QRQC_Org_Line_Warehouser as W " + _
                            " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" + _
                            " Where Q.Group_Type = " + CStr(3) + _
                            " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        Dim sqlstring As String = _
            "Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " + _
             " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " + _
             " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " + _
             " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " + _
             " Where datediff(day,mpi_date,getdate())=-1 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & _
             " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID=1 " + _
             " And P_WC.WC_ID In (" & sqlGroup & ") " + _
             " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No "

        Dim dt As DataTable = GetTable(sqlstring, True)

        '添加未包含的生产计划
        For i = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(i)
            Dim p_MPI_WC As New t_MPI_WC(dr)
            p_MPI_WC.objWC_ID = New t_P_WC(dr)
            p_MPI_WC.objPShift_ID = New t_PShift(dr)
            If Not MWS.ContainsKey(p_MPI_WC.IDValue) Then
                Append_New_MW(p_MPI_WC)
            End If
        Next
    End Sub
#End Region

#Region " Process For Inventory"
    ''' <summary>
    ''' Shows stock for the whole business unit; the detail grids fill once a row is selected in
    ''' fgInv.
    ''' </summary>
    Private Sub rbQueryInv_Click(sender As Object, e As EventArgs) Handles rbQueryInv.Click
        fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv()
        cfg_Hide_Columns(fgInv, "Bu_ID,业务,IV_ID", False)
        cfg_AutoSize_Columns(fgInv, "Item_ID,版本", 0)
        cfg_Format_Columns(fgInv, "库存,日均用量", "###,###,###,###,###,##0.####")
        cfg_Format_Columns(fgInv, "库存可用天数", "N0")
    End Sub

    Private Sub rbQueryInvInHand_Click(sender As Object, e As EventArgs) Handles rbQueryInvInHand.Click
        fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv_TodayTomorrow()
        cfg_Hide_Columns(fgInv, "IV_ID", False)

        cfg_Format_Columns(fgInv, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgInv, "Item_ID,版本,库存,新包装库存,旧包装库存", 0)
    End Sub

    ''' <summary>
    ''' Needs a current plan, so nothing happens before one has been opened or selected.
    ''' </summary>
    Private Sub rbQueryInvInHand_MPI_Click(sender As Object, e As EventArgs) Handles rbQueryInvInHand_MPI.Click
        If MW Is Nothing Then Return



        fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv_MPIWC(MW)
        cfg_Hide_Columns(fgInv, "IV_ID", False)

        cfg_Format_Columns(fgInv, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgInv, "Item_ID,版本,库存,新包装库存,旧包装库存", 0)
    End Sub

    ''' <summary>
    ''' Loads the lots and boxes of the selected item version into the two detail grids. An ID of 0
    ''' or less leaves them showing their previous contents.
    ''' </summary>
    Private Sub fgInv_SelChange(sender As Object, e As EventArgs) Handles fgInv.SelChange
        Dim ID As Integer = Get_Current_Row_ID(fgInv, "IV_ID")

        If ID > 0 Then
            fgInvLot.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv_IV_ID(ID)
            cfg_Hide_Columns(fgInvLot, "Ist_ID,Sub_Ist_ID,IV_ID,LotID,Item_ID,Item,Item_Name,规格", False)
            cfg_AutoSize_Columns(fgInvLot, "版本,单元,库存,新包装库存,旧包装库存,入库日期,已打印", 0)
            cfg_Format_Columns(fgInvLot, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")

            Dim dt_box As DataTable = ERP_RALDATEC.theBu.Part_Box_Definition.dtLoad_Inv_IV(ID)

            fgInvBox.DataSource = dt_box

            C1_Common.CCommon.cfg_Format_Columns(fgInvBox, "原始数,剩余数", "###,###,###,###,###,##0.####")
            C1_Common.CCommon.cfg_Hide_Columns(fgInvBox, "SMLI_ID,SMM_ID,SMT_ID,LotID", False)

        End If
    End Sub

    ''' <summary>
    ''' Prints a lot label for the selected lot row, using its 旧包装库存 value as the quantity.
    ''' </summary>
    Private Sub rbPrintLabelLot_Click(sender As Object, e As EventArgs) Handles rbPrintLabelLot.Click
        Dim r As Row = Get_Current_Row(fgInvLot)
        If r IsNot Nothing Then
            Dim IV_ID As Integer = r.Item("IV_ID")
            Dim LotID As Long = r.Item("LotID")
            Dim Ist_ID As Integer = r.Item("Ist_ID")
            Dim Sub_Ist_ID As Integer = r.Item("Sub_Ist_ID")
            Dim LeftQty As Decimal = r.Item("旧包装库存")

            Dim Print As New frmPrintLotLabel(Ist_ID, Sub_Ist_ID, IV_ID, LotID, LeftQty)
            Print.ShowDialog()
        End If
    End Sub

#End Region

#Region " Scan for Mpi id"

    ''' <summary>
    ''' Same flow as rbOpenWMPI_Click, but the plan comes from the scan dialog instead of the
    ''' picker.
    ''' </summary>
    Private Sub rbScanMPIWC_Click(sender As Object, e As EventArgs) Handles rbScanMPIWC.Click
        Dim frm As New frmScanMPIWC
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            MW = frm.MW
            If Not MWS.ContainsKey(MW.IDValue) Then
                Dim pg = Append_New_MW(MW)
                MWS_Page_UC(MW.IDValue).Ini()
                cdtMPIWC.SelectedTab = pg
            Else
                cdtMPIWC.SelectedTab = MWS_Page(MW.IDValue)
            End If
        End If
    End Sub

#End Region

End Class

' Runs a material-issue screen with two areas: production plan tabs that collect scanned packages
' for issuing, and inventory grids for checking and adjusting part stock by lot and box. Each
' opened plan gets one closable tab hosting a ucMPIWC_Iss. The MWS, MWS_Page and MWS_Page_UC
' dictionaries are keyed by the plan's IDValue and are added to and removed from together. Scanned
' rows are placed both in the tab control's dtISS table and in the form-wide NewIssList, so
' removing a row means touching both. MW and ucMWISS follow the selected plan tab and are read by
' the barcode handlers. rbNewIss_Click runs Save_Iss before the scan-out dialog, because a row
' receives its MIS_ID only once it has been saved.
Imports System.ComponentModel
Imports C1.Win.C1Ribbon
Imports DataControl
Imports ERP

Public Class frmRealIssuanceV2
    ''' <summary>
    ''' Reassigned by the open and scan dialogs and by cdtMPIWC_SelectedTabChanged.
    ''' Fill_New_Iss_Common and Check_Iss_Item read it, so it has to refer to the same plan as
    ''' ucMWISS whenever a barcode is processed.
    ''' </summary>
    Dim MW As t_MPI_WC '当前选择的生产计划
    ''' <summary>
    ''' The issue control on the selected plan tab. It is set only in cdtMPIWC_SelectedTabChanged
    ''' and stays Nothing until a plan tab has been selected, which the KeyPress handler checks
    ''' before buffering input.
    ''' </summary>
    Dim ucMWISS As ucMPIWC_Iss
    ''' <summary>
    ''' 记录了打开的TabPage
    ''' </summary>
    ''' <remarks></remarks>
    Dim MWS As New Dictionary(Of Int64, t_MPI_WC)
    ''' <summary>
    ''' Maps a plan ID to its tab page, so that opening a plan that is already open reselects its
    ''' tab instead of adding a second one.
    ''' </summary>
    Dim MWS_Page As New Dictionary(Of Int64, C1.Win.C1Command.C1DockingTabPage)
    ''' <summary>
    ''' Maps a plan ID to the control hosted in its tab. Entries are added in Append_New_MW and
    ''' removed in both close paths, in step with MWS and MWS_Page.
    ''' </summary>
    Dim MWS_Page_UC As New Dictionary(Of Int64, ucMPIWC_Iss)
    ''' <summary>
    ''' 待发物料列表
    ''' </summary>
    ''' <remarks></remarks>
    Dim NewIssList As New List(Of DataRow)
    ''' <summary>
    ''' Holds the characters typed since the last Enter key. The KeyPress handler appends to it and
    ''' clears it after handing the text to Process_Input_Load.
    ''' </summary>
    Dim Scan As String = ""

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        DataControl.DC.Ini_Time()
    End Sub

    ''' <summary>
    ''' 打开生产计划
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rbOpenWMPI_Click(sender As Object, e As EventArgs) Handles rbOpenWMPI.Click
        ' Shows the plan picker maximized. On OK it either adds a new tab or selects the existing
        ' one, so each plan ID has at most one tab.
        Dim f As New frmSelectMPI_Touch
        f.WindowState = FormWindowState.Maximized
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' MW is set here before any tab changes; selecting the tab fires
            ' cdtMPIWC_SelectedTabChanged, which then reassigns MW from the hosted control.
            MW = f.theMPI
            If Not MWS.ContainsKey(MW.IDValue) Then
                Dim tpMW As C1.Win.C1Command.C1DockingTabPage = Append_New_MW(Me.MW)

                '将 Tabpage 设置为激活状态
                cdtMPIWC.SelectedTab = tpMW

            Else
                ' This lookup relies on MWS and MWS_Page holding the same keys; a key in MWS
                ' without a page would throw here.
                cdtMPIWC.SelectedTab = MWS_Page(MW.IDValue)

            End If
        End If
    End Sub

    ''' <summary>
    ''' 将另一个TABPAGE的待发物料加入到本页
    ''' </summary>
    ''' <param name="PI"></param>
    ''' <remarks></remarks>
    Sub Append_Pending_Iss(PI As List(Of DataRow))
        ' Each DataRow is added by reference, so the same row object is shared by the tab's table
        ' and NewIssList, and edits made in either place show in both.
        If PI.Count > 0 Then
            For i As Integer = 0 To PI.Count - 1
                NewIssList.Add(PI(i))
            Next
        End If
    End Sub

    Private Sub rbOpenWMPIToday_Click(sender As Object, e As EventArgs) Handles rbOpenWMPIToday.Click
        ' The subquery returns the Group_ID values linked to the current role's HR_ID through
        ' QRQC_Org rows with Group_Type 3; the main query uses those values as a filter on WC_ID.
        Dim cmd As String
        cmd = "Select Distinct Group_ID from QRQC_Org_Line_Warehouser as W " & _
        " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" & _
        " Where Q.Group_Type = " & 3 & " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        ' Selects plans dated on the current server day (datediff of 0) for the current business
        ' unit that are not deleted and have PShift_ID = 1. Ordering by list LID, List_No and
        ' Shift_No sets the order in which the tabs are added.
        Dim dt As DataTable = DC.GetTable("Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " & _
                                           " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " & _
                                           " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " & _
                                           " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " & _
                                           " Where datediff(day,mpi_date,getdate())=0 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID=1 " & _
                                           " And P_WC.WC_ID In (" & cmd & ") " & _
                                           " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No ", True)

        For i As Integer = 0 To dt.Rows.Count - 1
            ' One joined row carries the MPI_WC, P_WC and PShift columns, so all three objects are
            ' built from it; Append_New_MW needs objWC_ID and objPShift_ID to build the tab
            ' caption.
            Dim m As New t_MPI_WC(dt.Rows(i))
            m.objWC_ID = New t_P_WC(dt.Rows(i))
            m.objPShift_ID = New t_PShift(dt.Rows(i))
            ' The left join to WC_List_Item can return one plan several times when its work centre
            ' is in more than one list item; this check opens each plan only once.
            If Me.MWS.ContainsKey(m.IDValue) = False Then
                Me.Append_New_MW(m)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the control and tab for a plan, registers the plan in all three dictionaries, wires
    ''' the close and new-issue events, initialises the control and copies its pending rows into
    ''' NewIssList. For an ID that is already registered it returns the existing page and changes
    ''' nothing.
    ''' </summary>
    Private Function Append_New_MW(m As t_MPI_WC) As C1.Win.C1Command.C1DockingTabPage
        If MWS.ContainsKey(m.IDValue) = False Then
            MWS.Add(m.IDValue, m)
            Dim uc As New ucMPIWC_Iss
            uc.MW = m
            Dim tpMW As New C1.Win.C1Command.C1DockingTabPage
            ' The caption joins work centre name, shift name and item drawing number with dots,
            ' for example WCName.ShiftName.DrawNo.
            tpMW.Text = m.objWC_ID.f_WC_Name & "." & m.objPShift_ID.f_Shift_Name & "." & m.objItem_ID.f_Item_DrawNo
            Me.cdtMPIWC.TabPages.Add(tpMW)
            tpMW.Controls.Add(uc)
            uc.Dock = DockStyle.Fill
            ' The Tag holding the plan is how every handler tells plan tabs from the fixed pages
            ' such as cdpNeed and cdpOldInv.
            tpMW.Tag = m
            ' The Destroy behaviour removes the page when the user closes it; the Closed handler
            ' attached below clears the dictionaries and the pending rows for the plan.
            tpMW.CloseTabBehavior = C1.Win.C1Command.CloseTabBehavior.Destroy
            MWS_Page.Add(m.IDValue, tpMW)
            MWS_Page_UC.Add(m.IDValue, uc)
            AddHandler tpMW.Closed, AddressOf cdpMW_Closed
            AddHandler uc.NewIssue, AddressOf MWS_Page_NewIssue
            uc.Ini()

            ' Pending rows that the control already holds after Ini are joined to NewIssList, so
            ' saving and scan-out cover them as well as rows scanned later.
            Append_Pending_Iss(uc.Get_Pending_Iss)

            Return tpMW
        Else
            Return MWS_Page(m.IDValue)
        End If

    End Function

    ''' <summary>
    ''' Rows the control raises through its NewIssue event join the form-wide list, just as scanned
    ''' rows do.
    ''' </summary>
    Private Sub MWS_Page_NewIssue(sender As Object, drIss As DataRow)
        NewIssList.Add(drIss)
    End Sub

    ''' <summary>
    ''' 关闭所有生产工位信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rbCloseWMPIAll_Click(sender As Object, e As EventArgs) Handles rbCloseWMPIAll.Click
        ' Works in two passes. Dictionary entries are dropped while the tab pages are enumerated,
        ' and the pages themselves are removed afterwards, because removing a page inside the For
        ' Each would change the collection being enumerated.
        Dim ListClosingTabPage As New List(Of C1.Win.C1Command.C1DockingTabPage)
        For Each tpMW As C1.Win.C1Command.C1DockingTabPage In cdtMPIWC.TabPages
            If Not tpMW.Tag Is Nothing AndAlso TypeOf tpMW.Tag Is t_MPI_WC Then
                Dim m As t_MPI_WC = tpMW.Tag
                MWS.Remove(m.IDValue)
                MWS_Page.Remove(m.IDValue)
                MWS_Page_UC.Remove(m.IDValue)
                ListClosingTabPage.Add(tpMW)
            End If
        Next
        For i As Integer = 0 To ListClosingTabPage.Count - 1
            Dim p As C1.Win.C1Command.C1DockingTabPage = ListClosingTabPage(i)
            Me.cdtMPIWC.TabPages.Remove(p)
            ' Called directly so that the pending rows for each plan are purged as well; the
            ' repeated dictionary removals in that handler do nothing because Dictionary.Remove
            ' returns False for a key that is already gone.
            cdpMW_Closed(p, Nothing)
            p.Dispose()

        Next

    End Sub

    ''' <summary>
    ''' Handles a plan tab being closed. It drops the plan from the three dictionaries and removes
    ''' every NewIssList row whose MPIWC_ID equals the plan ID; senders that are not plan tabs are
    ''' ignored.
    ''' </summary>
    Private Sub cdpMW_Closed(sender As Object, e As EventArgs)
        If TypeOf sender Is C1.Win.C1Command.C1DockingTabPage Then
            Dim tpMW As C1.Win.C1Command.C1DockingTabPage = sender
            If Not tpMW.Tag Is Nothing AndAlso TypeOf tpMW.Tag Is t_MPI_WC Then

                Dim m As t_MPI_WC = tpMW.Tag
                MWS.Remove(m.IDValue)
                MWS_Page.Remove(m.IDValue)
                MWS_Page_UC.Remove(m.IDValue)
                ' Matches are collected first and removed in a second loop. With rows [A(5), B(5),
                ' C(7)] and plan 5 closing, removing A at index 0 would shift B to index 0, and
                ' the loop would move on to index 1 without ever testing B.
                Dim DeleteList As New List(Of DataRow)
                For i As Integer = 0 To NewIssList.Count - 1
                    Dim dr As DataRow = NewIssList(i)
                    If dr("MPIWC_ID") = m.IDValue Then
                        DeleteList.Add(dr)
                    End If
                Next

                For i As Integer = 0 To DeleteList.Count - 1
                    NewIssList.Remove(DeleteList(i))
                Next

            End If

        End If
    End Sub

    Private Sub rbOpenWMPITodayNight_Click(sender As Object, e As EventArgs) Handles rbOpenWMPITodayNight.Click
        ' Builds the same work-centre filter as the Today handler.
        Dim cmd As String
        cmd = "Select Distinct Group_ID from QRQC_Org_Line_Warehouser as W " & _
        " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" & _
        " Where Q.Group_Type = " & 3 & " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        ' Identical to the Today query except that it keeps plans with PShift_ID greater than 1.
        Dim dt As DataTable = DC.GetTable("Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " & _
                                           " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " & _
                                           " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " & _
                                           " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " & _
                                           " Where datediff(day,mpi_date,getdate())=0 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID>1 " & _
                                           " And P_WC.WC_ID In (" & cmd & ") " & _
                                           " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No ", True)

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim m As New t_MPI_WC(dt.Rows(i))
            m.objWC_ID = New t_P_WC(dt.Rows(i))
            m.objPShift_ID = New t_PShift(dt.Rows(i))
            If Me.MWS.ContainsKey(m.IDValue) = False Then
                Me.Append_New_MW(m)
            End If
        Next
    End Sub

    Private Sub rbOpenWMPITomorrow_Click(sender As Object, e As EventArgs) Handles rbOpenWMPITomorrow.Click
        Dim cmd As String
        cmd = "Select Distinct Group_ID from QRQC_Org_Line_Warehouser as W " & _
            " Inner Join QRQC_Org As Q On W.QO_ID=Q.QO_ID" & _
            " Where Q.Group_Type = " & 3 & " And W.HR_ID=" & ERP_RALDATEC.theRole.HR_ID
        ' datediff(day, mpi_date, getdate()) = -1 means mpi_date is one day after the server's
        ' current date; only PShift_ID = 1 plans are kept.
        Dim dt As DataTable = DC.GetTable("Select MPI_WC.*,P_WC.*,PShift.* from MPI_WC " & _
                                           " Inner Join P_WC On P_WC.Wc_ID=MPI_WC.WC_ID " & _
                                           " Inner Join PShift On PShift.PShift_ID=MPI_WC.PShift_ID " & _
                                           " Left Join WC_List_Item On MPI_WC.WC_ID=WC_List_Item.WC_ID " & _
                                           " Where datediff(day,mpi_date,getdate())=-1 and MPI_WC.Bu_ID=" & ERP_RALDATEC.theBu.ID & " And MPI_WC.Deleted =0 And MPI_WC.PShift_ID=1 " & _
                                           " And P_WC.WC_ID In (" & cmd & ") " & _
                                           " Order By Wc_List_Item.LID, WC_List_Item.List_No,MPI_WC.Shift_No ", True)

        For i As Integer = 0 To dt.Rows.Count - 1
            Dim m As New t_MPI_WC(dt.Rows(i))
            m.objWC_ID = New t_P_WC(dt.Rows(i))
            m.objPShift_ID = New t_PShift(dt.Rows(i))
            If Me.MWS.ContainsKey(m.IDValue) = False Then
                Me.Append_New_MW(m)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves every pending row, then opens the scan-out dialog with the same row objects, then
    ''' drops from NewIssList the rows whose 签收 flag is True.
    ''' </summary>
    Private Sub rbNewIss_Click(sender As Object, e As EventArgs) Handles rbNewIss.Click
        Save_Iss()
        For Each drSaved As DataRow In Me.NewIssList
            ' Save_Iss stops at the first failure, so a row that is still without an MIS_ID means
            ' the save did not complete; the dialog is skipped and the list is left as it is.
            If DC.Isnull(drSaved("MIS_ID"), 0) = 0 Then
                Exit Sub
            End If
        Next
        Dim f As New frmPartScanOut(Me.NewIssList)
        f.StartPosition = FormStartPosition.CenterParent
        f.ShowDialog()

        Dim DRS As New List(Of DataRow)
        For i As Integer = 0 To Me.NewIssList.Count - 1
            Dim dr As DataRow = NewIssList(i)
            ' The dialog receives the very DataRow objects held in NewIssList, so any 签收 value it
            ' sets is visible here. Signed rows leave this list but remain in their tab's dtISS
            ' table.
            If DC.Isnull(dr("签收"), False) = True Then
                DRS.Add(dr)
            End If

        Next
        ' Removal is a separate pass for the same index-shift reason as in cdpMW_Closed.
        For i As Integer = 0 To DRS.Count - 1
            Try
                NewIssList.Remove(DRS(i))

            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Writes each pending row to the database. A row with no MIS_ID gets an account entry in its
    ''' work centre's account table, a new issue sheet and a new issue detail, and the new IDs are
    ''' written back into the row. A row that already has an MIS_ID only updates the sheet and the
    ''' detail. The first exception shows a message and stops the loop, leaving earlier rows saved
    ''' and later rows untouched.
    ''' </summary>
    Private Sub Save_Iss()
        For i As Integer = 0 To NewIssList.Count - 1
            Dim dr As DataRow = NewIssList(i)

            Dim MPIWCID As Int64 = dr("MPIWC_ID")
            ' This local MW hides the form field. Each row is saved against the plan named by its
            ' own MPIWC_ID, not the selected tab, so rows gathered from several tabs save
            ' correctly.
            Dim MW As New t_MPI_WC(MPIWCID)
            Dim MIS As t_MPIWC_ISS_Sheet = Me.Get_Iss_Sheet(MW, dr)
            Dim mi As t_MPIWC_ISS = Me.Get_Iss_Data(MW, dr)
            Try
                If MIS.IDValue = 0 Then
                    ' The value list is positional against the column list. Ac_Entity receives the
                    ' plan ID and Ac_Entity_Name receives the 生产线 text, and the account table name
                    ' comes from the work centre's t_p_wc_ac record.
                    DC.Insert(New t_p_wc_ac(MW.f_WC_ID).f_Ac_Table, _
                              "Ac_Date," & vbTab & "Ac_IO," & vbTab & "Ac_Title_ID," & vbTab & "Ac_Quantity," & vbTab & "Item_ID," & vbTab & "IV_ID," & vbTab & "LotID,ACLotNo, Ac_Entity," & vbTab & "Ac_Entity_Name," & vbTab & "Ac_Unit,Recorder,Description, " & vbTab & "MPIWC_ID,WC_ID", _
                              dr("投料时刻"), 1, 3606, dr("数量"), dr("ITEM_ID"), dr("IV_ID"), dr("LotID"), dr("批次"), MPIWCID, dr("生产线"), dr("单位"), ERP_RALDATEC.theRole.HR_ID, "来源仓库2", dr("MPIWC_ID"), dr("WC_ID") _
                              , "AC_ID")
                    ' The sheet has to be inserted first, because its new IDValue becomes the
                    ' detail's f_MIS_ID before the detail is inserted.
                    MIS.Insert()
                    mi.f_MIS_ID = MIS.IDValue
                    mi.Insert()
                    ' Writing MIS_ID and MI_ID back makes the next Save_Iss take the Update
                    ' branch, and lets the check in rbNewIss_Click pass.
                    dr("MIS_ID") = MIS.IDValue
                    dr("MI_ID") = mi.f_MI_ID
                Else
                    MIS.Update()
                    mi.Update()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "选择投料")
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Builds a sheet object from the row and the plan. A null MIS_ID becomes 0, which is the value
    ''' Save_Iss tests to choose insert over update. f_Accepted is set to False and the issuer is
    ''' the current role.
    ''' </summary>
    Private Function Get_Iss_Sheet(MW As t_MPI_WC, dr As DataRow) As t_MPIWC_ISS_Sheet
        Dim MIS As New t_MPIWC_ISS_Sheet
        With MIS
            .f_MIS_ID = DC.Isnull(dr("MIS_ID"), 0)
            .f_Bu_ID = MW.f_Bu_ID
            .f_WC_ID = MW.f_WC_ID
            .f_MPIWC_ID = MW.IDValue
            .f_ISS_Moment = dr("投料时刻")
            .f_Accepted = False
            .f_Issuer = ERP_RALDATEC.theRole.HR_ID
            .f_Issuer_name = ERP_RALDATEC.theRole.HR_Name
        End With
        Return MIS
    End Function

    ''' <summary>
    ''' Builds the detail object for a row. The IDs default to 0 when null, so an unsaved row yields
    ''' a detail that Save_Iss inserts.
    ''' </summary>
    Private Function Get_Iss_Data(MW As t_MPI_WC, dr As DataRow) As t_MPIWC_ISS
        Dim ID As New t_MPIWC_ISS

        With ID
            .f_MIS_ID = DC.Isnull(dr("MIS_ID"), 0)
            .f_MI_ID = DC.Isnull(dr("MI_ID"), 0)
            .f_Bu_ID = MW.f_Bu_ID
            .f_WC_ID = MW.f_WC_ID
            .f_MPIWC_ID = MW.IDValue
            .f_Item_ID = dr("Item_ID")
            .f_IV_ID = dr("IV_ID")
            .f_LotID = dr("LotID")
            .f_LotNo = dr("批次")
            .f_Ist_ID = dr("Ist_ID")
            .f_Sub_Ist_ID = dr("Sub_Ist_ID")
            .f_Qty = dr("数量")
            .f_ISS_Moment = dr("投料时刻")
            .f_Accepted = False
        End With
        ' The unit comes from the item record loaded by ID, not from the row's 单位 column.
        ID.f_Unit = New t_Item(ID.f_Item_ID).f_Item_Unit
        ID.f_Issuer = ERP_RALDATEC.theRole.HR_ID
        ID.f_Issuer_name = ERP_RALDATEC.theRole.HR_Name

        ID.f_SMLI_ID = dr("SMLI_ID")
        ID.f_SMM_ID = dr("SMM_ID")
        ID.f_SMT_ID = dr("SMT_ID")

        ' No and 包装形式 fall back to 0 when null; an old-inventory row from Process_OldInv_Load
        ' carries an empty 包装形式 instead.
        ID.f_No = DC.Isnull(dr("No"), 0)
        ID.f_Box_Name = DC.Isnull(dr("包装形式"), 0)

        Return ID
    End Function

    ''' <summary>
    ''' When a plan tab is selected, MW and ucMWISS are pointed at its control and its text box gets
    ''' focus, ready for the next scan. Selecting a fixed page leaves both fields pointing at the
    ''' last plan tab.
    ''' </summary>
    Private Sub cdtMPIWC_SelectedTabChanged(sender As Object, e As EventArgs) Handles cdtMPIWC.SelectedTabChanged
        If Not cdtMPIWC.SelectedTab Is Nothing Then
            If Not cdtMPIWC.SelectedTab.Tag Is Nothing AndAlso TypeOf cdtMPIWC.SelectedTab.Tag Is t_MPI_WC Then
                ' Append_New_MW adds exactly one control to each plan tab, so Controls(0) is that
                ' tab's ucMPIWC_Iss.
                Dim uc As ucMPIWC_Iss = cdtMPIWC.SelectedTab.Controls(0)
                Me.MW = uc.MW
                Me.ucMWISS = uc
                uc.txtBox_Focus()
            End If

        End If
    End Sub

    Private Sub rbQueryInv_Click(sender As Object, e As EventArgs) Handles rbQueryInv.Click
        ' Binds the business unit's part inventory, hides and formats its columns, then numbers
        ' the rows with Mark_No.
        Me.fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv
        C1_Common.CCommon.cfg_Hide_Columns(fgInv, "Bu_ID,业务,IV_ID", False)
        C1_Common.CCommon.cfg_AutoSize_Columns(fgInv, "Item_ID,版本", 0)
        C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存,日均用量", "###,###,###,###,###,##0.####")
        C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存可用天数", "N0")

        Mark_No()
    End Sub

    Private Sub rbQueryInvInHand_Click(sender As Object, e As EventArgs) Handles rbQueryInvInHand.Click
        ' Same layout for the inventory returned by Get_Part_Inv_TodayTomorrow.
        Me.fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv_TodayTomorrow
        C1_Common.CCommon.cfg_Hide_Columns(fgInv, "IV_ID", False)
        C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")
        C1_Common.CCommon.cfg_AutoSize_Columns(fgInv, "Item_ID,版本,库存,新包装库存,旧包装库存", 0)
        Mark_No()
    End Sub

    ''' <summary>
    ''' Writes a running number into column 0, starting from grid row 1 so that row 0 keeps its
    ''' header; three data rows get 1, 2 and 3.
    ''' </summary>
    Sub Mark_No()
        For i As Integer = 1 To fgInv.Rows.Count - 1
            fgInv(i, 0) = i
        Next
    End Sub

    Private Sub rbQueryInvInHand_MPI_Click(sender As Object, e As EventArgs) Handles rbQueryInvInHand_MPI.Click
        ' Uses whichever plan MW last referred to, which may belong to a tab other than the one
        ' currently shown.
        If Not MW Is Nothing Then
            Me.fgInv.DataSource = ERP_RALDATEC.theBu.Get_Part_Inv_MPIWC(MW)
            C1_Common.CCommon.cfg_Hide_Columns(fgInv, "IV_ID", False)
            C1_Common.CCommon.cfg_Format_Columns(fgInv, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")
            C1_Common.CCommon.cfg_AutoSize_Columns(fgInv, "Item_ID,版本,库存,新包装库存,旧包装库存", 0)
            Mark_No()
        End If
    End Sub

    Private Sub fgInv_SelChange(sender As Object, e As EventArgs) Handles fgInv.SelChange

    End Sub

    ''' <summary>
    ''' On entering an inventory row with IV_ID above 0, loads the lot-level book, the lot detail
    ''' and the box detail for that version. It then compares the lot total of 新包装库存 with the box
    ''' total of 剩余数 and appends " X" to the panel caption when they differ; for example, 120
    ''' against 100 shows "新包装明细 X".
    ''' </summary>
    Private Sub fgInv_EnterCell(sender As Object, e As EventArgs) Handles fgInv.EnterCell
        Dim IV_ID As Int32 = C1_Common.CCommon.Get_Current_Row_ID(fgInv, "IV_ID")
        Dim Item_ID As Int32 = C1_Common.CCommon.Get_Current_Row_ID(fgInv, "Item_ID")

        If IV_ID > 0 Then
            ' Takes the first active book of type Inv_Good_Item_Lot that the business unit
            ' returns.
            Me.fgInvBasic.DataSource = ERP_RALDATEC.theBu.Get_Ac_Books_byType_Active(Ac_Book_Type.Inv_Good_Item_Lot)(0).DB_Get_Inv_Good_Item_Lot(Item_ID)
            C1_Common.CCommon.cfg_Format_Columns(fgInvBasic, "库存", "###,###,###,###,###,##0.####")
            Dim dti As DataTable = ERP_RALDATEC.theBu.Get_Part_Inv_IV_ID(IV_ID)
            Me.fgInvLot.DataSource = dti
            C1_Common.CCommon.cfg_Hide_Columns(fgInvLot, "ASI_ID,Ist_ID,Sub_Ist_ID,IV_ID,LotID,Item_ID,Item,Item_Name,规格", False)
            C1_Common.CCommon.cfg_AutoSize_Columns(fgInvLot, "版本,单元,库存,新包装库存,旧包装库存,入库日期,已打印", 0)
            C1_Common.CCommon.cfg_Format_Columns(fgInvLot, "库存,新包装库存,旧包装库存", "###,###,###,###,###,##0.####")

            Dim dtB As DataTable = ERP_RALDATEC.theBu.Part_Box_Definition.dtLoad_Inv_IV(IV_ID)
            Me.fgInvBox.DataSource = dtB
            C1_Common.CCommon.cfg_Format_Columns(fgInvBox, "原始数,剩余数", "###,###,###,###,###,##0.####")
            C1_Common.CCommon.cfg_Hide_Columns(fgInvBox, "Ist_ID,Sub_Ist_ID,SMLI_ID,SMM_ID,SMT_ID,LotID", False)
            fgInvBox.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            ' Merged ranges from the previously shown version are cleared before the LotID column
            ' is merged again for the new data.
            fgInvBox.MergedRanges.Clear()
            C1_Common.CCommon.MergeCol(fgInvBox, 1, "LotID", "入库日期,入库批次")
            ' Compute returns DBNull for an empty table, so Isnull turns an empty sum into 0; two
            ' empty tables therefore count as matching.
            Dim N As Decimal = DC.Isnull(dti.Compute("Sum(新包装库存)", ""), 0)
            Dim M As Decimal = DC.Isnull(dtB.Compute("Sum(剩余数)", ""), 0)
            If N = M Then
                Me.Panel_Item_Inv_New.Text = "新包装明细"
            Else
                Me.Panel_Item_Inv_New.Text = "新包装明细 X"
            End If


        End If
    End Sub

    Private Sub crRealIss_SelectedTabChanged(sender As Object, e As EventArgs) Handles crRealIss.SelectedTabChanged
        ' Selecting the inventory ribbon tab also brings the cdpOldInv docking page forward.
        If Equals(crRealIss.SelectedTab, rtInv) Then
            cdtMPIWC.SelectedTab = cdpOldInv
        End If
    End Sub

    ''' <summary>
    ''' When exactly one LotID is selected, prints a label for that lot alone, and only if its 旧包装库存
    ''' is above 0 and it has no 新包装库存. With zero or several lots selected, the whole lot table goes
    ''' to the label form.
    ''' </summary>
    Private Sub rbPrintLabelLot_Click(sender As Object, e As EventArgs) Handles rbPrintLabelLot.Click
        Dim LL As List(Of Long) = C1_Common.CCommon.cfg_Get_Selected_ID_List(fgInvLot, "LotID")
        If LL.Count = 1 Then

            Dim Row As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(Me.fgInvLot)
            If Not Row Is Nothing Then
                Dim IV_ID As Int32 = Row("IV_ID")
                Dim LotID As Long = Row("LotID")
                Dim Ist_ID As Int32 = Row("Ist_ID")
                Dim Sub_Ist_ID As Int32 = Row("Sub_Ist_ID")
                Dim Qty As Decimal = Row("旧包装库存")
                If Qty > 0D Then
                    If CDec(DC.Isnull(Row("新包装库存"), 0)) > 0 Then
                        MsgBox("存在新包装库存，不可打印旧包装标签，必须以新包装标签出库。")
                    Else
                        Dim f As New ERP.frmPrintLotLabel(Ist_ID, Sub_Ist_ID, IV_ID, LotID, Qty)
                        f.ShowDialog()
                    End If
                End If
            End If


        Else
            Dim dt As DataTable = Me.fgInvLot.DataSource
            Dim f As New ERP.frmPrintLotLabel(dt)
            f.ShowDialog()
        End If

    End Sub

    Private Sub rbExportLotToExcel_Click(sender As Object, e As EventArgs) Handles rbExportLotToExcel.Click
        ' Sizing rows and columns first means the AsDisplayed export carries the on-screen widths
        ' and the fixed cells.
        fgInv.AutoSizeCols()
        fgInv.AutoSizeRows()
        C1_Common.CCommon.ExportExcel(fgInv, "物料批次核查", C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or C1.Win.C1FlexGrid.FileFlags.AsDisplayed)
    End Sub

    Private Sub cdpNeed_Closing(sender As Object, e As CancelEventArgs) Handles cdpNeed.Closing
        ' Cancelling Closing keeps this fixed page open.
        e.Cancel = True
    End Sub

    Private Sub cdpOldInv_Closing(sender As Object, e As CancelEventArgs) Handles cdpOldInv.Closing
        ' Cancelling Closing keeps this fixed page open.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Collects a barcode typed as keystrokes ending with a carriage return; "ABC" followed by
    ''' Enter calls Process_Input_Load("ABC"). Keys pressed while no plan tab is selected, or before
    ''' MW and ucMWISS are set, are not buffered.
    ''' </summary>
    Private Sub frmRealIssuanceV2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        If IsSelectedTabPage_MW() AndAlso Not Me.MW Is Nothing AndAlso Not Me.ucMWISS Is Nothing Then
            If e.KeyChar = ControlChars.Cr Then
                Process_Input_Load(Scan)
                Scan = ""
            Else
                Scan &= e.KeyChar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tells whether the selected docking page is a plan tab by testing for a t_MPI_WC in its Tag,
    ''' the same test the close handlers use.
    ''' </summary>
    Private Function IsSelectedTabPage_MW() As Boolean
        If cdtMPIWC Is Nothing Then Return False
        If cdtMPIWC.SelectedTab Is Nothing Then Return False
        If cdtMPIWC.SelectedTab.Tag Is Nothing Then Return False
        If Not TypeOf cdtMPIWC.SelectedTab.Tag Is t_MPI_WC Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Tries four label decoders on the same text and passes every non-Nothing result to its
    ''' handler. When more than one decoder matches, each handler runs and each may add its own row.
    ''' </summary>
    Private Sub Process_Input_Load(X As String)
        Dim MI As t_Supplier_Manu_Lot_Item = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim MM As t_Supplier_Manu_Middle_Box = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim MT As t_Supplier_Manu_Top_Box = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim OV As t_Account_Storage_Part2_Inv = RaldatecBarcode.Decode_Old_Inv_VC(X)


        If MI Is Nothing And MM Is Nothing And MT Is Nothing And OV Is Nothing Then
            Exit Sub
        End If
        If Not MI Is Nothing Then
            Process_Mi_Load(MI)
        End If
        If Not MM Is Nothing Then
            Process_MM_Load(MM)
        End If
        If Not MT Is Nothing Then
            Process_MT_Load(MT)
        End If
        If Not OV Is Nothing Then
            Process_OldInv_Load(OV)
        End If

    End Sub

    ''' <summary>
    ''' Fills the columns common to every scanned row from the form's MW, the item, the version and
    ''' the current role. The timestamp comes from DC.Get_Db_Now_ByLocal, and 签收 starts as False so
    ''' that rbNewIss_Click keeps the row pending.
    ''' </summary>
    Private Sub Fill_New_Iss_Common(dr As DataRow, Item As t_Item, IV As t_Item_Version)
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
        dr("投料时刻") = DC.Get_Db_Now_ByLocal
        dr("签收") = False
    End Sub

    ''' <summary>
    ''' Adds a basic package row after four checks in turn: the label exists, the item passes
    ''' Check_Iss_Item, the package is not already in this tab's dtISS, and the box has stock
    ''' information. SMT_ID and SMM_ID are set to 0, and 数量 and MaxInv both take the box's remaining
    ''' quantity.
    ''' </summary>
    Private Sub Process_Mi_Load(Li As t_Supplier_Manu_Lot_Item)

        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Not Check_Iss_Item(Li.objItem_ID) Then
            Exit Sub
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        '此包装是否已列入
        If dt.Select("SMLI_ID=" & Li.f_SMLI_ID).Length > 0 Then
            Try
                C1_Common.CCommon.cfg_Locate_Row(ucMWISS.theFG, "SMLI_ID", Li.f_SML_ID)
            Catch ex As Exception

            End Try


            Exit Sub
        End If

        Dim Box As t_Bu_Part_Box_Basic = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(Li)
        If Box Is Nothing Then
            '库存更新时，有些包装已经投入使用，已从可用的明细库存中撤销。
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub
        End If
        Dim DR As DataRow = dt.NewRow
        Fill_New_Iss_Common(DR, Li.objItem_ID, Li.objIV_ID)

        DR("包装形式") = Li.f_Box_Name
        DR("SMT_ID") = 0
        DR("SMM_ID") = 0
        DR("SMLI_ID") = Li.f_SMLI_ID
        DR("LotID") = Li.f_LotID
        DR("批次") = Li.f_ManuLot
        DR("No") = Li.f_No
        DR("数量") = Box.f_Left_Qty
        DR("Ist_ID") = Box.f_Ist_ID
        DR("Sub_Ist_ID") = Box.f_Sub_Ist_ID
        ' MaxInv is the upper bound that rbEditQty_Click enforces when the quantity is edited
        ' later.
        DR("MaxInv") = Box.f_Left_Qty

        dt.Rows.Add(DR)

        Me.NewIssList.Add(DR)
    End Sub

    ''' <summary>
    ''' 检查物品时候是成品，如果是成品，类形是否需求物品，如果是，是否投料计划中存在物品
    ''' </summary>
    ''' <param name="Item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check_Iss_Item(Item As t_Item) As Boolean
        ' Only items whose type is 生产物料 are checked against the BOM of the selected plan; items of
        ' any other type pass without a check.
        If Item.f_Item_Type_ID = Item_Type.生产物料 AndAlso Not MW.Check_Bom_Have_Item(Item) Then '检查投料计划中是否存在此物料
            MsgBox("当前产品的投料单不含所选择的产品。", MsgBoxStyle.Critical, "选择投料")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same sequence as Process_Mi_Load for a middle box keyed by SMM_ID. A duplicate exits without
    ''' moving the grid, and the row carries 0 for SMT_ID and SMLI_ID.
    ''' </summary>
    Private Sub Process_MM_Load(LM As t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Not Check_Iss_Item(LM.objItem_ID) Then
            Exit Sub
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        '此包装是否已列入
        If dt.Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            Exit Sub
        End If

        Dim Box As t_Bu_Part_Box_Middle = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(LM)
        If Box Is Nothing Then
            '库存更新时，有些包装已经投入使用，已从可用的明细库存中撤销。
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub
        End If
        Dim DR As DataRow = dt.NewRow
        Fill_New_Iss_Common(DR, LM.objItem_ID, LM.objIV_ID)

        DR("包装形式") = LM.f_Box_Name
        DR("SMT_ID") = 0
        DR("SMM_ID") = LM.f_SMM_ID
        DR("SMLI_ID") = 0
        DR("LotID") = LM.f_LotID
        DR("批次") = LM.f_ManuLot
        DR("No") = LM.f_No
        DR("数量") = Box.f_Left_Qty
        DR("Ist_ID") = Box.f_Ist_ID
        DR("Sub_Ist_ID") = Box.f_Sub_Ist_ID
        DR("MaxInv") = Box.f_Left_Qty

        dt.Rows.Add(DR)

        Me.NewIssList.Add(DR)
    End Sub

    ''' <summary>
    ''' Same sequence for a top box keyed by SMT_ID, with 0 for SMM_ID and SMLI_ID.
    ''' </summary>
    Private Sub Process_MT_Load(LT As t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Err_Box_Inv_Not_In_Stock), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Not Check_Iss_Item(LT.objItem_ID) Then
            Exit Sub
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        '此包装是否已列入
        If dt.Select("SMT_ID=" & LT.f_SMT_ID).Length > 0 Then
            Exit Sub
        End If

        Dim Box As t_Bu_Part_Box_Top = ERP_RALDATEC.theBu.Part_Box_Definition.Get_Box_Inv_Info(LT)
        If Box Is Nothing Then
            '库存更新时，有些包装已经投入使用，已从可用的明细库存中撤销。
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub
        End If

        Dim DR As DataRow = dt.NewRow
        Fill_New_Iss_Common(DR, LT.objItem_ID, LT.objIV_ID)

        DR("包装形式") = LT.f_Box_Name
        DR("SMT_ID") = LT.f_SMT_ID
        DR("SMM_ID") = 0
        DR("SMLI_ID") = 0
        DR("LotID") = LT.f_LotID
        DR("批次") = LT.f_ManuLot
        DR("No") = LT.f_No
        DR("数量") = Box.f_Left_Qty
        DR("Ist_ID") = Box.f_Ist_ID
        DR("Sub_Ist_ID") = Box.f_Sub_Ist_ID
        DR("MaxInv") = Box.f_Left_Qty

        dt.Rows.Add(DR)
        Me.NewIssList.Add(DR)

    End Sub

    ''' <summary>
    ''' Adds a row for an old-inventory label. There is no label-existence or duplicate check here,
    ''' and every box ID is set to 0.
    ''' </summary>
    Public Sub Process_OldInv_Load(V As t_Account_Storage_Part2_Inv)
        Dim IV As New t_Item_Version(V.f_IV_ID)
        Dim Item As New t_Item(IV.f_Item_ID)
        Dim L As New t_Lot(V.f_LotID)

        If Not Check_Iss_Item(Item) Then
            Exit Sub
        End If

        Dim dt As DataTable = ucMWISS.dtISS
        Dim DR As DataRow = dt.NewRow
        Fill_New_Iss_Common(DR, Item, IV)

        Dim TVQty As Decimal = t_Account_Storage_Part2_Inv.Get_Ist_Lot_Inv(ERP_RALDATEC.theBu.Storage_Part2_Definition, V)
        ' The quantity is the smaller of the label quantity and the stock at that location, while
        ' MaxInv is the location stock. A label of 50 with 30 in stock gives 数量 30 and MaxInv 30;
        ' a label of 20 gives 数量 20, and the user can raise it to 30.
        Dim Q As Decimal = Math.Min(TVQty, V.f_Qty)

        DR("包装形式") = ""
        DR("SMT_ID") = 0
        DR("SMM_ID") = 0
        DR("SMLI_ID") = 0
        DR("LotID") = L.IDValue
        DR("批次") = L.f_LotNo
        DR("No") = 0
        DR("数量") = Q
        DR("Ist_ID") = V.f_IST_ID
        DR("Sub_Ist_ID") = V.f_Sub_IST_ID
        DR("MaxInv") = TVQty


        dt.Rows.Add(DR)

        Me.NewIssList.Add(DR)
    End Sub


    ''' <summary>
    ''' Edits the quantity of the current row in the selected tab, falling back to the first data
    ''' row when no row is current. Middle-box rows and signed rows are refused.
    ''' </summary>
    Private Sub rbEditQty_Click(sender As Object, e As EventArgs) Handles rbEditQty.Click
        If IsSelectedTabPage_MW() Then
            Dim R As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(ucMWISS.theFG)
            If R Is Nothing Then
                If ucMWISS.theFG.Rows.Count <= ucMWISS.theFG.Rows.Fixed Then
                    Exit Sub
                Else
                    ucMWISS.theFG.Row = ucMWISS.theFG.Rows.Fixed
                    R = C1_Common.CCommon.Get_Current_Row(ucMWISS.theFG)
                    If R Is Nothing Then
                        Exit Sub
                    End If
                End If
            End If

            If CLng(DC.Isnull(R("SMM_ID"), 0)) > 0 Then
                MsgBox("中包装出库，不可修改数量，因无法选择内部包装。")
                Exit Sub
            End If

            If R("签收") = True Then
                MsgBox("已发物料不可修改数量。")
                Exit Sub
            End If

            Dim q As Decimal = R("数量")

            Dim f As New ERP.frmInputNumberBig(CStr(q))
            f.StartPosition = FormStartPosition.CenterScreen
            If f.ShowDialog() = DialogResult.OK Then
                ' A non-numeric entry is dropped without a message. With MaxInv 30, an entry of 0
                ' is rejected, 25 is stored and 31 is rejected.
                If IsNumeric(f.Get_Input_Text) Then
                    Dim q1 As Decimal = CDec(f.Get_Input_Text)
                    Dim mx As Decimal = R("MaxInv")
                    If q1 <= 0 Then
                        MsgBox("输入数量(" & f.Get_Input_Text & ")必须大于0。", MsgBoxStyle.Critical, "选择投料")
                    ElseIf q1 <= mx Then
                        R("数量") = f.Get_Input_Text
                    Else
                        MsgBox("输入数量(" & f.Get_Input_Text & ")超出库存值(" & mx & ")。", MsgBoxStyle.Critical, "选择投料")
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub rbRemoveToIss_Click(sender As Object, e As EventArgs) Handles rbRemoveToIss.Click
        If IsSelectedTabPage_MW() Then
            Try
                ' Removes the row from the tab's control and from NewIssList together, so the two
                ' lists stay aligned; any exception is swallowed.
                Dim DR As DataRow = ucMWISS.Remove_Current_Row
                If Not DR Is Nothing Then
                    Me.NewIssList.Remove(DR)
                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Builds label objects for every selected box row; one row can add up to three objects (basic,
    ''' middle and top) when several of its IDs are above 0.
    ''' </summary>
    Private Sub rbReprintLabel_Click(sender As Object, e As EventArgs) Handles rbReprintLabel.Click
        Dim LL As New List(Of DataControl.BaseTable)
        If Not Me.fgInvBox.DataSource Is Nothing AndAlso Me.fgInvBox.Rows.Count <> 0 Then
            If Me.fgInvBox.Selection.TopRow <> -1 Then
                For I As Integer = Me.fgInvBox.Selection.TopRow To Me.fgInvBox.Selection.BottomRow
                    Dim R As C1.Win.C1FlexGrid.Row = Me.fgInvBox.Rows(I)
                    Dim SMLI_ID As Long = R("SMLI_ID")
                    Dim SMM_ID As Long = R("SMM_ID")
                    Dim SMT_ID As Long = R("SMT_ID")
                    If SMLI_ID > 0 Then
                        LL.Add(New t_Supplier_Manu_Lot_Item(SMLI_ID))
                    End If
                    If SMM_ID > 0 Then
                        LL.Add(New t_Supplier_Manu_Middle_Box(SMM_ID))
                    End If
                    If SMT_ID > 0 Then
                        LL.Add(New t_Supplier_Manu_Top_Box(SMT_ID))
                    End If
                    ' Because LL is checked inside the loop, the method exits only when no row up
                    ' to this one has produced a label; once any row has added one, later empty
                    ' rows are skipped.
                    If LL.Count = 0 Then
                        Exit Sub
                    End If
                Next
                Dim f As New Web_Supplier_Service.frmPrintExistBoxLabelList(LL)
                f.StartPosition = FormStartPosition.CenterParent
                f.ShowDialog()
            End If
        End If

    End Sub

    Private Sub rbAdjustNewPackageInv_Click(sender As Object, e As EventArgs) Handles rbAdjustNewPackageInv.Click
        Dim dtinvLot As DataTable = Me.fgInvLot.DataSource
        Dim dtBox As DataTable = Me.fgInvBox.DataSource
        AdjustNewPackageInv(dtinvLot, dtBox)

    End Sub

    ''' <summary>
    ''' 对指定库存的新旧包装批次库存校检
    ''' </summary>
    ''' <param name="dtinvLot"></param>
    ''' <param name="dtBox"></param>
    ''' <remarks></remarks>
    Sub AdjustNewPackageInv(dtinvLot As DataTable, dtBox As DataTable)
        ' First pass: each lot row with a negative 旧包装库存 has that amount boxed out; for example,
        ' -20 calls Box_Out with 20 for the lot. Second pass: each box row whose LotID is missing
        ' from the lot table has its whole 剩余数 boxed out. A box row with 剩余数 of 0 or less ends the
        ' second pass.
        For i As Integer = 0 To dtinvLot.Rows.Count - 1
            Dim LotID As Int64 = dtinvLot.Rows(i)("LotID")
            Dim TotalQty As Decimal = dtinvLot.Rows(i)("库存")
            Dim NewQty As Decimal = DC.Isnull(dtinvLot.Rows(i)("新包装库存"), 0)
            Dim OldQty As Decimal = DC.Isnull(dtinvLot.Rows(i)("旧包装库存"), 0)
            If OldQty < 0 Then
                Dim q As Decimal = -1 * OldQty
                If q > 0 Then

                    t_AcPart.Box_Out(ERP_RALDATEC.theBu, LotID, q)
                Else
                    Exit Sub
                End If
            End If
        Next
        For i As Integer = 0 To dtBox.Rows.Count - 1
            Dim LotID As Int64 = dtBox.Rows(i)("LotID")
            If Not DC.Find_In_Table_Exist(dtinvLot, "LotID", LotID) Then
                Dim q As Decimal = dtBox.Rows(i)("剩余数")
                If q > 0 Then
                    t_AcPart.Box_Out(ERP_RALDATEC.theBu, LotID, q)
                Else
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same two passes as AdjustNewPackageInv, except that the second pass matches on LotID, Ist_ID
    ''' and Sub_Ist_ID together. A box of a lot that the lot table holds only at another location
    ''' therefore counts as missing, and Box_Out is still called with the LotID alone.
    ''' </summary>
    Sub AdjustNewPackageInv_Ist(dtinvLot As DataTable, dtBox As DataTable)
        For i As Integer = 0 To dtinvLot.Rows.Count - 1
            Dim LotID As Int64 = dtinvLot.Rows(i)("LotID")
            Dim IST_ID As Int64 = dtinvLot.Rows(i)("Ist_ID")
            Dim Sub_IST_ID As Int64 = dtinvLot.Rows(i)("Sub_Ist_ID")
            Dim TotalQty As Decimal = dtinvLot.Rows(i)("库存")
            Dim NewQty As Decimal = DC.Isnull(dtinvLot.Rows(i)("新包装库存"), 0)
            Dim OldQty As Decimal = DC.Isnull(dtinvLot.Rows(i)("旧包装库存"), 0)
            If OldQty < 0 Then
                Dim q As Decimal = -1 * OldQty
                If q > 0 Then

                    t_AcPart.Box_Out(ERP_RALDATEC.theBu, LotID, q)
                Else
                    Exit Sub
                End If
            End If
        Next
        For i As Integer = 0 To dtBox.Rows.Count - 1
            Dim LotID As Int64 = dtBox.Rows(i)("LotID")
            Dim IST_ID As Int64 = dtBox.Rows(i)("Ist_ID")
            Dim Sub_IST_ID As Int64 = dtBox.Rows(i)("Sub_Ist_ID")
            If Not DC.Find_In_Table_Exist(dtinvLot, "LotID,Ist_ID,Sub_Ist_ID", LotID, IST_ID, Sub_IST_ID) Then
                Dim q As Decimal = dtBox.Rows(i)("剩余数")
                If q > 0 Then
                    t_AcPart.Box_Out(ERP_RALDATEC.theBu, LotID, q)
                Else
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub rbAdjustNewPackageInvIst_Click(sender As Object, e As EventArgs) Handles rbAdjustNewPackageInvIst.Click
        Dim dtinvLot As DataTable = Me.fgInvLot.DataSource
        Dim dtBox As DataTable = Me.fgInvBox.DataSource
        AdjustNewPackageInv_Ist(dtinvLot, dtBox)

    End Sub

    Private Sub rbAdjustNewPackageInv_All_Click(sender As Object, e As EventArgs) Handles rbAdjustNewPackageInv_All.Click
        ' Runs AdjustNewPackageInv for every version listed in fgInv, reloading its lot and box
        ' tables each time. The status text shows progress such as "3/40", and DoEvents lets the
        ' form repaint between versions. The loop stops at the first row whose IV_ID is 0 or less.
        Dim dtinv As DataTable = Me.fgInv.DataSource
        For i As Integer = 0 To dtinv.Rows.Count - 1
            tssStatus.Text = i + 1 & "/" & dtinv.Rows.Count
            Application.DoEvents()
            Dim IVID As Int32 = dtinv.Rows(i)("IV_ID")
            If IVID <= 0 Then
                Exit For
            End If

            Dim dtinvLot As DataTable = ERP_RALDATEC.theBu.Get_Part_Inv_IV_ID(IVID)
            Dim dtBox As DataTable = ERP_RALDATEC.theBu.Part_Box_Definition.dtLoad_Inv_IV(IVID)

            AdjustNewPackageInv(dtinvLot, dtBox)
        Next
    End Sub

    Private Sub fgInvLot_SelChange(sender As Object, e As EventArgs) Handles fgInvLot.SelChange
        Me.tssSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(Me.fgInvLot)
    End Sub

    Private Sub fgInvBox_SelChange(sender As Object, e As EventArgs) Handles fgInvBox.SelChange
        Me.tssSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(Me.fgInvBox)
    End Sub

    ''' <summary>
    ''' Gathers, without duplicates, the version IDs found by three checks and lists their items in
    ''' fgInv. The first check finds box-table rows whose location, version and box quantity have no
    ''' exact match in the old/new inventory table.
    ''' </summary>
    Private Sub rbErrItem_Click(sender As Object, e As EventArgs) Handles rbErrItem.Click
        Dim dtOldNew As DataTable = ERP_RALDATEC.theBu.Get_Part_Inv_Old_New()
        Dim dtAll As DataTable = ERP_RALDATEC.theBu.Part_Box_Definition.dtLoad_Inv_All()
        Dim IVLIST As New List(Of Long)
        For i As Integer = 0 To dtAll.Rows.Count - 1

            Dim IST_ID As Int64 = dtAll.Rows(i)("Ist_ID")
            Dim Sub_IST_ID As Int64 = dtAll.Rows(i)("Sub_Ist_ID")
            Dim IV_ID As Int64 = dtAll.Rows(i)("IV_ID")
            Dim NewInv As Decimal = dtAll.Rows(i)("盒装库存")

            If Not DC.Find_In_Table_Exist(dtOldNew, "Ist_ID,Sub_Ist_ID,IV_ID,新包装库存", IST_ID, Sub_IST_ID, IV_ID, NewInv) Then
                If Not IVLIST.Contains(IV_ID) Then
                    IVLIST.Add(IV_ID)
                End If
            End If
        Next
        '名义库存信息有误。
        Dim NV As t_Account_Storage_Part2_Definition = ERP_RALDATEC.theBu.Storage_Part2_Definition
        Dim OV As t_Account_Storage_Part_Definition = ERP_RALDATEC.theBu.Storage_Part_Definition
        Dim SqlV As String = "Select IV_ID,Ist_ID,LotID, sum(qty) As q From " & NV.f_Table_Storage_Inv & " As V Group By IV_ID,Ist_ID,LotID "
        Dim SqlO As String = "Select IV_ID,Ist_ID,LotID, sum(qty) As q From " & OV.f_Table_Storage_Inv & " As V Group By IV_ID,Ist_ID,LotID "
        ' Compares per-lot, per-location totals between the Part2 and Part inventory tables. Where
        ' a.q <> b.q is not true when either side is NULL, so this keeps only groups present on
        ' both sides with different totals.
        Dim dtVQ As DataTable = DC.GetTable("Select Distinct Isnull(a.IV_ID,b.IV_ID) as iv_ID From (" & SqlV & ") As a " & _
                                            " Full Outer Join (" & SqlO & ") As b On a.IV_ID=b.IV_ID and a.ist_ID=b.ist_ID and a.lotid=b.lotid " & _
                                            " Where a.q <> b.q ", True)
        For i As Integer = 0 To dtVQ.Rows.Count - 1
            Dim IV_ID As Int64 = dtVQ.Rows(i)("IV_ID")
            If Not IVLIST.Contains(IV_ID) Then
                IVLIST.Add(IV_ID)
            End If
        Next
        '名义库存
        Dim Sql As String = "Select IV_ID,Ist_ID,LotID From " & NV.f_Table_Storage_Inv & " As V Group By IV_ID,Ist_ID,LotID" & vbNewLine & _
                                                    "except" & vbNewLine & _
                                                    "Select IV_ID,Ist_ID,LotID From " & OV.f_Table_Storage_Inv & " As V Group By IV_ID,Ist_ID,LotID " & vbNewLine
        Dim dt As DataTable = DC.GetTable("Select Distinct IV_ID From (" & Sql & ") As m ", True)
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim IV_ID As Int64 = dt.Rows(i)("IV_ID")
            If Not IVLIST.Contains(IV_ID) Then
                IVLIST.Add(IV_ID)
            End If
        Next
        ' Loads the item and version details of every collected ID into fgInv, replacing whatever
        ' the grid showed before.
        Dim dtSearch As DataTable = DC.GetTable("Select Item.Item_ID,Item_Version.IV_ID,Item.Item,Item.Item_Name, Item_Version.Item_Version" & _
                                           " from Item Inner Join Item_Version On Item.Item_ID=Item_Version.Item_ID " & _
                                           " Where Item_Version.IV_ID in (" & DC.LinkUpString(IVLIST) & ") ", True)
        Me.fgInv.DataSource = dtSearch
    End Sub

    ''' <summary>
    ''' 更换托盘的新定位
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rbBoxNewIst_Click(sender As Object, e As EventArgs) Handles rbBoxNewIst.Click
        ' Runs only when the current role's HR_ID is 249. It asks for a sub-location ID and, if
        ' that record exists, moves each selected box row there, taking Ist_ID from the
        ' sub-location record. A basic box updates its own row, while a top box updates the basic,
        ' middle and top tables for every row sharing that SMT_ID.
        If ERP_RALDATEC.theRole.HR_ID = 249 Then
            Dim R As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(Me.fgInvBox)
            Dim L As List(Of C1.Win.C1FlexGrid.Row) = C1_Common.CCommon.cfg_Get_Selected_Rows(Me.fgInvBox)
            If Not R Is Nothing Then
                Dim NE As String = InputBox("输入新单元ID")
                If IsNumeric(NE) Then
                    Dim ID As Int64 = NE
                    Dim [IS] As New t_Item_Storage_Sub
                    If [IS].IDExistAndFill(ID) Then
                        With ERP_RALDATEC.theBu.Part_Box_Definition
                            For i As Integer = 0 To L.Count - 1
                                R = L(i)
                                If DC.Isnull(R("SMLI_ID"), 0) > 0 Then
                                    Dim SMLI_ID As Int64 = R("SMLI_ID")
                                    DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Basic & " Set Ist_ID=" & [IS].f_Ist_ID & ", Sub_Ist_ID=" & ID & " Where SMLI_ID=" & SMLI_ID)
                                End If
                                If DC.Isnull(R("SMT_ID"), 0) > 0 Then
                                    Dim SMT_ID As Int64 = R("SMT_ID")
                                    DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Basic & " Set Ist_ID=" & [IS].f_Ist_ID & ", Sub_Ist_ID=" & ID & " Where SMT_ID=" & SMT_ID)
                                    DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Middle & " Set Ist_ID=" & [IS].f_Ist_ID & ", Sub_Ist_ID=" & ID & " Where SMT_ID=" & SMT_ID)
                                    DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Top & " Set Ist_ID=" & [IS].f_Ist_ID & ", Sub_Ist_ID=" & ID & " Where SMT_ID=" & SMT_ID)
                                End If
                            Next
                        End With
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs only for HR_ID 249. It copies the location of the selected lot row onto the selected
    ''' box row, and only when both rows have the same LotID, with the same basic or top-box table
    ''' updates as rbBoxNewIst_Click.
    ''' </summary>
    Private Sub rbBoxNewIstCopy_Click(sender As Object, e As EventArgs) Handles rbBoxNewIstCopy.Click
        If ERP_RALDATEC.theRole.HR_ID = 249 Then
            Dim R As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(Me.fgInvBox)
            Dim RInv As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(Me.fgInvLot)
            If Not R Is Nothing And Not RInv Is Nothing Then

                Dim LotIDInvBox As Int64 = R("LotID")
                Dim LotIDLot As Int64 = RInv("LotID")
                If LotIDInvBox = LotIDLot Then
                    Dim IST As Int64 = RInv("Ist_ID")
                    Dim SUB_ID As Int64 = RInv("Sub_Ist_ID")

                    If New t_Item_Storage_Sub().IDExistAndFill(SUB_ID) Then
                        With ERP_RALDATEC.theBu.Part_Box_Definition
                            If DC.Isnull(R("SMLI_ID"), 0) > 0 Then
                                Dim SMLI_ID As Int64 = R("SMLI_ID")
                                DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Basic & " Set Ist_ID=" & IST & ", Sub_Ist_ID=" & SUB_ID & " Where SMLI_ID=" & SMLI_ID)
                            End If
                            If DC.Isnull(R("SMT_ID"), 0) > 0 Then
                                Dim SMT_ID As Int64 = R("SMT_ID")
                                DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Basic & " Set Ist_ID=" & IST & ", Sub_Ist_ID=" & SUB_ID & " Where SMT_ID=" & SMT_ID)
                                DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Middle & " Set Ist_ID=" & IST & ", Sub_Ist_ID=" & SUB_ID & " Where SMT_ID=" & SMT_ID)
                                DC.ExecuteNonQuery("Update " & .f_Bu_Part_Box_Top & " Set Ist_ID=" & IST & ", Sub_Ist_ID=" & SUB_ID & " Where SMT_ID=" & SMT_ID)
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RibbonButton3_Click(sender As Object, e As EventArgs) Handles RibbonButton3.Click
        ' Runs only for HR_ID 249 and deletes the Part2 inventory row whose ASI_ID is selected in
        ' fgInvLot.
        If ERP_RALDATEC.theRole.HR_ID = 249 Then
            Dim ASI As Int64 = C1_Common.CCommon.Get_Current_Row_ID(fgInvLot, "ASI_ID")
            If ASI > 0 Then
                Dim NV As t_Account_Storage_Part2_Definition = ERP_RALDATEC.theBu.Storage_Part2_Definition
                DC.ExecuteNonQuery("Delete From [" & NV.f_Table_Storage_Inv & "] Where ASI_ID=" & ASI)

            End If
        End If
    End Sub

    Private Sub RibbonButton4_Click(sender As Object, e As EventArgs) Handles RibbonButton4.Click
        ' Runs only for HR_ID 249 and adjusts the selected lot row's stock to an entered figure by
        ' building IO records for the difference.
        If ERP_RALDATEC.theRole.HR_ID = 249 Then
            Dim ASI As Int64 = C1_Common.CCommon.Get_Current_Row_ID(fgInvLot, "ASI_ID")
            If ASI > 0 Then
                Dim Q As Decimal = C1_Common.CCommon.Get_Current_Row(Me.fgInvLot)("库存")
                Dim S0 As String = InputBox("新库存数量", , Q)
                If Not IsNumeric(S0) Then
                    Exit Sub
                End If
                Dim Q0 As Decimal = CDec(S0)
                ' The difference becomes a positive quantity and a direction: from 100, an entry
                ' of 80 gives w = -1 and NQ = 20, and an entry of 130 gives w = 1 and NQ = 30. An
                ' entry equal to the current stock gives w = -1 with NQ = 0.
                Dim NQ As Decimal = Q0 - Q
                Dim w As Int32 = 1
                If NQ > 0 Then
                    w = 1
                Else
                    w = -1
                    NQ = -NQ
                End If
                Dim Item_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(Me.fgInvLot, "Item_ID")
                Dim IV_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(Me.fgInvLot, "IV_ID")
                Dim LotID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(Me.fgInvLot, "LotID")
                Dim Ist_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(Me.fgInvLot, "Ist_ID")
                Dim Sub_Ist_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(Me.fgInvLot, "Sub_Ist_ID")
                Dim PV As t_Account_Storage_Part_Definition = ERP_RALDATEC.theBu.Storage_Part_Definition
                Dim V As t_Account_Storage_Part2_Definition = ERP_RALDATEC.theBu.Storage_Part2_Definition
                Dim VI As New t_Account_Storage_Part_IO(PV.f_Table_Storage_Account)
                VI.Fill_All(Item_ID, IV_ID, 0, LotID, NQ, Ist_ID, w, ERP_RALDATEC.theBu.Company.ID, ERP_RALDATEC.theBu.ID, 1)

                Dim V2 As New t_Account_Storage_Part2_IO(V.f_Table_Storage_Account)
                V2.Fill_All(Item_ID, IV_ID, 0, LotID, NQ, Ist_ID, Sub_Ist_ID, w, ERP_RALDATEC.theBu.Company.ID, ERP_RALDATEC.theBu.ID, 1)
                ' Adjust_Inv is given the Part2 definition and the Part2 IO record.
                V.Adjust_Inv(V, V2)
            End If
        End If
    End Sub

    Private Sub fgInvBasic_SelChange(sender As Object, e As EventArgs) Handles fgInvBasic.SelChange
        Me.tssSum.Text = C1_Common.CCommon.CFG_SelectedCell_Sum_String(Me.fgInvBasic)
    End Sub

    ''' <summary>
    ''' Moves fgInvBox to the first box row with the same LotID and Sub_Ist_ID as the current lot
    ''' row; any error during the lookup is ignored.
    ''' </summary>
    Private Sub fgInvLot_EnterCell(sender As Object, e As EventArgs) Handles fgInvLot.EnterCell
        Try
            Dim R As C1.Win.C1FlexGrid.Row = C1_Common.CCommon.Get_Current_Row(fgInvLot)
            If Not R Is Nothing Then
                Dim LotID As Int64 = R("LotID")
                Dim IST As Int64 = R("Ist_ID")
                Dim SUB_ID As Int64 = R("Sub_Ist_ID")
                C1_Common.CCommon.cfg_Locate_Row(Me.fgInvBox, "LotID", LotID, "Sub_Ist_ID", SUB_ID)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' When the selected box row has an SMT_ID, opens the top-box adjust form and returns without
    ''' checking SMLI_ID. Otherwise it opens the basic-box form for an SMLI_ID, and with neither ID
    ''' it does nothing.
    ''' </summary>
    Private Sub rbAdjustBox_Click(sender As Object, e As EventArgs) Handles rbAdjustBox.Click
        Dim SMT_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(fgInvBox, "SMT_ID")
        If SMT_ID > 0 Then
            With ERP_RALDATEC.theBu.Part_Box_Definition
                Dim theTop As New t_Supplier_Manu_Top_Box(SMT_ID)
                Dim f As New frmAdjustBoxTop(ERP_RALDATEC.theBu, theTop)
                f.ShowDialog()
            End With
            Return
        End If
        Dim SMLI_ID As Int64 = C1_Common.CCommon.Get_Current_Row_ID(fgInvBox, "SMLI_ID")
        If SMLI_ID > 0 Then
            With ERP_RALDATEC.theBu.Part_Box_Definition
                Dim theBasic As New t_Supplier_Manu_Lot_Item(SMLI_ID)
                Dim f As New frmAdjustBoxBasic(ERP_RALDATEC.theBu, theBasic)
                f.ShowDialog()
            End With
            Return

        End If
    End Sub

    ''' <summary>
    ''' Same open-or-reselect flow as rbOpenWMPI_Click, with the plan coming from a scan dialog.
    ''' </summary>
    Private Sub rbScanMPIWC_Click(sender As Object, e As EventArgs) Handles rbScanMPIWC.Click
        Dim m As New frmScanMPIWC
        If m.ShowDialog = Windows.Forms.DialogResult.OK Then
            MW = m.MW
            If Not MWS.ContainsKey(MW.IDValue) Then
                Dim tpMW As C1.Win.C1Command.C1DockingTabPage = Append_New_MW(Me.MW)

                '将 Tabpage 设置为激活状态
                cdtMPIWC.SelectedTab = tpMW

            Else
                cdtMPIWC.SelectedTab = MWS_Page(MW.IDValue)

            End If
        End If

    End Sub
End Class

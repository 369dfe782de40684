' Lets the user pick one delivery and some of its shipping sheets, then hands the delivery ID and
' a single customer facility ID back to the caller. The constructor stores its arguments and, for
' the new-arrival option, fills the delivery grid dgv; Para(0) is the warehouse ID that limits
' every query to facilities linked to that warehouse. Entering a dgv row fills cfgSheet with that
' delivery's sheets, and each edit in cfgSheet refills cfgContent with the product lines of the
' ticked sheets. The filter box and the include-done box rebuild the delivery query, and OK checks
' the ticked sheets before closing with DialogResult OK.
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports C1_Common.CCommon
Public Class frmSelectDelivery

    Private B As ERP.Bu
    Private BDO As en_Bu_Delivery_Option
    ''' <summary>
    ''' Only Para(0) is read, as the warehouse ID, so the constructor must receive at least one
    ''' value or the loaders fail on the index.
    ''' </summary>
    Private Para() As Long
    Private SQL As String
    Private S1 As String
    Private S2 As String
    '==================
    Public Property Select_Delivery_ID() As Long

    ''' <summary>
    ''' Assigned by btnOK_Click only after every ticked sheet is shown to carry this same facility
    ''' ID.
    ''' </summary>
    Public Property Select_CF_ID() As Long

    Public Property Done() As Boolean
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    ''' <summary>
    ''' Only the New_Arrival_For_SaleOffice option fills dgv here; with any other option the grid
    ''' stays empty until the filter text or the checkbox runs Query_Delivery.
    ''' </summary>
    Public Sub New(ByVal xB As ERP.Bu, ByVal xBDO As en_Bu_Delivery_Option, ByVal ParamArray xPara() As Long)
        Me.New()
        B = xB
        BDO = xBDO
        Para = xPara
        Select Case xBDO
            Case en_Bu_Delivery_Option.New_Arrival_For_SaleOffice
                Ini_New_Arrival_For_SaleOffice()
        End Select

    End Sub


    Private Sub Ini_New_Arrival_For_SaleOffice()
        Dim Bui As Integer = Para(0)

        ' Distinct is needed because the join to Account_Delivery_Sheet yields one row per sheet;
        ' a delivery appears once if it is not done, belongs to B.ID and has a sheet, outside the
        ' two excluded Ac_Title_ID values, whose facility is linked to warehouse Para(0).
        S1 = "Select Distinct AD.Delivery_ID,CF.CF_Chinese_Name As 目的地, Delivery_Date As 发货日期, " _
            & " Lc.Lc_Name As 物流公司,Isnull(TrackNo,dc_no) As 跟踪号, dt.Delivery As 物流方式 " _
            & " From Account_Delivery AD " _
            & " Inner Join LC On Ad.LC_ID=LC.LC_ID " _
            & " Inner Join DT On AD.DT_ID=Dt.Dt_ID " _
            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
            & " Left Join Customer_Facility As CF On CF.CF_ID=AD.CF_ID " _
            & " Where " _
            & " isnull(AD.Done,0)=0 " _
            & " And AD.Bu_ID=" & B.ID _
            & " And ADS.Ac_Title_ID <>" & 665 _
            & " And ADS.Ac_Title_ID <>" & 830 _
            & " And Ads.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Bui & ") "
        SQL = S1
        ShowTable(SQL)

    End Sub
    Public Sub ShowTable(ByVal TSQL As String)
        Try
            Dim D As DataTable = Nothing

            ' A failed query shows its message and leaves D as Nothing, which clears dgv; the
            ' outer Try swallows binding errors, so the layout and row count below always run.
            Try
                D = DC.GetTable(TSQL, True)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            dgv.DataSource = D
        Catch ex As Exception
        End Try
        Format_Table()
        lblInfo.Text = "发货记录 (" & dgv.RowCount & ")"

    End Sub

    ''' <summary>
    ''' Delivery_ID stays in the table but is hidden, because dgv_RowEnter and btnOK_Click read it
    ''' from the row cells.
    ''' </summary>
    Private Sub Format_Table()
        AA.DV_Hide_Columns(dgv, "Delivery_ID", False)

        AA.DV_Autosize_Columns(dgv, "发货日期", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        AA.DV_Set_Width(dgv, "物流方式", 100)
        AA.DV_Set_Width(dgv, "部分抵达", 36)

    End Sub

    Private Sub dgv_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.RowEnter
        If dgv.CurrentRow Is Nothing Then Exit Sub

        ' The ID comes from the row being entered through e.RowIndex; the checkbox decides whether
        ' sheets already marked done are listed as well.
        Dim xDelivery_ID As Integer = dgv.Rows(e.RowIndex).Cells("Delivery_ID").Value
        Dim xD As New ERP.t_Account_Delivery(xDelivery_ID)
        If Not cbIncludeDone.Checked Then
            Load_Devliery_Still_OnWay_For_Selection_AW(xDelivery_ID)
        Else
            Load_Devliery_All_For_Selection_AW(xDelivery_ID)

        End If
    End Sub

    ''' <summary>
    ''' Differs from Load_Devliery_All_For_Selection_AW only by the filter on
    ''' Account_Delivery_Sheet.Done.
    ''' </summary>
    Private Sub Load_Devliery_Still_OnWay_For_Selection_AW(ByVal Delivery_ID As Long)
        Dim Bui As Integer = Para(0)
        Dim Q As DataControl.Query = New DataControl.Query(New ERP.t_Account_Delivery_Sheet)
        Q.JoinTable = New DataControl.BaseTable() {New ERP.t_Account_Sheet, New ERP.t_Bu}
        Q.AppendSelectField("ADS_ID", "")
        Q.AppendSelectField("SID", "")
        Q.AppendSelectField("CF_ID", "")
        Q.AppendSelectField("Bu_Name", "发货车间")
        Q.AppendSelectField("Entity_Name", "客户工厂")
        Q.AppendSelectField("RNo", "出库单号")
        ' A constant bit column gives each sheet an editable tick box in cfgSheet, starting
        ' unticked.
        Q.AppendSelectField("Convert(bit,0)", "选择")
        Q.AppendWhere("Delivery_ID", Delivery_ID, "=")
        Q.AppendWhere("isnull(Account_Delivery_Sheet.Done,0)", 0, "=")
        Q.s_WhereOther = " And Account_Delivery_Sheet.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Bui & ") "
        Dim D As DataTable = DC.GetTable(Q.ToSQL, True)
        ' With no matching sheets both grids are cleared, so stale content from the previous
        ' delivery is not left on screen.
        If D.Rows.Count = 0 Then
            cfgSheet.DataSource = Nothing
            cfgContent.DataSource = Nothing
            Exit Sub
        End If
        ' Pre-ticks only the sheets of the first row's facility: with rows whose CF_ID is 12, 12
        ' and 15, the two rows with 12 are ticked and the row with 15 is not.
        Dim xCF_ID As Integer = D.Rows(0)("CF_ID")
        Dim DRs As DataRow() = D.Select("CF_ID=" & xCF_ID)
        For Each DR As DataRow In DRs
            DR("选择") = 1
        Next

        cfgSheet.DataSource = D
        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID,CF_ID", False)
        cfg_Set_Width(cfgSheet, "客户工厂", 240)

        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号", False)
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        ' Runs after binding because it reads the ticks back from cfgSheet.DataSource.
        Load_Product_Content()

    End Sub
    Private Sub Load_Devliery_All_For_Selection_AW(ByVal Delivery_ID As Long)
        Dim Bui As Integer = Para(0)
        Dim Q As DataControl.Query = New DataControl.Query(New ERP.t_Account_Delivery_Sheet)
        Q.JoinTable = New DataControl.BaseTable() {New ERP.t_Account_Sheet, New ERP.t_Bu}
        Q.AppendSelectField("ADS_ID", "")
        Q.AppendSelectField("SID", "")
        Q.AppendSelectField("CF_ID", "")
        Q.AppendSelectField("Bu_Name", "发货车间")
        Q.AppendSelectField("Entity_Name", "客户工厂")
        Q.AppendSelectField("RNo", "出库单号")
        Q.AppendSelectField("Convert(bit,0)", "选择")
        Q.AppendWhere("Delivery_ID", Delivery_ID, "=")
        Q.s_WhereOther = " And Account_Delivery_Sheet.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Bui & ") "
        Dim D As DataTable = DC.GetTable(Q.ToSQL, True)
        If D.Rows.Count = 0 Then
            cfgSheet.DataSource = Nothing
            cfgContent.DataSource = Nothing
            Exit Sub
        End If
        Dim xCF_ID As Integer = D.Rows(0)("CF_ID")
        Dim DRs As DataRow() = D.Select("CF_ID=" & xCF_ID)
        For Each DR As DataRow In DRs
            DR("选择") = 1
        Next

        cfgSheet.DataSource = D
        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID,CF_ID", False)
        cfg_Set_Width(cfgSheet, "客户工厂", 240)

        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号", False)
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        Load_Product_Content()

    End Sub

    Public Function ListOfSelection() As List(Of ERP.t_Account_Delivery_Sheet)
        Return Get_Selected_ADS()
    End Function
    ''' <summary>
    ''' Returns Nothing when cfgSheet has no table, and an empty list when the table has no ticked
    ''' rows.
    ''' </summary>
    Private Function Get_Selected_ADS() As List(Of ERP.t_Account_Delivery_Sheet)
        Dim T As DataTable = DirectCast(cfgSheet.DataSource, DataTable)
        If T Is Nothing Then Return Nothing
        Dim TD As New List(Of ERP.t_Account_Delivery_Sheet)
        Dim TDS As New List(Of Long)
        Dim ADS_ID As Long
        For i As Integer = 0 To T.Rows.Count - 1
            ADS_ID = T.Rows(i)("ADS_ID")
            If T.Rows(i)("选择") = True Then
                TDS.Add(ADS_ID)
            End If
        Next
        ' The ADS_ID values of ticked rows are turned into sheet objects in one ListMe call, only
        ' when at least one is ticked.
        If TDS.Count > 0 Then TD = (New ERP.t_Account_Delivery_Sheet).ListMe(TDS)
        Return TD
    End Function

    ''' <summary>
    ''' The column checks stop the reload when the grid is not bound to the sheet table built by the
    ''' loaders.
    ''' </summary>
    Private Sub cfgSheet_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSheet.AfterEdit
        If cfgSheet.DataSource Is Nothing Then Exit Sub
        If Not cfgSheet.Cols.Contains("选择") Then Exit Sub
        If Not cfgSheet.Cols.Contains("ADS_ID") Then Exit Sub

        Load_Product_Content()

    End Sub


    ''' <summary>
    ''' cfgContent is cleared when nothing is ticked; otherwise it shows the content of all ticked
    ''' sheets together.
    ''' </summary>
    Public Sub Load_Product_Content()
        Dim DS As List(Of ERP.t_Account_Delivery_Sheet) = ListOfSelection()
        If DS.Count = 0 Then
            cfgContent.DataSource = Nothing
            cfgContent.Clear()
        Else
            Dim D As DataTable = ERP.t_Account_Delivery.Delivery_get_Content_Account_Details(DS)
            cfgContent.DataSource = D
            cfg_AutoSize_Columns(cfgContent, "发货车间,PS_ID,版本,数量", 0)
            cfg_Hide_Columns(cfgContent, "SID", False)
            cfgContent.Cols(0).Width = 10
        End If
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        If dgv.CurrentRow Is Nothing Then Exit Sub
        ' Select_Delivery_ID is set before the checks below, so it holds the current row even when
        ' a check fails and the dialog stays open.
        Dim xDelivery_ID As Long = dgv.CurrentRow.Cells("Delivery_ID").Value
        Select_Delivery_ID = xDelivery_ID
        '检测：单物流单个CF
        Dim DS As List(Of ERP.t_Account_Delivery_Sheet) = ListOfSelection()
        If DS Is Nothing OrElse DS.Count = 0 Then
            MsgBox("所选物流，没有选择货物内容。")
            Exit Sub
        End If
        ' Every ticked sheet must share the first sheet's facility: CF_IDs 7, 7 and 9 fail at the
        ' third sheet, show the message and leave Select_CF_ID and DialogResult unchanged.
        Dim Xi As Integer = DS(0).f_CF_ID
        For i As Integer = 1 To DS.Count - 1
            If Xi <> DS(i).f_CF_ID Then
                MsgBox("一次一个客户：所选货物内容，不可含多个客户的货物。")
                Exit Sub
            End If
        Next
        Select_CF_ID = Xi
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The column layout is applied again once the form is displayed, since the first ShowTable
    ''' call runs inside the constructor.
    ''' </summary>
    Private Sub frmSelectDelivery_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Format_Table()
    End Sub


    Private Sub dgv_RowDividerHeightChanged(sender As Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles dgv.RowDividerHeightChanged

    End Sub

    ''' <summary>
    ''' Each keystroke rebuilds and reruns the full delivery query.
    ''' </summary>
    Private Sub txtFilter_TextChanged(sender As Object, e As System.EventArgs) Handles txtFilter.TextChanged
        Query_Delivery()
    End Sub
    '==========================================================================
    Private Sub Query_Delivery()
        Dim Bui As Integer = Para(0)
        Dim SWhere1 As String
        ' The Done filter from the initial query becomes optional here, so ticking the checkbox
        ' also lists finished deliveries.
        If Not cbIncludeDone.Checked Then
            SWhere1 = " And Isnull(AD.Done,0) = 0 "
        Else
            SWhere1 = ""
        End If
        ' The filter expression built from txtFilter is placed right after the final And, and the
        ' optional Done condition is appended after it.
        S1 = "Select Distinct AD.Delivery_ID,CF.CF_Chinese_Name As 目的地, Delivery_Date As 发货日期, " _
            & " Lc.Lc_Name As 物流公司,Isnull(TrackNo,dc_no) As 跟踪号, dt.Delivery As 物流方式 " _
            & " From Account_Delivery AD " _
            & " Inner Join LC On Ad.LC_ID=LC.LC_ID " _
            & " Inner Join DT On AD.DT_ID=Dt.Dt_ID " _
            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
            & " Left Join Customer_Facility As CF On CF.CF_ID=AD.CF_ID " _
            & " Where " _
            & " AD.Bu_ID=" & B.ID _
            & " And ADS.Ac_Title_ID <>" & 665 _
            & " And ADS.Ac_Title_ID <>" & 830 _
            & " And  Ads.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Bui & ")  And " _
            & DC.SQL_MakeUp_Multi_Filter("CF.CF_Chinese_Name,Lc.Lc_Name,TrackNo,CF.NameHelperPY", "", "", txtFilter.Text) _
            & SWhere1
        SQL = S1
        ShowTable(SQL)
    End Sub

    ''' <summary>
    ''' Only dgv is requeried here; cfgSheet keeps its rows until another dgv row is entered.
    ''' </summary>
    Private Sub cbIncludeDone_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbIncludeDone.CheckedChanged
        Query_Delivery()
    End Sub
End Class

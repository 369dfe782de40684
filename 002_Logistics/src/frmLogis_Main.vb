' Lists shipment records for the company picked in the tree, and lets the user create, edit, copy,
' split, merge, complete or reopen them, and open fee and tracking dialogs. The constructor checks
' the module version, fills the logistics-company grid and the company tree, and sets up the
' date-range combo; the Shown event then runs the first query. Every query reads three inputs: the
' selected node's Company, the date combo index and the filter text. Entering a row of the
' shipment grid loads that shipment's goods list and pallet list by its hidden Delivery_ID. Most
' dialogs re-run Query_Delivery when they return OK.
Imports ERP
Imports DataControl.AA
Imports DataControl


Imports System.Data
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon
Imports ERP.ERP_RALDATEC

'发货日期例外情况。
Public Class frmLogis_Main
    Private Const EM_ID As Long = 13     '发货物流服务管理
    Private Const EMV_ID As Long = 285  '春节加班 (1.8.1)

    Private Const EM_Version As String = "1.8.1"

    ''' <summary>
    ''' Last Company picked in the tree, set only in tvBu_AfterSelect. It stays Nothing until a
    ''' company node is selected, and btnNew_Click passes it to the editor only when it is set.
    ''' </summary>
    Private xCompany As Company


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        t_ERP_Module.Check_Ver(EM_ID, EMV_ID)

        Me.Text = "发货物流服务管理 (" & EM_Version & ")"

        ' LoadCompany_Bu selects the first company node, which raises AfterSelect. So xCompany is
        ' already set when the form is shown and the first query runs.
        LoadLC()

        LoadCompany_Bu()
        ' The query methods cast cboDelivery_Date.SelectedIndex straight to DateOption, so the
        ' combo items must stay in the enum's order.
        Bu.Set_Date_Option(cboDelivery_Date, DateOption.所有)

        tssCompany.Text = RALDATEC.ChineseName & "." & theBu.Name & "." & theRole.Department.Name

    End Sub

#Region "物流公司 tpSC"

    Private Sub LoadLC()
        ' The LC_ID column of this table is read by the update menu handler to pick the record to
        ' edit.
        dgvLC.DataSource = DC.GetTable("Select * From LC", True)
    End Sub

    Private Sub LoadCompany_Bu()
        Dim mTN As TreeNode
        Dim tTN As TreeNode
        Dim tDT As DataTable

        ' The root node carries the group object, not a Company. Only child nodes tagged with a
        ' Company drive queries and set xCompany.
        mTN = tvBu.Nodes.Add("上海胜华波集团")
        mTN.Tag = RALDATECGroup
        mTN.ImageKey = "group"
        mTN.SelectedImageKey = "group"

        tDT = DC.GetTable("Select * From Bu_Ac", True)

        ' Companys is read as a 1-based collection, from 1 to Count.
        For i = 1 To RALDATECGroup.Companys.Count
            tTN = mTN.Nodes.Add(RALDATECGroup.Companys(i).ChineseName)
            tTN.Tag = RALDATECGroup.Companys(i)
            tTN.ImageKey = "company"
            tTN.SelectedImageKey = "company"
        Next

        ' Selecting the first company fires AfterSelect and gives Query_Delivery a company to work
        ' with on the first Shown.
        If tvBu.Nodes.Count > 0 AndAlso tvBu.Nodes(0).Nodes.Count > 0 Then
            tvBu.SelectedNode = tvBu.Nodes(0).Nodes(0)
        End If

        tvBu.ExpandAll()

    End Sub
#End Region

#Region "发货记录 DR"
    Private Sub btnDelivery_Query_Click(sender As System.Object, e As System.EventArgs) Handles btnDelivery_Query.Click
        Query_Delivery()
    End Sub

    Private Sub Query_Delivery()
        ' When the selected node is not a Company, nothing is rebound and the grid keeps its
        ' previous rows.
        If TypeOf (tvBu.SelectedNode.Tag) Is Company Then
            Dim tC As Company
            Dim tDop As DateOption
            Dim tF As String

            tC = tvBu.SelectedNode.Tag
            tDop = cboDelivery_Date.SelectedIndex
            tF = cboDeliveryFilter.Text

            Bind_C1FlexGrid(cfgDelivery, tC.ID, tDop, tF)
        End If
    End Sub

    ''' <summary>
    ''' Reads the same three inputs as Query_Delivery but returns the table without binding it. It
    ''' returns Nothing when no company is selected; the fee handler uses it to refresh columns.
    ''' </summary>
    Public Function Query_Delivery_DataTable() As DataTable
        If TypeOf (tvBu.SelectedNode.Tag) Is Company Then
            Dim tC As Company
            Dim tDop As DateOption
            Dim tF As String

            tC = tvBu.SelectedNode.Tag
            tDop = cboDelivery_Date.SelectedIndex
            tF = cboDeliveryFilter.Text

            Return Query_Delivery_DataTable(tC.ID, tDop, tF)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Binds and lays out the shipment grid. Delivery_ID and BU_ID are hidden but stay in the data,
    ''' so Get_Current_Row_ID and cfg_Get_Selected_ID_List can still read them.
    ''' </summary>
    Public Sub Bind_C1FlexGrid(cfg As C1.Win.C1FlexGrid.C1FlexGrid, Company_ID As Integer, Dop As DateOption, F As String)
        cfg.DataSource = Query_Delivery_DataTable(Company_ID, Dop, F)

        cfg.ExtendLastCol = True
        cfg_Hide_Columns(cfg, "Delivery_ID,BU_ID")
        cfg_AutoSize_Columns(cfg, "业务车间,出厂日期,路程,船期,运输方式,货车离开,到达,内外销,样品,备品")
        cfg_Set_Width(cfg, "客户工厂,物流公司", 150)
        cfg_Set_Width(cfg, "目的地址", 200)
        cfgDelivery.AutoSizeRows()
    End Sub

    Public Function Query_Delivery_DataTable(Company_ID As Integer, Dop As DateOption, F As String) As DataTable
        Return New t_Account_Delivery().Query(Company_ID, Dop, F).To_DataTable()
    End Function

    Private Sub 新的物流公司ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 新的物流公司ToolStripMenuItem.Click
        ' A non-Nothing result means the dialog created a logistics company, so the list is
        ' reloaded; a cancel leaves the grid as it is.
        If op_CPP.op_Delivery_Company_New() IsNot Nothing Then
            LoadLC()
        End If
    End Sub

    Private Sub 修改物流公司信息ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 修改物流公司信息ToolStripMenuItem.Click
        If dgvLC.CurrentRow Is Nothing Then Exit Sub

        ' Edits the logistics company in the current row by its LC_ID cell and reloads the list
        ' only when the update returns a result.
        If op_CPP.op_Delivery_Company_Update(dgvLC.CurrentRow.Cells("LC_ID").Value) IsNot Nothing Then
            LoadLC()
        End If
    End Sub

#End Region

#Region "货物清单、包装清单  OK"

    Private Sub cfgDelivery_EnterCell(sender As Object, e As System.EventArgs) Handles cfgDelivery.EnterCell
        Dim lDID As Long

        ' EnterCell fires on every cell move, even within one row, so the goods and pallet lists
        ' are reloaded each time. A non-positive ID (header row or empty grid) loads nothing.
        lDID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")

        If lDID > 0 Then
            Load_Delivery_Content(lDID)
        End If
    End Sub

    Private Sub Load_Delivery_Content(Delivery_ID As Long)
        Load_Delivery_Content_Ac(Delivery_ID)
        Load_Delivery_Content_Pallet(Delivery_ID)
    End Sub

    Private Sub Load_Delivery_Content_Ac(Delivery_ID As Long)
        Dim tADS As t_Account_Delivery

        tADS = New t_Account_Delivery(Delivery_ID)

        ' ADS_ID is hidden here but stays readable; btnDivideDelivery_Click collects it from the
        ' selected rows.
        cfgAcs.DataSource = tADS.Delivery_get_Content_Account_Details
        cfg_Hide_Columns(cfgAcs, "ADS_ID,SID,科目")
        cfg_AutoSize_Columns(cfgAcs, "发货车间,PS_ID,产品,版本")
        cfg_Format_Columns(cfgAcs, "数量", "###,###,###,###,###,##0.####")
        ' Merged ranges from the previous shipment are cleared first, so they do not spill onto
        ' rows of the newly loaded one.
        cfgAcs.MergedRanges.Clear()
        MergeCol(cfgAcs, 1, "发货车间")
        MergeCol(cfgAcs, 1, "客户工厂")
        MergeCol(cfgAcs, 1, "SID", "出库日期")
        MergeCol(cfgAcs, 1, "SID", "出库单")
    End Sub

    Private Sub Load_Delivery_Content_Pallet(Delivery_ID As Long)
        Dim Q As Query

        Q = New Query(New t_Account_Pallet())

        ' Joins version, product and Bu tables onto the pallet table to get the workshop name,
        ' part numbers and version for each pallet.
        Q.JoinTable = {New t_Ps_Version(), New t_Product(), New t_Bu()}

        Q.s_SelectFields = "Bu_Name,Product_ID,PS_ID,Pallet_ID,Abb,Product_PartNo,PS_Version,Pallet_SerialNo,Pallet_Delivery_SerialNo,Pallet_Quantity"
        ' Aliases pair with s_SelectFields by position, ten each. Adding or reordering a field
        ' needs the same change in both strings.
        Q.s_SelectFieldAlias = "车间,Product_ID,PS_ID,Pallet_ID,产品通称,客户零件号,版本,托盘号,托盘发货号,数量"
        Q.s_WhereField = "Delivery_ID"
        Q.WhereFieldValue = {Delivery_ID}
        Q.s_OrderBy = "PS_ID,Pallet_Delivery_SerialNo"

        DV_Set_DataSource(dgvPallets, DC.GetTable(Q.ToSQL, True))
        ' Hides columns by their alias names, so renaming an alias above also means changing this
        ' list.
        DV_Hide_Columns(dgvPallets, "PS_ID,Product_ID,Pallet_ID")

        lblPallets.Text = "包装/托盘清单  (" & dgvPallets.Rows.Count & ")"
    End Sub


#End Region

    Private Sub btnAddLogis_Click(sender As System.Object, e As System.EventArgs)
        If TypeOf (tvBu.SelectedNode.Tag) Is Company Then
            Dim tC As Company

            tC = tvBu.SelectedNode.Tag

            Dim mf As frmLogis_Sheet

            mf = New frmLogis_Sheet()
            mf.ShowDialog()
        End If
    End Sub

    Private Sub btnQueryLogis_Click(sender As System.Object, e As System.EventArgs) Handles btnQueryLogis.Click

    End Sub

    ''' <summary>
    ''' Creates a new shipment; the editor is preset to the last company picked in the tree.
    ''' </summary>
    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click, tsmNewDelivery.Click
        Dim mf As frmDeliveryEditor

        mf = New frmDeliveryEditor

        If xCompany IsNot Nothing Then mf.Ini_Company = xCompany

        If mf.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Query_Delivery()
        End If
    End Sub

    Private Sub btnModify_Click(sender As Object, e As EventArgs) Handles btnModify.Click, tsmUpdateDelivery.Click
        ' Row 0 is the grid's header, so nothing happens unless a data row is current.
        If cfgDelivery.Row > 0 Then

            Dim lDID As Long
            Dim objE As t_Account_Delivery
            Dim mF As frmDeliveryEditor

            lDID = cfgDelivery(cfgDelivery.Row, "Delivery_ID")

            objE = New t_Account_Delivery(lDID)

            mF = New frmDeliveryEditor(objE)

            If mF.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Query_Delivery()
            End If

        End If
    End Sub

    Private Sub btnDelivery_Query_Su_Click(sender As System.Object, e As System.EventArgs)

    End Sub

#Region "物流费用 - Logistics_Fee"

    ''' <summary>
    ''' After the fee dialog returns OK, the whole query is re-run, but only the 付费方 and 费用 columns
    ''' are passed to Refresh_Cfg_By_New_DataTable, matched by Delivery_ID. The grid is not rebound
    ''' through Query_Delivery.
    ''' </summary>
    Private Sub btnLogisFee_Detail_Click(sender As System.Object, e As System.EventArgs) Handles btnLogisFee_Detail.Click, tsmDeliveryFee.Click
        Dim lDID As Long

        lDID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")

        If lDID > 0 Then
            Dim tf As frmLogis_Sheet

            tf = New frmLogis_Sheet(lDID)

            If tf.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim tDT As DataTable

                tDT = Query_Delivery_DataTable()

                Refresh_Cfg_By_New_DataTable(cfgDelivery, tDT, "Delivery_ID", "付费方,费用")

            End If

        End If
    End Sub

    Private Sub btnDelivery_Fee_Click(sender As System.Object, e As System.EventArgs) Handles btnDelivery_Fee.Click

    End Sub
#End Region


    Private Sub btnDeleteEmptyLogis_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteEmptyLogis.Click, tsmDeleteEmptyDelivery.Click
        Dim lDID As Long
        Dim objE As t_Account_Delivery
        Dim tIDs As List(Of Long)
        Dim tDID As Long

        ' The current-row check comes first, so an empty grid exits before any selection is read.
        If Get_Current_Row_ID(cfgDelivery, "Delivery_ID") <= 0 Then Exit Sub
        tIDs = cfg_Get_Selected_ID_List(cfgDelivery, "Delivery_ID")
        If tIDs Is Nothing Then Exit Sub

        For i = 0 To tIDs.Count - 1
            tDID = tIDs(i)
            objE = New t_Account_Delivery()
            ' IDExistAndFill skips IDs whose record no longer exists. TryToDeleteEmptyLogis
            ' decides by itself whether each shipment is removed. The grid is re-queried once,
            ' after the loop.
            If objE.IDExistAndFill(tDID) Then
                objE.TryToDeleteEmptyLogis()
            End If
        Next

        Query_Delivery()
    End Sub

    Private Sub btnArrive_Click(sender As Object, e As EventArgs) Handles btnArrive.Click, tsmDeliveryDone.Click
        Dim tADID As Long
        Dim mF As frmDeliveryDone_V2

        tADID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")

        If tADID <= 0 Then Exit Sub

        ' Opens the completion dialog for the current shipment and re-queries on OK.
        mF = New frmDeliveryDone_V2(tADID)

        If mF.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Query_Delivery()
        End If
    End Sub


    ''' <summary>
    ''' The first query runs here rather than in the constructor, after the tree selection has been
    ''' made.
    ''' </summary>
    Private Sub frmLogis_Main_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Query_Delivery()
    End Sub

    Private Sub btnQueryStatus_Click(sender As Object, e As EventArgs) Handles btnQueryStatus.Click, tsmQueryDeliveryStatus.Click
        Dim tADID As Long
        Dim tADS As t_Account_Delivery

        tADID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")

        If tADID <= 0 Then Exit Sub

        tADS = New t_Account_Delivery(tADID)

        ' Stops quietly when the shipment has no logistics company. A company whose f_EasyTracking
        ' flag is off gets a message instead, and the shipment's f_DC_No is passed to tracking
        ' only when the flag is on.
        If tADS.objLC_ID Is Nothing Then Exit Sub

        If tADS.objLC_ID.f_EasyTracking = False Then
            MsgBox("该物流公司没有此项服务。或尚未开发该物流公司的快捷查询。")
            Exit Sub
        End If

        tADS.objLC_ID.EasyTracking(tADS.f_DC_No)

    End Sub

#Region "汇总 - Sum"
#End Region

    Private Sub dgvPallets_SelectionChanged(sender As Object, e As EventArgs) Handles dgvPallets.SelectionChanged
        ' Shows the sum of the selected pallet cells in the status bar; the goods grid handler
        ' below writes to the same label.
        tssSum.Text = DV_SelectedCell_Sum_String(dgvPallets)
    End Sub

    Private Sub cfgAcs_SelectionChanged(sender As Object, e As EventArgs) Handles cfgAcs.SelChange
        tssSum.Text = CFG_SelectedCell_Sum_String(cfgAcs)
    End Sub

    Private Sub tsmDeliveryUndone_Click(sender As Object, e As EventArgs) Handles tsmDeliveryUndone.Click
        Dim lADID As Long
        Dim objADS As t_Account_Delivery

        lADID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")

        If lADID <= 0 Then Exit Sub

        objADS = New t_Account_Delivery(lADID)

        ' Only a shipment marked done can be reopened. A Nothing result from the undo operation
        ' ends the handler without refreshing.
        If objADS.f_Done = False Then Exit Sub

        If t_Account_Delivery.op_Delivery_Done_Undo(lADID) Is Nothing Then Exit Sub

        Query_Delivery()
    End Sub

    Private Sub tsmCopyDelivery_Click(sender As Object, e As EventArgs) Handles tsmCopyDelivery.Click
        If cfgDelivery.Row > 0 Then

            Dim lDID As Long
            Dim objE As t_Account_Delivery
            Dim mF As frmDeliveryEditor

            lDID = cfgDelivery(cfgDelivery.Row, "Delivery_ID")

            objE = New t_Account_Delivery(lDID)

            mF = New frmDeliveryEditor(objE)

            ' The editor is loaded from the existing shipment, then switched to create mode before
            ' it is shown, so saving adds a copy instead of changing the source.
            mF.Make_It_Creat_New()

            If mF.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Query_Delivery()
            End If

        End If
    End Sub

    Private Sub btnDivideDelivery_Click(sender As Object, e As EventArgs) Handles btnDivideDelivery.Click
        Dim lDID As Long
        Dim tIDs As List(Of Long)

        ' Needs a bound goods grid with a data row current. Once the dialog returns OK, only this
        ' shipment's goods list is reloaded; the shipment grid is left as it is.
        If cfgAcs.DataSource Is Nothing OrElse cfgAcs.Row < cfgAcs.Rows.Fixed Then Exit Sub

        lDID = Get_Current_Row_ID(cfgDelivery, "Delivery_ID")
        If lDID <= 0 Then Exit Sub
        ' The selected goods rows are sent to the divide dialog by their hidden ADS_ID values.
        tIDs = cfg_Get_Selected_ID_List(cfgAcs, "ADS_ID")

        Dim mF As frmDeliverySheet_ByDivide

        mF = New frmDeliverySheet_ByDivide(lDID, tIDs)

        If mF.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Load_Delivery_Content_Ac(lDID)
        End If

    End Sub

    ''' <summary>
    ''' Three checks, each stricter than the last: year only; year or month; and year, month or day.
    ''' For example, a shipment dated on the last day of a month whose stock-out sheet is dated the
    ''' 1st of the next month is found by 跨月 and 日期不同. It is found by 跨年 only when that month is
    ''' December.
    ''' </summary>
    Private Enum DeliveryDateException
        跨年    'Year
        跨月    'Month
        日期不同    'Full Date
    End Enum

    Private Sub QueryException(E As DeliveryDateException)
        If TypeOf (tvBu.SelectedNode.Tag) Is Company Then
            Dim tC As Company
            Dim tDop As DateOption
            Dim tF As String

            tC = tvBu.SelectedNode.Tag
            tDop = cboDelivery_Date.SelectedIndex
            tF = cboDeliveryFilter.Text

            Bind_Exception_C1FlexGrid(cfgDelivery, tC.ID, tDop, tF, E)
        End If
    End Sub

    ''' <summary>
    ''' Same layout steps as Bind_C1FlexGrid, so both grid views show the same columns.
    ''' </summary>
    Private Sub Bind_Exception_C1FlexGrid(cfg As C1.Win.C1FlexGrid.C1FlexGrid, Company_ID As Integer, Dop As DateOption, F As String, E As DeliveryDateException)
        cfg.DataSource = Query_Exception_Delivery_DataTable(Company_ID, Dop, F, E)

        cfg.ExtendLastCol = True
        cfg_Hide_Columns(cfg, "Delivery_ID,BU_ID")
        cfg_AutoSize_Columns(cfg, "业务车间,出厂日期,路程,船期,运输方式,货车离开,到达,内外销,样品,备品")
        cfg_Set_Width(cfg, "客户工厂,物流公司", 150)
        cfg_Set_Width(cfg, "目的地址", 200)
        cfgDelivery.AutoSizeRows()
    End Sub

    ''' <summary>
    ''' Builds a subquery of Delivery_IDs where any linked stock-out sheet's date differs from the
    ''' shipment date at the chosen level. Distinct is needed because one shipment joins to many
    ''' sheets. Each case repeats the previous conditions with Or, so the result sets nest.
    ''' </summary>
    Private Function Query_Exception_Delivery_DataTable(Company_ID As Integer, Dop As DateOption, F As String, E As DeliveryDateException) As DataTable
        Dim s_WhereField As String = ""

        Select Case E
            Case DeliveryDateException.跨年
                s_WhereField = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                    " Inner Join Account_Sheet As S On ADS.SID=S.SID " & _
                    " Where DatePart(year,Ad.Delivery_Date)<>DatePart(year,S.Date) "
            Case DeliveryDateException.跨月
                s_WhereField = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                    " Inner Join Account_Sheet As S On ADS.SID=S.SID " & _
                    " Where (DatePart(year,Ad.Delivery_Date)<>DatePart(year,S.Date) Or DatePart(month,Ad.Delivery_Date)<>DatePart(month,S.Date)) "
            Case DeliveryDateException.日期不同
                s_WhereField = "Select Distinct AD.Delivery_ID From Account_Delivery As AD " & _
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " & _
                    " Inner Join Account_Sheet As S On ADS.SID=S.SID " & _
                    " Where (DatePart(year,Ad.Delivery_Date)<>DatePart(year,S.Date) Or DatePart(month,Ad.Delivery_Date)<>DatePart(month,S.Date) Or DatePart(day,Ad.Delivery_Date)<>DatePart(day,S.Date)) "
        End Select

        ' The subquery is combined with the same company, date-option and filter inputs as a
        ' normal query.
        Return New t_Account_Delivery().Query_Date_Exception(Company_ID, Dop, F, s_WhereField).To_DataTable()
    End Function


    Private Sub tsmExceptionQuery_ByYear_Click(sender As Object, e As EventArgs) Handles tsmExceptionQuery_ByYear.Click
        QueryException(DeliveryDateException.跨年)
    End Sub

    Private Sub tsmExceptionQuery_ByMonth_Click(sender As Object, e As EventArgs) Handles tsmExceptionQuery_ByMonth.Click
        QueryException(DeliveryDateException.跨月)
    End Sub

    Private Sub tsmExceptionQuery_ByDay_Click(sender As Object, e As EventArgs) Handles tsmExceptionQuery_ByDay.Click
        QueryException(DeliveryDateException.日期不同)
    End Sub

    Private Sub btnCombine_Click(sender As Object, e As EventArgs) Handles btnCombine.Click
        If Get_Current_Row_ID(cfgDelivery, "Delivery_ID") <= 0 Then Exit Sub
        Dim tIDs As List(Of Long)

        tIDs = cfg_Get_Selected_ID_List(cfgDelivery, "Delivery_ID")

        ' Merging needs at least two selected shipments; a single selection ends the handler.
        If tIDs Is Nothing OrElse tIDs.Count = 1 Then Exit Sub

        Dim objL As List(Of t_Account_Delivery)

        objL = New List(Of t_Account_Delivery)

        For i = 0 To tIDs.Count - 1
            objL.Add(New t_Account_Delivery(tIDs(i)))
        Next

        ' Every shipment is compared with the first one by f_CF_ID. A single mismatch shows a
        ' message and stops before any merge happens.
        For i = 1 To objL.Count - 1
            If objL(i).f_CF_ID <> objL(0).f_CF_ID Then
                MsgBox("所合并的物流必须是发给同一个客户。")
                Exit Sub
            End If
        Next

        t_Account_Delivery.Delivery_Emerge(tIDs)

        Query_Delivery()
    End Sub

    Private Sub tvBu_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvBu.AfterSelect
        ' Only company nodes update xCompany; selecting the root leaves the previous company in
        ' place.
        If TypeOf (e.Node.Tag) Is Company Then
            xCompany = e.Node.Tag
        End If
    End Sub

End Class

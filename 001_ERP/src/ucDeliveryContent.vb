' A user control that lists the sub-sheets of one delivery in the upper grid, cfgSheet, and the
' account details of the checked sheets in the lower grid, cfgContent. Callers set Delivery_ID and
' Usage, plus CF_ID for the mode that filters on it, then call Load_Delivery. Each loader fills
' cfgSheet and then calls Load_Product_Content, which reads the checked rows back through
' Get_Selected_ADS. Editing cfgSheet refreshes the detail grid and raises ADS_Selection_Changed
' with the checked list.
Imports DataControl
Imports DataControl.DC
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon

Public Class ucDeliveryContent

#Region "外部可调用的对象、方法、属性、事件"

    ''' <summary>
    ''' 加载后的实时输出用途
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Usage As ucDeliveryContent_Usage = ucDeliveryContent_Usage.ShowDeliveryAllContent

    ''' <summary>
    ''' 如有出库单选择发生变化
    ''' </summary>
    ''' <param name="ListOfSelection">包含当前已选择列表</param>
    ''' <remarks></remarks>
    Public Event ADS_Selection_Changed(ByVal ListOfSelection As List(Of t_Account_Delivery_Sheet))

    ''' <summary>
    ''' 获取内容目前已选择的所有清单
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ListOfSelection() As List(Of t_Account_Delivery_Sheet)
        ' Reads the checkbox column from the grid's table on every call, so the result reflects
        ' the current edits rather than a cached list.
        Return Get_Selected_ADS()
    End Function

    ''' <summary>
    ''' 当前已载入的出库对象的ID
    ''' </summary>
    ''' <remarks></remarks>
    Property Delivery_ID As Long

    ''' <summary>
    ''' 如果用途是发给具体承反厂，请赋值此属性
    ''' </summary>
    ''' <remarks></remarks>
    Property CF_ID As Integer

    ''' <summary>
    ''' 清空
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()

        cfgSheet.Clear()
        cfgContent.Clear()

    End Sub


    ''' <summary>
    ''' 载入出库单
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load_Delivery()

        ' Clearing first means an unset ID or an unhandled usage leaves both grids empty instead
        ' of showing the previous delivery.
        Clear()

        ' For a Long, comparing with Nothing is comparing with 0, so an ID of zero counts as not
        ' set.
        If Delivery_ID = Nothing Then Exit Sub

        Select Case Usage

            ' The 单据 usage loads exactly like the all-content view.
            Case ucDeliveryContent_Usage.ShowDeliveryAllContent, ucDeliveryContent_Usage.单据

                Load_Devliery_All_Sheet()

            Case ucDeliveryContent_Usage.ShowDeliveryOnWay

                Load_Devliery_Still_OnWay()

            Case ucDeliveryContent_Usage.ShowDeliveryOnWay_For_Selection

                Load_Devliery_Still_OnWay_For_Selection()

            Case ucDeliveryContent_Usage.ShowDeliveryOnWay_For_Selection_AW

                Load_Devliery_Still_OnWay_For_Selection_CF()

            ' Any other usage value leaves the control empty after Clear.
            Case Else

                Exit Sub

        End Select

    End Sub

#End Region

#Region "实现"

#Region "私有加载方法"

    ''' <summary>
    ''' 载入具体出库单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_Devliery_All_Sheet()

        Dim sql As String

        Dim ads As New t_Account_Delivery_Sheet
        Dim q As New Query(ads)

        q.JoinTable = New BaseTable() {New t_Account_Sheet, New t_Bu}

        ' ADS_ID and SID get no caption so they keep their column names, which the hide calls and
        ' Get_Selected_ADS look up by name.
        q.AppendSelectField("ADS_ID", "")
        q.AppendSelectField("SID", "")
        q.AppendSelectField("Bu_Name", "发货车间")
        q.AppendSelectField("Entity_Name", "客户工厂")
        q.AppendSelectField("RNo", "出库单号")
        ' A constant bit of 1 makes every sheet start checked, so the detail grid first shows the
        ' content of all loaded sheets.
        q.AppendSelectField("Convert(bit,1)", "选择")
        '只为加载所有属于此出库的子出库
        q.s_WhereField = "Delivery_ID"
        ' Unlike the other loaders, this filter has no Done condition, so finished sheets of the
        ' delivery are listed too.
        q.s_WhereFieldOP = "="
        q.WhereFieldValue = New Object() {Delivery_ID}

        sql = q.ToSQL   '由于有同名列，仅仅只是能区分而已，最终还是要按列名的

        cfgSheet.DataSource = DC.GetTable(sql)

        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID")
        cfg_Set_Width(cfgSheet, "客户工厂", 240)
        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号")
        cfg_Hide_Columns(cfgSheet, "选择")
        ' Narrows the row-header column so it takes little space.
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        Load_Product_Content()
    End Sub

    ''' <summary>
    ''' 仍然在路上的出库单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_Devliery_Still_OnWay()

        Dim sql As String

        Dim ads As New t_Account_Delivery_Sheet
        Dim q As New Query(ads)

        q.JoinTable = New BaseTable() {New t_Account_Sheet, New t_Bu}

        q.AppendSelectField("ADS_ID", "")
        q.AppendSelectField("SID", "")
        q.AppendSelectField("Bu_Name", "发货车间")
        q.AppendSelectField("Entity_Name", "客户工厂")
        q.AppendSelectField("RNo", "出库单号")
        q.AppendSelectField("Convert(bit,1)", "选择")
        q.AppendWhere("Delivery_ID", Delivery_ID, "=")
        ' isnull maps a missing Done value to 0, so sheets with no Done value count as still on
        ' the way along with those marked 0.
        q.AppendWhere("isnull(Account_Delivery_Sheet.Done,0)", 0, "=")

        sql = q.ToSQL

        cfgSheet.DataSource = DC.GetTable(sql)

        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID")
        cfg_Set_Width(cfgSheet, "客户工厂", 240)
        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号")
        cfg_Hide_Columns(cfgSheet, "选择")
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        Load_Product_Content()
    End Sub

    ''' <summary>
    ''' 生成发往工厂时，选择联系单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_Devliery_Still_OnWay_For_Selection()

        Dim sql As String

        Dim ads As New t_Account_Delivery_Sheet
        Dim q As New Query(ads)

        q.JoinTable = New BaseTable() {New t_Account_Sheet, New t_Bu}

        q.AppendSelectField("ADS_ID", "")
        q.AppendSelectField("SID", "")
        q.AppendSelectField("Bu_Name", "发货车间")
        q.AppendSelectField("Entity_Name", "客户工厂")
        q.AppendSelectField("RNo", "出库单号")
        q.AppendSelectField("Convert(bit,1)", "选择")
        q.AppendWhere("Delivery_ID", Delivery_ID, "=")
        q.AppendWhere("isnull(Account_Delivery_Sheet.Done,0)", 0, "=")

        sql = q.ToSQL

        cfgSheet.DataSource = DC.GetTable(sql)

        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID")
        cfg_Set_Width(cfgSheet, "客户工厂", 240)
        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号")
        ' Unlike the two view-only loaders, this one passes True when handling the selection
        ' column.
        cfg_Hide_Columns(cfgSheet, "选择", True)
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        Load_Product_Content()
    End Sub

    ''' <summary>
    ''' 生成发往承反厂时，选择联系单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_Devliery_Still_OnWay_For_Selection_CF()

        Dim sql As String

        Dim ads As New t_Account_Delivery_Sheet
        Dim q As New Query(ads)

        q.JoinTable = New BaseTable() {New t_Account_Sheet, New t_Bu}

        q.AppendSelectField("ADS_ID", "")
        q.AppendSelectField("SID", "")
        q.AppendSelectField("Bu_Name", "发货车间")
        q.AppendSelectField("Entity_Name", "客户工厂")
        q.AppendSelectField("RNo", "出库单号")
        q.AppendSelectField("Convert(bit,1)", "选择")
        q.AppendWhere("Delivery_ID", Delivery_ID, "=")
        q.AppendWhere("isnull(Account_Delivery_Sheet.Done,0)", 0, "=")
        ' Adds the CF_ID filter on top of the on-way filters; if CF_ID was never assigned it stays
        ' 0 and only sheets with CF_ID 0 match.
        q.AppendWhere("Account_Delivery_Sheet.CF_ID", CF_ID, "=")

        sql = q.ToSQL

        cfgSheet.DataSource = DC.GetTable(sql)

        cfg_Hide_Columns(cfgSheet, "ADS_ID,SID")
        cfg_Set_Width(cfgSheet, "客户工厂", 240)
        cfg_ReadOnly_Columns(cfgSheet, "客户工厂,出库单号")
        cfg_Hide_Columns(cfgSheet, "选择", True)
        cfgSheet.Cols(0).Width = 10
        cfgSheet.ExtendLastCol = True
        Load_Product_Content()
    End Sub


    ''' <summary>
    ''' 写出目前一览表所选择的内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load_Product_Content()

        ' ListOfSelection is called as a function here; with no checked rows, or no table loaded,
        ' the detail grid is emptied and no detail query runs.
        If ListOfSelection.Count = 0 Then
            cfgContent.DataSource = Nothing
            cfgContent.Clear()
            Exit Sub
        End If

        ' The checked list is rebuilt from the grid for this call, so the details match the boxes
        ' at this moment.
        Dim tbl As DataTable = t_Account_Delivery.Delivery_get_Content_Account_Details(ListOfSelection)
        cfgContent.DataSource = tbl

        cfg_AutoSize_Columns(cfgContent, "发货车间,PS_ID,版本,数量", 0)
        ' SID is hidden in the detail grid, like ADS_ID and SID in the sheet grid.
        cfg_Hide_Columns(cfgContent, "SID", False)
        cfgContent.Cols(0).Width = 10

    End Sub

#End Region


    ''' <summary>
    ''' 如有出库单选择发生变化，需要返回List进行事件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Get_Selected_ADS() As List(Of t_Account_Delivery_Sheet)

        ' Relies on the loaders having bound a DataTable from DC.GetTable; after Clear or before
        ' any load the source is Nothing and an empty list is returned.
        Dim tbl As DataTable = cfgSheet.DataSource
        Dim theList As New List(Of t_Account_Delivery_Sheet)

        If tbl Is Nothing Then Return theList

        For i As Int32 = 0 To tbl.Rows.Count - 1

            Dim tmpID As Long = tbl.Rows(i)("ADS_ID")

            ' Only rows whose 选择 value is True add a new sheet object built from that row's
            ' ADS_ID; unchecked rows are skipped.
            If tbl.Rows(i)("选择") = True Then

                theList.Add(New t_Account_Delivery_Sheet(tmpID))

            End If

        Next

        Return theList

    End Function

    ''' <summary>
    ''' 如有改变，判断一览并返回事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cfgSheet_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgSheet.AfterEdit
        ' Edits made before any delivery is loaded do nothing here.
        If cfgSheet.DataSource IsNot Nothing Then
            ' Both columns must exist because Get_Selected_ADS reads them by name and would fail
            ' on a table without them.
            If cfgSheet.Cols.Contains("选择") AndAlso cfgSheet.Cols.Contains("ADS_ID") Then     '这里不需全面判断，它本身是可以选择的
                ' The detail grid is refreshed before the event is raised, so handlers already see
                ' the matching content below.
                Load_Product_Content()
                RaiseEvent ADS_Selection_Changed(Get_Selected_ADS)
            End If
        End If
    End Sub


#End Region


End Class

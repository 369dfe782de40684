' Lists the inventory-count sheets of one business unit and account book type, for either a
' warehouse or a work center, in the upper grid fgCIQuery. From there the user can create, open,
' rename, flag, freeze, unfreeze or delete a sheet. Rows ticked in the 仓库库存 column feed the Union
' and Combine views, and rows ticked in 在制品 feed the Inline view; all three views are shown in
' fgCIS. CIS_Show_Content records which view was requested last, so the version-correction handler
' knows which tick list to read again. Every edit made in fgCIQuery is saved at once: the handler
' reloads the record by CI_ID and writes only the changed fields.
Imports C1_Common
Imports DataControl

Public Class frmCheckInventory
    '一个盘存表只包含一个仓库中的物品，但可能是不同分类的帐目（零部件（材料），或者成品）

    Private Wa As WareHouse
    Private Wc As Wc
    Private B As Bu
    Private Ac As Ac_Book_Type
    ''' <summary>
    ''' Set by rbSelectCI, rbCompare and rbInLines. It stays at Union (0) until one of them is
    ''' clicked.
    ''' </summary>
    Private CIS_Show_Content As enCIS_Show_Content

    Private Enum enCIS_Show_Content As Integer
        Union = 0
        Combine = 1
        Inline = 2
    End Enum

    ''' <summary>
    ''' Sets no fields and loads nothing. The other constructors chain to it so the designer's
    ''' controls exist before they use them.
    ''' </summary>
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    ''' <summary>
    ''' The caption is built from the warehouse, business-unit and book names. Load_CI then fills
    ''' the grid with the warehouse's sheets from the last three months.
    ''' </summary>
    Sub New(ByVal iWar As WareHouse, ByVal iBu As Bu, ByVal iAc As Ac_Book_Type)
        Me.New()

        Wa = iWar
        B = iBu
        Ac = iAc
        Me.Text = iWar.Name & "-" & B.Name & "-" & iAc.ToString & "-盘存记录"
        Load_CI()
    End Sub

    ''' <summary>
    ''' Same as the warehouse constructor, but Wc is set instead, so Load_CI queries by work center.
    ''' </summary>
    Sub New(ByVal iWc As Wc, ByVal iBu As Bu, ByVal iAc As Ac_Book_Type)
        Me.New()

        Wc = iWc
        B = iBu
        Ac = iAc
        Me.Text = iWc.WC_Name & "-" & B.Name & "-" & iAc.ToString & "-盘存记录"
        Load_CI()
    End Sub

    ''' <summary>
    ''' Neither Wa nor Wc is set here. Load_CI therefore binds Nothing to fgCIQuery, and every
    ''' handler that checks for a Nothing DataSource exits early.
    ''' </summary>
    Sub New(ByVal iBu As Bu, ByVal iAc As Ac_Book_Type)
        Me.New()

        Me.Set_ReadOnly()  '只可读
        B = iBu
        Ac = iAc
        Me.Text = B.Name & "-" & iAc.ToString & "-盘存记录"
        Load_CI()
    End Sub

    ''' <summary>
    ''' The query is chosen by whichever of Wa and Wc is set. If neither is set, DT stays Nothing.
    ''' The method is rerun after a new sheet is created so that the new row appears.
    ''' </summary>
    Private Sub Load_CI()
        Dim tCI As New t_CheckInventory
        Dim DT As DataTable = Nothing
        If Not Wa Is Nothing Then _
            DT = t_CheckInventory.Load(B, Wa, Ac, DateOption.最近三个月)
        If Not Wc Is Nothing Then _
            DT = t_CheckInventory.Load(B, Wc, Ac, DateOption.最近三个月)
        Me.fgCIQuery.DataSource = DT
        CCommon.cfg_AutoSize_Columns(fgCIQuery, "CI_ID", 0)
        CCommon.cfg_Format_Columns(fgCIQuery, "时间", "f")
        CCommon.cfg_Set_Width(fgCIQuery, "盘存名称", 500)
        CCommon.cfg_Set_Width(fgCIQuery, "时间", 200)
    End Sub

    ''' <summary>
    ''' Inserts a new sheet row at once, opens it in the page editor, and reloads the list after the
    ''' editor closes.
    ''' </summary>
    Private Sub rbCI_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCI_New.Click
        Dim tCI_Name As String
        tCI_Name = InputBox("盘存表名称", "新的盘存")
        ' An empty name, which is also what InputBox returns on Cancel, aborts before anything is
        ' written.
        If tCI_Name = "" Then Exit Sub
        Dim tCI As New t_CheckInventory
        '在DB中写入新的CI Record
        tCI.f_Ac_Type = Ac
        If Not Wa Is Nothing Then tCI.f_Warehouse_ID = Wa.ID
        If Not Wc Is Nothing Then tCI.f_WC_ID = Wc.ID
        tCI.f_Bu_ID = B.ID
        tCI.f_CI_Name = tCI_Name
        ' The date and time come from the database server, not from the client clock.
        tCI.f_CheckDate = DC.Get_Db_Today
        ' The stored name is cut to its first 100 characters. For example, a 130-character name is
        ' saved as characters 1 to 100.
        If Len(tCI_Name) > 100 Then tCI.f_CI_Name = tCI_Name.Substring(0, 100)
        tCI.f_Editor = ERP_RALDATEC.theRole.HR_ID
        tCI.f_Editor_name = ERP_RALDATEC.theRole.HR_Name
        tCI.f_Insert_Time = DC.Get_Db_Now
        ' f_Selected is the flag that the 仓库库存 column edits, so a new sheet starts ticked for the
        ' Union and Combine views. f_InLine starts off.
        tCI.f_Selected = True
        tCI.f_InLine = False
        tCI.Insert()
        Dim tCiForm As New frmCheckInvPage2017(tCI)
        tCiForm.ShowDialog()
        '重新载入
        Load_CI()

    End Sub

    ''' <summary>
    ''' Disables only these four ribbon buttons. Grid edits and the freeze buttons are left as they
    ''' are.
    ''' </summary>
    Public Sub Set_ReadOnly()
        Me.rbCI_New.Enabled = False
        Me.rbCI_Continiu.Enabled = False
        Me.rbDeleteEmptyTable.Enabled = False
        Me.rbInvDataProcess.Enabled = False
    End Sub

    ''' <summary>
    ''' Reopens the selected sheet in the page editor. The list is not reloaded afterwards.
    ''' </summary>
    Private Sub rbCI_Continiu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCI_Continiu.Click
        If Me.fgCIQuery.DataSource Is Nothing Then Exit Sub
        ' Row 0 is the header row, so a value of 0 or less means no data row is selected.
        If Me.fgCIQuery.Row <= 0 Then Exit Sub
        If Not Me.fgCIQuery.Cols.Contains("CI_ID") Then Exit Sub
        Dim tCI_ID As Integer
        tCI_ID = Me.fgCIQuery.Item(Me.fgCIQuery.Row, "CI_ID")
        Dim tCI As New t_CheckInventory(tCI_ID)
        ' A frozen sheet cannot be reopened; only rbFrozenEdit_Revoke_Click clears the flag.
        If tCI.f_Frozen = True Then
            MsgBox("本盘存表已冻结", MsgBoxStyle.OkOnly, "仓库管理")
            Exit Sub
        End If
        Dim tCiForm As New frmCheckInvPage2017(tCI)
        tCiForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Column 0 is the fixed column. Of the others, only the four columns listed below can be
    ''' edited.
    ''' </summary>
    Private Sub fgCIQuery_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgCIQuery.BeforeEdit
        If e.Col <= 0 Then
            e.Cancel = True
            Exit Sub
        End If
        Dim iCol As C1.Win.C1FlexGrid.Column
        iCol = Me.fgCIQuery.Cols(e.Col)
        If Not (iCol.Name = "盘存名称" Or iCol.Name = "仓库库存" Or iCol.Name = "在制品" Or iCol.Name = "盘存日期") Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Each editable column maps to one record field. The handler loads the record by the row's
    ''' CI_ID, sets that field and calls Update_DirtyCols, so only the changed field is written.
    ''' </summary>
    Private Sub fgCIQuery_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgCIQuery.AfterEdit
        Dim iCol As C1.Win.C1FlexGrid.Column

        If e.Col <= 0 Then
            e.Cancel = True
            Exit Sub
        End If

        If Not Me.fgCIQuery.Cols.Contains("CI_ID") Then Exit Sub
        If Me.fgCIQuery.Row <= 0 Then Exit Sub

        iCol = Me.fgCIQuery.Cols(e.Col)

        If iCol.Name = "盘存名称" Then
            Dim tCI_ID As Integer
            tCI_ID = Me.fgCIQuery.Item(e.Row, "CI_ID")
            Dim tValue As String
            tValue = Me.fgCIQuery.Item(e.Row, e.Col)
            Dim ttCI As New t_CheckInventory(tCI_ID)
            ttCI.f_CI_Name = tValue
            ttCI.Update_DirtyCols()
        End If

        If iCol.Name = "仓库库存" Then
            Dim tCI_ID As Integer
            tCI_ID = Me.fgCIQuery.Item(e.Row, "CI_ID")
            Dim tValue As Boolean
            ' The 仓库库存 checkbox value is saved as f_Selected. This is the flag that
            ' Get_Check_Inv_List later reads back from the grid.
            tValue = Me.fgCIQuery.Item(e.Row, e.Col)
            Dim ttCI As New t_CheckInventory(tCI_ID)
            ttCI.f_Selected = tValue
            ttCI.Update_DirtyCols()
        End If

        If iCol.Name = "盘存日期" Then
            Dim tCI_ID As Integer
            tCI_ID = Me.fgCIQuery.Item(e.Row, "CI_ID")
            ' Values that are not dates are not written. For a date, the time part is dropped, so
            ' a value of 14:30 is stored as 00:00 on the same day.
            If IsDate(Me.fgCIQuery.Item(e.Row, e.Col)) Then
                Dim tValue As Date
                tValue = Me.fgCIQuery.Item(e.Row, e.Col)
                Dim ttCI As New t_CheckInventory(tCI_ID)
                ttCI.f_CheckDate = tValue.Date
                ttCI.Update_DirtyCols()
            End If
        End If

        If iCol.Name = "在制品" Then
            Dim tCI_ID As Integer
            tCI_ID = Me.fgCIQuery.Item(e.Row, "CI_ID")
            Dim tValue As Boolean
            tValue = Me.fgCIQuery.Item(e.Row, e.Col)
            Dim ttCI As New t_CheckInventory(tCI_ID)
            ttCI.f_InLine = tValue
            ttCI.Update_DirtyCols()
        End If

    End Sub

    Private Sub rbHighLevelSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbHighLevelSearch.Click

    End Sub

    ''' <summary>
    ''' Builds one merged result from all ticked sheets and switches cdtCheck to its second page.
    ''' </summary>
    Private Sub rbSelectCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSelectCI.Click
        ' The mode is recorded before the list is checked. It therefore changes even when no sheet
        ' is ticked, and fgCIS keeps its old contents.
        Me.CIS_Show_Content = enCIS_Show_Content.Union
        Dim CI_ID_List As List(Of Long)
        CI_ID_List = Get_Check_Inv_List()
        If Not CI_ID_List Is Nothing Then
            Dim DT As DataTable
            DT = t_CheckInventory.Load_Union_Result(B, Ac, CI_ID_List)
            Me.fgCIS.DataSource = DT
            ' Shows thousands separators and at most two decimals. For example, 1234567.5 is shown
            ' as 1,234,567.5.
            CCommon.cfg_Format_Columns(fgCIS, "数量,单件数量,散件,ERP库存", "###,###,###,###,###,##0.##")
            cdtCheck.SelectedIndex = 1
        End If
    End Sub

    Private Sub rbSelectCIGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Loads the per-sheet comparison for the ticked sheets, including ERP stock and the 差值 column.
    ''' It numbers the rows and merges cells of rows that share an Item_ID.
    ''' </summary>
    Private Sub rbCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCompare.Click
        Me.CIS_Show_Content = enCIS_Show_Content.Combine

        Dim CI_ID_List As List(Of Long)
        CI_ID_List = Get_Check_Inv_List()

        If CI_ID_List IsNot Nothing Then
            Dim DT As DataTable
            DT = t_CheckInventory.Load_Combine_Result(B, Ac, CI_ID_List)
            Me.fgCIS.DataSource = DT
            CCommon.cfg_Format_Columns(fgCIS, "数量,散件,ERP库存,差值", "###,###,###,###,###,##0.##")
            CCommon.cfg_AutoSize_Columns(fgCIS, "PS_ID,Item_ID,IV_ID,Product_ID,单位,版本,状态", 0)
            cdtCheck.SelectedIndex = 1
            CCommon.cfg_Mark_Row_No(fgCIS)
            '合并相同ITEM_ID的行
            Me.fgCIS.MergedRanges.Clear()
            Me.fgCIS.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            CCommon.MergeCol(Me.fgCIS, 1, "Item_ID")
        End If
    End Sub

    ''' <summary>
    ''' Reads the ticks from the bound DataTable rather than from grid cells. The CI_IDs of rows
    ''' whose 仓库库存 column is 1 are collected as Long values. When nothing is ticked it returns
    ''' Nothing, not an empty list, and every caller tests for Nothing.
    ''' </summary>
    Private Function Get_Check_Inv_List() As List(Of Long)
        Dim DT As DataTable
        Dim tcheck As DataRow()
        DT = Me.fgCIQuery.DataSource
        If DT Is Nothing Then Return Nothing
        tcheck = DT.Select("仓库库存=1", "")
        If tcheck.Count = 0 Then
            Return Nothing
        End If
        Dim tr As New List(Of Long)
        For i As Integer = 0 To tcheck.Count - 1
            tr.Add(tcheck(i)("CI_ID"))
        Next
        Return tr
    End Function

    ''' <summary>
    ''' Same as Get_Check_Inv_List, but it filters on the 在制品 column, which holds f_InLine.
    ''' </summary>
    Private Function Get_Check_InLine_List() As List(Of Long)
        Dim DT As DataTable
        Dim tcheck As DataRow()
        DT = Me.fgCIQuery.DataSource
        If DT Is Nothing Then Return Nothing
        tcheck = DT.Select("在制品=1", "")
        If tcheck.Count = 0 Then
            Return Nothing
        End If
        Dim tr As New List(Of Long)
        For i As Integer = 0 To tcheck.Count - 1
            tr.Add(tcheck(i)("CI_ID"))
        Next
        Return tr
    End Function

    ''' <summary>
    ''' Marks the selected sheet as frozen and stamps the current user's HR_ID and the database
    ''' time. After this, rbCI_Continiu_Click refuses to open the sheet.
    ''' </summary>
    Private Sub rbFrozenEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFrozenEdit.Click
        If Me.fgCIQuery.DataSource Is Nothing Then Exit Sub
        If Me.fgCIQuery.Row <= 0 Then Exit Sub
        If Not Me.fgCIQuery.Cols.Contains("CI_ID") Then Exit Sub

        Dim tCI_ID As Integer
        Dim tCI As t_CheckInventory
        tCI_ID = Me.fgCIQuery.Item(Me.fgCIQuery.Row, "CI_ID")
        tCI = New t_CheckInventory(tCI_ID)
        tCI.f_Frozen = True
        tCI.f_FronzenBy = ERP_RALDATEC.theRole.HR_ID
        tCI.f_FrozenTime = DC.Get_Db_Now
        tCI.Update_DirtyCols()
    End Sub

    ''' <summary>
    ''' Deletes the selected sheet only if Is_Empty_Item reports that it has no items. The row is
    ''' then removed from the grid directly instead of reloading the list.
    ''' </summary>
    Private Sub rbDeleteEmptyTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeleteEmptyTable.Click
        If Me.fgCIQuery.DataSource Is Nothing Then Exit Sub
        If Me.fgCIQuery.Row <= 0 Then Exit Sub
        If Not Me.fgCIQuery.Cols.Contains("CI_ID") Then Exit Sub

        Dim tCI_ID As Integer
        Dim tCI As t_CheckInventory
        tCI_ID = Me.fgCIQuery.Item(Me.fgCIQuery.Row, "CI_ID")
        tCI = New t_CheckInventory(tCI_ID)
        If tCI.Is_Empty_Item = False Then
            MsgBox("该盘存表非空。", MsgBoxStyle.OkOnly, "仓库管理")
            Exit Sub
        End If
        tCI.Delete()
        Me.fgCIQuery.Rows.Remove(Me.fgCIQuery.Row)
    End Sub

    ''' <summary>
    ''' Clears only the frozen flag. The stored freezer and freeze time are left unchanged.
    ''' </summary>
    Private Sub rbFrozenEdit_Revoke_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFrozenEdit_Revoke.Click
        If Me.fgCIQuery.DataSource Is Nothing Then Exit Sub
        If Me.fgCIQuery.Row <= 0 Then Exit Sub
        If Not Me.fgCIQuery.Cols.Contains("CI_ID") Then Exit Sub

        Dim tCI_ID As Integer
        Dim tCI As t_CheckInventory
        tCI_ID = Me.fgCIQuery.Item(Me.fgCIQuery.Row, "CI_ID")
        tCI = New t_CheckInventory(tCI_ID)
        tCI.f_Frozen = False
        tCI.Update_DirtyCols()
    End Sub


    Private Sub fgCIQuery_CellChecked(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgCIQuery.CellChecked

    End Sub


    Private Sub rbInvDataProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInvDataProcess.Click

    End Sub


    Private Sub RibbonGroup5_DialogLauncherClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonGroup5.DialogLauncherClick

    End Sub

    ''' <summary>
    ''' The parts book prints one part tag per selected IV_ID, and the finished-goods book prints
    ''' one product tag per selected PS_ID. Any other book type prints nothing. Each Long ID is
    ''' narrowed to Integer before printing.
    ''' </summary>
    Private Sub rbPrintTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrintTag.Click
        Dim tframe As frmItemBarCodePrinter
        Dim tid As Integer
        If Me.fgCIS.DataSource Is Nothing Then Exit Sub
        If Ac = Ac_Book_Type.零部件帐 Then
            tframe = New frmItemBarCodePrinter
            Dim tID_List As List(Of Long)
            tID_List = CCommon.cfg_Get_Selected_ID_List(Me.fgCIS, "IV_ID")
            For i As Integer = 0 To tID_List.Count - 1
                tid = tID_List(i)
                tframe.Print_Check_Tag_Part(tid)
            Next
        End If
        If Ac = Ac_Book_Type.成品帐 Then
            tframe = New frmItemBarCodePrinter
            Dim tID_List As List(Of Long)
            tID_List = CCommon.cfg_Get_Selected_ID_List(Me.fgCIS, "PS_ID")
            For i As Integer = 0 To tID_List.Count - 1
                tid = tID_List(i)
                tframe.Print_Check_Tag_Pro(tid)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the in-line view from the sheets ticked in 在制品. Unlike the Combine view, it formats no
    ''' ERP or difference column and merges no rows.
    ''' </summary>
    Private Sub rbInLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInLines.Click
        Me.CIS_Show_Content = enCIS_Show_Content.Inline

        Dim CI_ID_List As List(Of Long)
        CI_ID_List = Get_Check_InLine_List()

        If CI_ID_List IsNot Nothing Then
            Dim DT As DataTable
            DT = t_CheckInventory.Load_Combine_Result_InLine(B, Ac, CI_ID_List)
            Me.fgCIS.DataSource = DT
            CCommon.cfg_Format_Columns(fgCIS, "数量,散件", "###,###,###,###,###,##0.##")
            CCommon.cfg_AutoSize_Columns(fgCIS, "PS_ID,Item_ID,IV_ID,Product_ID,单位,版本,状态", 0)
            cdtCheck.SelectedIndex = 1
            CCommon.cfg_Mark_Row_No(fgCIS)
        End If
    End Sub

    ''' <summary>
    ''' Reassigns a different item or product version to the current fgCIS row. Only in Combine mode
    ''' does this handler change any data.
    ''' </summary>
    Private Sub rbCheckVerErr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCheckVerErr.Click
        Dim CI_ID_List As List(Of Long)
        Dim st As String
        If Me.fgCIS.DataSource Is Nothing Then Exit Sub
        ' A row number below Rows.Fixed means no data row is current.
        If Me.fgCIS.Row < Me.fgCIS.Rows.Fixed Then Exit Sub

        If Me.CIS_Show_Content = enCIS_Show_Content.Union Then
            CI_ID_List = Get_Check_Inv_List()
            If CI_ID_List Is Nothing Then Exit Sub
            If Ac = Ac_Book_Type.零部件帐 Then


            End If
            If Ac = Ac_Book_Type.成品帐 Then

            End If
        End If

        If Me.CIS_Show_Content = enCIS_Show_Content.Combine Then
            CI_ID_List = Get_Check_Inv_List()
            If CI_ID_List Is Nothing Then Exit Sub

            ' st is the SQL IN list built from the ticked CI_IDs. It limits the update to the
            ' sheets shown in the Combine view.
            st = DC.SQL_Get_List_For_In(CI_ID_List)

            If Ac = Ac_Book_Type.零部件帐 Then
                Try
                    Dim tIV_ID As Integer, tItem_ID As Integer
                    tIV_ID = Me.fgCIS.Item(Me.fgCIS.Row, "IV_ID")
                    tItem_ID = Me.fgCIS.Item(Me.fgCIS.Row, "Item_ID")
                    Dim tf As New frmSelectAnything
                    tf.Text = "选择不同的物料版本"
                    ' The candidates are every other version of the same item, ordered by IV_ID.
                    ' The row's current version is excluded.
                    tf.Dgv.DataSource = DC.GetTable("Select IV_ID, Isnull(Item_Version,'') As 版本, IV_EffectiveDate As 生效日期 From Item_Version " & _
                                                    " Where Item_ID=" & tItem_ID & "  And IV_ID<>" & tIV_ID & " Order By IV_ID ", True)
                    If tf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        '数据库
                        Dim tIV_ID_New As Integer, tIV_Version As String
                        tIV_ID_New = tf.Dgv.CurrentRow.Cells("IV_ID").Value
                        tIV_Version = tf.Dgv.CurrentRow.Cells("版本").Value
                        ' The update rewrites every count line in all ticked sheets that carries
                        ' the old IV_ID, not just this row. For example, with sheets 5 and 7
                        ' ticked, a change from IV_ID 30 to 31 changes the matching lines in both
                        ' sheets. The grid row is then patched without a reload.
                        DC.ExecuteNonQuery("Update CheckInventoryItem Set IV_ID=" & tIV_ID_New & " Where IV_ID=" & tIV_ID & " And CI_ID In " & st)
                        Me.fgCIS.Item(Me.fgCIS.Row, "IV_ID") = tIV_ID_New
                        Me.fgCIS.Item(Me.fgCIS.Row, "版本") = tIV_Version
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "仓库管理")
                End Try
            End If

            ' For products, both PS_ID and the linked IV_ID are replaced in every matching line of
            ' the ticked sheets.
            If Ac = Ac_Book_Type.成品帐 Then
                Dim tProduct_ID As Integer, tPS_ID As Integer
                tProduct_ID = Me.fgCIS.Item(Me.fgCIS.Row, "Product_ID")
                tPS_ID = Me.fgCIS.Item(Me.fgCIS.Row, "PS_ID")
                Dim tf As New frmSelectAnything
                tf.Text = "选择不同的产品版本"
                tf.Dgv.DataSource = DC.GetTable("Select PS_ID, IV_ID, Isnull(PS_Version,'') As 版本, PS_EffectiveDate As 生效日期 From PS_Version " & _
                                                " Where Product_ID=" & tProduct_ID & "  And PS_ID<>" & tPS_ID & " Order By PS_ID ", True)
                If tf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    '数据库
                    Dim tIV_ID_New As Integer, tIV_Version As String, tPS_ID_New As Integer
                    tIV_ID_New = tf.Dgv.CurrentRow.Cells("IV_ID").Value
                    tIV_Version = tf.Dgv.CurrentRow.Cells("版本").Value
                    tPS_ID_New = tf.Dgv.CurrentRow.Cells("PS_ID").Value
                    DC.ExecuteNonQuery("Update CheckInventoryItem Set IV_ID=" & tIV_ID_New & ",PS_ID=" & tPS_ID_New & " Where PS_ID=" & tPS_ID & " And CI_ID In " & st)
                    ' Only the grid update is inside this Try, and its errors are silently
                    ' ignored. The database update above is not wrapped.
                    Try
                        Me.fgCIS.Item(Me.fgCIS.Row, "IV_ID") = tIV_ID_New
                        Me.fgCIS.Item(Me.fgCIS.Row, "版本") = tIV_Version
                        Me.fgCIS.Item(Me.fgCIS.Row, "PS_ID") = tPS_ID_New
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If

        If Me.CIS_Show_Content = enCIS_Show_Content.Inline Then
            CI_ID_List = Get_Check_InLine_List()
            If CI_ID_List Is Nothing Then Exit Sub

            If Ac = Ac_Book_Type.零部件帐 Then

            End If
            If Ac = Ac_Book_Type.成品帐 Then
            End If
        End If
    End Sub

    Private Sub C1StatusBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1StatusBar1.Click

    End Sub

    Private Sub frmCheckInventory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Shows the sum of the currently selected fgCIS cells in the status label.
    ''' </summary>
    Private Sub fgCIS_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgCIS.SelChange
        Me.rblSum.Text = CCommon.CFG_SelectedCell_Sum_String(Me.fgCIS)
    End Sub

    ''' <summary>
    ''' Searches fgCIS for the locate text after trimming surrounding spaces.
    ''' </summary>
    Private Sub rbLocateText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocateText.Click
        CCommon.cfg_Search(Me.fgCIS, tstLocate.Text.Trim)
    End Sub


    Private Sub C1Ribbon1_RibbonEvent(ByVal sender As Object, ByVal e As C1.Win.C1Ribbon.RibbonEventArgs) Handles C1Ribbon1.RibbonEvent

    End Sub

    Private Sub fgCIQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fgCIQuery.Click

    End Sub

    ''' <summary>
    ''' Switches whether copying from fgCIS includes the column headers.
    ''' </summary>
    Private Sub rbcCopyWithColHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcCopyWithColHeader.CheckedChanged
        If Me.rbcCopyWithColHeader.Checked Then
            Me.fgCIS.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataAndColumnHeaders
        Else
            Me.fgCIS.ClipboardCopyMode = C1.Win.C1FlexGrid.ClipboardCopyModeEnum.DataOnly
        End If
    End Sub
End Class

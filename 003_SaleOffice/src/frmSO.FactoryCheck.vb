' Supports a sales-office form: it exports the fgMR grid to an Excel sheet, moves the report month
' back or forward, and reconciles paired record sets. The reconciliations cover SHB output against
' SO input for a customer and date range, and the out/in content of each delivery. Each load
' handler fills a pair of grids. The matching check handler then reads those grids' DataTables and
' paints unmatched rows red. The delivery grid's RowEnter feeds Compare_Delivery_Out_In, while
' btnCheckOutDelivery runs Is_Delivery_Out_In_Same over every delivery row.
Imports DataControl.DC
Imports DataControl.AA
Imports ERP.ERP_SHB.SHB
Imports C1.Win.C1FlexGrid
Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "Define"

    Private Sub Export_Sale_Report_Excel_Sheet_Wan(ByVal SH As Microsoft.Office.Interop.Excel.Worksheet)
        SH.Cells(1, 1) = Wa.Name & " 统计报表(万元) " & Ye & "年" & Mo & "月"
        '-----------------------1、填写标头---------------------------
        fgMR.Cols("No").Visible = False
        ' Maps a grid column index to its 1-based position among the visible columns. For example,
        ' with Fixed=1 and column 3 hidden, visible columns 1, 2 and 4 map to 1, 2 and 3.
        Dim dic As New Dictionary(Of Integer, Integer)
        Dim Jx As Integer = 0
        For J As Integer = fgMR.Cols.Fixed To fgMR.Cols.Count - 1
            If fgMR.Cols(J).Visible Then
                Jx += 1
                If Not dic.ContainsKey(J) Then dic.Add(J, Jx)
            End If
        Next
        Dim No As Integer = fgMR.Rows.Count - fgMR.Rows.Fixed
        Dim Nx As Integer = dic.Count
        ' One array slot per data row and visible column. The Jx counter below is recomputed per
        ' row in the same order as dic, so array column Jx-1 matches dic's numbering.
        Dim Arr(No - 1, Nx - 1) As Object
        For I As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Jx = 0
            For J As Integer = fgMR.Cols.Fixed To fgMR.Cols.Count - 1
                If fgMR.Cols(J).Visible Then
                    Jx += 1
                    ' DBNull cells are left as Nothing in the array, so the matching Excel cells
                    ' are written empty.
                    If IsDBNull(fgMR.Item(I, J)) Then
                    Else
                        Arr((I - fgMR.Rows.Fixed), Jx - 1) = DataControl.DC.Isnull(fgMR.Item(I, J), "")
                    End If
                End If
            Next
        Next
        ' Right edge of the written block is the letter form of the visible-column count, so the
        ' range width equals the array width.
        Dim EndColStr As String = Excel_Col_N_Char(Nx)
        SH.Range("A5:" & EndColStr & CStr(No + 5 - 1)).Value2 = Arr
        SH.Application.DisplayAlerts = False
        For Each a As CellRange In fgMR.MergedRanges
            ' Only merges whose start and end columns are both visible are copied; a merge
            ' touching a hidden column has no place in dic and is skipped.
            If dic.ContainsKey(a.c1) And dic.ContainsKey(a.c2) Then
                Dim C1ColX1 As Integer = dic.Item(a.c1)
                Dim C1ColX2 As Integer = dic.Item(a.c2)
                Dim StartColX As String = Excel_Col_N_Char(C1ColX1)
                Dim EndColX As String = Excel_Col_N_Char(C1ColX2)
                Dim R1 As Integer = a.r1 + 2
                Dim R2 As Integer = a.r2 + 2
                SH.Range(StartColX & CStr(R1) & ":" & EndColX & CStr(R2)).Select()
                SH.Application.Selection.Merge()
                SH.Application.Selection.WrapText = True
            End If
        Next
        ' Applies the local number format to fixed column ranges of the data rows. Any failure
        ' here, such as a sheet narrower than these columns, is swallowed so the export still
        ' finishes.
        Try
            SH.Range("U5:V" & CStr(No + 5 - 1)).Select()
            SH.Application.Selection.NumberFormatLocal = "0!.0,万"
            SH.Range("AA5:AA" & CStr(No + 5 - 1)).Select()
            SH.Application.Selection.NumberFormatLocal = "0!.0,万"
            SH.Range("AD5:AK" & CStr(No + 5 - 1)).Select()
            SH.Application.Selection.NumberFormatLocal = "0!.0,万"
            SH.Range("AN5:AP" & CStr(No + 5 - 1)).Select()
            SH.Application.Selection.NumberFormatLocal = "0!.0,万"
            SH.Range("AR5:AU" & CStr(No + 5 - 1)).Select()
            SH.Application.Selection.NumberFormatLocal = "0!.0,万"
        Catch ex As Exception

        End Try
        Try
            SH.Cells(1, 1).Select()
        Catch ex As Exception

        End Try
        SH.Application.DisplayAlerts = True

        ' Restores the No column hidden before the export, which kept it out of dic and the array.
        fgMR.Cols("No").Visible = True

    End Sub
    ''' <summary>
    ''' Both new values are computed from the current Ye and Mo before either is assigned, so the
    ''' year helper still sees the original month. Setting dpReport to day 1 of the result moves the
    ''' report picker.
    ''' </summary>
    Private Sub rbPreMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPreMonth.Click
        If SHB.Check_Permit(ERP.t_FM_Fun.en_Fun.销售办公室, iBu, "", 0, 0, True) Then
            Dim Y As Integer = GetLM_Ye(Ye, Mo)
            Dim M As Integer = GetLM_Mo(Ye, Mo)
            Ye = Y : Mo = M
            dpReport.Value = New Date(Ye, Mo, 1)
        Else
            Dim Y As Integer = GetLM_Ye(Ye, Mo)
            Dim M As Integer = GetLM_Mo(Ye, Mo)
            Ye = Y : Mo = M
            dpReport.Value = New Date(Ye, Mo, 1)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the previous-month handler, using the next-month helpers.
    ''' </summary>
    Private Sub rbNextMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNextMonth.Click
        If SHB.Check_Permit(ERP.t_FM_Fun.en_Fun.销售办公室, iBu, "", 0, 0, True) Then
            Dim Y As Integer = GetNM_Ye(Ye, Mo)
            Dim M As Integer = GetNM_Mo(Ye, Mo)
            Ye = Y : Mo = M
            dpReport.Value = New Date(Ye, Mo, 1)
        Else
            Dim Y As Integer = GetNM_Ye(Ye, Mo)
            Dim M As Integer = GetNM_Mo(Ye, Mo)
            Ye = Y : Mo = M
            dpReport.Value = New Date(Ye, Mo, 1)
        End If
    End Sub

    Private Sub rbView_Sheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbView_Sheet.Click
        MsgBox("待完成")
    End Sub
#End Region


    ''' <summary>
    ''' Loads the detail rows on both sides for the customer text and two separate date ranges. The
    ''' tables keep an Ac_ID column (hidden in the grid), which makes btnCheckAcx use its one-to-one
    ''' matching mode.
    ''' </summary>
    Private Sub btnLoadAcx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadAcx.Click
        If iBook Is Nothing Then Exit Sub
        If iBu Is Nothing Then Exit Sub
        If AW Is Nothing Then Exit Sub

        Dim KH As String = cboCheckSHBSum.Text

        Dim SHB_From As Date = dtpCheckSumSHBStart.Value.Date

        Dim SHB_To As Date = dtpCheckSumSHBEnd.Value.Date

        fgCheckSumSHB.DataSource = Nothing : fgCheckSumSHB.DataSource = iBu.AcCheck_Get_SHB_Out(iBu, AW, SHB_From, SHB_To, KH)
        C1_Common.CCommon.cfg_Hide_Columns(fgCheckSumSHB, "Ac_ID", False)
        Dim SO_From As Date = dtpCheckSumSOStart.Value.Date

        Dim SO_To As Date = dtpCheckSumSOEnd.Value.Date
        fgCheckSumSO.DataSource = Nothing : fgCheckSumSO.DataSource = iBu.AcCheck_Get_SO_In(iBook, SO_From, SO_To, KH)
        C1_Common.CCommon.cfg_Hide_Columns(fgCheckSumSO, "Ac_ID", False)
    End Sub

    ''' <summary>
    ''' Loads the summed versions of both sides with the same filters. btnCheckAcx decides its mode
    ''' by whether the SHB table carries an Ac_ID column.
    ''' </summary>
    Private Sub btnLoadAcx_Sum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadAcx_Sum.Click
        If iBook Is Nothing Then Exit Sub
        If iBu Is Nothing Then Exit Sub
        If AW Is Nothing Then Exit Sub

        Dim KH As String = cboCheckSHBSum.Text

        Dim SHB_From As Date = dtpCheckSumSHBStart.Value.Date

        Dim SHB_To As Date = dtpCheckSumSHBEnd.Value.Date

        fgCheckSumSHB.DataSource = Nothing : fgCheckSumSHB.DataSource = iBu.AcCheck_Get_SHB_Out_Sum(iBu, AW, SHB_From, SHB_To, KH)

        Dim SO_From As Date = dtpCheckSumSOStart.Value.Date

        Dim SO_To As Date = dtpCheckSumSOEnd.Value.Date
        fgCheckSumSO.DataSource = Nothing : fgCheckSumSO.DataSource = iBu.AcCheck_Get_SO_In_Sum(iBook, SO_From, SO_To, KH)

    End Sub

    ''' <summary>
    ''' Marks red every row on either side that has no counterpart with the same customer, PS_ID and
    ''' quantity. Loops start at row 1, skipping the grid's single header row, and quotes in
    ''' customer names are doubled for the DataTable.Select filter.
    ''' </summary>
    Private Sub btnCheckAcx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAcx.Click
        If iBu Is Nothing Then Exit Sub
        If iBu Is Nothing Then Exit Sub
        If AW Is Nothing Then Exit Sub

        If fgCheckSumSHB.DataSource Is Nothing Then Exit Sub
        If fgCheckSumSO.DataSource Is Nothing Then Exit Sub
        Dim dtSHB As DataTable = fgCheckSumSHB.DataSource
        Dim dtSO As DataTable = fgCheckSumSO.DataSource
        If dtSHB.Columns.Contains("Ac_ID") Then
            ' Ac_IDs already claimed by an earlier row, so each counterpart can be used only once.
            ' For example, two SHB rows with identical customer, PS_ID and quantity against one SO
            ' row: the first claims its Ac_ID, the second finds it taken and turns red.
            Dim Ids As New List(Of Long)
            For R As Integer = 1 To fgCheckSumSHB.Rows.Count - 1
                Dim PS_ID As Integer = fgCheckSumSHB.Item(R, "PS_ID")
                Dim qty As Integer = fgCheckSumSHB.Item(R, "数量")
                Dim KH As String = fgCheckSumSHB.Item(R, "客户")
                Dim cDrs() As DataRow = dtSO.Select("客户='" & KH.Replace("'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & qty)
                If cDrs.GetLength(0) = 0 Then
                    fgCheckSumSHB.Rows(R).Style = fgCheckSumSHB.Styles("Red")
                Else
                    Dim Is_Find_Same As Boolean = False
                    For Rx As Integer = 0 To cDrs.Length - 1
                        Dim aC_ID As Long = cDrs(Rx).Item("Ac_ID")
                        If Not Ids.Contains(aC_ID) Then Ids.Add(aC_ID) : Is_Find_Same = True : Exit For
                    Next
                    If Not Is_Find_Same Then fgCheckSumSHB.Rows(R).Style = fgCheckSumSHB.Styles("Red")
                End If

            Next
            ' Cleared so the reverse pass claims counterparts independently of the first pass.
            Ids.Clear()
            For R As Integer = 1 To fgCheckSumSO.Rows.Count - 1
                Dim PS_ID As Integer = fgCheckSumSO.Item(R, "PS_ID")
                Dim qty As Integer = fgCheckSumSO.Item(R, "数量")
                Dim KH As String = fgCheckSumSO.Item(R, "客户")
                Dim cDrs() As DataRow = dtSHB.Select("客户='" & KH.Replace("'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & qty)
                If cDrs.GetLength(0) = 0 Then
                    fgCheckSumSO.Rows(R).Style = fgCheckSumSO.Styles("Red")
                Else
                    Dim Is_Find_Same As Boolean = False
                    For Rx As Integer = 0 To cDrs.Length - 1
                        Dim aC_ID As Long = cDrs(Rx).Item("Ac_ID")
                        If Not Ids.Contains(aC_ID) Then Ids.Add(aC_ID) : Is_Find_Same = True : Exit For
                    Next
                    If Not Is_Find_Same Then fgCheckSumSO.Rows(R).Style = fgCheckSumSO.Styles("Red")
                End If

            Next

            ' The plain existence check below runs only when the tables lack Ac_ID.
            Exit Sub
        End If
        ' Without Ac_ID, a row passes if any counterpart exists, so several rows may match the
        ' same counterpart.
        For R As Integer = 1 To fgCheckSumSHB.Rows.Count - 1
            Dim PS_ID As Integer = fgCheckSumSHB.Item(R, "PS_ID")
            Dim qty As Integer = fgCheckSumSHB.Item(R, "数量")
            Dim KH As String = fgCheckSumSHB.Item(R, "客户")
            Dim cDrs() As DataRow = dtSO.Select("客户='" & KH.Replace("'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & qty)
            If cDrs.Length = 0 Then
                fgCheckSumSHB.Rows(R).Style = fgCheckSumSHB.Styles("Red")
            End If
        Next

        For R As Integer = 1 To fgCheckSumSO.Rows.Count - 1
            Dim PS_ID As Integer = fgCheckSumSO.Item(R, "PS_ID")
            Dim qty As Integer = fgCheckSumSO.Item(R, "数量")
            Dim KH As String = fgCheckSumSO.Item(R, "客户")
            Dim cDrs() As DataRow = dtSHB.Select("客户='" & KH.Replace("'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & qty)
            If cDrs.GetLength(0) = 0 Then
                fgCheckSumSO.Rows(R).Style = fgCheckSumSO.Styles("Red")
            End If
        Next


    End Sub

    ''' <summary>
    ''' Lists deliveries for the current business unit whose customer facility is linked to the
    ''' warehouse Wa.AW_ID. The date condition comes from the combo's option, and rows are sorted
    ''' newest first.
    ''' </summary>
    Private Sub btnCheckDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckDelivery.Click

        '-----------------1、装载选择日期--------------
        Dim DO1 As ERP.DateOption = ERP.Bu.Get_Date_Option(cboCheckDeliveryDate)

        '---------检查发货信息
        '-----------------2、获取列表数据table-------------
        Dim Sql As String = "Select AD.Delivery_ID, Customer_Facility.CF_Chinese_Name As 发给客户, Delivery_Date As 发货日期, Lc.Lc_Name As 物流公司, Isnull(TrackNo,'') As 物流跟踪号, dt.Delivery As 物流方式, " & _
                                         " Isnull(AD.Done,0) As 完全交付," & vbCrLf & _
                                         " Isnull(Part_Done,0) As 部分交付 " & vbCrLf & _
                                         " From Account_Delivery AD " & vbCrLf & _
                                         " Inner Join LC On Ad.LC_ID=LC.LC_ID " & vbCrLf & _
                                         " Inner Join DT On AD.DT_ID=Dt.Dt_ID " & vbCrLf & _
                                         " Left Join Customer_Facility On AD.CF_ID=Customer_Facility.CF_ID " & vbCrLf & _
                                         " Where AD.Bu_ID=" & iBu.ID & vbCrLf & _
                                         " And Ad.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & Wa.AW_ID & ") " & vbCrLf & _
                                         ERP.Bu.MakeUp_Query_Date("Delivery_Date", DO1, #1/1/1900#, #1/1/1900#) & vbCrLf & _
                                         " Order By Delivery_Date Desc "
        dgvCheckDelivery.DataSource = GetTable(Sql, True)
        ' Delivery_ID stays in the data but is hidden, because RowEnter and btnCheckOutDelivery
        ' read it from the row.
        DV_Hide_Columns(dgvCheckDelivery, "Delivery_ID", False)
        DV_Autosize_Columns(dgvCheckDelivery, "完全交付,部分交付", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)

    End Sub

    ''' <summary>
    ''' Fires on every row change. It loads the delivery's outgoing content for AW and its SO-side
    ''' content into the two detail grids, then highlights differences between them.
    ''' </summary>
    Private Sub dgvCheckDelivery_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCheckDelivery.RowEnter
        If dgvCheckDelivery.DataSource Is Nothing Then Exit Sub
        If dgvCheckDelivery.Columns.Contains("Delivery_ID") Then
            Dim Delivery_ID As Long = dgvCheckDelivery.Rows(e.RowIndex).Cells("Delivery_ID").Value
            Dim Dt As New ERP.t_Account_Delivery
            ' IDExist is checked first; for an unknown id, the detail grids keep their previous
            ' contents.
            If Dt.IDExist(Delivery_ID) Then
                Dt = New ERP.t_Account_Delivery(Delivery_ID)
            Else
                Exit Sub
            End If
            dgvCD_Out.DataSource = Nothing : dgvCD_Out.DataSource = Dt.Get_Delivery_Content_To_AW(AW)
            dgvCD_In.DataSource = Nothing : dgvCD_In.DataSource = iBook.dtGet_SO_Delivery_Content(Delivery_ID)
            Compare_Delivery_Out_In()
        End If

    End Sub

    ''' <summary>
    ''' Checks every listed delivery, not just the selected one, and paints the whole row red when
    ''' its out and in contents differ. The red style is a copy of the grid's default style, so
    ''' other settings carry over.
    ''' </summary>
    Private Sub btnCheckOutDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckOutDelivery.Click
        If dgvCheckDelivery.DataSource Is Nothing Then Exit Sub
        Dim cS As New DataGridViewCellStyle(dgvCheckDelivery.DefaultCellStyle)
        cS.BackColor = Color.Red
        For I As Integer = 0 To dgvCheckDelivery.Rows.Count - 1
            Dim aR As DataGridViewRow = dgvCheckDelivery.Rows(I)
            Dim Delivery_ID As Long = aR.Cells("Delivery_ID").Value
            If (New ERP.t_Account_Delivery).IDExist(Delivery_ID) Then
                Dim Dt As New ERP.t_Account_Delivery(Delivery_ID)
                Dim dtOut As DataTable
                dtOut = Dt.Get_Delivery_Content_To_AW(AW)
                Dim dtin As DataTable = iBook.dtGet_SO_Delivery_Content(Delivery_ID)
                If Not Is_Delivery_Out_In_Same(dtOut, dtin) Then aR.DefaultCellStyle = cS
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when both tables hold the same multiset of (CF_ID, PS_ID, 数量) rows. Cheap
    ''' checks run first: row count, distinct CF_ID and PS_ID counts and sums, and total quantity.
    ''' The last step sorts both tables by CF_ID,PS_ID and compares them row by row. For example,
    ''' out rows (CF 1, PS 5, 10) and (CF 1, PS 7, 3) against the same rows in reverse order sort
    ''' identically and return True.
    ''' </summary>
    Private Function Is_Delivery_Out_In_Same(ByVal dtOut As DataTable, ByVal dtIn As DataTable) As Boolean
        ' Two empty or absent tables count as the same.
        If (dtOut Is Nothing OrElse dtOut.Rows.Count = 0) And (dtIn Is Nothing OrElse dtIn.Rows.Count = 0) Then Return True
        ' Reached only when at least one side has rows, so a missing table on one side means a
        ' difference.
        If dtOut Is Nothing Or dtIn Is Nothing Then Return False
        If dtOut.Rows.Count <> dtIn.Rows.Count Then Return False

        Dim CF_IdsOut As List(Of Long) = Get_Distinct_Long_IDs(dtOut, "CF_ID")
        Dim CF_IdsIn As List(Of Long) = Get_Distinct_Long_IDs(dtIn, "CF_ID")
        If CF_IdsOut.Count <> CF_IdsIn.Count Then Return False
        If CF_IdsOut.Sum <> CF_IdsIn.Sum Then Return False

        Dim PS_IdsOut As List(Of Long) = Get_Distinct_Long_IDs(dtOut, "PS_ID")
        Dim PS_IdsIn As List(Of Long) = Get_Distinct_Long_IDs(dtIn, "PS_ID")
        If PS_IdsOut.Count <> PS_IdsIn.Count Then Return False
        If PS_IdsOut.Sum <> PS_IdsIn.Sum Then Return False
        Dim Out_Total As Decimal = DataControl.DC.Isnull(dtOut.Compute("Sum(数量)", ""), 0)
        Dim In_Total As Decimal = DataControl.DC.Isnull(dtIn.Compute("Sum(数量)", ""), 0)
        If Out_Total <> In_Total Then Return False

        ' Equal row counts were checked above, so DrI can be indexed in step with DrO.
        Dim DrO() As DataRow = dtOut.Select("", "CF_ID,PS_ID")
        Dim DrI() As DataRow = dtIn.Select("", "CF_ID,PS_ID")
        For I As Integer = 0 To DrO.Length - 1
            If DrO(I).Item("数量") <> DrI(I).Item("数量") OrElse DrO(I).Item("CF_ID") <> DrI(I).Item("CF_ID") OrElse DrO(I).Item("PS_ID") <> DrI(I).Item("PS_ID") Then
                Return False
            End If
        Next
        Return True


    End Function

    ''' <summary>
    ''' Highlights, in each detail grid, rows with no row in the other table having the same CF_ID,
    ''' PS_ID and quantity. Unlike Is_Delivery_Out_In_Same, matches are not paired one-to-one, so
    ''' duplicate rows on one side can all match a single row on the other.
    ''' </summary>
    Private Sub Compare_Delivery_Out_In()
        If dgvCD_In.DataSource Is Nothing Or dgvCD_Out.DataSource Is Nothing Then Exit Sub
        Dim dtOut As DataTable = dgvCD_Out.DataSource
        Dim dtIn As DataTable = dgvCD_In.DataSource
        Dim csOut As New DataGridViewCellStyle(dgvCD_Out.DefaultCellStyle)
        csOut.BackColor = Color.Red
        Dim csIn As New DataGridViewCellStyle(dgvCD_In.DefaultCellStyle)
        csIn.BackColor = Color.Red

        For R As Integer = 0 To dgvCD_Out.Rows.Count - 1
            Dim PS_ID As Integer = dgvCD_Out.Rows(R).Cells("PS_ID").Value
            Dim Qty As Long = dgvCD_Out.Rows(R).Cells("数量").Value
            Dim CF_ID As Integer = dgvCD_Out.Rows(R).Cells("CF_ID").Value
            Dim DRS() As DataRow = dtIn.Select("CF_ID=" & CF_ID & " And PS_ID=" & PS_ID & " And 数量=" & Qty)
            If DRS.Length = 0 Then
                dgvCD_Out.Rows(R).DefaultCellStyle = csOut
            End If
        Next
        For R As Integer = 0 To dgvCD_In.Rows.Count - 1
            Dim PS_ID As Integer = dgvCD_In.Rows(R).Cells("PS_ID").Value
            Dim Qty As Long = dgvCD_In.Rows(R).Cells("数量").Value
            Dim CF_ID As Integer = dgvCD_In.Rows(R).Cells("CF_ID").Value
            Dim DRS() As DataRow = dtOut.Select("CF_ID=" & CF_ID & " And PS_ID=" & PS_ID & " And 数量=" & Qty)
            If DRS.GetLength(0) = 0 Then
                dgvCD_In.Rows(R).DefaultCellStyle = csIn
            End If
        Next

    End Sub

End Class

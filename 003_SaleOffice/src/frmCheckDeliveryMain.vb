' Reconciles shipment records for the entry chosen in dgvAW against accounting-book records, and
' marks mismatches in red. Entering a dgvAW row sets the shared fields AW and iBook and fills the
' facility combo. Each load, check and query handler returns early while a field it needs is
' Nothing. On top of these fields sit a record-by-record check between fgCheckSumSHB and
' fgCheckSumSO, a per-delivery comparison driven from dgvCheckDelivery, and an in-transit matrix
' in fgOnWay that gives each delivery a column triple of shipped, received and in-transit
' quantities. A last button lists iBook records whose Delivery_ID has no row in Account_Delivery.
Imports ERP
Imports DataControl
Imports DataControl.DC
Imports C1_Common.CCommon
Public Class frmCheckDeliveryMain
    ''' <summary>
    ''' Set once in New from ERP_SHB.theBu. It is passed to the AcCheck queries, and its ID filters
    ''' the delivery list.
    ''' </summary>
    Dim iBu As Bu
    ''' <summary>
    ''' Chosen on dgvAW row entry. It becomes Nothing when the entered row has warehouse ID 0 or no
    ''' matching Bu_Ac row, and most buttons then do nothing.
    ''' </summary>
    Dim iBook As Ac_Book
    ''' <summary>
    ''' Replaced on every dgvAW row entry, including entries where iBook ends up Nothing, so AW can
    ''' be set while iBook is not.
    ''' </summary>
    Dim AW As t_Awarehouse
    Dim WA As WareHouse

    ''' <summary>
    ''' Destination facility and date range of the last in-transit query. btnOnWayQuery_Click writes
    ''' these before calling the fgOnWay_ helpers, and the helpers read these fields rather than the
    ''' controls, so all their queries share the same filter.
    ''' </summary>
    Dim OW_CF_ID As Integer
    Dim OW_SD As Date
    Dim OW_ED As Date


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        iBu = ERP_SHB.theBu
        LoadAW()

        ' Preselects the period that btnCheckDelivery_Click turns into a date filter through
        ' Bu.Get_Date_Option.
        cboCheckDeliveryDate.SelectedItem = "上月"
    End Sub
    ''' <summary>
    ''' Binds the list from t_cf_aw.aw_Get_List. dgvAW_RowEnter reads the Aw_ID cell of this list,
    ''' so the list must expose that column.
    ''' </summary>
    Private Sub LoadAW()
        dgvAW.DataSource = Nothing
        dgvAW.DataSource = t_cf_aw.aw_Get_List
        DataControl.AA.DV_Autosize_Columns(dgvAW, "AW_ID", Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub

    Private Sub dgvAW_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAW.RowEnter

        If Not dgvAW.CurrentRow Is Nothing Then
            Dim AW_ID As Integer
            ' The ID comes from the row being entered (e.RowIndex) and not from CurrentRow,
            ' because during RowEnter CurrentRow can still refer to the row being left.
            AW_ID = CType(dgvAW.Rows(e.RowIndex).Cells("Aw_ID").Value, Integer)
            Dim dt As DataTable = t_cf_aw.aw_Get_Service_List(AW_ID)

            dgvAW_Service.DataSource = dt
            DataControl.AA.DV_Hide_Columns(dgvAW_Service, "cf_aw", False)
            DataControl.AA.DV_Autosize_Columns(dgvAW_Service, "CF_ID", Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)


            ' AW is replaced before the warehouse check, so it refers to the new entry even when
            ' the method exits early below.
            AW = New t_Awarehouse(AW_ID)
            ' A zero warehouse ID leaves no book to look up, so iBook is cleared and the
            ' book-dependent handlers stay idle.
            If AW.f_Warehouse_ID = 0 Then
                iBook = Nothing
                Exit Sub
            End If
            WA = ERP_SHB.SHB.GetWarehouse(AW.f_Warehouse_ID)
            ' Finds the Bu_Ac books linked to this warehouse through Bu_W_Ac, limited to Ac_Type 4
            ' and the current theBu. Only the first row after ordering by Bu_ID becomes iBook.
            Dim dtAc As DataTable = GetTable("Select Bu_Ac.* From Bu_Ac " & _
                                                " Inner Join Bu_W_Ac On Bu_Ac.Ac_Book_ID=Bu_W_Ac.Ac_Book_ID" & _
                                                " Where Bu_W_Ac.Warehouse_ID=" & AW.f_Warehouse_ID & " And bu_Ac.Ac_Type=" & 4 & " And Bu_ID=" & ERP_SHB.theBu.ID & _
                                            " Order By Bu_Ac.Bu_ID ", True)
            If dtAc.Rows.Count = 0 Then
                iBook = Nothing
                Exit Sub
            End If
            iBook = New Ac_Book(ERP_SHB.theBu, dtAc.Rows(0))
            lblAc_Book.Text = iBook.Name

            'Kiểm tra những Customer Facility của AW đó
            Dim dt_dtCF_Hasing = GetTable("select customer_facility.Customer_ID, cf_aw.CF_ID,cf_chinese_name As 工厂 " & _
                                          " from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id" & _
                                          " where cf_aw.aw_id=" & AW.f_AW_ID & " Order by cf_aw.cf_ID ", True)
            cboOnWayDesCF.DataSource = dt_dtCF_Hasing
            cboOnWayDesCF.DisplayMember = "工厂"
            cboOnWayDesCF.ValueMember = "CF_ID"

        End If
    End Sub

    Private Sub btnLoadAcx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadAcx.Click
        If Not iBook Is Nothing AndAlso Not iBu Is Nothing AndAlso Not AW Is Nothing Then
            ' The one keyword from cboCheckSHBSum filters both sides, so both grids answer the
            ' same search.
            Dim Keyword As String = cboCheckSHBSum.Text


            Dim SHB_Start, SHB_End As Date
            SHB_Start = dtpCheckSumSHBStart.Value.Date
            SHB_End = dtpCheckSumSHBEnd.Value.Date
            fgCheckSumSHB.DataSource = Nothing
            ' The SHB side uses its own date pickers. Ac_ID stays in the table but is hidden, and
            ' btnCheckAcx_Click uses the presence of that column to tell this detail load from the
            ' summary load.
            fgCheckSumSHB.DataSource = iBu.AcCheck_Get_SHB_Out(iBu, AW, SHB_Start, SHB_End, Keyword)
            cfg_Hide_Columns(fgCheckSumSHB, "Ac_ID", False)

            Dim SO_Start, SO_End As Date
            SO_Start = dtpCheckSumSOStart.Value.Date
            SO_End = dtpCheckSumSOEnd.Value.Date
            fgCheckSumSO.DataSource = Nothing
            ' The book side is read from iBook with a separate date range, so a shipment and its
            ' book entry can be looked for in different periods.
            fgCheckSumSO.DataSource = iBu.AcCheck_Get_SO_In(iBook, SO_Start, SO_End, Keyword)
            cfg_Hide_Columns(fgCheckSumSO, "Ac_ID", False)
        End If
    End Sub

    ''' <summary>
    ''' Summary variant of btnLoadAcx_Click that binds the _Sum queries. It does not hide Ac_ID.
    ''' When the bound SHB table lacks that column, btnCheckAcx_Click falls back to presence-only
    ''' matching.
    ''' </summary>
    Private Sub btnLoadAcx_Sum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadAcx_Sum.Click
        If Not iBook Is Nothing AndAlso Not iBu Is Nothing AndAlso Not AW Is Nothing Then
            Dim Keyword As String = cboCheckSHBSum.Text


            Dim SHB_Start, SHB_End As Date
            SHB_Start = dtpCheckSumSHBStart.Value.Date
            SHB_End = dtpCheckSumSHBEnd.Value.Date
            fgCheckSumSHB.DataSource = Nothing
            fgCheckSumSHB.DataSource = iBu.AcCheck_Get_SHB_Out_Sum(iBu, AW, SHB_Start, SHB_End, Keyword)


            Dim SO_Start, SO_End As Date
            SO_Start = dtpCheckSumSOStart.Value.Date
            SO_End = dtpCheckSumSOEnd.Value.Date
            fgCheckSumSO.DataSource = Nothing
            fgCheckSumSO.DataSource = iBu.AcCheck_Get_SO_In_Sum(iBook, SO_Start, SO_End, Keyword)

        End If
    End Sub

    Private Sub btnCheckAcx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckAcx.Click
        ' Both grids must be loaded. Their DataSources are cast to DataTable, as the two load
        ' buttons bind them.
        If Not iBu Is Nothing AndAlso Not iBu Is Nothing AndAlso Not AW Is Nothing AndAlso Not fgCheckSumSHB.DataSource Is Nothing AndAlso Not fgCheckSumSO.DataSource Is Nothing Then
            Dim dtSum As DataTable = CType(fgCheckSumSHB.DataSource, DataTable)
            Dim dt As DataTable = CType(fgCheckSumSO.DataSource, DataTable)

            ' With Ac_ID present, each row is matched to a distinct counterpart. Without it, only
            ' the existence of an equal row is checked.
            If dtSum.Columns.Contains("Ac_ID") Then
                ' Holds the Ac_IDs of counterpart rows already claimed, so that each counterpart
                ' satisfies at most one row and the check is one-to-one.
                Dim ListAcCheck As New List(Of Long)

                ' Grid row 0 is the fixed header, so data rows start at 1. The matching row is
                ' looked up in the other side's DataTable.
                For i As Integer = 1 To fgCheckSumSHB.Rows.Count - 1
                    Dim PS_ID As Integer = fgCheckSumSHB(i, "PS_ID")
                    Dim Qty As Integer = fgCheckSumSHB(i, "数量")
                    Dim Customer As String = fgCheckSumSHB(i, "客户")
                    ' Single quotes in the customer name are doubled so the Select expression
                    ' stays valid. A match needs an equal customer, PS_ID and 数量.
                    Dim drFind() As DataRow = dt.Select("客户='" & Replace(Customer, "'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & Qty)
                    If drFind.GetLength(0) = 0 Then
                        fgCheckSumSHB.Rows(i).Style = fgCheckSumSHB.Styles("Red")
                    Else
                        Dim Is_Match_SHB_SO As Boolean = False
                        ' Example: two SHB rows with customer A, PS_ID 5 and quantity 10, and one
                        ' such SO row with Ac_ID 77. The first SHB row claims 77, and the second
                        ' finds 77 taken and turns red.
                        For k As Integer = 0 To drFind.Length - 1
                            Dim Ac_SO_ID As Long = CLng(drFind(k)("Ac_ID"))
                            If Not ListAcCheck.Contains(Ac_SO_ID) Then
                                ListAcCheck.Add(Ac_SO_ID)
                                Is_Match_SHB_SO = True
                                Exit For
                            End If
                        Next
                        If Is_Match_SHB_SO = False Then
                            fgCheckSumSHB.Rows(i).Style = fgCheckSumSHB.Styles("Red")
                        End If
                    End If

                Next

                ' The reverse pass claims Ac_IDs from the SHB table, which are a different ID set,
                ' so the claims start empty again.
                ListAcCheck.Clear()

                ' Reverse direction: each SO row is matched against the SHB table. Ac_SO_ID here
                ' holds the SHB-side Ac_ID.
                For i As Integer = 1 To fgCheckSumSO.Rows.Count - 1
                    Dim PS_ID As Integer = fgCheckSumSO(i, "PS_ID")
                    Dim Qty As Integer = fgCheckSumSO(i, "数量")
                    Dim Customer As String = fgCheckSumSO(i, "客户")

                    Dim drFind() As DataRow = dtSum.Select("客户='" & Replace(Customer, "'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & Qty)

                    If drFind.GetLength(0) = 0 Then
                        fgCheckSumSO.Rows(i).Style = fgCheckSumSO.Styles("Red")
                    Else
                        Dim Is_Match_SHB_SO As Boolean = False
                        For k As Integer = 0 To drFind.Length - 1
                            Dim Ac_SO_ID As Long = CLng(drFind(k)("Ac_ID"))
                            If Not ListAcCheck.Contains(Ac_SO_ID) Then
                                ListAcCheck.Add(Ac_SO_ID)
                                Is_Match_SHB_SO = True
                                Exit For
                            End If
                        Next
                        If Is_Match_SHB_SO = False Then
                            fgCheckSumSO.Rows(i).Style = fgCheckSumSO.Styles("Red")
                        End If
                    End If

                Next
            Else

                ' Summary mode tests existence only. Several rows on one side can all match a
                ' single row on the other side, and none of them turns red.
                For i As Integer = 1 To fgCheckSumSHB.Rows.Count - 1
                    Dim PS_ID As Integer = fgCheckSumSHB(i, "PS_ID")
                    Dim Qty As Integer = fgCheckSumSHB(i, "数量")
                    Dim Customer As String = fgCheckSumSHB(i, "客户")

                    Dim drFind() As DataRow = dt.Select("客户='" & Replace(Customer, "'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & Qty)
                    If drFind.Length = 0 Then
                        fgCheckSumSHB.Rows(i).Style = fgCheckSumSHB.Styles("Red")
                    End If
                Next

                For i As Integer = 1 To fgCheckSumSO.Rows.Count - 1
                    Dim PS_ID As Integer = fgCheckSumSO(i, "PS_ID")
                    Dim Qty As Integer = fgCheckSumSO(i, "数量")
                    Dim Customer As String = fgCheckSumSO(i, "客户")

                    Dim drFind() As DataRow = dtSum.Select("客户='" & Replace(Customer, "'", "''") & "' And PS_ID=" & PS_ID & " And 数量=" & Qty)
                    If drFind.GetLength(0) = 0 Then
                        fgCheckSumSO.Rows(i).Style = fgCheckSumSO.Styles("Red")
                    End If
                Next
            End If

        End If
    End Sub

    '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    'Xử lý dữ liệu
    '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////
#Region "Load & Check from Delivery"
    ''' <summary>
    ''' Lists this business's deliveries to the facilities of the selected AW for the period chosen
    ''' in cboCheckDeliveryDate.
    ''' </summary>
    Private Sub btnCheckDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckDelivery.Click
        If AW Is Nothing Then Exit Sub
        Dim Check_Option As ERP.DateOption
        Check_Option = Bu.Get_Date_Option(cboCheckDeliveryDate)

        Dim sSQL As String
        ' The inner joins on LC and DT leave out deliveries lacking either. CF_ID must belong to
        ' AW through CF_AW. Bu.MakeUp_Query_Date appends the date condition for the chosen option,
        ' and the newest deliveries come first.
        sSQL = "Select AD.Delivery_ID, Customer_Facility.CF_Chinese_Name As 发给客户, Delivery_Date As 发货日期, Lc.Lc_Name As 物流公司, Isnull(TrackNo,'') As 物流跟踪号, dt.Delivery As 物流方式, " & _
                " Isnull(AD.Done,0) As 完全交付," & vbCrLf & _
                " Isnull(Part_Done,0) As 部分交付 " & vbCrLf & _
                " From Account_Delivery AD " & vbCrLf & _
                " Inner Join LC On Ad.LC_ID=LC.LC_ID " & vbCrLf & _
                " Inner Join DT On AD.DT_ID=Dt.Dt_ID " & vbCrLf & _
                " Left Join Customer_Facility On AD.CF_ID=Customer_Facility.CF_ID " & vbCrLf & _
                " Where AD.Bu_ID=" & iBu.ID & vbCrLf & _
                " And Ad.CF_ID In (Select CF_ID From CF_AW Inner Join Awarehouse On CF_AW.AW_ID=Awarehouse.AW_ID Where Awarehouse.AW_ID=" & AW.f_AW_ID & ") " & vbCrLf & _
                Bu.MakeUp_Query_Date("Delivery_Date", Check_Option, #1/1/1900#, #1/1/1900#) & vbCrLf & _
                " Order By Delivery_Date Desc "

        dgvCheckDelivery.DataSource = GetTable(sSQL, True)
        ' Delivery_ID is hidden but kept, because dgvCheckDelivery_RowEnter and
        ' btnCheckOutDelivery_Click read it from each row.
        AA.DV_Hide_Columns(dgvCheckDelivery, "Delivery_ID", False)
        AA.DV_Autosize_Columns(dgvCheckDelivery, "完全交付,部分交付", Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
    End Sub

    Private Sub dgvCheckDelivery_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCheckDelivery.RowEnter
        ' iBook is required because the book-side table comes from it.
        If Not dgvCheckDelivery.DataSource Is Nothing AndAlso Not iBook Is Nothing Then
            If dgvCheckDelivery.Columns.Contains("Delivery_ID") Then
                Dim Delivery_ID As Long
                Delivery_ID = CLng(dgvCheckDelivery.Rows(e.RowIndex).Cells("Delivery_ID").Value)
                Dim iDelivery As New t_Account_Delivery
                ' For an ID with no record, the three detail grids keep showing the previous
                ' delivery.
                If iDelivery.IDExist(Delivery_ID) Then
                    iDelivery = New t_Account_Delivery(Delivery_ID)


                    dgvCD_Out.DataSource = Nothing
                    ' Out is the delivery content toward AW, and In is iBook's content for the
                    ' same Delivery_ID. Both need CF_ID, PS_ID and 数量 columns for the comparison.
                    dgvCD_Out.DataSource = iDelivery.Get_Delivery_Content_To_AW(AW)

                    dgvCD_In.DataSource = Nothing
                    dgvCD_In.DataSource = iBook.dtGet_SO_Delivery_Content(Delivery_ID)

                    ' Must run after both grids are bound, because it reads their DataSources.
                    Compare_Delivery_Out_In()
                    ' The receipt-detail grid's source is reset before the read, so a failed read
                    ' leaves it empty. The error is shown to the user.
                    Try
                        Load_DeliveryReceive(Delivery_ID)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the receipt records of one delivery from iBook, with the rows keyed by SID. Merged
    ''' ranges are cleared before merging so merges from the previously shown delivery do not
    ''' remain.
    ''' </summary>
    Private Sub Load_DeliveryReceive(ByVal Delivery_ID As Long)
        cfgDeliveryReceive.DataSource = Nothing
        cfgDeliveryReceive.DataSource = New t_Account_Delivery(Delivery_ID).Get_Receive_Record(iBook)
        cfg_Hide_Columns(cfgDeliveryReceive, "SID", False)
        cfgDeliveryReceive.MergedRanges.Clear()
        MergeCol(cfgDeliveryReceive, 1, "SID", "入库单号")
        MergeCol(cfgDeliveryReceive, 1, "SID", "日期")
    End Sub

#Region "Check in dgvCheckDelivery"
    ''' <summary>
    ''' Checks every listed delivery at once and paints a row red when Is_Delivery_Out_In_Same finds
    ''' a difference. Each row queries both tables again, so the time grows with the number of
    ''' listed deliveries. Rows whose ID has no record keep their style.
    ''' </summary>
    Private Sub btnCheckOutDelivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckOutDelivery.Click

        If Not CType(dgvCheckDelivery.DataSource, DataTable) Is Nothing AndAlso Not iBook Is Nothing Then
            ' Copies the grid's default style so only the background colour changes.
            Dim DeliveryStyle As New DataGridViewCellStyle(dgvCheckDelivery.DefaultCellStyle)
            DeliveryStyle.BackColor = Color.Red
            With dgvCheckDelivery
                For i As Integer = 0 To .Rows.Count - 1
                    Dim row As DataGridViewRow
                    row = .Rows(i)
                    Dim Delivery_ID As Long = CLng(row.Cells("Delivery_ID").Value)
                    If New t_Account_Delivery().IDExist(Delivery_ID) Then
                        Dim iDelivery As New t_Account_Delivery(Delivery_ID)
                        Dim dtOut As DataTable = iDelivery.Get_Delivery_Content_To_AW(AW)
                        Dim dtIn As DataTable = iBook.dtGet_SO_Delivery_Content(Delivery_ID)

                        If Is_Delivery_Out_In_Same(dtOut, dtIn) Then

                        Else
                            row.DefaultCellStyle = DeliveryStyle
                        End If
                    End If
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Decides whether the shipped and book tables hold the same lines. Cheap aggregate tests
    ''' reject most differences before the row-by-row pass. Two missing tables count as equal, and
    ''' exactly one missing counts as different.
    ''' </summary>
    Private Function Is_Delivery_Out_In_Same(ByVal dtOut As DataTable, ByVal dtIn As DataTable) As Boolean
        If dtOut Is Nothing And dtIn Is Nothing Then Return True
        If dtOut Is Nothing Or dtIn Is Nothing Then Return False


        Dim Rows_Count_Out As Integer = dtOut.Rows.Count
        Dim Rows_Count_In As Integer = dtIn.Rows.Count
        If Rows_Count_Out <> Rows_Count_In Then
            Return False
        End If
        ' Distinct-ID count and sum are only quick rejections. {1,4} and {2,3} both give count 2
        ' and sum 5 and pass here, and the positional loop below still catches them.
        Dim dtCF_Out As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(dtOut, "CF_ID")
        Dim dtCF_In As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(dtIn, "CF_ID")

        If dtCF_Out.Count <> dtCF_In.Count Then
            Return False
        End If

        If dtCF_Out.Sum <> dtCF_In.Sum Then
            Return False
        End If
        Dim dtPS_Out As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(dtOut, "PS_ID")
        Dim dtPS_In As List(Of Long) = DataControl.DC.Get_Distinct_Long_IDs(dtIn, "PS_ID")

        If dtPS_Out.Count <> dtPS_In.Count Then
            Return False
        End If

        If dtPS_Out.Sum <> dtPS_In.Sum Then
            Return False
        End If
        ' Equal totals are needed but not enough, because 3+7 and 5+5 both give 10.
        Dim Sum_Out As Decimal = DataControl.DC.Isnull(dtOut.Compute("Sum(数量)", ""), 0)
        Dim Sum_In As Decimal = DataControl.DC.Isnull(dtIn.Compute("Sum(数量)", ""), 0)

        If Sum_Out <> Sum_In Then
            Return False
        End If
        ' Both sides are sorted by CF_ID,PS_ID and were checked above to have equal row counts, so
        ' index i lines up on both sides. CF_ID, PS_ID and quantity are compared at each position.
        Dim dr_Out() As DataRow = dtOut.Select("", "CF_ID,PS_ID")
        Dim dr_In() As DataRow = dtIn.Select("", "CF_ID,PS_ID")
        For i As Integer = 0 To dr_Out.Length - 1
            If CLng(dr_Out(i)("CF_ID")) <> CLng(dr_In(i)("CF_ID")) OrElse CLng(dr_Out(i)("PS_ID")) <> CLng(dr_In(i)("PS_ID")) OrElse dr_Out(i)("数量") <> dr_In(i)("数量") Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Presence check in both directions on CF_ID, PS_ID and 数量, painting unmatched rows red.
    ''' Unlike Is_Delivery_Out_In_Same it ignores multiplicity, so two equal Out rows both match one
    ''' In row.
    ''' </summary>
    Private Sub Compare_Delivery_Out_In()
        ' If either grid is unbound there is nothing to compare.
        If dgvCD_In.DataSource Is Nothing Or dgvCD_Out.DataSource Is Nothing Then Exit Sub
        Dim dtOut As DataTable = CType(dgvCD_Out.DataSource, DataTable)
        Dim dtIn As DataTable = CType(dgvCD_In.DataSource, DataTable)
        Dim DeliveryOutStyle As New DataGridViewCellStyle(dgvCD_Out.DefaultCellStyle)
        DeliveryOutStyle.BackColor = Color.Red
        Dim DeliveryInStyle As New DataGridViewCellStyle(dgvCD_In.DefaultCellStyle)
        DeliveryInStyle.BackColor = Color.Red

        With dgvCD_Out
            For i As Integer = 0 To .Rows.Count - 1
                Dim PS_ID As Integer = CInt(.Rows(i).Cells("PS_ID").Value)
                Dim Qty As Long = CLng(.Rows(i).Cells("数量").Value)
                Dim CF_ID As Integer = CInt(.Rows(i).Cells("CF_ID").Value)

                Dim drFin() As DataRow = dtIn.Select("CF_ID=" & CF_ID & " And PS_ID=" & PS_ID & " And 数量=" & Qty)
                If drFin.Length = 0 Then .Rows(i).DefaultCellStyle = DeliveryOutStyle
            Next
        End With
        With dgvCD_In
            For i As Integer = 0 To .Rows.Count - 1
                Dim PS_ID As Integer = CInt(.Rows(i).Cells("PS_ID").Value)
                Dim Qty As Long = CLng(.Rows(i).Cells("数量").Value)
                Dim CF_ID As Integer = CInt(.Rows(i).Cells("CF_ID").Value)

                Dim drFout() As DataRow = dtOut.Select("CF_ID=" & CF_ID & " And PS_ID=" & PS_ID & " And 数量=" & Qty)
                If drFout.GetLength(0) = 0 Then .Rows(i).DefaultCellStyle = DeliveryInStyle
            Next
        End With
    End Sub
#End Region

#End Region

#Region "Check in OnWay"

    ''' <summary>
    ''' Builds the in-transit matrix for one destination facility: one row per product version and,
    ''' per delivery, shipped, received and remaining quantities, followed by product totals and a
    ''' 合计 row.
    ''' </summary>
    Private Sub btnOnWayQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnWayQuery.Click
        If Not IsNumeric(cboOnWayDesCF.SelectedValue) OrElse iBook Is Nothing Then
            fgOnWay.DataSource = Nothing
            Exit Sub
        End If

        Dim DesCF_ID As Integer = CInt(cboOnWayDesCF.SelectedValue)
        Dim SD As Date = dtpOnWaySD.Value.Date
        Dim ED As Date = dtpOnWayED.Value.Date

        ' The fgOnWay_ helpers read these fields, so they must be written before any helper is
        ' called.
        OW_CF_ID = DesCF_ID
        OW_SD = SD
        OW_ED = ED
        'Dung de kiem tra xem tuong lai co phat sinh hang muc nao them ko?
        'Lấy đối tượng
        Dim dtProducts As DataTable = fgOnWay_Basic_Data()
        ' Nothing means no delivery sheet to this facility in the range. This also guarantees
        ' fgOnWay_dtDeliveryAc finds at least one book for the same filter, so its query text is
        ' never empty.
        If dtProducts Is Nothing Then
            fgOnWay.DataSource = Nothing
            Exit Sub
        End If
        'Nghiệp vụ phát hàng đối với 1 nhóm cf nào đó
        Dim dtDeliveryAc As DataTable = fgOnWay_dtDeliveryAc()
        Dim dtDelivery As DataTable = fgOnWay_dtDelivery()
        Dim dtArrive As DataTable = fgOnWay_dtArrive()
        ' Columns are added to dtProducts before binding so the grid picks them up. Formatting
        ' runs after binding because it addresses grid columns by name.
        fgOnWay_Basic_Data_Extend(dtProducts, dtDelivery, dtDeliveryAc, dtArrive)
        ' Clears merges from a previous query before rebinding.
        fgOnWay.MergedRanges.Clear()
        fgOnWay.DataSource = dtProducts
        fgOnWay_Format_Merge(dtDelivery)
    End Sub
    Private Function fgOnWay_Basic_Data() As DataTable

        Dim sSQL As String
        ' Books referenced by sheets of deliveries to this facility within the range. Each book
        ' has its own table, read from Ac_Table.
        Dim Delivery_dtAc_Books As DataTable = GetTable("Select Distinct Account_Delivery_Sheet.Ac_Book_ID " & _
                " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID, True)
        If Delivery_dtAc_Books.Rows.Count = 0 Then Return Nothing

        ' Union removes repeated PS_IDs across books, so each product version appears once.
        Dim vSQL As String = ""
        For i As Integer = 0 To Delivery_dtAc_Books.Rows.Count - 1
            Dim Ac_Book_ID As Integer = CInt(Delivery_dtAc_Books.Rows(i)("Ac_Book_ID"))
            Dim dtAc As Ac_Book = iBu.Get_Ac_Book_ByID(Ac_Book_ID)
            Dim sSQL_Ac As String = ""
            ' Each book table is joined through SID and kept to Ac_Title_ID 657 or 658, the same
            ' filter fgOnWay_dtDeliveryAc uses for quantities.
            sSQL_Ac = "Select Distinct PS_ID " & vbCrLf & _
                    " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & vbCrLf & _
                    " Inner Join " & dtAc.Ac_Table & " As AC On Ac.SID=Account_Delivery_Sheet.SID " & vbCrLf & _
                    " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
                    " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & vbCrLf & _
                    " And AC.Ac_Title_ID In (657,658) "

            If i = 0 Then
                vSQL = sSQL_Ac
            Else
                vSQL = vSQL & " Union " & vbCrLf & sSQL_Ac
            End If
        Next

        Dim sSQL_Arrive As String
        ' Adds versions recorded in iBook's table against this facility (Ac_Entity), so a version
        ' that was only received still gets a row.
        sSQL_Arrive = "Select Distinct PS_ID " & _
                " From Account_Delivery " & _
                " Inner Join " & iBook.Ac_Table & " As AC On Ac.Delivery_ID=Account_Delivery.Delivery_ID " & vbCrLf & _
                " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
                " And Ac.Ac_Entity=" & OW_CF_ID & vbCrLf
        vSQL = vSQL & " Union " & vbCrLf & sSQL_Arrive

        ' The left join on dbo.Get_Product_Program_By_CF keeps versions without a program, with
        ' their program columns empty. The ten selected columns and their order must match the
        ' base names in fgOnWay_Format_Merge.
        sSQL = "Select PNo.Program_ID, Product.Product_ID, " & _
                " PNo.Program_Name As 项目, PNo.No, PS_Version.PS_ID,Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称, " & vbCrLf & _
                " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本,dbo.Get_Product_Version_Latest(Product.Product_ID) As 最新版本 " & _
                " From (" & vSQL & ") As PS " & vbCrLf & _
                " Inner Join PS_Version On PS.PS_ID=PS_Version.PS_ID " & vbCrLf & _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & vbCrLf & _
                " Left Join dbo.Get_Product_Program_By_CF(" & OW_CF_ID & ") As PNo On PNo.Product_ID=Product.Product_ID " & _
                " Order By PNo.Program_ID, PNo.No "

        Return GetTable(sSQL, True)
    End Function
    ''' <summary>
    ''' One row per delivery with a sheet to the facility. Ordering by date, then ID, fixes the
    ''' index i in the 发货i/入库i/在途i column names, so the triples run left to right by shipping date.
    ''' </summary>
    Private Function fgOnWay_dtDelivery() As DataTable
        Return DC.GetTable("Select Account_Delivery.Delivery_ID, Delivery_Date,Account_Delivery.TrackNo, Account_Delivery.Done " & _
            " From Account_Delivery " & _
            " Inner Join (Select Distinct Account_Delivery.Delivery_ID " & _
                    " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                    " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                    " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " ) As ADx" & _
                    " On ADx.Delivery_ID=Account_Delivery.Delivery_ID " & _
            " Order By Delivery_Date, Account_Delivery.Delivery_ID ", True)
    End Function

    ''' <summary>
    ''' Shipped quantity per delivery and version, summed within each book that the matching sheets
    ''' reference.
    ''' </summary>
    Private Function fgOnWay_dtDeliveryAc() As DataTable

        'Hàng cái lấy theo maặt hàng Dic
        Dim Delivery_dtAc_Books As DataTable = GetTable("Select Distinct Account_Delivery_Sheet.Ac_Book_ID " & _
                " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & _
                " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & _
                " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID, True)

        Dim vSQL As String = ""
        ' An empty book list would leave vSQL empty. btnOnWayQuery_Click calls this only after
        ' fgOnWay_Basic_Data found books with the same filter.
        For i As Integer = 0 To Delivery_dtAc_Books.Rows.Count - 1
            Dim Ac_Book_ID As Integer = CInt(Delivery_dtAc_Books.Rows(i)("Ac_Book_ID"))
            Dim dtAc As Ac_Book = iBu.Get_Ac_Book_ByID(Ac_Book_ID)
            Dim sSQL_Ac As String = ""
            sSQL_Ac = "Select Account_Delivery.Delivery_ID, PS_ID, Sum(Ac_Quantity) As Qty " & vbCrLf & _
                    " From Account_Delivery Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " & vbCrLf & _
                    " Inner Join " & dtAc.Ac_Table & " As AC On Ac.SID=Account_Delivery_Sheet.SID " & vbCrLf & _
                    " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
                    " And Account_Delivery_Sheet.CF_ID=" & OW_CF_ID & " And AC.Ac_Title_ID In (657,658) " & _
                    " Group By Account_Delivery.Delivery_ID, PS_ID "

            If i = 0 Then
                vSQL = sSQL_Ac
            Else
                ' Union All keeps identical rows from different books. If two books each ship 10
                ' of PS_ID 5 in delivery 9, both (9,5,10) rows survive, and Union would keep only
                ' one and undercount.
                vSQL = vSQL & " Union All " & vbCrLf & sSQL_Ac
            End If
        Next
        Return DC.GetTable(vSQL, True)
    End Function
    ''' <summary>
    ''' Received quantity per delivery and version from iBook's table, linked through Delivery_ID
    ''' and limited to Ac_Entity equal to the facility.
    ''' </summary>
    Private Function fgOnWay_dtArrive() As DataTable
        Dim sSQL As String

        sSQL = "Select Account_Delivery.Delivery_ID, PS_ID, Sum(Ac_Quantity) As Qty " & _
                " From Account_Delivery " & _
                " Inner Join " & iBook.Ac_Table & " As AC On Ac.Delivery_ID=Account_Delivery.Delivery_ID " & vbCrLf & _
                " Where Account_Delivery.Delivery_Date Between '" & OW_SD & "' And '" & OW_ED & "' " & vbCrLf & _
                " And Ac.Ac_Entity=" & OW_CF_ID & vbCrLf & _
                " Group By Account_Delivery.Delivery_ID, PS_ID "

        Return GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Turns the per-delivery quantity tables into columns of dtProducts, then adds product totals
    ''' and a closing 合计 row.
    ''' </summary>
    Private Sub fgOnWay_Basic_Data_Extend(ByVal dtProducts As DataTable, ByVal dtDelivery As DataTable, ByVal dtDeliveryAc As DataTable, ByVal dtArriveAcSum As DataTable)
        'Nối bằng cột cho nó đẹp
        Dim dtCol As DataColumn
        ' Each delivery gets three adjacent columns in the order 发货, 入库, 在途. The tsm handlers rely
        ' on this order when they toggle index, +1 and +2.
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            dtCol = New DataColumn("发货" & i, Type.GetType("System.Int32"))
            dtProducts.Columns.Add(dtCol)
            dtCol = New DataColumn("入库" & i, Type.GetType("System.Int32"))
            dtProducts.Columns.Add(dtCol)
            dtCol = New DataColumn("在途" & i, Type.GetType("System.Int32"))
            dtProducts.Columns.Add(dtCol)
        Next
        dtCol = New DataColumn("发货", Type.GetType("System.Int32"))
        dtProducts.Columns.Add(dtCol)
        dtCol = New DataColumn("入库", Type.GetType("System.Int32"))
        dtProducts.Columns.Add(dtCol)
        dtCol = New DataColumn("在途", Type.GetType("System.Int32"))
        dtProducts.Columns.Add(dtCol)
        'Dien du lieu vao
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            Dim Delivery_ID As Long = CLng(dtDelivery.Rows(i)("Delivery_ID"))
            For j As Integer = 0 To dtProducts.Rows.Count - 1
                Dim PS_ID As Integer = CInt(dtProducts.Rows(j)("PS_ID"))
                Dim DeliverySum As Object = DC.Find_In_Table(dtDeliveryAc, "Delivery_ID,PS_ID", New Object() {Delivery_ID, PS_ID}, "Qty")
                If Not IsDBNull(DeliverySum) Then
                    dtProducts.Rows(j)("发货" & i) = DeliverySum
                End If
                Dim ArriveSum As Object = DC.Find_In_Table(dtArriveAcSum, "Delivery_ID,PS_ID", New Object() {Delivery_ID, PS_ID}, "Qty")
                If Not IsDBNull(ArriveSum) Then
                    dtProducts.Rows(j)("入库" & i) = ArriveSum
                End If
                ' In-transit is written only when a lookup returned a value and the difference is
                ' nonzero. Shipped 100 and received 60 gives 40, and shipped 50 and received 50
                ' leaves the cell blank.
                If Not IsDBNull(DeliverySum) Or Not IsDBNull(ArriveSum) Then
                    If DC.Isnull(DeliverySum, 0) - DC.Isnull(ArriveSum, 0) <> 0 Then
                        dtProducts.Rows(j)("在途" & i) = DC.Isnull(DeliverySum, 0) - DC.Isnull(ArriveSum, 0)
                    End If
                End If
            Next
        Next
        ' Product totals over all deliveries. Here 在途 is written even when it is zero, unlike the
        ' per-delivery cells.
        For j As Integer = 0 To dtProducts.Rows.Count - 1
            Dim PS_ID As Integer = CInt(dtProducts.Rows(j)("PS_ID"))
            Dim DeliverySum As Object = DC.Find_In_Table_Compute(dtDeliveryAc, "PS_ID", New Object() {PS_ID}, "Sum(Qty)")
            Dim ArriveSum As Object = DC.Find_In_Table_Compute(dtArriveAcSum, "PS_ID", New Object() {PS_ID}, "Sum(Qty)")
            dtProducts.Rows(j)("发货") = DeliverySum
            dtProducts.Rows(j)("入库") = ArriveSum
            dtProducts.Rows(j)("在途") = DC.Isnull(DeliverySum, 0) - DC.Isnull(ArriveSum, 0)
        Next
        ' The total row carries "合计" in 版本 and leaves PS_ID as DBNull, which fgOnWay_Format_Merge
        ' uses to skip it in the version check.
        Dim rw As DataRow
        rw = dtProducts.NewRow
        rw("版本") = "合计"
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            Dim Delivery_ID As Integer = CInt(dtDelivery.Rows(i)("Delivery_ID"))
            Dim DeliverySum As Object = DC.Find_In_Table_Compute(dtDeliveryAc, "Delivery_ID", New Object() {Delivery_ID}, "Sum(Qty)")
            Dim ArriveSum As Object = DC.Find_In_Table_Compute(dtArriveAcSum, "Delivery_ID", New Object() {Delivery_ID}, "Sum(Qty)")
            rw("发货" & i) = DeliverySum
            rw("入库" & i) = ArriveSum
            If DC.Isnull(DeliverySum, 0) - DC.Isnull(ArriveSum, 0) <> 0 Then
                rw("在途" & i) = DC.Isnull(DeliverySum, 0) - DC.Isnull(ArriveSum, 0)
            End If
        Next
        ' Grand totals are taken from the whole tables, not from the filled cells.
        Dim Sum_dtDeliveryAc As Object = dtDeliveryAc.Compute("Sum(Qty)", "")
        Dim Sum_dtArriveAcSum As Object = dtArriveAcSum.Compute("Sum(Qty)", "")
        rw("发货") = Sum_dtDeliveryAc
        rw("入库") = Sum_dtArriveAcSum
        rw("在途") = DC.Isnull(Sum_dtDeliveryAc, 0) - DC.Isnull(Sum_dtArriveAcSum, 0)
        dtProducts.Rows.Add(rw)
    End Sub
    ''' <summary>
    ''' Builds the two-row header, sets the column styles and widths, and applies shading, version
    ''' highlighting and freezing to the bound fgOnWay.
    ''' </summary>
    Private Sub fgOnWay_Format_Merge(ByVal dtDelivery As DataTable)
        Dim dtMergeRows As New List(Of String)
        ' Header texts for the top row, one entry per data column: ten base names, three copies
        ' per delivery, then three for the totals. The count must equal 10+3n+3, which is 19 for
        ' two deliveries.
        dtMergeRows.AddRange(New String() {"Program_ID", "Product_ID", "项目", "No", "PS_ID", "产品通称", "名称", "客户零件号", "版本", "最新版本"})

        Dim Col_Width As Integer = 45
        For i As Integer = 0 To dtDelivery.Rows.Count - 1
            Dim Delivery_ID As Integer = CInt(dtDelivery.Rows(i)("Delivery_ID"))
            Dim DeliveryDate As Date
            Dim MergeHeader As String
            DeliveryDate = CDate(dtDelivery.Rows(i)("Delivery_Date"))
            ' TrackNo, a line break and month.day: a 5 March delivery shows "3.5". A check mark is
            ' added when Done was set at query time.
            MergeHeader = dtDelivery.Rows(i)("TrackNo") & vbCrLf & DeliveryDate.Month & "." & DeliveryDate.Day
            If DC.Isnull(dtDelivery.Rows(i)("Done"), False) = True Then
                MergeHeader = MergeHeader & "√"
            End If
            ' Three identical texts let free merging join the top header across the delivery's
            ' triple.
            dtMergeRows.AddRange(New String() {MergeHeader, MergeHeader, MergeHeader})
            'Format
            fgOnWay.Cols("发货" & i).Caption = "发货"
            fgOnWay.Cols("发货" & i).Width = Col_Width
            fgOnWay.Cols("发货" & i).Style = fgOnWay.Styles("Delivery")
            ' Delivery_ID in UserData marks delivery columns. The total columns get none, so the
            ' tsm handlers skip them through IsNumeric.
            fgOnWay.Cols("发货" & i).UserData = Delivery_ID
            fgOnWay.Cols("入库" & i).Caption = "入库"
            fgOnWay.Cols("入库" & i).Width = Col_Width
            fgOnWay.Cols("入库" & i).Style = fgOnWay.Styles("Arrive")
            fgOnWay.Cols("入库" & i).UserData = Delivery_ID
            fgOnWay.Cols("在途" & i).Caption = "在途"
            fgOnWay.Cols("在途" & i).Width = Col_Width
            fgOnWay.Cols("在途" & i).Style = fgOnWay.Styles("OnWay")
            fgOnWay.Cols("在途" & i).UserData = Delivery_ID
        Next

        fgOnWay.Cols("发货").Width = Col_Width
        fgOnWay.Cols("发货").Style = fgOnWay.Styles("Delivery")
        fgOnWay.Cols("入库").Width = Col_Width
        fgOnWay.Cols("入库").Style = fgOnWay.Styles("Arrive")
        fgOnWay.Cols("在途").Width = Col_Width
        fgOnWay.Cols("在途").Style = fgOnWay.Styles("OnWay")

        dtMergeRows.AddRange(New String() {"合计", "合计", "合计"})

        ' With two fixed rows, moving row 0 to position 1 puts the column captions (发货/入库/在途) in
        ' row 1, which the tsm handlers test. Row 0 is left for the merged header texts.
        fgOnWay.Rows.Fixed = 2
        fgOnWay.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        fgOnWay.Rows(0).Move(1)
        fgOnWay.Rows(0).DataType = Type.GetType("System.String")
        fgOnWay.Rows(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        'Ghi dữ liệu vào hàng Header
        For i As Integer = 1 To fgOnWay.Cols.Count - 1
            ' Column 0 is the fixed row-header column, so data column i takes entry i-1.
            fgOnWay(0, i) = dtMergeRows(i - 1)
        Next

        'Merge các cột bên trái và bên phải
        fgOnWay.Rows(0).AllowMerging = True
        ' Base columns may merge vertically, so a name repeated in rows 0 and 1 shows as one cell.
        ' Delivery columns keep their captions separate.
        For i As Integer = 0 To fgOnWay.Cols("最新版本").Index
            fgOnWay.Cols(i).AllowMerging = True
        Next
        fgOnWay.Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgOnWay.Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        fgOnWay.Rows(0).Height = 40
        fgOnWay.Rows(1).Height = 20
        cfg_Hide_Columns(fgOnWay, "Program_ID,Product_ID", False)
        fgOnWay.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        MergeCol(fgOnWay, 1, "项目")


        cfg_Set_Width(fgOnWay, "项目", 60)
        cfg_Set_Width(fgOnWay, "PS_ID", 40)
        cfg_AutoSize_Columns(fgOnWay, "No,产品通称,名称,客户零件号,版本", 0)
        cfg_Set_Width(fgOnWay, "最新版本", 40)
        cfg_Set_Width(fgOnWay, "No", 40)

        ' Shades every second row of the descriptive columns, starting at the first data row.
        For i As Integer = fgOnWay.Rows.Fixed To fgOnWay.Rows.Count - 1 Step 2
            'Tô màu No,PS_ID
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("NO").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("PS_ID").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("产品通称").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("客户零件号").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("名称").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("版本").Index, fgOnWay.Styles("Alternate"))
            fgOnWay.SetCellStyle(i, fgOnWay.Cols("最新版本").Index, fgOnWay.Styles("Alternate"))
        Next
        ' Marks 版本 when it differs from 最新版本. The 合计 row is skipped because its PS_ID is DBNull.
        For i As Integer = fgOnWay.Rows.Fixed To fgOnWay.Rows.Count - 1
            If Not IsDBNull(fgOnWay(i, "PS_ID")) Then
                If fgOnWay(i, "版本") <> fgOnWay(i, "最新版本") Then
                    fgOnWay.SetCellStyle(i, fgOnWay.Cols("版本").Index, fgOnWay.Styles("PS_Ver_Err"))
                End If
            End If
        Next

        fgOnWay.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
        ' Keeps the descriptive columns up to 最新版本 in view while the delivery triples scroll.
        fgOnWay.Cols.Frozen = fgOnWay.Cols("最新版本").Index
    End Sub
    ''' <summary>
    ''' For the current row fgOnWay.Row, shows only the deliveries in which that row shipped a
    ''' nonzero quantity. Each triple is found by the "发货" caption in header row 1.
    ''' </summary>
    Private Sub tsmCurrentRow_ShowData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCurrentRow_ShowData.Click
        If Not fgOnWay.DataSource Is Nothing Then
            If fgOnWay.Cols.Contains("PS_ID") Then
                For i As Integer = 0 To fgOnWay.Cols.Count - 1
                    Dim col As C1.Win.C1FlexGrid.Column
                    col = fgOnWay.Cols(i)
                    If IsNumeric(col.UserData) Then
                        If fgOnWay(1, col.Index) = "发货" Then
                            If DC.Isnull(fgOnWay(fgOnWay.Row, col.Index), 0) = 0 Then
                                fgOnWay.Cols(col.Index).Visible = False
                                fgOnWay.Cols(col.Index + 1).Visible = False
                                fgOnWay.Cols(col.Index + 2).Visible = False
                            Else
                                fgOnWay.Cols(col.Index).Visible = True
                                fgOnWay.Cols(col.Index + 1).Visible = True
                                fgOnWay.Cols(col.Index + 2).Visible = True
                            End If
                        End If
                    End If

                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Hides the triples of deliveries whose f_Done is set. Each delivery is loaded again at click
    ''' time, so the result can differ from the check mark written into the header at query time.
    ''' </summary>
    Private Sub tsmHide_Done_Delivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmHide_Done_Delivery.Click
        If Not fgOnWay.DataSource Is Nothing Then
            For i As Integer = 0 To fgOnWay.Cols.Count - 1
                Dim col As C1.Win.C1FlexGrid.Column
                col = fgOnWay.Cols(i)
                If IsNumeric(col.UserData) Then
                    If fgOnWay(1, col.Index) = "发货" Then
                        Dim Delivery_ID As Integer = CInt(col.UserData)
                        ' Nonzero IDs only, since each ID is loaded as a t_Account_Delivery.
                        If Delivery_ID > 0 Then
                            Dim iDL As New t_Account_Delivery(Delivery_ID)
                            If iDL.f_Done = True Then
                                fgOnWay.Cols(col.Index).Visible = False
                                fgOnWay.Cols(col.Index + 1).Visible = False
                                fgOnWay.Cols(col.Index + 2).Visible = False
                            Else
                                fgOnWay.Cols(col.Index).Visible = True
                                fgOnWay.Cols(col.Index + 1).Visible = True
                                fgOnWay.Cols(col.Index + 2).Visible = True
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Makes every delivery triple visible again, undoing both hide actions.
    ''' </summary>
    Private Sub tsmShowAllHidenCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmShowAllHidenCols.Click
        If Not fgOnWay.DataSource Is Nothing Then
            If fgOnWay.Cols.Contains("PS_ID") Then
                For i As Integer = 0 To fgOnWay.Cols.Count - 1
                    Dim col As C1.Win.C1FlexGrid.Column = fgOnWay.Cols(i)
                    If IsNumeric(col.UserData) Then
                        If fgOnWay(1, col.Index) = "发货" Then
                            fgOnWay.Cols(col.Index).Visible = True
                            fgOnWay.Cols(col.Index + 1).Visible = True
                            fgOnWay.Cols(col.Index + 2).Visible = True
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Lists iBook records with a non-null Delivery_ID that has no row in Account_Delivery. Except
    ''' returns the book's Delivery_IDs minus those in Account_Delivery, and In keeps the records
    ''' carrying them.
    ''' </summary>
    Private Sub btnAcIn_Without_Real_Delivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcIn_Without_Real_Delivery.Click
        If Not iBook Is Nothing Then
            Dim sSQL As String
            sSQL = "Select Ac_ID, Delivery_ID, Ac_Date As 日期, Ac_Entity, Ac_Entity_Name As 客户, " & _
                    " PS_ID, dbo.Get_PS_Info(PS_ID) As 产品, LotID, AcLotNo As 批次, Ac_Quantity As 数量, Op_Date As 操作日期" & _
                    " From " & iBook.Ac_Table & _
                    " Where Not Delivery_ID Is Null " & _
                    " And Delivery_ID In ( Select Delivery_ID From " & iBook.Ac_Table & " Except Select Delivery_ID From Account_Delivery ) "
            Dim dt As DataTable = GetTable(sSQL, True)
            dgvNullDelivery.DataSource = dt

        End If
    End Sub

End Class

' Builds and checks the invoice lines of a customer invoice form. dgvSII holds one bound row per
' invoice line, and hts maps each of those DataRows to a table of the sale-value rows (SV_ID, 数量,
' 金额, 税额) it combines. cfgSV lists candidate sale values with a 包含 tick column, and cfgSV_CII
' shows line detail. The status-strip totals are recomputed from dgvSII's table. Saving runs
' customer, content, title-mix and date checks in that order before inserting or updating
' according to FM, while AutoSelect ticks cfgSV rows until a tax-included limit is reached and
' trims the quantity of the last sale value.
Imports DataControl.DC
Imports ERP
Imports ERP.t_Pub
Imports ERP.t_sale_value
Imports DataControl.AA
Imports ERP.t_Document_Flow
Imports ERP.ERP_SHB
Imports C1.Win.C1FlexGrid
Imports C1_Common.CCommon


Imports DataControl

Partial Public Class frmCustomer_Invoice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds dt to cfgSV_CII, adds a sum row for 金额 and then for 税额, and applies merging,
    ''' visibility, sizing, read-only and number formats. NoCellChange is held True for the whole
    ''' rebuild and reset only at the end, so an exception in between leaves it True.
    ''' </summary>
    Private Sub Load_SV_CII(ByVal dt As DataTable)
        NoCellChange = True
        With cfgSV_CII
            .DataSource = dt

            Dim col As Integer
            col = .Cols("金额").Index
            .Subtotal(AggregateEnum.Sum, -1, -1, col)
            col = .Cols("税额").Index
            .Subtotal(AggregateEnum.Sum, -1, -1, col)

            .AllowMerging = AllowMergingEnum.RestrictCols
            cfg_Set_Col_Merging(cfgSV_CII, "开票编码,货物,规格型号", True)
            cfg_Hide_Columns(cfgSV_CII, "SV_CII_ID,State,SV_ID", False)
            cfg_AutoSize_Columns(cfgSV_CII, "SV_ID,货物", 0)
            cfg_ReadOnly_Columns(cfgSV_CII, "SV_ID,开票编码,货物,规格型号,税率,单价,金额,税额", False)
            cfg_Format_Columns(cfgSV_CII, "数量", "###,###,###,###,###,##0.##")
            cfg_Format_Columns(cfgSV_CII, "单价,金额,税额", "###,###,###,###,###,##0.##########")

            cfg_Hide_Columns(cfgSV_CII, "税率", False)
        End With
        NoCellChange = False
    End Sub

#Region "类型"


    ''' <summary>
    ''' Makes 税率 editable again when the normal type is chosen; any exception is swallowed.
    ''' </summary>
    Private Sub rbNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNormal.CheckedChanged
        Try
            If rbNormal.Checked Then
                DV_ReadOnly_Columns(dgvSII, "税率", False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Locks 税率 and writes the same fixed rate into every existing line, skipping the grid's
    ''' new-row placeholder because it has no bound DataRow.
    ''' </summary>
    Private Sub rbZeng_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbZeng.CheckedChanged
        Try
            If rbZeng.Checked Then
                DV_ReadOnly_Columns(dgvSII, "税率", True)

                '--设定税率
                Dim i As Integer
                With dgvSII
                    For i = 0 To .Rows.Count - 1
                        If Not .Rows(i).IsNewRow Then
                            .Rows(i).Cells("税率").Value = 0.17
                        End If
                    Next
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "开票内容--(dgvSII)"

    Private Sub rbAbroad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAbroad.CheckedChanged, rbFromCustomer.CheckedChanged

    End Sub

    ''' <summary>
    ''' Refreshes the status strip from dgvSII's table. Currency text and its CID tag come from the
    ''' first row only. Each Compute sum falls back to 0 through Isnull when it yields no value.
    ''' With no rows, only the count ("0笔") and bare labels are shown.
    ''' </summary>
    Private Sub dgvSII_Tss_Sum()
        Dim dt As DataTable
        dt = dgvSII.DataSource
        If dt.Rows.Count > 0 Then
            tssCurrency.Text = ("币种：" & dt.Rows(0)("币种"))
            tssCurrency.Tag = dt.Rows(0)("CID")

            ttssSIICount.Text = dt.Rows.Count & "笔"

            Dim tol As Double = Isnull(dt.Compute("Sum(金额)", ""), 0)
            Dim tax As Double = Isnull(dt.Compute("Sum(税额) ", ""), 0)
            Dim tou As Double = Isnull(dt.Compute("Sum(含税金额) ", ""), 0)

            tssTotal.Text = "含税金额 " & Format(tou, "###,###,###,###,###,##0.##")
            tssTax.Text = "税额 " & Format(tax, "###,###,###,###,###,##0.##")
            tssTotalNoTax.Text = "金额 " & Format(tol, "###,###,###,###,###,##0.##")
        Else
            ttssSIICount.Text = dt.Rows.Count & "笔"
            tssTotal.Text = "含税金额 "
            tssTax.Text = "税额 "
            tssTotalNoTax.Text = "金额 "
        End If
    End Sub

    Private Sub dgvSV_CII_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub

    ''' <summary>
    ''' Finds the invoice line whose linked sale-value table contains the SV_ID of cfgSV's current
    ''' row. It focuses that line's 货物 cell and locates the same SV_ID in cfgSV_CII. Row 0 of cfgSV
    ''' is the fixed header, hence the Row &gt; 0 test.
    ''' </summary>
    Private Sub tsmiLocateSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiLocateSV.Click
        Dim i As Integer
        If cfgSV.DataSource IsNot Nothing Then
            If cfgSV.Row > 0 Then
                Dim SV_ID As Long = cfgSV.Item(cfgSV.Row, "SV_ID")
                Dim finded As Boolean = False

                With dgvSII
                    For i = 0 To .Rows.Count - 1
                        If Not .Rows(i).IsNewRow Then
                            Dim dr As DataRow
                            dr = .Rows(i).DataBoundItem.Row
                            Dim dtl As DataTable
                            dtl = hts(dr)
                            Dim j As Integer
                            For j = 0 To dtl.Rows.Count - 1
                                If dtl.Rows(j).Item("SV_ID") = SV_ID Then
                                    finded = True
                                    dgvSII.CurrentCell = dgvSII.Rows(i).Cells("货物")
                                    '--定位cfgSV_CII中的记录位置

                                    cfg_Locate_Row(cfgSV_CII, "SV_ID", SV_ID)

                                    Exit For
                                End If
                            Next
                            ' finded lets the outer row loop stop at the first matching line;
                            ' without it the scan would continue and could refocus a later line.
                            If finded Then
                                Exit For
                            End If
                        End If
                    Next
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the sum of the selected dgvSII cells; a sum of exactly 0 blanks the text rather than
    ''' showing "和=0".
    ''' </summary>
    Private Sub dgvSII_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvSII.SelectionChanged
        Dim dbl As Double
        dbl = DV_SelectedCell_Sum(dgvSII)
        If dbl = 0 Then
            tssSum.Text = ""
        Else
            tssSum.Text = ("和=" & dbl)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: a missing or non-numeric customer exits silently, and the other checks
    ''' show a message and stop. A mode other than Insert or Update saves nothing and leaves
    ''' DialogResult unset.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If cboC.SelectedValue Is Nothing Then Exit Sub
        If Not IsNumeric(cboC.SelectedValue) Then Exit Sub

        If cboCF.SelectedValue Is Nothing Then
            MsgBox("请选择客户/工厂。", MsgBoxStyle.Information)
            Exit Sub
        End If
        If dgvSII.Rows.Count = 0 Then
            MsgBox("发票内容为空。", MsgBoxStyle.Information)
            Exit Sub
        End If

        If Not IsNumeric(cboInvoiceSubjectCC.SelectedValue) Then
            MsgBox("请选择开票方事业部。", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To dgvSII.Rows.Count - 1
        Next

        If Not Check_Normal_NotNormal_NoMix() Then
            Exit Sub
        End If

        If Not Date_Check() Then Exit Sub

        If FM = OP_Mode.Insert Then
            OK_Insert()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        ElseIf FM = OP_Mode.Update Then
            OK_Update()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Finds the latest s_date over all sale values linked through hts and rejects an invoice dated
    ''' before it. d_Sale_Value starts at Date.MinValue, so with no linked sale values any invoice
    ''' date passes. For example, a latest sale of the 10th against an invoice of the 8th returns
    ''' False.
    ''' </summary>
    Private Function Date_Check() As Boolean
        Dim d_Sale_Value As Date = Nothing
        For Each dt As DataTable In hts.Values
            Dim svl As List(Of Long) = Get_Distinct_Long_IDs(dt, "sv_ID")
            If svl.Count > 0 Then
                Dim svs As String = SQL_Get_List_For_In(svl)
                Dim dmax As Date = GetRow("select max(s_date) As d from sale_value where sv_id in " & svs, Nothing)("d")
                If dmax > d_Sale_Value Then
                    d_Sale_Value = dmax
                End If
            End If
        Next

        If dtpDate.Value < d_Sale_Value Then
            MsgBox("发票日期[" & dtpDate.Value.Date.ToShortDateString & "]比所关联的销售日期[" & d_Sale_Value.ToShortDateString & "]晚")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Every sale value across all invoice lines must share the same IsNormalTitle. The first one
    ''' read sets the reference, and the first differing one shows the message and fails. For
    ''' example, the flags True, True, False fail at the third sale value. The scan stops at the
    ''' new-row placeholder.
    ''' </summary>
    Private Function Check_Normal_NotNormal_NoMix() As Boolean
        Dim Has_Title As Boolean = False
        Dim title_ck As Boolean = True

        With dgvSII
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                If .Rows(i).IsNewRow Then Exit For

                Dim dtSV As DataTable = hts(.Rows(i).DataBoundItem.Row)
                Dim j As Integer
                For j = 0 To dtSV.Rows.Count - 1
                    Dim SV_ID As Long
                    SV_ID = dtSV.Rows(j).Item("SV_ID")

                    Dim sv As New t_sale_value(SV_ID)
                    If Not Has_Title Then
                        title_ck = sv.IsNormalTitle
                        Has_Title = True
                    Else
                        If title_ck <> sv.IsNormalTitle Then
                            MsgBox("不可混淆正常开票内容与不正常开票内容(模具费,质量罚金,其它应收款,其它扣款")
                            Return False
                        End If
                    End If
                Next
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Lets the user add sale values from another facility of the same customer, excluding the
    ''' current one. It fetches that facility's not-fully-invoiced sale values and appends to
    ''' cfgSV's table only those whose SV_ID is not already listed. An SV_ID already present is
    ''' skipped, so repeated use adds no duplicates.
    ''' </summary>
    Private Sub tsmiAddExtraSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiAddExtraSV.Click
        Dim C_ID As Integer
        Dim CF_ID As Integer

        C_ID = cboC.SelectedValue
        CF_ID = cboCF.SelectedValue
        Dim f As New frmSelectAnything

        f.dgvItem.DataSource = GetTable("Select CF_ID, CF_Chinese_Name,CF_English_Name From Customer_Facility Where Customer_ID=" & C_ID & " And CF_ID<>" & CF_ID, True)
        f.Text = "选择额外增加的销售项的客户工厂"
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            CF_ID = f.dgvItem.CurrentRow.Cells("CF_ID").Value

            Dim svs As DataTable
            svs = _Sale_Get_Not_Complete_Invoiced(Bu.ID, CF_ID)

            Dim dtCII_SV As DataTable
            dtCII_SV = cfgSV.DataSource
            With svs
                Dim i As Integer
                For i = 0 To .Rows.Count - 1
                    Dim dr As DataRow = .Rows(i)
                    Dim finded As Boolean = False
                    With dtCII_SV
                        Dim j As Integer
                        For j = 0 To .Rows.Count - 1
                            If .Rows(j)("SV_ID") = dr("SV_ID") Then
                                finded = True
                                Exit For
                            End If
                        Next
                    End With
                    If Not finded Then
                        InsertRow(dtCII_SV, dr)
                    End If
                Next
            End With
        End If
        f.Dispose()
    End Sub

#End Region

#Region "显示"
    ''' <summary>
    ''' In insert mode, defaults the invoicing cost centre to Bu.CC_ID and falls back to the first
    ''' entry when that value is not in the list. In update mode, loads the existing sheet.
    ''' Pre-selected sale values then set the customer and facility from the first one and tick 包含
    ''' on each that cfgSV contains. Those not found are collected in ar.
    ''' </summary>
    Private Sub frmCustomer_Invoice_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            cboInvoiceSubjectCompany_SelectedIndexChanged(Nothing, Nothing)
            If FM = OP_Mode.Insert Then
                Me.cboInvoiceSubjectCC.SelectedValue = Me.Bu.CC_ID
                Try
                    If Me.cboInvoiceSubjectCC.SelectedValue Is Nothing Then
                        Me.cboInvoiceSubjectCC.SelectedIndex = 0
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        If FM = OP_Mode.Update Then
            Update_Load_Sheet()
        End If

        Dim i As Integer
        Dim SV_ID As Long

        Try
            ' Returning here when PreSelectedSV is Nothing also skips the formatting call at the
            ' end of this handler.
            If PreSelectedSV Is Nothing Then Exit Sub
            If PreSelectedSV.Count > 0 Then
                SV_ID = PreSelectedSV(0)

                Dim sv As New t_sale_value(SV_ID)

                cboC.SelectedValue = sv.f_Customer_ID
                cboCF.SelectedValue = sv.f_CF_ID

                '--读取第一个选择的SV的所属CF，使用“位于工厂”过滤
                Dim ar As New ArrayList
                Dim dt As DataTable
                dt = cfgSV.DataSource

                For i = 0 To PreSelectedSV.Count - 1
                    If cfg_Locate_Row(cfgSV, "SV_ID", PreSelectedSV(i)) Then   '--可能SV不存在
                        cfgSV.Item(cfgSV.Row, "包含") = True
                    Else
                        ar.Add(PreSelectedSV(i))
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Format_dgvSII_MarkOut_PriceManulChange()
    End Sub

#End Region

#Region "自动选择"
    Private Sub btnAutoSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AutoSelect(True)
    End Sub

    Private Sub btnAutoSelectRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AutoSelect(False)
    End Sub

    ''' <summary>
    ''' Rebinds the customer list with the trimmed filter text, then runs the customer-change
    ''' handler directly so the controls that depend on the customer follow the new selection.
    ''' </summary>
    Private Sub txtCustomerFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomerFilter.TextChanged
        Bu.Bind_Combo_Customer(Me.cboC, Me.txtCustomerFilter.Text.Trim)
        Me.cboC_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only acts when a numeric customer is selected: it reloads Cu and rebinds the facility list
    ''' with the filter, then runs the facility-change handler.
    ''' </summary>
    Private Sub txtCFFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCFFilter.TextChanged
        Try
            If IsNumeric(Me.cboC.SelectedValue) Then
                Dim C_ID As Integer = Me.cboC.SelectedValue
                Me.Cu = SHB.GetCustomer(C_ID)

                Me.Bu.Bind_Combo_Customer_Facility(Me.cboCF, CInt(Me.cboC.SelectedValue), Me.txtCFFilter.Text.Trim)
                Me.cboCF_SelectedIndexChanged(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticks unticked cfgSV rows in order until the tax-included total reaches Max, starting at 1
    ''' to skip the header row. The total is re-read from dgvSII after each tick rather than added
    ''' from the price. Max is a Long, so "1000.5" becomes 1000 under the banker's rounding of the
    ''' conversion.
    ''' </summary>
    Private Sub AutoSelect(ByVal Combined As Boolean)
        Dim Max As Long
        If IsNumeric(txtMaxInvoiceValue.Text) Then
            Max = txtMaxInvoiceValue.Text
        Else
            Exit Sub
        End If

        If cfgSV.DataSource Is Nothing Then
            Exit Sub
        End If

        ' Stored before any row is ticked, so code run during the ticks can read this run's
        ' combine mode.
        m_ComBind = Combined
        '-----------------------------------------------
        Dim tou As Decimal = Get_Invoice_ValueWithTax()
        If tou >= Max Then   '--该条件已满足，不需要再进行
            Exit Sub
        End If

        Dim Finded As Boolean = False
        Dim dr_Finded As DataRow = Nothing

        With cfgSV
            Dim i As Integer
            For i = 1 To .Rows.Count - 1
                If .Item(i, "包含") = False Then
                    Dim Price As Decimal
                    Price = .Item(i, "单价")
                    ' Compares the row's unit price 单价 with the remaining headroom. For example,
                    ' with tou=900, Max=1000 and 单价=150, the loop stops without ticking.
                    If tou + Price > Max Then
                        Exit For
                    End If
                    .Item(i, "包含") = True

                    tou = Get_Invoice_ValueWithTax()
                    If tou >= Max Then
                        Finded = True

                        dr_Finded = .Rows(i).DataSource.Row
                        Exit For
                    End If
                End If

                Debug_ShowTime(i)
            Next
        End With

        ' The last ticked sale value pushed the total past Max, so its quantity is cut. For
        ' example, tou=1150, Max=1000 and f_S_PricePlusTax=113 give dj=150 and
        ' sl=Ceiling(150/113)=2. Because of the rounding up, the new total can fall below Max. 金额
        ' and 税额 are then rebuilt from the new quantity.
        If Finded Then
            Dim sv_ID As Long
            sv_ID = dr_Finded("SV_ID")
            Dim sv As New t_sale_value(sv_ID)

            '''''--定位至开票类型，数量。。。----------------
            Dim dr_CII As DataRow
            dr_CII = Find_drCII_Contain_SV_ID(sv_ID)
            Dim dt_CII_SV As DataTable
            dt_CII_SV = Find_dtCII_SV_Contain_SV_ID(sv_ID)
            If Not (dt_CII_SV Is Nothing) Then
                Dim dr_CII_SV As DataRow
                dr_CII_SV = dt_CII_SV.Select("SV_ID=" & sv_ID)(0)

                Dim dj As Decimal
                Dim sl As Long
                dj = tou - Max
                sl = Math.Ceiling(dj / sv.f_S_PricePlusTax)

                dr_CII_SV("数量") -= sl
                dr_CII_SV("金额") = dr_CII_SV("数量") * sv.f_S_Price
                dr_CII_SV("税额") = dr_CII_SV("金额") * sv.f_S_TaxRate

                ' A quantity of 0 removes the sale-value row. If that empties the line's table,
                ' the line and its hts entry are removed as well. Otherwise the line is
                ' recalculated and the status totals refreshed.
                If dr_CII_SV("数量") = 0 Then
                    dt_CII_SV.Rows.Remove(dr_CII_SV)

                    If dt_CII_SV.Rows.Count = 0 Then
                        dr_CII.Table.Rows.Remove(dr_CII)
                        hts.Remove(dr_CII)
                        Exit Sub
                    Else
                        Update_CII_After_Change_Of_CII_SV(dr_CII, dt_CII_SV)
                        dgvSII_Tss_Sum()
                        Exit Sub
                    End If
                Else
                    Update_CII_After_Change_Of_CII_SV(dr_CII, dt_CII_SV)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the sum of 金额 plus the sum of 税额, not the 含税金额 column, and 0 when the table has no
    ''' rows. AutoSelect relies on it for every limit test.
    ''' </summary>
    Private Function Get_Invoice_ValueWithTax() As Decimal
        Dim dt As DataTable
        dt = dgvSII.DataSource
        If dt.Rows.Count > 0 Then
            Dim tol As Double = Isnull(dt.Compute("Sum(金额)", ""), 0)
            Dim tax As Double = Isnull(dt.Compute("Sum(税额) ", ""), 0)

            Dim tou As Double
            tou = tol + tax
            Return tou
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Scans dgvSII rows in grid order and returns the linked table of the first line containing
    ''' SV_ID, or Nothing. Rows without an hts entry are skipped. It uses the same scan as
    ''' Find_drCII_Contain_SV_ID, so both return parts of the same line.
    ''' </summary>
    Private Function Find_dtCII_SV_Contain_SV_ID(ByVal SV_ID As Long) As DataTable
        With dgvSII
            Dim i As Integer
            Dim dtCII_SV As DataTable
            For i = 0 To .Rows.Count - 1
                Dim dr As DataRow
                dr = .Rows(i).DataBoundItem.Row
                If hts.ContainsKey(dr) Then
                    dtCII_SV = hts(dr)
                    Dim r() As DataRow
                    r = dtCII_SV.Select("SV_ID=" & SV_ID)
                    If r.Length > 0 Then
                        Return dtCII_SV
                    End If
                End If
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Same scan as Find_dtCII_SV_Contain_SV_ID, but returns the matching line's DataRow itself, or
    ''' Nothing.
    ''' </summary>
    Private Function Find_drCII_Contain_SV_ID(ByVal SV_ID As Long) As DataRow
        With dgvSII
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                Dim dr As DataRow
                dr = .Rows(i).DataBoundItem.Row
                If hts.ContainsKey(dr) Then
                    Dim dtCII_SV As DataTable
                    dtCII_SV = hts(dr)
                    Dim r() As DataRow
                    r = dtCII_SV.Select("SV_ID=" & SV_ID)
                    If r.Length > 0 Then
                        Return dr
                    End If
                End If
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Only in insert mode: drops the line's hts entry and then removes the line from its table; in
    ''' other modes nothing changes.
    ''' </summary>
    Private Sub Delete_CII(ByVal drCII As DataRow)
        If Me.FM = OP_Mode.Insert Then
            Dim dt As DataTable
            dt = hts(drCII)

            hts.Remove(drCII)
            drCII.Table.Rows.Remove(drCII)
        End If
    End Sub


#End Region


    Private Sub dgvSV_CII_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub

    ''' <summary>
    ''' Runs AutoSelect in combine mode (True).
    ''' </summary>
    Private Sub tsmiRegisterByLimit_Combine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRegisterByLimit_Combine.Click
        AutoSelect(True)
    End Sub

    ''' <summary>
    ''' Runs AutoSelect in row mode (False).
    ''' </summary>
    Private Sub tsmiRegisterByLimit_Rows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiRegisterByLimit_Rows.Click
        AutoSelect(False)
    End Sub


End Class

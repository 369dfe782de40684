' Handles the sales report form's drill-down, sheet-template and Excel-export actions. Entering a
' data cell of fgMR reads that row's customer and PS ids and uses the column name to choose which
' SaleReport_ByCu_ManySHB detail to show. The template ribbon buttons open frmSheetTemplate and
' reload the template list afterwards, and entering a template row loads its items into
' dgvTemplateItem. The export opens a new Excel workbook from the 销售月报.xlt template beside the
' executable, copies the visible grid cells into it in one block, and then repeats the grid's
' merged ranges on the sheet.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports DataControl

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Skips header rows 0 to 2, the first column, rows past the end, and rows whose Customer_ID or
    ''' PS_ID is null or zero, so every detail call below gets two nonzero ids.
    ''' </summary>
    Private Sub fgMR_EnterCell_ManySHB_ByCustomer(sender As Object, e As System.EventArgs)
        If fgMR.Col <= 0 Or fgMR.Row <= 2 Then Return
        If fgMR.DataSource Is Nothing Then Return
        If fgMR.Rows.Count <= fgMR.Row Then Return
        If Not fgMR.Cols.Contains("Customer_ID") Then Return
        If IsDBNull(fgMR.Item(fgMR.Row, "Customer_ID")) Then Return
        If fgMR.Item(fgMR.Row, "Customer_ID") = 0 Then Return
        If IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) Then Return
        If fgMR.Item(fgMR.Row, "PS_ID") = 0 Then Return

        Dim C_ID As Integer = fgMR.Item(fgMR.Row, "Customer_ID")
        Dim PS_ID As Integer = fgMR.Item(fgMR.Row, "PS_ID")
        Dim CC As String = fgMR.Cols(fgMR.Col).Name
        ' Dispatch is on the column Name, not its caption. Money and receivable columns pass only
        ' the customer id. An unmatched column clears dgvRDetail so no stale detail stays on
        ' screen.
        Select Case CC

            Case "上月结余"
                SaleReport_ByCu_ManySHB.ShowDetail_InvLm(C_ID, PS_ID)
            Case "配套入库"
                SaleReport_ByCu_ManySHB.ShowDetail_GoodIn(C_ID, PS_ID)
            Case "不合格入库"
                SaleReport_ByCu_ManySHB.ShowDetail_NotGoodIn(C_ID, PS_ID)
            Case "配套出库"
                SaleReport_ByCu_ManySHB.ShowDetail_GoodOut(C_ID, PS_ID)
            Case "备品出库"
                SaleReport_ByCu_ManySHB.ShowDetail_BackOut(C_ID, PS_ID)
            Case "零售出库"
                SaleReport_ByCu_ManySHB.ShowDetail_RetailOut(C_ID, PS_ID)
            Case "0公里"
                SaleReport_ByCu_ManySHB.ShowDetail_NGOut(C_ID, PS_ID)
            Case "三包"
                SaleReport_ByCu_ManySHB.ShowDetail_WarrantIn(C_ID, PS_ID)
            Case "其它"
                SaleReport_ByCu_ManySHB.ShowDetail_OtherOut(C_ID, PS_ID)
            Case "本月结余"
                SaleReport_ByCu_ManySHB.ShowDetail_Inv(C_ID, PS_ID)
            Case "合格结余"
                SaleReport_ByCu_ManySHB.ShowDetail_Inv_Good(C_ID, PS_ID)
            Case "不合格结余"
                SaleReport_ByCu_ManySHB.ShowDetail_Inv_NotGood(C_ID, PS_ID)
            Case "在途"
                SaleReport_ByCu_ManySHB.ShowDetail_OnWay(C_ID, PS_ID)
                '结算信息
            Case "结算上月结余"
                SaleReport_ByCu_ManySHB.ShowDetail_NotInvoicedLm(C_ID, PS_ID)
            Case "结算本月入库"
                SaleReport_ByCu_ManySHB.ShowDetail_GoodOut_BackOut(C_ID, PS_ID)
            Case "结算数量", "金额"
                SaleReport_ByCu_ManySHB.ShowDetail_InvoicedQty(C_ID, PS_ID)
            ' 本月退件 shows the same detail as 不合格入库.
            Case "本月退件"
                SaleReport_ByCu_ManySHB.ShowDetail_NotGoodIn(C_ID, PS_ID)
            Case "结算本月结余"
                '应收款
                SaleReport_ByCu_ManySHB.ShowDetail_NotInvoiced(C_ID, PS_ID)
            Case "应收款上月结余"
                SaleReport_ByCu_ManySHB.ShowDetail_NotPayLM(C_ID)
            Case "本月票额"
                SaleReport_ByCu_ManySHB.ShowDetail_Invoiced(C_ID)
            Case "转账"
                SaleReport_ByCu_ManySHB.ShowDetail_Cash(C_ID)
            Case "承兑"
                SaleReport_ByCu_ManySHB.ShowDetail_Acceptance(C_ID)
            Case "三包罚款"
                SaleReport_ByCu_ManySHB.ShowDetail_Warrant_Money(C_ID)
            Case "应收款本月结余"
                SaleReport_ByCu_ManySHB.ShowDetail_NotPay(C_ID)
                '累计
            Case "累计入库"
                SaleReport_ByCu_ManySHB.ShowDetail_SetIn_Accu(C_ID, PS_ID)
            Case "累计出库"
                SaleReport_ByCu_ManySHB.ShowDetail_SetOut_Accu(C_ID, PS_ID)
            Case "累计出库金额"
                SaleReport_ByCu_ManySHB.ShowDetail_SetOut_Value_Accu(C_ID)
            Case "累计结算数量"
                SaleReport_ByCu_ManySHB.ShowDetail_Invoiced_Accu(C_ID, PS_ID)
            Case "累计结算金额汇总"
                SaleReport_ByCu_ManySHB.ShowDetail_Invoiced_Value_Accu(C_ID)

            Case "累计回款"
                SaleReport_ByCu_ManySHB.ShowDetail_Pay_Accu(C_ID)
            Case "累计三包"
                SaleReport_ByCu_ManySHB.ShowDetail_Punish_Accu(C_ID)
            Case Else
                dgvRDetail.DataSource = Nothing
        End Select


    End Sub

    ''' <summary>
    ''' Reloads the template list only when the dialog returns OK. The modal form is disposed
    ''' explicitly because closing it does not.
    ''' </summary>
    Private Sub rbNewSheetTemplate_Click(sender As Object, e As System.EventArgs) Handles rbNewSheetTemplate.Click
        If iBu Is Nothing Then Return
        Dim f As New frmSheetTemplate(AW.IDValue, iBu.ID)
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Load_Sheet_Template()
        End If
        f.Dispose()
    End Sub

    Private Sub rbModifyTemplate_Click(sender As Object, e As System.EventArgs) Handles rbModifyTemplate.Click
        If dgvSheetTemplate.CurrentCell Is Nothing Then Return
        ' Unlike the new-template button, this one does not check iBu for Nothing.
        Dim TemplID As Long = dgvSheetTemplate.CurrentRow.Cells("模板ID").Value
        Dim f As New frmSheetTemplate(AW.IDValue, iBu.ID, TemplID)
        ' ShowDialog returns Cancel rather than None when the form is closed, so the list is
        ' reloaded after almost every edit.
        If f.ShowDialog <> Windows.Forms.DialogResult.None Then
            Load_Sheet_Template()
        End If
        f.Dispose()
    End Sub

    Private Sub dgvSheetTemplate_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSheetTemplate.RowEnter
        If dgvSheetTemplate.DataSource Is Nothing Then Return
        If dgvSheetTemplate.CurrentCell Is Nothing Then Return
        ' Reads e.RowIndex because CurrentRow still points at the previous row while RowEnter
        ' runs.
        Dim TemplID As Long = dgvSheetTemplate.Rows(e.RowIndex).Cells("模板ID").Value
        Dim sSql As String
        ' The selected template's items are joined to PS_Version and then Product for names,
        ' codes, part numbers and versions, and are listed in their No order.
        sSql = "Select STI_ID, STI.No, STI.PS_ID, " & _
                                "Product.Product_Chinese_Name As 产品名称, " & _
                                "Product.Abb As 编码, " & _
                                "Product.Product_PartNo as 客户零件号, " & _
                                "PS_Version.PS_Version As 版本 From Sheet_Template_Item As STI " & _
                                " Inner Join PS_Version On STI.PS_ID=PS_Version.PS_ID " & _
                                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                " Where STI.ST_ID=" & TemplID & _
                                " Order By No "
        dgvTemplateItem.DataSource = DC.GetTable(sSql, True)
        AA.DV_Hide_Columns(dgvTemplateItem, "STI_ID", False)
    End Sub

    Private Sub rbExportExcel_Click(sender As System.Object, e As System.EventArgs) Handles rbExportExcel.Click
        If fgMR.DataSource Is Nothing Then Return
        Export_Sale_Report_Excel()
    End Sub

    ''' <summary>
    ''' On failure, alerts are turned off so Quit does not prompt about the unsaved new workbook,
    ''' and the error is rethrown. On success the visible Excel instance is left open for the user.
    ''' </summary>
    Private Sub Export_Sale_Report_Excel()
        Dim HExcel As New Microsoft.Office.Interop.Excel.Application
        Try
            Dim WB As Microsoft.Office.Interop.Excel.Workbook = HExcel.Workbooks.Add(Application.StartupPath & "\销售月报.xlt")
            Dim SH As Microsoft.Office.Interop.Excel.Worksheet = WB.Sheets("Sheet1")
            Export_Sale_Report_Excel_Sheet(SH)
            HExcel.Visible = True
        Catch
            HExcel.DisplayAlerts = False
            HExcel.Quit()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cell A1 gets a title built from Wa.Name, Ye and Mo. Data starts at sheet row 5.
    ''' </summary>
    Private Sub Export_Sale_Report_Excel_Sheet(SH As Microsoft.Office.Interop.Excel.Worksheet)

        SH.Cells(1, 1) = Wa.Name & " 统计报表 " & Ye & "年" & Mo & "月"


        ' Ds maps each visible non-fixed grid column to its 1-based sheet column. For example,
        ' with one fixed column, where columns 1 and 2 are visible, 3 is hidden and 4 is visible,
        ' Ds is {1:1, 2:2, 4:3}.
        Dim Ds As New Dictionary(Of Integer, Integer)

        Dim Idx As Integer = 0
        For I As Integer = fgMR.Cols.Fixed To fgMR.Cols.Count - 1
            If fgMR.Cols(I).Visible Then
                Idx = Idx + 1
                If Not Ds.ContainsKey(I) Then Ds.Add(I, Idx)
            End If

        Next
        Dim Rs As Integer = fgMR.Rows.Count - fgMR.Rows.Fixed

        Dim Cs As Integer = Ds.Count
        ' Builds the whole table as a 2-D array so it is written to Excel in a single Value2
        ' assignment, not cell by cell. Null cells stay Nothing and end up blank.
        Dim Vs(Rs - 1, Cs - 1) As Object
        For R As Integer = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Dim CX As Integer = 0
            For C As Integer = fgMR.Cols.Fixed To fgMR.Cols.Count - 1
                If fgMR.Cols(C).Visible Then
                    CX = CX + 1

                    If Not IsDBNull(fgMR.Item(R, C)) Then
                        Vs(R - fgMR.Rows.Fixed, CX - 1) = DC.Isnull(fgMR.Item(R, C), "")
                    End If

                End If
            Next
        Next
        Dim Range As String = AA.Excel_Col_N_Char(Cs)
        ' Vs row 0 goes to sheet row 5, so Rs rows end at row Rs+4. With 10 data rows and 3
        ' visible columns, the target is A5 through the third column's letter at row 14.
        SH.Range("A5:" & Range & (Rs + 5 - 1)).Value2 = Vs
        ' Merging cells that each hold values raises an Excel warning, so alerts stay off until
        ' every merge is done.
        SH.Application.DisplayAlerts = False
        ' Only merges whose two end columns are both visible are copied. Hidden columns have no
        ' sheet position.
        For Each MR In fgMR.MergedRanges
            Dim MRR As CellRange
            If MR Is Nothing Then
                MRR = Nothing
            Else
                MRR = CType(MR, CellRange)
            End If
            If Ds.ContainsKey(MRR.c1) And Ds.ContainsKey(MRR.c2) Then
                Dim c1 As Integer = Ds(MRR.c1)
                Dim c2 As Integer = Ds(MRR.c2)
                Dim Cha1 As String = AA.Excel_Col_N_Char(c1)
                Dim Cha2 As String = AA.Excel_Col_N_Char(c2)
                ' Grid rows are shifted by 2 here, while data rows were placed at R - Fixed + 5.
                ' With three fixed rows both give the same row, for example grid row 3 goes to
                ' sheet row 5, and header merges in rows 0 to 2 land on sheet rows 2 to 4.
                Dim r1 As Integer = MRR.r1 + 2
                Dim r2 As Integer = MRR.r2 + 2

                SH.Range(Cha1 & r1 & ":" & Cha2 & r2).Select()

                SH.Application.Selection.Merge()
                SH.Application.Selection.WrapText = True
            End If


        Next

        ' Moves the selection back to A1 after the merges. A failed select is ignored because it
        ' only affects where the cursor sits.
        Try
            SH.Cells(1, 1).Select()
        Catch ex As Exception

        End Try
        SH.Application.DisplayAlerts = True
        fgMR.Cols("No").Visible = True
    End Sub
    ''' <summary>
    ''' Uses the same template, error handling and final hand-off to the user as
    ''' Export_Sale_Report_Excel, but fills the sheet with Export_Sale_Report_Excel_Sheet_Wan.
    ''' </summary>
    Private Sub Export_Sale_Report_Excel_Wan()
        Dim HExcel As New Microsoft.Office.Interop.Excel.Application
        Try
            Dim WB As Microsoft.Office.Interop.Excel.Workbook = HExcel.Workbooks.Add(Application.StartupPath & "\销售月报.xlt")
            Dim SH As Microsoft.Office.Interop.Excel.Worksheet = WB.Sheets("Sheet1")
            Export_Sale_Report_Excel_Sheet_Wan(SH)
            HExcel.Visible = True
        Catch
            HExcel.DisplayAlerts = False
            HExcel.Quit()
            Throw
        End Try
    End Sub


End Class

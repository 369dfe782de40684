''' <summary>
''' Form that lists item-income records in the fgII grid and opens a review dialog for the selected
''' one. The grid shows either records whose state still needs review, filtered by the query text
''' box, or records already reviewed. Showing the form and both refresh buttons load the pending
''' list. Every load is followed by Format_fgII.
''' </summary>
Public Class frmExe_Audit_NG

    Private Sub LoadProcessingDII_State(ByVal State As ERP.t_DS_Item_Income_Status.enDII_Status, ByVal D As ERP.DateOption, Optional ByVal Keys As String = "")
        fgII.DataSource = ERP.t_DS_Item_Income.dtLoadProcessingDII_State(State, D, Keys)
        Format_fgII()
    End Sub
    Private Sub Format_fgII()
        C1_Common.CCommon.cfg_AutoSize_Columns(fgII, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        ' Up to four decimals with trailing zeros dropped, so 1234.5 shows as "1,234.5" and 0 as
        ' "0".
        C1_Common.CCommon.cfg_Format_Columns(fgII, "数量,包装数量", "###,###,###,###,###,##0.####")
        C1_Common.CCommon.cfg_AutoSize_Columns(fgII, "数量,包装数量,批次,录入", 0)
    End Sub

    Private Sub Load_To_Be_Audit()
        ' Uses all dates, and the filter text box supplies the keys.
        LoadProcessingDII_State(ERP.t_DS_Item_Income_Status.enDII_Status.enReview_Need, ERP.DateOption.enAll, txtQueryFilter.Text)
    End Sub
    Private Sub Load_Audit_Done()
        fgII.DataSource = ERP.t_DS_Item_Income.dtGetProcessingDII_Review_Done()
        Format_fgII()
    End Sub

    Private Sub rbDII_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Refresh.Click
        Load_To_Be_Audit()
    End Sub

    Private Sub frmExe_Audit_NG_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Load_To_Be_Audit()
    End Sub
    Private Sub rbQueryDII_ToBeAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryDII_ToBeAudit.Click
        Load_To_Be_Audit()
    End Sub

    Private Sub rbDII_Audit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Audit.Click
        Dim DII_ID = C1_Common.CCommon.Get_Current_Row_ID(fgII, "DII_ID")
        ' Zero or negative means no usable row is selected.
        If DII_ID <= 0 Then Return
        Dim vII = New ERP.t_DS_Item_Income
        If Not vII.IDExistAndFill(DII_ID) Then Return
        ' Records without the technical NG review flag are ignored silently.
        If vII.f_Tech_NGReview_Need Then
            Using vfrm As New frmII_NG_Review(vII)
            ' Only OK reloads the pending list, and cancelling leaves the grid unchanged.
            If vfrm.ShowDialog() = DialogResult.OK Then
                Load_To_Be_Audit()
            End If
            End Using
        End If
    End Sub

    Private Sub rbDII_Audit_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDII_Audit_Done.Click
        Load_Audit_Done()
    End Sub
End Class

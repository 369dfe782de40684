' Lists incoming-item records in the grid fgII and lets the user act on the selected row. The grid
' shows either records waiting for rework, filtered by the query text, or records whose rework is
' done, and both loads pass through Format_fgII. Both row actions read DII_ID from the current row
' and load that record. One marks the record rework-done and saves it. The other opens the
' supplier service dialog, read-only once the record is flagged as reworked.
Imports C1.Win.C1FlexGrid
Imports ERP
Imports C1_Common

Imports DataControl

Public Class frmExe_Rework
    Private Sub LoadProcessingDII_State(ByVal State As t_DS_Item_Income_Status.enDII_Status, ByVal D As DateOption, Optional ByVal Keys As String = "")
        fgII.DataSource = t_DS_Item_Income.dtLoadProcessingDII_State(State, D, Keys)
        Format_fgII()
    End Sub
    Private Sub LoadDII_Rework_Done()
        fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_Rework_Done()
        Format_fgII()
    End Sub

    ''' <summary>
    ''' Column widths are fitted again after formatting, so the formatted text, such as 12345.5
    ''' shown as 12,345.5, sets the width of the quantity columns.
    ''' </summary>
    Private Sub Format_fgII()
        CCommon.cfg_AutoSize_Columns(fgII, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        CCommon.cfg_Format_Columns(fgII, "数量,包装数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_AutoSize_Columns(fgII, "数量,包装数量,批次,录入", 0)
    End Sub
    ''' <summary>
    ''' This is the default view, run when the form is shown and from its query button, with the
    ''' daily date option and the filter text passed as keys.
    ''' </summary>
    Private Sub Load_To_Be_Rework()
        LoadProcessingDII_State(t_DS_Item_Income_Status.enDII_Status.DII_Rework, DateOption.Daily, txtQueryFilter.Text)
    End Sub

    Private Sub rbReworkStart_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub rbReworkDoneWSS_Click(sender As Object, e As EventArgs) Handles rbReworkDoneWSS.Click
        Dim R As Row = CCommon.Get_Current_Row(Me.fgII)
        If R IsNot Nothing Then
            Dim ID As Long = CLng(R("DII_ID"))
            Dim DS_Item_Income As New t_DS_Item_Income(ID)
            ' ViewOnly is set on the ClsSupplier class rather than on this dialog instance, and it
            ' must be assigned before ShowDialog.
            Dim frmSupply As New Web_Supplier_Service.frmSupply(t_DS_Item_Income_Case.enWSS_Case.ReworkedDone, DS_Item_Income)
            If DS_Item_Income.f_DII_Reworked Then
                Web_Supplier_Service.ClsSupplier.ViewOnly = True
            Else
                Web_Supplier_Service.ClsSupplier.ViewOnly = False
            End If
            frmSupply.ShowDialog()
        End If
    End Sub
    Private Sub frmExe_Rework_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Load_To_Be_Rework()
    End Sub
    Private Sub rbQueryDSII_Rework_Click(sender As Object, e As EventArgs) Handles rbQueryDSII_Rework.Click
        Load_To_Be_Rework()
    End Sub

    Private Sub rbQueryDSII_ReworkDone_Click(sender As Object, e As EventArgs) Handles rbQueryDSII_ReworkDone.Click
        LoadDII_Rework_Done()
    End Sub

    Private Sub rbSetDIIReworkDone_Click(sender As Object, e As EventArgs) Handles rbSetDIIReworkDone.Click
        Dim R As Row = CCommon.Get_Current_Row(Me.fgII)
        If R IsNot Nothing Then
            Dim ID As Long = CLng(R("DII_ID"))
            ' The done time comes from the database clock. The grid is not reloaded, so the row
            ' stays listed until a query runs again.
            With New t_DS_Item_Income(ID)
                .DII_Status = t_DS_Item_Income_Status.enDII_Status.DII_ReworkDone
                .f_DII_Reworked = True
                .f_DII_Reworked_Done_Time = DC.Get_Db_Now_ByLocal()
                .Update_DirtyCols()
            End With
        End If
    End Sub
End Class

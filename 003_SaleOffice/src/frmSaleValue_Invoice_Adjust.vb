' Shows the sale values for one Bu, CF_ID and PS_ID in one grid, and their invoice links in a
' second grid. The parameterised constructor resolves the Bu, stores the keys and fills both grids
' through the _Ex loaders. The adjust button takes the SV_ID of the current row on the active tab
' and passes it to t_SV_CII.Adjust_SV_CII. Both grids are reloaded only when that call returns
' something. Changing the selection puts the sum of the selected cells in the status text, and
' sorting rebuilds the merged cells of the invoice grid.
Imports C1.Win.C1FlexGrid
Imports C1_Common


Imports ERP.ERP_RALDATEC.RALDATEC
Imports ERP
Imports System.Resources

Public Class frmSaleValue_Invoice_Adjust
    ''' <summary>
    ''' Only the three-argument constructor sets these keys, and every loader reads xBu.ID, so the
    ''' parameterless constructor leaves xBu as Nothing.
    ''' </summary>
    Dim xBu As ERP.Bu
    Dim CF_ID As Integer
    Dim PS_ID As Long

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal _Bu_ID As Integer, ByVal _CF_ID As Integer, ByVal _PS_ID As Long)
        InitializeComponent()
        xBu = RALDATEC.GetBu(_Bu_ID)

        Me.CF_ID = _CF_ID
        Me.PS_ID = _PS_ID

        ' The sale grid is filled first, then the invoice grid, both with the same Bu, CF_ID and
        ' PS_ID.
        Load_CF_Sale_Value_Ex()
        Load_SV_Invoice_Ex()
    End Sub

    Sub Load_CF_Sale_Value()
        cfgSale.DataSource = Nothing
        cfgSale.DataSource = ERP.t_sale_value._Sale_Get_Authorized(xBu.ID, DateOption.认证日期, CF_ID, PS_ID)
        ' Quantities show up to 4 decimals and amounts up to 10; for example, 1234.5 displays as
        ' "1,234.5".
        CCommon.cfg_Format_Columns(cfgSale, "数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(cfgSale, "单价,金额,含税金额", "###,###,###,###,###,##0.##########")
        CCommon.cfg_Hide_Columns(cfgSale, "BU_ID,Ac_Book_ID,Ac_ID,Ac_Title_ID,IV_ID,PS_ID,cf_id,ac_IO,Program_ID,Delivery_ID,客户运单号", False)
        CCommon.cfg_AutoSize_Columns(cfgSale, "PS_ID,Product_ID,SV_ID,Item_ID,版本,科目,项目,样品,生产基地,数量,单价,币种,开票数,未开数,对账,开票编码,税率", 0)
    End Sub

    Sub Load_SV_Invoice()
        Dim xCII As New t_SV_CII
        Dim tbl As DataTable = ERP.t_SV_CII.Load_SV_CII(xBu.ID, DateOption.认证日期, CF_ID, PS_ID)
        fgCII_SV.DataSource = tbl
        CCommon.cfg_Format_Columns(fgCII_SV, "数量,发票数量,关联数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(fgCII_SV, "单价,金额,含税金额,发票价格,关联价格", "###,###,###,###,###,##0.##########")
        CCommon.cfg_Hide_Columns(fgCII_SV, "BU_ID,IV_ID,PS_ID,cf_id,Program_ID,CI_ID", False)
        CCommon.cfg_AutoSize_Columns(fgCII_SV, "Product_ID,sV_ID,Item_ID,版本,科目,项目,样品,生产基地,数量,单价,币种,开票数,未开数,对账,开票编码,税率", 0)

        ' The invoice grid uses custom merging, so MergedRanges is cleared and rebuilt from the
        ' freshly bound rows, keyed on CI_ID and SV_ID.
        fgCII_SV.AllowMerging = AllowMergingEnum.Custom
        fgCII_SV.MergedRanges.Clear()
        CCommon.MergeCol(fgCII_SV, 1, "CI_ID", "发票号,发票数量,发票日期,发票价格")
        CCommon.MergeCol(fgCII_SV, 1, "SV_ID")
    End Sub

    Sub Load_CF_Sale_Value_Ex()
        cfgSale.DataSource = Nothing
        ' This differs from Load_CF_Sale_Value in the data call and in also auto-sizing the 业务
        ' column.
        cfgSale.DataSource = ERP.t_sale_value._Sale_Get_Authorized_Ex(xBu.ID, DateOption.认证日期, CF_ID, PS_ID)
        CCommon.cfg_Format_Columns(cfgSale, "数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(cfgSale, "单价,金额,含税金额", "###,###,###,###,###,##0.##########")
        CCommon.cfg_Hide_Columns(cfgSale, "BU_ID,Ac_Book_ID,Ac_ID,Ac_Title_ID,IV_ID,PS_ID,cf_id,ac_IO,Program_ID,Delivery_ID,客户运单号", False)
        CCommon.cfg_AutoSize_Columns(cfgSale, "业务,Product_ID,sV_ID,Item_ID,版本,科目,项目,样品,生产基地,数量,单价,币种,开票数,未开数,对账,开票编码,税率", 0)
    End Sub

    Sub Load_SV_Invoice_Ex()
        Dim xCII As New t_SV_CII
        ' This mirrors Load_SV_Invoice but binds Load_SV_CII_Ex and also auto-sizes 业务.
        Dim tbl As DataTable = ERP.t_SV_CII.Load_SV_CII_Ex(xBu.ID, DateOption.认证日期, CF_ID, PS_ID)
        fgCII_SV.DataSource = tbl
        CCommon.cfg_Format_Columns(fgCII_SV, "数量,发票数量,关联数量", "###,###,###,###,###,##0.####")
        CCommon.cfg_Format_Columns(fgCII_SV, "单价,金额,含税金额,发票价格,关联价格", "###,###,###,###,###,##0.##########")
        CCommon.cfg_Hide_Columns(fgCII_SV, "BU_ID,IV_ID,Ps_ID,cf_id,Program_ID,CI_ID", False)
        CCommon.cfg_AutoSize_Columns(fgCII_SV, "业务,Product_ID,sV_ID,Item_ID,版本,科目,项目,样品,生产基地,数量,单价,币种,开票数,未开数,对账,开票编码,税率", 0)

        fgCII_SV.AllowMerging = AllowMergingEnum.Custom
        fgCII_SV.MergedRanges.Clear()
        CCommon.MergeCol(fgCII_SV, 1, "CI_ID", "发票号,发票数量,发票日期,发票价格")
        CCommon.MergeCol(fgCII_SV, 1, "SV_ID")
    End Sub

    Private Sub rbAdjustSV_CII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAdjustSV_CII.Click
        ' SV_ID stays 0 unless one of the two tabs is selected and yields a positive row ID, and 0
        ' skips the adjustment.
        Dim SV_ID As Long = 0
        If cdtSale.SelectedTab Is tpSale Then
            SV_ID = CCommon.Get_Current_Row_ID(cfgSale, "SV_ID")
        End If

        If cdtSale.SelectedTab Is tpSV_CII Then
            SV_ID = CCommon.Get_Current_Row_ID(fgCII_SV, "SV_ID")
        End If
        If SV_ID > 0 Then
            ' A result of Nothing leaves both grids as they were.
            If t_SV_CII.Adjust_SV_CII(SV_ID) IsNot Nothing Then
                Load_CF_Sale_Value_Ex()
                Load_SV_Invoice_Ex()
            End If
        End If
    End Sub

    Private Sub cfgSale_SelChange(sender As Object, e As System.EventArgs) Handles cfgSale.SelChange
        ' Both grids write into the same status label, so it reflects whichever grid changed
        ' selection last.
        tssSum.Text = CCommon.CFG_SelectedCell_Sum_String(cfgSale)
    End Sub

    Private Sub fgCII_SV_SelChange(sender As Object, e As System.EventArgs) Handles fgCII_SV.SelChange
        tssSum.Text = CCommon.CFG_SelectedCell_Sum_String(fgCII_SV)
    End Sub

    Private Sub fgCII_SV_AfterSort(sender As Object, e As C1.Win.C1FlexGrid.SortColEventArgs) Handles fgCII_SV.AfterSort
        ' Sorting moves rows away from the earlier merged ranges, so the same merge steps as in
        ' the loaders are run again.
        fgCII_SV.AllowMerging = AllowMergingEnum.Custom
        fgCII_SV.MergedRanges.Clear()
        CCommon.MergeCol(fgCII_SV, 1, "CI_ID", "发票号,发票数量,发票日期,发票价格")
        CCommon.MergeCol(fgCII_SV, 1, "SV_ID")
    End Sub
End Class

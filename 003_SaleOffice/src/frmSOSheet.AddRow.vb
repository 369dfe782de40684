' Handles the sheet's add-row button by choosing, from the document title in Ti.ID_SO, a
' product-picker option and its arguments. It then builds a new DataRow in the grid's bound
' DataTable from the picked product version. For titles other than the receipt/return and borrow
' groups, it also fills 库存 from an Ac_Book stock query and has the matching Ini_DicDrDataTable_*
' routine store that row's lot table in dicOutTable, keyed by the row object. Fill_Product_Info is
' the shared step that copies product fields and, for real inbound titles, a new lot number.
' Mark_Row_No renumbers at the end unless a customer check exits early.
Imports DataControl
Imports ERP

Partial Public Class frmSOSheet
    Inherits System.Windows.Forms.Form

    ''加行按钮点击事件
    Private Sub btnAddRow_Click(sender As System.Object, e As System.EventArgs) Handles btnAddRow.Click

        Dim en As Integer = Sheet.Ac_Title.Entity

        '1.收，退单据
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.所有者借出退货, _
                                   ERP.Ac_Title.Title_No_SaleOffice.所有者借入退货, _
                                   ERP.Ac_Title.Title_No_SaleOffice.代加工收货, _
                                   ERP.Ac_Title.Title_No_SaleOffice.代加工退货) Then
            '收货不需要库存
            If Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub

            ' For receipt and return titles the picker gets only the warehouse id with the
            ' AllCustomer option, and the new row gets no 库存 value and no dicOutTable entry.
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.AllCustomer, New Long() {Wa.AW_ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The picked product is read from the picker grid's current row after OK; the cell
                ' value is converted implicitly to Integer, so a missing or non-numeric PS_ID
                ' would throw here.
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                ' The row is created from the grid's bound DataTable so it carries the grid's
                ' schema; Fill_Product_Info writes by column name and needs those columns to
                ' exist.
                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dt.Rows.Add(dr)

                ' Rows.Count - 1 is the last grid row, expected to be the one just added; moving
                ' the current cell to 数量 leaves the user on the quantity of the new line.
                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' after both OK and cancel.
            f.Dispose()
        End If

        '2.借，还单据
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.所有者借入产品外发, ERP.Ac_Title.Title_No_SaleOffice.所有者借出归还) Then
            '借出借入，不需要库存
            If Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub

            ' Borrow and return titles pass the sheet's customer along with the warehouse to the
            ' picker; as in the receipt group, no stock total or lot table is attached.
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPS, New Long() {Wa.AW_ID, Sheet.Entity})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dt.Rows.Add(dr)

                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index
            End If
            f.Dispose()
        End If

        '3.内部调拨类
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.MC内部调拨, ERP.Ac_Title.Title_No_SaleOffice.MC代工转自有调拨_转出) Then
            ' A customer is demanded only when the title's own Entity is non-zero; with a title
            ' Entity of 0 the queries below run with Sheet.Entity as it is, 0 included.
            If CInt(Sheet.Ac_Title.Entity) <> 0 And Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub
            Dim intCustomerID As Integer = Sheet.Entity
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSByCustomer, New Long() {Wa.AW_ID, intCustomerID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                ' 库存 uses the same good-stock query for the same customer that
                ' Ini_DicDrDataTable_802 uses for the row's lot table, so the shown total and the
                ' lots come from one source.
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_Good(intCustomerID, PS_ID)

                ' Layout is suspended while the bound row is added, so the grid lays out once
                ' after the new row appears.
                fg.SuspendLayout()
                dt.Rows.Add(dr)
                fg.ResumeLayout()

                Try '之前增行时，fg.DataSourse发生了变化，当发生行数不同变化时可能刷新后row超出界限再作设置报错，忽略
                    fg.Row = fg.Rows.Count - 1
                    fg.Col = fg.Cols("数量").Index
                Catch ex As Exception

                End Try

                ' Registration follows the add; dicOutTable.Add throws on a duplicate key, which a
                ' freshly created DataRow object cannot be.
                Ini_DicDrDataTable_802(dr)
            End If
            f.Dispose()
        End If

        '4.销售领用单
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.销售领用单, ERP.Ac_Title.Title_No_SaleOffice._811_客户退货入) Then
            If CInt(Sheet.Ac_Title.Entity) <> 0 And Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub
            Dim intCustomerID As Integer = Sheet.Entity
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSByCustomer, New Long() {Wa.AW_ID, intCustomerID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                '如果允许包含残次库存
                If Me.cbAllowBadLot.Checked = False Then
                    ' With the box cleared, 库存 is the Get_SO_Inv_Bak total; with it checked, it
                    ' sums only the three listed statuses. The same check-box test further down
                    ' picks the Ini routine with the same query.
                    dr("库存") = Sheet.Ac_Book.Get_SO_Inv_Bak(intCustomerID, PS_ID)
                Else
                    dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(intCustomerID, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车残次, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})
                End If


                fg.SuspendLayout()
                dt.Rows.Add(dr)
                fg.ResumeLayout()

                Try '之前增行时，fg.DataSourse发生了变化，当发生行数不同变化时可能刷新后row超出界限再作设置报错，忽略
                    fg.Row = fg.Rows.Count - 1
                    fg.Col = fg.Cols("数量").Index
                Catch ex As Exception

                End Try
                ' Repeats the check-box test used for 库存 above, so the lot table and the displayed
                ' total come from the same query.
                If Me.cbAllowBadLot.Checked = False Then
                    Ini_DicDrDataTable_811(dr)
                Else
                    Ini_DicDrDataTable_811_Plus(dr)
                End If
            End If
            f.Dispose()
        End If

        '5.代工入库
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.代工入库) Then
            If CInt(Sheet.Ac_Title.Entity) <> 0 And Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub
            Dim intCustomerID As Integer = Sheet.Entity
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSByCustomer, New Long() {Wa.AW_ID, intCustomerID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value
                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                ' Only these two statuses count for this title; Ini_DicDrDataTable_812 uses the
                ' same list.
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(intCustomerID, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次})


                fg.SuspendLayout()
                dt.Rows.Add(dr)
                fg.ResumeLayout()

                Try '之前增行时，fg.DataSourse发生了变化，当发生行数不同变化时可能刷新后row超出界限再作设置报错，忽略
                    fg.Row = fg.Rows.Count - 1
                    fg.Col = fg.Cols("数量").Index
                Catch ex As Exception

                End Try

                Ini_DicDrDataTable_812(dr)
            End If
            f.Dispose()
        End If

        '内部调拨换产品（原代工转仓，换仓类）
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.内部调拨换产品) Then
            ' No customer is needed beforehand here. The picker is given only warehouse and book,
            ' and returns rows that carry the owning customer in CF_ID and 客户.
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSWithCustomer, New Long() {Wa.AW_ID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim dt As DataTable = fg.DataSource
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value
                Dim CF_ID As Integer = f.dgv.CurrentRow.Cells("CF_ID").Value
                Dim cf_name As String = f.dgv.CurrentRow.Cells("客户").Value
                ' An empty grid or an unset customer adopts the picked owner. Example: with
                ' Sheet.Entity 5 and no rows, picking CF_ID 7 makes the sheet customer 7. With
                ' rows present and 5 set, picking 7 shows the message and exits before a row is
                ' added, skipping Mark_Row_No. When a row is added, Sheet.Entity equals CF_ID,
                ' which the 830 Ini routines read.
                If Sheet.Entity = 0 Or dt.Rows.Count = 0 Then
                    Sheet.Entity = CF_ID
                    Sheet.EntityName = cf_name
                    Me.txtEntity.Text = cf_name
                Else
                    If Sheet.Entity <> CF_ID Then
                        MsgBox("请不要在一张单据中混合不同客户的产品。", MsgBoxStyle.OkOnly, "退货")
                        Exit Sub
                    End If
                End If
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                '如果允许包含残次库存
                If Me.cbAllowBadLot.Checked = False Then
                    ' Queried for CF_ID, which at this point equals Sheet.Entity.
                    dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(CF_ID, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.良品入库放行, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})
                Else
                    dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(CF_ID, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次, ERP.LotStatus.良品入库放行, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})
                End If


                dt.Rows.Add(dr)
                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index
                If Me.cbAllowBadLot.Checked = False Then
                    Ini_DicDrDataTable_830(dr)
                Else
                    Ini_DicDrDataTable_830Plus(dr)
                End If
            End If
            f.Dispose()
        End If

        '6.对外出库
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.对外出货) Then
            ' Outbound shipment passes no customer to the picker, and 库存 uses the PS_ID-only
            ' overload, so no customer filter is applied to the total.
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSWithoutEntity, New Long() {Wa.AW_ID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value
                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})


                dt.Rows.Add(dr)
                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index

                ' Ini_DicDrDataTable_810 likewise uses the PS_ID-only overload, with its own
                ' status list.
                Ini_DicDrDataTable_810(dr)
            End If
            f.Dispose()
        End If


        '3.客供产品入库,客供产品出库
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.客供产品入库, ERP.Ac_Title.Title_No_SaleOffice.客供产品出库) Then
            If CInt(Sheet.Ac_Title.Entity) <> 0 And Sheet.Entity = 0 Then MsgBox("请选择客户。", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgTitle) : Exit Sub
            ' The picker is not filtered by customer here, but 库存 below is queried for
            ' Sheet.Entity, which can be 0 when the title's Entity is 0.
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSWithoutEntity, New Long() {Wa.AW_ID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim intCustomerID As Integer = Sheet.Entity

                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value
                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_ByStatus(intCustomerID, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})


                dt.Rows.Add(dr)

                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index
                ' Ini_DicDrDataTable_825 repeats this customer and status list for the lot table.
                Ini_DicDrDataTable_825(dr)
            End If
            f.Dispose()
        End If

        ' Unlike the outbound half of this transfer, no customer check runs first, so Sheet.Entity
        ' goes to the picker and the good-stock query as is. The row is registered through
        ' Ini_DicDrDataTable_802 like the outbound half.
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.MC代工转自有调拨_转入) Then
            Dim intCustomerID As Integer = Sheet.Entity
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSByCustomer, New Long() {Wa.AW_ID, intCustomerID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_Good(intCustomerID, PS_ID)
                dt.Rows.Add(dr)

                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index

                Ini_DicDrDataTable_802(dr)
            End If
            f.Dispose()
        End If

        ' Return inbound always uses the Get_SO_Inv_Bak total and the matching
        ' Ini_DicDrDataTable_811, without the check-box switch of the 销售领用单 branch.
        If DC.Equals_Any(Ti.ID_SO, ERP.Ac_Title.Title_No_SaleOffice.MC返品入库) Then
            Dim intCustomerID As Integer = Sheet.Entity
            Dim f As New ERP.frmSelectProduct(Bo.Bu, ERP.en_Bu_Select_Product_Option.SOInvPSByCustomer, New Long() {Wa.AW_ID, intCustomerID, Sheet.Ac_Book.ID})
            f.ShowItemCol = False
            f.ShowItemPic = False

            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim PS_ID As Integer = f.dgv.CurrentRow.Cells("PS_ID").Value

                Dim dt As DataTable = fg.DataSource
                Dim dr As DataRow = dt.NewRow
                Fill_Product_Info(dr, PS_ID)
                dr("库存") = Sheet.Ac_Book.Get_SO_Inv_Bak(intCustomerID, PS_ID)
                dt.Rows.Add(dr)
                fg.Row = fg.Rows.Count - 1
                fg.Col = fg.Cols("数量").Index

                Ini_DicDrDataTable_811(dr)
            End If
            f.Dispose()
        End If
        ' Runs after whichever branch matched, also when the picker was cancelled or no branch
        ' matched; only the early Exit Sub paths skip it.
        Mark_Row_No()
    End Sub

    ''' <summary>
    ''' Reads PS_ID back from the already filled row and the customer from Sheet.Entity, so it must
    ''' run after Fill_Product_Info and before the sheet customer changes.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_802(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_Good(Sheet.Entity, dr("PS_ID"))
        dicOutTable.Add(dr, r)
    End Sub
    Private Sub Ini_DicDrDataTable_810(ByVal dr As DataRow)
        ' The lots of the stock Add_PS_810 shows in 库存 (all owners): good, newly received and on hold.
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(dr("PS_ID"), New List(Of LotStatus) From {LotStatus.库存良品, LotStatus.新进暂收, LotStatus.暂停待处理})
        dicOutTable.Add(dr, r)
    End Sub
    ''' <summary>
    ''' Pairs with the Get_SO_Inv_Bak total, for the same customer and product.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_811(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_Bak(Sheet.Entity, dr("PS_ID"))
        dicOutTable.Add(dr, r)
    End Sub
    ''' <summary>
    ''' Pairs with the checked-box 库存 query of the 销售领用单 branch; the status list must stay identical
    ''' to that one.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_811_Plus(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(Sheet.Entity, dr("PS_ID"), New List(Of LotStatus) From {ERP.LotStatus.整车残次, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})
        dicOutTable.Add(dr, r)
    End Sub

    Private Sub Ini_DicDrDataTable_812(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(Sheet.Entity, dr("PS_ID"), New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次})
        dicOutTable.Add(dr, r)
    End Sub

    ''' <summary>
    ''' Called only after the sheet customer has been aligned with CF_ID, so Sheet.Entity names the
    ''' owner whose stock the row's 库存 was taken from.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_830(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(Sheet.Entity, dr("PS_ID"), New List(Of LotStatus) From {LotStatus.三包退货, LotStatus.新进暂收, LotStatus.暂停待处理})
        dicOutTable.Add(dr, r)
    End Sub
    ''' <summary>
    ''' These five statuses match the checked-box 库存 query of the 内部调拨换产品 branch.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_830Plus(ByVal dr As DataRow)
        Dim r As DataTable = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(Sheet.Entity, dr("PS_ID"), New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次, ERP.LotStatus.良品入库放行, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})
        dicOutTable.Add(dr, r)
    End Sub

    ''' <summary>
    ''' Sheet.Entity may be 0 here when the title's Entity is 0; the same value was used for 库存, so
    ''' the two still agree.
    ''' </summary>
    Private Sub Ini_DicDrDataTable_825(ByVal dr As DataRow)
        Dim PS_ID As Integer = dr("PS_ID")
        Dim r As DataTable = Nothing
        r = Sheet.Ac_Book.dtGet_SO_Inv_ByStatus(Sheet.Entity, PS_ID, New List(Of LotStatus) From {ERP.LotStatus.整车正品, ERP.LotStatus.整车残次, ERP.LotStatus.NG沙拉, ERP.LotStatus.客户库存})

        dicOutTable.Add(dr, r)
    End Sub
#Region "添加线程方法"
    ''' <summary>
    ''' Appends a product row to the bound table without setting 库存 or registering lots, and returns
    ''' the row so the caller can fill or register it further.
    ''' </summary>
    Private Function Add_PS(ByVal PS_ID As Integer) As DataRow
        Dim dt As DataTable = fg.DataSource
        Dim dr As DataRow = dt.NewRow
        Fill_Product_Info(dr, PS_ID)
        dt.Rows.Add(dr)
        Return dr
    End Function

    Private Sub Fill_Product_Info(ByVal dr As DataRow, ByVal PS_ID As Integer)
        ' Builds the product version object from its id and hands it to the overload below, which
        ' does the copying.
        Dim PS As New ERP.t_Ps_Version(PS_ID)
        Fill_Product_Info(dr, PS)
    End Sub
    Private Sub Fill_Product_Info(ByVal dr As DataRow, ByVal PS As ERP.t_Ps_Version)
        ' Version-level ids come from PS directly, product names from PS.Product, and the unit
        ' from PS.Product.Item.
        dr("Product_ID") = PS.f_Product_ID
        dr("PS_ID") = PS.f_PS_ID
        dr("Item_ID") = PS.Product.f_Item_ID
        dr("IV_ID") = PS.f_IV_ID
        dr("名称") = PS.Product.f_Product_Chinese_Name
        dr("产品通称") = PS.Product.f_Abb
        dr("客户零件号") = PS.Product.f_Product_PartNo
        dr("版本") = PS.f_PS_Version
        dr("单位") = PS.Product.Item.f_Item_Unit
        ' 批次 is written only when the grid has that column and the title is a real inbound one;
        ' otherwise the column keeps its default. The number is built from the business unit's lot
        ' table and ids, the version's IV_ID and the date picker's value at the moment the row is
        ' added.
        If dr.Table.Columns.Contains("批次") Then
            If Sheet.Ac_Title.Is_Real_In Then
                '临时批次号
                dr("批次") = t_Lot.NewLotNo(Bo.Bu.Lot_Table, Bo.Bu.ID, Bo.ID, PS.f_IV_ID, Me.dtpDate.Value)
            End If
        End If
    End Sub
#End Region

#Region "代码设计"
    ''' <summary>
    ''' Lots available to each grid row, keyed by the DataRow object itself. Each
    ''' Ini_DicDrDataTable_* routine must use the same stock query and status list as the 库存 value
    ''' set for that row.
    ''' </summary>
    ' Public Property dicOutTable As Dictionary(Of DataRow, DataTable) -- declared once, in frmSOSheet.FormSetup.vb
#End Region

End Class

' Builds the monthly sales statistics table for the selected year and month, with one row per
' customer facility (CF) and product. Real_Time_Stat_Sale_Q stores the month in the class fields
' Ye and Mo and loads last-month, this-month and accumulated tables through DC. It then derives
' the ordered CF list and each CF's product list from those tables, and fills each row by looking
' up (CF_ID, Product_ID) or CF_ID alone. The price helpers and the Cal_* functions value
' quantities by falling back through current and old price tables, and Get_SD/Get_ED turn Ye and
' Mo into month boundaries.
Imports DataControl

Partial Public Class SaleReport_ByCF_Product

#Region "Get Data"
    ''' <summary>
    ''' Returns a table whose columns are fixed by the Top 0 query below; rows follow CF order
    ''' (customer, then CF) and, within a CF, the program order from GetCF_ProductList.
    ''' </summary>
    Public Function Real_Time_Stat_Sale_Q(ByVal _Ye As Integer, ByVal _Mo As Integer) As DataTable
        If lbl IsNot Nothing Then lbl.Text = ""

        ' These fields must be set before the queries below and before any parameterless Get_SD or
        ' Get_ED call, because those read Ye and Mo rather than taking arguments.
        Ye = _Ye
        Mo = _Mo
        ' Last month is derived from the first day of the selected month, so an out-of-range _Mo
        ' throws here before any query runs.
        Dim Lm_Ye As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim Lm_Mo As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        '-------Lay du lieu hang ton truoc
        Dim dtInv_Lm As DataTable = DC.GetTable(SQL_Inv_Lm, True)

        'Hàng tồn trên đường
        Dim dtOnWay_Lm As DataTable = DC.GetTable(SQL_OnWay_V2(Lm_Ye, Lm_Mo), True)
        ' The same on-way query is run for last month and this month, because the set-in figure
        ' below is adjusted by both.
        Dim dtOnWay As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)

        '-------Lay du lieu xuat kho------

        Dim dt As DataTable
        Dim dtLocalOut As DataTable
        Dim dtPrice As DataTable
        Dim dtOldPrice As DataTable
        Dim dtInv As DataTable


        dtLocalOut = DC.GetTable(SQL_Local_Out, True)
        dt = DC.GetTable(SQL_In_Out, True)


        '-------Lay du lieu ton kho----------
        dtInv = DC.GetTable(SQL_Inv, True)


        '----Tinh ket du hang goi tien (75%)

        Dim dtNotInvoice_lm As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Lm_Ye, Lm_Mo), True)
        Dim dtInvoiced As DataTable = DC.GetTable(SQL_Invoiced, True)
        Dim dtNotInvoice As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True)

        '--------Get Price---------
        dtPrice = DC.GetTable(SQL_Get_Price, True)
        dtOldPrice = DC.GetTable(SQL_Get_OldPrice, True)

        '----Thanh toan
        Dim dtPayLm As DataTable = DC.GetTable(SQL_NotPay_Lm, True)
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay, True)
        Dim dtNotPay As DataTable = DC.GetTable(SQL_NotPay, True)

        '-----San luong va thanh toan luy ke------

        Dim dtWarrentPunish As DataTable = DC.GetTable(SQL_Warrent_Punish, True)
        Dim dtWarrentPunishKou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou, True)
        Dim dtInOut_Accu As DataTable = DC.GetTable(SQL_In_Out_Accu, True)
        Dim dtInvoiced_Accu As DataTable = DC.GetTable(SQL_Invoiced_Accu, True)
        Dim dtPay_Accu As DataTable = DC.GetTable(SQL_Pay_Accu, True)
        Dim dtWarrentPunish_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Accu, True)
        Dim dtWarrentPunishKou_Accu As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu, True)

        ' Top 0 returns no rows, only the column layout with types taken from the literals: 0 for
        ' counts and IDs, 0.0 for amounts, '' for text; rows are created from this schema with
        ' NewRow.
        Dim t0 As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, " & _
                                         "  '' As 名称,'' As 编码, '' As 客户图号 , 0 As 上月结余,0 As 公司出库, " & _
                                         "0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, " & _
                                         "0 As 其它, 0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途, 0 As 结算上月结余, " & _
                                         "0 As 结算本月入库, 0 As 结算数量, 0 As 本月退件, 0 As 结算本月结余, " & _
                                         "0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," & _
                                         "0.0 As 累计入库, 0.0 As 累计出库,  " & _
                                         " 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包  ", True)
        'Tạo danh sách CF
        Dim CFList As List(Of Long) = GetCFList(dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoice_lm, dtInvoiced_Accu, dtNotInvoice)
        ' This list spans every CF and is used only to fetch all product details in one query;
        ' per-CF product lists come from GetCF_ProductList.
        Dim Product_IDList As List(Of Long) = GetProductList(dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoice_lm, dtInvoiced_Accu, dtNotInvoice)
        Dim dtProduct As DataTable = DC.GetTable(SQL_Product(CFList, Product_IDList), True)
        ' Lets the window process pending messages before the long per-row loop.
        Application.DoEvents()

        'Duyệt danh sách CF
        For Each CF_ID As Long In CFList
            'Lấy danh sách thiết bị của CF
            Dim Product_IDList_In_CF As List(Of Long) = GetCF_ProductList(CInt(CF_ID), dtInv_Lm, dtOnWay_Lm, dtInOut_Accu, dtInv, dtOnWay, dtNotInvoice_lm, dtInvoiced_Accu, dtNotInvoice)
            ' Lấy thông tin CF
            Dim t_Customer_Facility As New ERP.t_Customer_Facility(CF_ID)
            'Duyệt danh sách thiết bị đó
            For Each Product_ID As Long In Product_IDList_In_CF
                'Tạo datarow
                Dim r As DataRow = t0.NewRow
                Fill_dr_Basic(r, t_Customer_Facility, dtProduct, Product_ID)

                '-------Fill số liệu tồn kho------
                Dim Qty_Lm_Rpt As Decimal
                Dim Qty_Lm As Decimal
                ' Opening balance is last month's goods in transit plus last month's stock, with a
                ' missing row counting as 0 through DC.Isnull.
                Qty_Lm_Rpt = DC.Isnull(DC.Find_In_Table(dtOnWay_Lm, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty"), 0)
                Qty_Lm = DC.Isnull(DC.Find_In_Table(dtInv_Lm, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty"), 0)
                r("上月结余") = Qty_Lm_Rpt + Qty_Lm

                '-----Số lượng xuất kho-------
                r("公司出库") = DC.Find_In_Table(dtLocalOut, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty")


                '-----Hàng nhập----------------
                Dim Qty_IN_OUT As Decimal
                Dim T1_OnWay As Decimal

                'Điều chỉnh trên đường tháng trước
                Qty_IN_OUT = DC.Isnull(DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "SetIn"), 0)
                T1_OnWay = DC.Isnull(DC.Find_In_Table(dtOnWay, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty"), 0)

                ' Set-in receipts are corrected for goods in transit: last month's in-transit
                ' quantity is removed and this month's added, e.g. SetIn 100, last month in
                ' transit 20, this month 15 gives 100 - 20 + 15 = 95.
                r("配套入库") = Qty_IN_OUT - Qty_Lm_Rpt + T1_OnWay
                r("不合格入库") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "NGIn")

                'Hàng xuất
                r("配套出库") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "SetOut")
                r("备品出库") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "BackOut")
                r("零售出库") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "RetailOut")
                r("0公里") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "NGOut")
                r("三包") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "WarrantIn")
                r("其它") = DC.Find_In_Table(dt, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "OtherOut")

                '-----Tồn kho------
                r("合格结余") = DC.Find_In_Table(dtInv, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "GoodQty")
                r("不合格结余") = DC.Find_In_Table(dtInv, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "NGQty")

                '-----Phần trên đường-------
                r("在途") = DC.Find_In_Table(dtOnWay, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty")
                ' Closing balance is good stock plus NG stock plus in transit, each null counted
                ' as 0, e.g. 40 + 3 + 15 = 58.
                r("本月结余") = DC.Isnull(r("合格结余"), 0) + DC.Isnull(r("不合格结余"), 0) + DC.Isnull(r("在途"), 0)


                'Đơn giá hàng tồn
                Get_Product_Price(dtPrice, dtOldPrice, CInt(CF_ID), CInt(Product_ID))

                '--------Đơn giá hàng ở ĐTHT-----
                r("结算上月结余") = DC.Find_In_Table(dtNotInvoice_lm, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty")

                '---Số lượng gối tiền phát sinh---
                If IsDBNull(r("备品出库")) Then
                    r("结算本月入库") = r("配套出库")
                Else
                    r("结算本月入库") = DC.Isnull(r("配套出库"), 0) + DC.Isnull(r("备品出库"), 0)
                End If
                r("结算数量") = DC.Find_In_Table(dtInvoiced, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "InvoicedQty")
                ' Returned parts for settlement are the same figure as the NG receipts.
                r("本月退件") = r("不合格入库")

                ' Settlement closing balance comes from this month's not-invoiced quantity, not
                ' from opening + in - invoiced.
                r("结算本月结余") = DC.Find_In_Table(dtNotInvoice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "Qty")


                '-------------THANH TOAN---------

                '---------Thanh toán-------
                r("应收款上月结余") = DC.Find_In_Table(dtPayLm, "CF_ID", New Object() {CF_ID}, "LeftPay")
                ' The invoice amount is an aggregate over all dtInvoiced rows of the CF, passed as
                ' the expression Sum(InvoicedValue), not a single-row lookup.
                r("本月票额") = DC.Find_In_Table_Compute(dtInvoiced, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                r("转账") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Cash")
                r("承兑") = DC.Find_In_Table(dtPay, "CF_ID", New Object() {CF_ID}, "Acceptance")
                r("三包罚款") = DC.Find_In_Table(dtWarrentPunish, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The warranty penalty combines the two penalty tables through DC.PlusNullable
                ' before DC.FormatDot2 writes it back.
                r("三包罚款") = DC.FormatDot2(DC.PlusNullable(r("三包罚款"), DC.Find_In_Table(dtWarrentPunishKou, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))
                r("应收款本月结余") = DC.Find_In_Table(dtNotPay, "CF_ID", New Object() {CF_ID}, "LeftPay")

                r("累计入库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "SetIn")
                Dim It_Is As Object = DC.Find_In_Table(dtInOut_Accu, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "BackOut")
                ' Accumulated out-quantity follows the same rule as the settlement receipt above:
                ' set out alone when the spare-part value is null, otherwise their null-as-0 sum.
                If IsDBNull(It_Is) Then
                    r("累计出库") = DC.Find_In_Table(dtInOut_Accu, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "SetOut")
                Else
                    r("累计出库") = DC.Isnull(DC.Find_In_Table(dtInOut_Accu, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "SetOut"), 0) + DC.Isnull(It_Is, 0)
                End If
                r("累计结算数量") = DC.Find_In_Table(dtInvoiced_Accu, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "InvoicedQty")
                ' Like the monthly invoice amount, the accumulated invoiced value is summed per CF
                ' and repeated on each of its product rows.
                r("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvoiced_Accu, "CF_ID", New Object() {CF_ID}, "Sum(InvoicedValue)")
                r("累计回款") = DC.Find_In_Table(dtPay_Accu, "CF_ID", New Object() {CF_ID}, "Pay")
                r("累计三包") = DC.Find_In_Table(dtWarrentPunish_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")
                ' The accumulated warranty amount merges the two accumulated penalty tables the
                ' same way as the monthly penalty.
                r("累计三包") = DC.FormatDot2(DC.PlusNullable(r("累计三包"), DC.Find_In_Table(dtWarrentPunishKou_Accu, "CF_ID", New Object() {CF_ID}, "InvoicedValue")))

                t0.Rows.Add(r)
            Next
        Next

        ' Runs once over the finished table, after all rows are added, on the listed quantity and
        ' amount columns only.
        DC.CleanZero(t0, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")

        Return t0
    End Function

    ''' <summary>
    ''' Returns the bulk tax-included price and falls back to the spare-part price when the bulk
    ''' price is missing or below 0.0001 in magnitude; a product absent from both yields 0.
    ''' </summary>
    Private Function Get_Product_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim UnitPrice As Decimal
        UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
        If CType(System.Math.Abs(UnitPrice), Double) < 0.0001 Then
            UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
        End If
        Return UnitPrice
    End Function

    ''' <summary>
    ''' Four-step fallback with a 0.001 threshold: current bulk price, current spare price, old bulk
    ''' price, old spare price, e.g. current bulk 0 and current spare 12.5 returns 12.5 without
    ''' consulting dtOldPrice.
    ''' </summary>
    Private Function Get_Product_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim UnitPrice As Decimal
        UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
        If CType(System.Math.Abs(UnitPrice), Double) < 0.001 Then
            UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
            If CType(System.Math.Abs(UnitPrice), Double) < 0.001 Then
                UnitPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                If CType(System.Math.Abs(UnitPrice), Double) < 0.001 Then
                    UnitPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                End If
            End If
        End If
        Return UnitPrice
    End Function

    ''' <summary>
    ''' Same fallback chain as Get_Product_Price but spare price first, then bulk, each checked in
    ''' the current table before the old one, with a 0.0001 threshold; it values spare-part out
    ''' movements.
    ''' </summary>
    Private Function Get_Product_Price_Back(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As Decimal
        Dim UnitPrice As Decimal
        UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
        If CType(System.Math.Abs(UnitPrice), Double) < 0.0001 Then
            UnitPrice = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
            If CType(System.Math.Abs(UnitPrice), Double) < 0.0001 Then
                UnitPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "备品含税价"), 0)
                If CType(System.Math.Abs(UnitPrice), Double) < 0.0001 Then
                    UnitPrice = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Product_ID", New Object() {CF_ID, Product_ID}, "批量含税价"), 0)
                End If
            End If
        End If
        Return UnitPrice
    End Function

    ''' <summary>
    ''' Sums GoodQty from dtInv and Qty from dtOnWay for one CF, each times the fallback unit price
    ''' times 0.75, e.g. 10 in stock and 2 in transit at price 20 give (10 + 2) * 20 * 0.75 = 180.
    ''' </summary>
    Private Function Cal_Inv_Value_90P_CF_Product(ByVal CF_ID As Integer, ByVal dtInv As DataTable, ByVal dtOnWay As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim tmpdr() As DataRow
        ' The filter is built from the numeric CF_ID, so only that CF's rows are valued; an empty
        ' selection leaves the total at 0.
        tmpdr = dtInv.Select("CF_ID=" & CF_ID)
        Dim Inv_Value_75P As Decimal
        Inv_Value_75P = 0
        For i As Integer = 0 To tmpdr.Length - 1
            Dim Product_ID As Integer
            Dim UnitPrice As Decimal
            Dim Inv_Value_75P_Item As Decimal
            Product_ID = CType(tmpdr(i)("Product_ID"), Integer)

            UnitPrice = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Inv_Value_75P_Item = tmpdr(i)("GoodQty") * UnitPrice * 0.75
            Inv_Value_75P = Inv_Value_75P + Inv_Value_75P_Item
        Next

        tmpdr = dtOnWay.Select("CF_ID=" & CF_ID)
        For i As Integer = 0 To tmpdr.Length - 1
            Dim Product_ID As Integer
            Dim UnitPrice As Decimal
            Dim Inv_Value_75P_Item As Decimal
            Product_ID = CType(tmpdr(i)("Product_ID"), Integer)

            UnitPrice = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Inv_Value_75P_Item = tmpdr(i)("Qty") * UnitPrice * 0.75
            Inv_Value_75P = Inv_Value_75P + Inv_Value_75P_Item
        Next

        ' Formatting with the pattern and parsing back with CDec rounds the total to at most two
        ' decimals, e.g. 1234.567 becomes 1234.57.
        Return CDec(Format(Inv_Value_75P, "###,###,###,###,###,##0.##"))
    End Function

    ''' <summary>
    ''' Values one CF's not-invoiced quantities at the full fallback unit price, with no 0.75
    ''' factor, rounded to two decimals as above.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay_Product(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim tmpdr() As DataRow
        tmpdr = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Inv_Value As Decimal
        Inv_Value = 0
        For i As Integer = 0 To tmpdr.Length - 1
            Dim Product_ID As Integer
            Dim UnitPrice As Decimal
            Dim Inv_Value_Item As Decimal
            Product_ID = CType(tmpdr(i)("Product_ID"), Integer)

            UnitPrice = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            Inv_Value_Item = tmpdr(i)("Qty") * UnitPrice
            Inv_Value = Inv_Value + Inv_Value_Item
        Next
        Return CDec(Format(Inv_Value, "###,###,###,###,###,##0.##"))
    End Function

    ''' <summary>
    ''' Set-out quantity is priced bulk-first and spare-part-out quantity spare-first, e.g. SetOut 4
    ''' at 10 plus BackOut 2 at 15 gives 70; a null BackOut counts as 0, while SetOut is used as
    ''' stored.
    ''' </summary>
    Private Function Cal_SetOut_BackOut_Value_Product(ByVal CF_ID As Integer, ByVal dtIO As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim tmpdr() As DataRow
        tmpdr = dtIO.Select("CF_ID=" & CF_ID)
        Dim Inv_Value As Decimal
        Inv_Value = 0
        For i As Integer = 0 To tmpdr.Length - 1
            Dim Product_ID As Integer
            Dim SetOutUnitPrice As Decimal
            Dim SetOutInv_Value_Item As Decimal
            Dim BackOutUnitPrice As Decimal
            Dim BackInv_Value_Item As Decimal
            Product_ID = CType(tmpdr(i)("Product_ID"), Integer)

            SetOutUnitPrice = Get_Product_Price(dtPrice, dtOldPrice, CF_ID, Product_ID)
            SetOutInv_Value_Item = tmpdr(i)("SetOut") * SetOutUnitPrice

            BackOutUnitPrice = Get_Product_Price_Back(dtPrice, dtOldPrice, CF_ID, Product_ID)
            BackInv_Value_Item = DC.Isnull(tmpdr(i)("BackOut"), 0) * BackOutUnitPrice

            Inv_Value = Inv_Value + SetOutInv_Value_Item
            Inv_Value = Inv_Value + BackInv_Value_Item
        Next
        Return CDec(Format(Inv_Value, "###,###,###,###,###,##0.##"))
    End Function


#End Region

#Region "Ham chung"
    ''' <summary>
    ''' Collects each distinct CF_ID from every passed table, first seen first kept, then replaces
    ''' the list with the order from Customer_Facility.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim CFList As New List(Of Long)
        For id As Integer = 0 To dt.Length - 1
            Dim tmp As DataTable = dt(id)
            For i As Integer = 0 To tmp.Rows.Count - 1
                Dim CF_ID As Integer
                CF_ID = CType(tmp.Rows(i)("CF_ID"), Integer)
                If Not CFList.Contains(CF_ID) Then CFList.Add(CF_ID)
            Next
        Next

        ' The re-query sorts CFs by customer then CF_ID, and any collected ID with no
        ' Customer_Facility row drops out of the result.
        CFList = DC.Column_To_ListOfLong(DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(CFList) & " Order By Customer_ID,CF_ID ", True), "CF_ID")

        Return CFList
    End Function

    ''' <summary>
    ''' Collects each distinct Product_ID across all passed tables in first-seen order, with no
    ''' re-query and no sorting.
    ''' </summary>
    Private Function GetProductList(ByVal ParamArray dt() As DataTable) As List(Of Long)
        Dim CFList As New List(Of Long)
        For id As Integer = 0 To dt.Length - 1
            Dim tmp As DataTable = dt(id)
            For i As Integer = 0 To tmp.Rows.Count - 1
                Dim CF_ID As Integer
                CF_ID = CType(tmp.Rows(i)("Product_ID"), Integer)
                If Not CFList.Contains(CF_ID) Then CFList.Add(CF_ID)
            Next
        Next
        Return CFList
    End Function

    ''' <summary>
    ''' Gathers the products that appear with this CF_ID in any passed table, then reorders them by
    ''' the query below.
    ''' </summary>
    Private Function GetCF_ProductList(ByVal CF_ID As Integer, ByVal ParamArray dt() As DataTable) As List(Of Long)

        Dim Product_IDList As New List(Of Long)
        For id As Integer = 0 To dt.Length - 1
            Dim tmp As DataTable = dt(id)
            Dim tmpdr() As DataRow = tmp.Select("CF_ID=" & CF_ID)
            For i As Integer = 0 To tmpdr.Length - 1
                Dim Product_ID As Integer
                Product_ID = CType(tmpdr(i)("Product_ID"), Integer)
                If Not Product_IDList.Contains(Product_ID) Then Product_IDList.Add(Product_ID)
            Next
        Next

        ' Products are ordered by the site's program number, then program, then position in the
        ' program. The CF filter is in the join, so a product with no program for this site keeps
        ' a NULL sort key, and SQL Server sorts NULLs first. A product linked to several programs
        ' is kept once, at its first position.
        Product_IDList = DC.Column_To_ListOfLong(DC.GetTable("Select Product.Product_ID  From Product  Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                             " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & " " & _
                                                             "Where Product.Product_ID In " & DC.SQL_Get_List_For_In(Product_IDList) & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "Product_ID")
        Product_IDList = Product_IDList.Distinct().ToList()

        Return Product_IDList
    End Function

    'Ngày Đầu tháng Này
    'Chỉ đúng cho dữ liệu lưu về từ mặt bằng tháng
    Private Function Get_SD() As Date
        ' Start of the month held in the class fields, valid only after Real_Time_Stat_Sale_Q has
        ' set Ye and Mo.
        Return New Date(Ye, Mo, 1)
    End Function

    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function

    'Ngày Đầu tháng Sau
    Private Function Get_ED() As Date
        '--------SD va ED-----
        Dim ED As Date = New Date(Ye, Mo, 1)
        ' Adding one month rolls month 12 over to month 1 of the next year, so the result is
        ' always the first day of the following month.
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Same computation as the parameterless Get_ED but for an explicit year and month, such as
    ''' last month's pair.
    ''' </summary>
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As Date
        '--------SD va ED-----
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function
#End Region

#Region "SQL"

    Private Function SQL_Product(ByVal CFList As List(Of Long), ByVal All_ProductList As List(Of Long)) As String
        ' All joins are inner, so a product returns no row unless it has a PS_Version and a
        ' program linked to one of the listed CFs; a product with several versions or programs
        ' returns several rows.
        Return "Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                " From PS_Version " & _
                " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                " Where PS_Version.Product_ID In " & DC.SQL_Get_List_For_In(All_ProductList) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(CFList)
    End Function

#End Region

End Class

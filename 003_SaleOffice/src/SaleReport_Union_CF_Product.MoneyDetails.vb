' Fills the single detail grid dgvRDetail with drill-down rows for one CF_ID, scoped by Product_ID
' for quantity figures. Each ShowDetail_ method calls its GetDetail_ partner, which builds SQL by
' string concatenation and runs it through DC.GetTable, then binds the table and applies number
' patterns to the quantity or money columns. Period filters use Get_SD and Get_ED as a half-open
' range (on or after the start, strictly before the end); the shared Ye and Mo fields select the
' month for in-transit and earlier-month figures. Most quantity queries first resolve an account
' book by CF_ID and return Nothing when none exists, so the grid is bound to Nothing.
Imports DataControl
Imports ERP.Ac_Book
Partial Public Class SaleReport_Union_CF_Product
    ''' <summary>
    ''' The binding is cleared before the new table is assigned, so the grid drops the previous
    ''' detail table first; the pattern string, read as a .NET custom numeric format, shows
    ''' 12345.678 as 12,345.68.
    ''' </summary>
    Private Sub ShowDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_GoodOut_BackOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Lists book entries dated in the period for this entity and product under titles 802, 805,
    ''' 811 and 821, with the sign flipped: an entry with Ac_IO = -1 and Ac_Quantity = 50 shows 数量 =
    ''' 50, one with Ac_IO = 1 shows -50.
    ''' </summary>
    Private Function GetDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The book supplies the table name that is spliced into the FROM clause inside brackets;
        ' without a book there is no table to query, hence the early Nothing.
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing
        Dim SQL As String = _
            "Select Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
        SQL &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
        SQL &= "  From [" & AB.Ac_Table & "] As Ac "
        SQL &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
        ' Half-open range: a row dated exactly at the Get_ED value belongs to the next period, not
        ' this one.
        SQL &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac.Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SQL &= " And Ac.Ac_Title_ID In (802,805,811,821) "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Same bind-and-format sequence as the other quantity details, for the retail query below.
    ''' </summary>
    Private Sub ShowDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_RetailOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Unlike the other entry queries, the entity match is on the lot's Des_ID rather than the
    ''' entry's Ac_Entity, so the inner join drops entries whose LotID has no row in the lot table;
    ''' quantities are shown unsigned, under title 810 only.
    ''' </summary>
    Private Function GetDetail_RetailOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "Select Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
        SQL &= " Ac_Quantity As 数量 "
        SQL &= "  From [" & AB.Ac_Table & "] As Ac "
        SQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
        SQL &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And L.Des_ID = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (810) "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Same bind-and-format sequence, for title 830 entries.
    ''' </summary>
    Private Sub ShowDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_NGOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Single-table query with no alias or join: raw Ac_Quantity, without the Ac_IO sign, for title
    ''' 830 entries of this entity and product in the period.
    ''' </summary>
    Private Function GetDetail_NGOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "Select Ac_Date As 日期,"
        SQL &= " Ac_Quantity As 数量 "
        SQL &= "  From [" & AB.Ac_Table & "] "
        SQL &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (830) "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Unlike most detail views, the binding is not cleared first and no column pattern is applied.
    ''' </summary>
    Private Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_WarrantIn(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
    End Sub
    ''' <summary>
    ''' Same shape as GetDetail_NGOut but for title 817 entries.
    ''' </summary>
    Private Function GetDetail_WarrantIn(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "Select Ac_Date As 日期,"
        SQL &= " Ac_Quantity As 数量 "
        SQL &= "  From [" & AB.Ac_Table & "] "
        SQL &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (817) "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds without clearing or formatting, like ShowDetail_WarrantIn.
    ''' </summary>
    Private Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_OtherOut(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
    End Sub
    ''' <summary>
    ''' Same shape as GetDetail_NGOut but for title 825 entries.
    ''' </summary>
    Private Function GetDetail_OtherOut(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "Select Ac_Date As 日期,"
        SQL &= " Ac_Quantity As 数量 "
        SQL &= "  From [" & AB.Ac_Table & "] "
        SQL &= " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"
        SQL &= " And Ac_Entity = " & CF_ID & " And Product_ID=" & Product_ID & vbCrLf
        SQL &= " And Ac_Title_ID In (825) "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the in-transit rows; these columns are produced by ShowDetail_OnWay_Detail_V3 for the
    ''' month held in Ye and Mo.
    ''' </summary>
    Private Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_Inv_OnWay(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' No account-book lookup happens here, so this path does not return Nothing for a CF_ID
    ''' without a book; the SQL text comes wholly from ShowDetail_OnWay_Detail_V3.
    ''' </summary>
    Private Function GetDetail_Inv_OnWay(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Return DC.GetTable(ShowDetail_OnWay_Detail_V3(Ye, Mo, CF_ID, Product_ID), True)
    End Function
    ''' <summary>
    ''' Two quantity columns get the pattern here because the inventory table carries both the
    ''' original lot size and the remaining balance.
    ''' </summary>
    Private Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_Inv_M(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Builds a per-lot balance as of the period end and then appends in-transit rows in the same
    ''' columns. The inner query sums Ac_IO*Ac_Quantity over all entries before Get_ED with no start
    ''' bound, across four statuses, and HAVING keeps only non-zero lots: entries +100 and -30 leave
    ''' 剩余数量 = 70, while +100 and -100 drop the lot. The lot join then keeps lots whose Des_ID
    ''' equals CF_ID.
    ''' </summary>
    Private Function GetDetail_Inv_M(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable

        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述" _
                    & " from " _
                    & " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & AB.Ac_Table & "] " _
                        & " Where (Status_ID=" & Inv_Status.Not_Delivery & " Or Status_ID=" & Inv_Status.Delivery & " Or Status_ID=" & Inv_Status.NGInv & " Or Status_ID=" & Inv_Status.NotGood & ") " _
                        & " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID _
                        & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                    & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                    & " Where L.Des_ID=" & CF_ID

        ' The in-transit table must carry columns 发货日期, 发货数, 在途数量 and 跟踪号; indexing a DataRow by a
        ' missing column name throws ArgumentException.
        Dim TP As DataTable = DC.GetTable(ShowDetail_OnWay_Detail_V3(Ye, Mo, CF_ID, Product_ID), True)
        Dim T As DataTable = DC.GetTable(SQL, True)
        ' NewRow takes T's schema, so each in-transit row is copied column by column into the lot
        ' layout, labelled 在途, with the tracking value placed in 描述; these rows follow the lot
        ' rows in the result.
        For I As Integer = 0 To TP.Rows.Count - 1
            Dim R As DataRow = TP.Rows(I)
            Dim NewR As DataRow = T.NewRow
            NewR("入库日期") = R("发货日期")
            NewR("原批次数量") = R("发货数")
            NewR("剩余数量") = R("在途数量")
            NewR("状态") = "在途"
            NewR("描述") = R("跟踪号")
            T.Rows.Add(NewR)
        Next
        Return T
    End Function
    ''' <summary>
    ''' Binds the good-stock lots and formats both quantity columns.
    ''' </summary>
    Private Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_Inv_Good(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same balance logic as GetDetail_Inv_M but restricted to the Not_Delivery and Delivery
    ''' statuses, with no in-transit rows. LotStatus is still inner-joined although none of its
    ''' columns are selected, so a lot whose LotStatus_ID has no LotStatus row is left out.
    ''' </summary>
    Private Function GetDetail_Inv_Good(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable

        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量 " _
                    & " from " _
                    & " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & AB.Ac_Table & "] " _
                        & " Where (Status_ID=" & Inv_Status.Not_Delivery & " Or Status_ID=" & Inv_Status.Delivery & ") " _
                        & " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID _
                        & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                    & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                    & " Where L.Des_ID=" & CF_ID

        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the not-good lots and formats both quantity columns.
    ''' </summary>
    Private Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_Inv_NotGood(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Counterpart of GetDetail_Inv_Good for the NGInv and NotGood statuses; together the two cover
    ''' the four statuses summed in GetDetail_Inv_M, minus the in-transit rows.
    ''' </summary>
    Private Function GetDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable

        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = _
            "select L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态,L.LotDescription As 描述" _
                    & " from " _
                    & " (Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & AB.Ac_Table & "] " _
                        & " Where (Status_ID=" & Inv_Status.NGInv & " Or Status_ID=" & Inv_Status.NotGood & ") " _
                        & " And Ac_Date< '" & Get_ED() & "' And Product_ID= " & Product_ID _
                        & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx  Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                    & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                    & " Where L.Des_ID=" & CF_ID

        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Formats the three quantity columns produced by SQL_Not_Invoiced_Qty_Detail.
    ''' </summary>
    Private Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim T As DataTable = GetDetail_NotInvoicedLm(CF_ID, Product_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Y and M come from DC calls on the first day of month Ye/Mo and replace Ye and Mo in the
    ''' shared helper, so the balance is cut at that month's end instead of the current one.
    ''' </summary>
    Private Function GetDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim Y As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim M As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        ' This check guards the helper, which looks the book up again and reads AB.ID without
        ' testing for Nothing.
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Y, M, CF_ID, Product_ID)
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Returns SQL text, not a table. Each Sale_Value row of this book, CF_ID and product dated
    ''' before ED gets its signed quantity Ac_IO*S_Qty, the summed invoiced quantity and the
    ''' remainder. Example: S_Qty 100, Ac_IO 1, invoiced 60 gives 未开票数 40; with 100 invoiced the row
    ''' disappears.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        ' Callers must make sure a book exists first; AB.ID on Nothing raises
        ' NullReferenceException. Both callers shown check before calling.
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)

        ' Per sale row, sums quantities on invoice lines linked through SV_CII, counting only
        ' invoices dated before ED, so an invoice issued after the cut-off still leaves the
        ' quantity open.
        Dim SQL_Invoiced_Qty As String
        SQL_Invoiced_Qty = " Select "
        SQL_Invoiced_Qty &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced_Qty &= " From Sale_Value "
        SQL_Invoiced_Qty &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced_Qty &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced_Qty &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced_Qty &= " Where Sale_Value.Ac_Book_ID=" & AB.ID
        SQL_Invoiced_Qty &= " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced_Qty &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        SQL_Invoiced_Qty &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced_Qty &= " Group By Sale_Value.SV_ID "
        '=============================================================
        Dim SQL As String
        SQL = "Select "
        SQL &= "Company.Brief As 公司,"
        SQL &= " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL &= " From Sale_Value "
        SQL &= " Inner Join Company On Sale_Value.Company_ID=Company.Company_ID "
        SQL &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' A left join keeps sale rows with no invoice at all; their Invoiced_Qty is NULL and
        ' IsNull treats it as 0, so the whole signed quantity stays open.
        SQL &= " Left Join (" & SQL_Invoiced_Qty & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL &= " Where Sale_Value.Ac_Book_ID=" & AB.ID
        SQL &= " And S_Date <'" & ED & "' "
        SQL &= " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.Product_ID=" & Product_ID
        ' Rows where the invoiced total equals Ac_IO*S_Qty drop out.
        SQL &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' The unit price pattern allows up to ten decimals, while quantity and amount keep two.
    ''' </summary>
    Private Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        dgvRDetail.DataSource = GetDetail_InvoicedQty(CF_ID, Product_ID)
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Invoice lines dated in the period for this Bu, CF_ID and product. The tax-inclusive price is
    ''' (1+TaxRate)*Price with a NULL rate read as 0: price 10 at rate 0.13 shows 11.3, while 含税金额
    ''' is the stored MoneyPlusTax. Both Company joins are inner, so an invoice whose company id
    ''' matches no Company row is excluded.
    ''' </summary>
    Private Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim SQL As String
        SQL = "Select "
        SQL &= " CA.Brief As 生产, CB.Brief As 开票,"
        SQL &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " _
            & " CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Company As CA On Cu_Invoice.Company_ID=CA.Company_ID "
        SQL &= " Inner Join Company As CB On Cu_Invoice.SubjectCompany_ID=CB.Company_ID "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.Product_ID=" & Product_ID
        ' Type 4 invoices are excluded here and in GetDetail_Invoiced, and are the only ones
        ' listed by GetDetail_Warrant_Money.
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the current month's not-invoiced rows with the same columns as the earlier-month view.
    ''' </summary>
    Private Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        dgvRDetail.DataSource = GetDetail_NotInvoiced(CF_ID, Product_ID)
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Same as GetDetail_NotInvoicedLm but passes Ye and Mo directly, so the cut-off is the current
    ''' period's end.
    ''' </summary>
    Private Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        Dim AB As ERP.Ac_Book = ERP.Ac_Book.Get_Aw_AcBook_By_CF_ID(iBu.ID, CF_ID)
        If AB Is Nothing Then Return Nothing

        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Product_ID)
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds invoices still unpaid at the start of the period.
    ''' </summary>
    Private Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim T As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Lists invoices dated before the period start, each with the amount still unpaid at that
    ''' start. The subquery totals, per invoice, the PI_Money of payments dated before SD. Example:
    ''' an invoice of 1,000 with 400 paid before SD shows 600, and a payment dated on SD itself is
    ''' not deducted. Fully paid invoices are removed by the final condition.
    ''' </summary>
    Private Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim SD As Date = Get_SD()

        Dim SQL As String

        SQL = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL &= " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        SQL &= " And Cu_Invoice.SubjectCompany_ID=" & Bu.Company.ID
        SQL &= " Group By Cu_Pay_Invoice.CI_ID "
        ''=======================================
        Dim SQL_Y As String = "Select  Company_Bu.Brief As 生产, CompanyI.Brief As 开票公司, "
        SQL_Y &= " CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        SQL_Y &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQL_Y &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        ' A left join keeps invoices with no earlier payment, and IsNull makes their unpaid amount
        ' equal to the full CI_MoneyPlusTax.
        SQL_Y &= " Left Join (" & SQL & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_Y &= " Where Cu_Invoice.SubjectCompany_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        SQL_Y &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        Return DC.GetTable(SQL_Y, True)
    End Function

    ''' <summary>
    ''' Binds whole invoices for the period without applying any column pattern.
    ''' </summary>
    Private Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Invoiced(CF_ID)
    End Sub
    ''' <summary>
    ''' Invoice-level counterpart of GetDetail_InvoicedQty: no product filter, one row per
    ''' non-type-4 invoice of this Bu and CF_ID dated in the period.
    ''' </summary>
    Private Function GetDetail_Invoiced(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select "
        SQL &= " Company_Bu.Brief As 生产,CompanyI.Brief As 开票公司, CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Company As CompanyI On Cu_Invoice.SubjectCompany_ID=CompanyI.Company_ID "
        SQL &= " Inner Join Company As Company_Bu On Cu_Invoice.Company_ID=Company_Bu.Company_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type<>4 "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the period's non-acceptance payments and formats the amount.
    ''' </summary>
    Private Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim T As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Payments in the period for this company and CF_ID whose Is_Acceptance is 0 or NULL; a NULL
    ''' counts as a plain payment through IsNull.
    ''' </summary>
    Private Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select Pay_Date As 支付日期, Pay_Money As 金额"
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=0 "
        '===================
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the acceptance payments and formats the amount.
    ''' </summary>
    Private Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim T As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Mirror of GetDetail_Cash with Is_Acceptance = 1, adding the acceptance number and due date;
    ''' a value other than NULL, 0 or 1 falls in neither list.
    ''' </summary>
    Private Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=1 "
        Return DC.GetTable(SQL, True)
    End Function

    Private Sub ShowDetail_Warrant_Money(ByVal CF_ID As Integer)
        dgvRDetail.DataSource = GetDetail_Warrant_Money(CF_ID)
    End Sub
    ''' <summary>
    ''' Only type 4 invoices in the period, filtered by date and CF_ID alone, with no Bu or company
    ''' condition.
    ''' </summary>
    Private Function GetDetail_Warrant_Money(ByVal CF_ID As Integer) As DataTable
        Dim SQL As String = "Select "
        SQL &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Cu_Invoice.CI_Type=4 "
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Binds the table from GetDetail_NotPay and applies the same pattern to 金额 and 未支付金额 as
    ''' ShowDetail_NotPayLM does.
    ''' </summary>
    Private Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim T As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub
End Class

' Builds and shows drill-down tables for one CF_ID and PS_ID pair: account movements, lot
' balances, uninvoiced sale lines, invoice lines and unpaid invoices. Most ShowDetail_ methods
' take a DataTable from their GetDetail_ partner, bind it to dgvRDetail and pass column names and
' number patterns to AA. The GetDetail_ methods build SQL text by concatenation and hand it to
' DC.GetTable. The period bounds come from Get_SD/Get_ED, the leading columns from Get_CF_CC, and
' table names and IDs from iBook and iBu. The uninvoiced views share two SQL builders that nest
' grouped subqueries per SV_ID.
Imports ERP
Imports DataControl
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.IO

Partial Public Class SaleReport_ByCF
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Lists account rows in the current period where Des_ID is the CF_ID and Ac_Title_ID is 830,
    ''' with the lot table joined on LotID.
    ''' </summary>
    Public Function GetDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        ' The text from Get_CF_CC sits directly before the date column, so any columns it adds
        ' must end with a separator.
        SQL = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期," _
                & " Ac_Quantity As 数量 " _
                & "  From [" & iBook.Ac_Table & "] "
        ' The date range is half-open: rows on the Get_ED day itself fall outside, while rows on
        ' the Get_SD day are kept.
        SQL += DataControl.DC.Join(iBook.Ac_Table, iBu.Lot_Table, "LotID") _
                & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"

        SQL = SQL & " And Des_ID=" & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL += " And Ac_Title_ID In (830) "

        GetDetail_NGOut = DataControl.DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Clears the old binding before assigning the new table. The same sequence is used by the
    ''' other Show methods except ShowDetail_NotPayLM.
    ''' </summary>
    Public Sub ShowDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_WarrantIn(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        ' As a .NET custom format, this pattern shows 1234567.891 as 1,234,567.89 and 0 as 0,
        ' because only the last integer digit is mandatory.
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Same shape as GetDetail_NGOut, but there is no lot join, the customer is matched on
    ''' Ac_Entity instead of Des_ID, and the title ID is 817.
    ''' </summary>
    Public Function GetDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String


        SQL = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期," _
                & " Ac_Quantity As 数量 " _
                & "  From [" & iBook.Ac_Table & "] "


        SQL += " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"

        SQL = SQL & " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbCrLf
        SQL += " And Ac_Title_ID In (817) "

        GetDetail_WarrantIn = DataControl.DC.GetTable(SQL, True)
    End Function

    Public Sub ShowDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_OtherOut(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Adds Ac_Entity_Name as the 发生方 (counterparty) column and takes rows with title 825 or 842.
    ''' </summary>
    Public Function GetDetail_OtherOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        SQL = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Entity_Name As 发生方," _
                & " Ac_Quantity As 数量 " _
                & "  From [" & iBook.Ac_Table & "] "
        SQL += DC.Join(iBook.Ac_Table, iBook.Bu.Lot_Table, "LotID") _
                & " Where Ac_Date>='" & Get_SD() & "' And Ac_Date< '" & Get_ED() & "'"

        ' PS_ID is qualified with the account table, so the filter reads that table's column even
        ' though the lot table is joined.
        SQL = SQL & " And Des_ID = " & CF_ID & " And " & iBook.Ac_Table & ".PS_ID=" & PS_ID & vbCrLf
        SQL += " And Ac_Title_ID In (825,842) "

        GetDetail_OtherOut = DataControl.DC.GetTable(SQL, True)

    End Function
    ''' <summary>
    ''' Unlike its siblings, this method builds the query inline from SQL_Detail_OnWay_Detail_V3
    ''' using Ye and Mo, with no GetDetail_ function.
    ''' </summary>
    Public Sub ShowDetail_OnWay(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim SQL As String


        SQL = SQL_Detail_OnWay_Detail_V3(Ye, Mo, CF_ID, PS_ID)

        Dim T As DataTable
        T = DataControl.DC.GetTable(SQL, True)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "发货数,入库数,在途数量", "###,###,###,###,###,##0.##")
        AA.DV_Hide_Columns(dgvRDetail, "Delivery_ID", False)
    End Sub

    Public Sub ShowDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_Inv_M(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Returns the lot balances from GetDetail_Inv with the rows from GetDetail_Inv_Onway appended,
    ''' so both appear in one grid.
    ''' </summary>
    Public Function GetDetail_Inv_M(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim T As DataTable
        T = GetDetail_Inv(CF_ID, PS_ID)
        Dim T2 As DataTable = GetDetail_Inv_Onway(CF_ID, PS_ID)

        ' Each row from T2 is mapped column by column: shipping date becomes 入库日期, shipped count
        ' becomes 原批次数量, in-transit count becomes 剩余数量, and the tracking number becomes 描述. T must
        ' already have 事业部 and 客户 columns, or the DataRow indexer throws ArgumentException. The
        ' shown SQL supplies those columns only through the Get_CF_CC text.
        For i As Integer = 0 To T2.Rows.Count - 1
            Dim R As DataRow = T2.Rows(i)
            Dim NR As DataRow = T.NewRow()
            NR("事业部") = R("事业部")
            NR("客户") = R("客户")
            NR("入库日期") = R("发货日期")
            NR("原批次数量") = R("发货数")
            NR("剩余数量") = R("在途数量")
            ' A fixed 在途 status marks the appended rows, since they have no LotStatus row.
            NR("状态") = "在途"
            NR("描述") = R("跟踪号")
            ' The row is added only to the in-memory table. Nothing is written back to the
            ' database.
            T.Rows.Add(NR)

        Next

        Return T
    End Function
    ''' <summary>
    ''' Computes each lot's balance as of Get_ED with no start date, so this is a running total, not
    ''' a movement for the period. Status IDs 101, 106, 107 and 102 are included, which is the union
    ''' of the sets used by the Good and NotGood variants.
    ''' </summary>
    Public Function GetDetail_Inv(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        ' In the Lx subquery, a lot with rows of 50 at Ac_IO 1 and 30 at Ac_IO -1 nets to 20. A
        ' lot that nets to exactly 0 is dropped by the HAVING clause.
        SQL = "select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态," _
                & "L.LotDescription As 描述 " _
                & "from " _
                & " (Select LotID, " _
                & " Sum(Ac_IO*Ac_Quantity) As Qty " _
                & "From [" & iBook.Ac_Table & "] " _
                & " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107" _
                & " Or Status_ID=102) " _
                & " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID _
                & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " _
                & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                & " Where L.Des_ID=" & CF_ID & ""
        GetDetail_Inv = DataControl.DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_Inv_Good(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Restricted to status 101 and 106. The LotStatus inner join is kept, so lots without a
    ''' matching status row are still excluded even though no status column is selected.
    ''' </summary>
    Public Function GetDetail_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        SQL = "select" & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量 " _
                & " from " _
                & " (Select LotID, " _
                & " Sum(Ac_IO*Ac_Quantity) As Qty " _
                & "From [" & iBook.Ac_Table & "] " _
                & " Where (Status_ID=101 Or Status_ID=106) " _
                & " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID _
                & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " _
                & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                & " Where L.Des_ID=" & CF_ID & ""

        GetDetail_Inv_Good = DataControl.DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_Inv_NotGood(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Restricted to status 107 and 102. The output columns match GetDetail_Inv, including 状态 and
    ''' 描述.
    ''' </summary>
    Public Function GetDetail_Inv_NotGood(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        SQL = "select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, LotStatus.LotStatus As 状态," _
                & "L.LotDescription As 描述 " _
                & "from " _
                & " (Select LotID, " _
                & " Sum(Ac_IO*Ac_Quantity) As Qty " _
                & "From [" & iBook.Ac_Table & "] " _
                & " Where (Status_ID=107 Or Status_ID=102" _
                & ") " _
                & " And Ac_Date< '" & Get_ED() & "' And PS_ID= " & PS_ID _
                & " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " _
                & " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " _
                & " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " _
                & " Where L.Des_ID=" & CF_ID & ""

        GetDetail_Inv_NotGood = DataControl.DC.GetTable(SQL, True)
    End Function
    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_NotInvoicedLM(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Passes the year and month that DC.GetLM_Ye/GetLM_Mo derive from the first day of the Ye/Mo
    ''' month to SQL_Not_Invoiced_Qty_Detail_LM.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim LM As Integer
        Dim LY As Integer
        LY = DC.GetLM_Ye(New DateTime(Ye, Mo, 1))
        LM = DC.GetLM_Mo(New DateTime(Ye, Mo, 1))
        GetDetail_NotInvoicedLM = DC.GetTable(SQL_Not_Invoiced_Qty_Detail_LM(LY, LM, CF_ID, PS_ID), True)
    End Function
    Public Sub ShowDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_NotInvoicedLY(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
    End Sub
    ''' <summary>
    ''' Runs the shared uninvoiced query with month 12 of the year before Ye, so the balance is
    ''' taken at that month's end.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLY(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        GetDetail_NotInvoicedLY = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye - 1, 12, CF_ID, PS_ID), True)
    End Function

    ''' <summary>
    ''' ED (end of Y/M) caps both sales and invoices for the balance columns. BSD..BED comes from
    ''' the period that DC.GetNM_Ye/GetNM_Mo derive from Y/M and feeds only the 本月开票 columns. The
    ''' two columns can therefore count different invoices.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        Dim NY As Integer = DC.GetNM_Ye(Y, M)
        Dim NM As Integer = DC.GetNM_Mo(Y, M)
        Dim BSD As DateTime = Get_SD(NY, NM)
        Dim BED As DateTime = Get_ED(NY, NM)

        Dim Sql As String

        ' Selects invoice lines dated within BSD..BED for this CF_ID and PS_ID, excluding CI_Type
        ' 4. Each row is linked to a sale line through SV_CII.
        Sql = "Select "
        Sql += " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        Sql += " From Cu_Invoice "
        Sql += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        Sql += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        Sql += " Where "
        Sql += " Cu_Invoice.CI_Date> = '" & BSD & "' And Cu_Invoice.CI_Date< '" & BED & "' "
        Sql += " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        Sql += " And Not Cu_Invoice.CI_Type=4 "

        ' Groups those lines per SV_ID. The FOR XML PATH('') subquery joins ',' + CI_No over all
        ' rows for that SV_ID, and STUFF removes the leading comma, so A1 and A2 give A1,A2.
        Dim Sql2 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        Sql2 += "stuff((Select ',' + CI_No From (" & Sql & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & Sql & ") As a "
        Sql2 += " Group By a.SV_ID "

        ' Sums invoiced quantity per sale line, counting only sales and invoices dated before ED.
        Dim SQL_Inv As String
        SQL_Inv = " Select "
        SQL_Inv += " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Inv += " From Sale_Value "
        SQL_Inv += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Inv += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_Inv += " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Inv += " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Inv += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Inv += " Group By Sale_Value.SV_ID "


        ' Both subqueries are left joined, so a sale line with no invoices still appears. Its 已开票数
        ' is null and its 未开票数 is the full signed quantity.
        Dim SQL_All As String
        SQL_All = "Select " & Get_CF_CC(CF_ID) & ""
        SQL_All += " S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "

        SQL_All += " n.CI_No As 本月开票号, n.Qty As 本月开票数 "

        SQL_All += " From Sale_Value "
        SQL_All += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_All += " Left Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_All += " Left Join (" & Sql2 & ") As n On Sale_Value.SV_ID=n.SV_ID "
        SQL_All += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_All += " And S_Date <'" & ED & "' "
        SQL_All += " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        ' For example, Ac_IO 1 and S_Qty 100 with 60 invoiced leave 40. With 100 invoiced the
        ' remainder is 0, so the line is dropped. Ac_IO -1 with S_Qty 20 gives -20 as 原数量.
        SQL_All += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return SQL_All
    End Function

    ''' <summary>
    ''' Builds the uninvoiced-balance query as of the end of Y/M, adding a list of every invoice
    ''' linked to each remaining line.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)


        Dim SQL_Inv As String
        SQL_Inv = " Select "
        SQL_Inv += " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Inv += " From Sale_Value "
        SQL_Inv += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Inv += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_Inv += " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Inv += " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Inv += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Inv += " Group By Sale_Value.SV_ID "

        ' This first version inner joins IVed, so it yields only lines that are partly invoiced
        ' before ED and still have a nonzero remainder. It is used solely to narrow
        ' SQL_Sale_Samples.
        Dim SQL_All As String
        SQL_All = "Select "
        SQL_All += " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        SQL_All += " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "

        SQL_All += " From Sale_Value "
        SQL_All += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_All += " Inner Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_All += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_All += " And S_Date <'" & ED & "' "
        SQL_All += " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_All += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        ' Collects the invoice lines tied to those sale lines. There is no date filter here, so
        ' invoices dated after ED are listed as well.
        Dim SQL_Sale_Samples As String
        SQL_Sale_Samples = "Select "
        SQL_Sale_Samples += " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        SQL_Sale_Samples += " From Cu_Invoice "
        SQL_Sale_Samples += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Sale_Samples += " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        ' SQL_All is embedded here before being reassigned below, so this statement must stay
        ' ahead of the reassignment.
        SQL_Sale_Samples += " Inner Join (" & SQL_All & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        SQL_Sale_Samples += " Where "
        SQL_Sale_Samples += "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL_Sale_Samples += " And Not Cu_Invoice.CI_Type=4 "


        ' Each list entry is the invoice number, a space and CI_Date in CONVERT style 111. Entries
        ' are comma-joined per SV_ID in the same way as the STUFF/FOR XML step in the LM builder.
        Dim SQL_Invoice_No As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        SQL_Invoice_No += "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & SQL_Sale_Samples & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & SQL_Sale_Samples & ") As a "
        SQL_Invoice_No += " Group By a.SV_ID "


        ' The final query replaces the inner join with left joins, so lines with nothing invoiced
        ' appear too, with a null 发票号. 已开票数 still counts only invoices before ED, even though 发票号
        ' may name later ones.
        SQL_All = "Select " & Get_CF_CC(CF_ID) & ""
        SQL_All += " Sale_Value.SV_ID, S_Date As 日期,Sale_Value.Sub_Entity_Name As 生产基地, Ac_Title.Ac_Title As 科目,"
        SQL_All += " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        SQL_All += " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "

        SQL_All += " From Sale_Value "
        SQL_All += " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_All += " Left Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_All += " Left Join (" & SQL_Invoice_No & ") As n on N.SV_ID=Sale_Value.SV_ID "
        SQL_All += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_All += " And S_Date <'" & ED & "' "
        SQL_All += " And Sale_Value.CF_ID=" & CF_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_All += " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return SQL_All
    End Function

    ''' <summary>
    ''' Returns per-CF_ID, per-PS_ID totals of quantity and tax-inclusive value that remain
    ''' uninvoiced on title 2350 as of the end of Y/M. Only pairs where both IDs are positive are
    ''' included.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Refund_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)
        Dim SQL_SV As String = "Select "
        ' When S_ValuePlusTax is null the product with Ac_IO is null, so Isnull falls back to
        ' Ac_IO*S_Qty*X.Pr. For example, 10 units at Ac_IO 1 and Pr 5 give 50. If X has no row
        ' either, the term is null and SUM skips it.
        SQL_SV += "CF_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty, Sum(Isnull(S_ValuePlusTax*Ac_IO, Ac_IO*S_Qty*X.Pr)) As SV_Value "
        SQL_SV += " From Sale_Value "
        ' X takes MAX(PricePlusTax) per CF_ID and product, and uses MAX(BackupPlusTax) only when
        ' every PricePlusTax in that group is null. Product_ID 0 is excluded.
        SQL_SV += " Left Join (Select CF_ID As CF, Product_ID As P, isnull(max(PricePlusTax),max(BackupPlusTax)) As Pr From Cu_Pr where Not Product_ID=0 Group by CF_id, Product_ID) As X On X.CF=Sale_Value.CF_ID And X.P=Sale_Value.Product_ID "
        SQL_SV += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_SV += " And Sale_Value.Ac_Title_ID=" & 2350
        SQL_SV += " And S_Date <'" & ED & "' "
        SQL_SV += " And CF_ID>0 And PS_ID>0 "
        SQL_SV += " Group By CF_ID,PS_ID "


        Dim SQL_Invoiced As String = " Select "
        ' The invoiced value adds the tax rate to SV_Cii.Money. A line with a null TaxRate yields
        ' null, and SUM leaves it out.
        SQL_Invoiced += " Sale_Value.CF_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty, Sum(SV_Cii.Money*(1+CII.TaxRate)) As Invoiced_Value "
        SQL_Invoiced += " From Sale_Value "
        SQL_Invoiced += " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced += " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced += " Where Sale_Value.Ac_Book_ID=" & iBook.ID
        SQL_Invoiced += " And Sale_Value.Ac_Title_ID=" & 2350
        SQL_Invoiced += " And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced += " And Sale_Value.CF_ID>0 And Sale_Value.PS_ID>0 "
        SQL_Invoiced += " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced += " Group By Sale_Value.CF_ID, Sale_Value.PS_ID "

        Dim SQL_All As String
        ' The left join keeps pairs with no invoices at their full amounts. For example, SV_Qty 30
        ' with 12 invoiced gives Qty 18.
        SQL_All = "Select SV.Cf_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty, Isnull(SV_Value,0)-isnull(Invoiced_Value,0) As Value "
        SQL_All += " From (" & SQL_SV & ") As SV "

        SQL_All += " Left Join (" & SQL_Invoiced & ") As Invoiced "
        SQL_All += " On SV.CF_ID=Invoiced.CF_ID And Sv.PS_ID = Invoiced.PS_ID "

        Return SQL_All
    End Function


    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_InvoicedQty(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        ' Unit prices get up to ten optional decimals, so a value such as 11.3 shows without
        ' padding.
        AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Lists invoice lines dated within the current period for iBu.ID's business unit, excluding
    ''' CI_Type 4.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SQL As String

        SQL = "Select " & Get_CF_CC(CF_ID) & ""
        ' 含税单价 treats a null tax rate as 0. For example, Price 10 at rate 0.13 gives 11.3. 含税金额 is
        ' read from MoneyPlusTax as stored, not computed from price and quantity.
        SQL += " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " _
                & " CII.Qty As 开票数量,isnull(CII.TaxRate,0) As 税率, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, MoneyPlusTax As 含税金额 "
        SQL += " From Cu_Invoice "
        SQL += " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL += " Where "
        SQL += " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL += " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL += " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL += " And Not Cu_Invoice.CI_Type=4 "

        GetDetail_InvoicedQty = DataControl.DC.GetTable(SQL, True)
    End Function

    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Dim T As DataTable
        T = GetDetail_NotInvoiced(CF_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Hide_Columns_Empty(dgvRDetail, "生产基地,SV_ID")
        AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Runs the shared uninvoiced query at the end of the Ye/Mo month.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        GetDetail_NotInvoiced = DataControl.DC.GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, PS_ID), True)
    End Function

    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim T As DataTable
        T = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' The cutoff is the period start from Get_SD(), not its end. Invoices and payments dated on or
    ''' after the first day of the period are therefore excluded.
    ''' </summary>
    Public Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim ED As DateTime = Get_SD()
        Dim SQL_IVPaied As String
        ' Sums PI_Money per invoice for this CF_ID, counting only payments dated before the
        ' cutoff.
        SQL_IVPaied = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL_IVPaied += " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL_IVPaied += " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL_IVPaied += " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL_IVPaied += " And Cu_Pay.Pay_Date<'" & ED & "' "
        SQL_IVPaied += " Group By Cu_Pay_Invoice.CI_ID "

        Dim SQL As String
        ' Invoices with no payment get Isnull 0. For example, an invoice of 1000 with 400 paid
        ' shows 600 unpaid. A fully paid invoice nets to 0 and is filtered out, while an overpaid
        ' one stays as a negative amount.
        SQL = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码, " _
                & " CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        SQL += " Left Join (" & SQL_IVPaied & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        ' Invoices are limited to iBu's company as well as the CF_ID.
        SQL += " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        SQL += " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "

        GetDetail_NotPayLM = DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Binds the table from GetDetail_Invoiced after clearing the old binding, then applies the
    ''' amount format to the 金额 column.
    ''' </summary>
    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer)
        Dim T As DataTable
        T = GetDetail_Invoiced(CF_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = T
        AA.DV_Format_Columns(DgvDetail, "金额", "###,###,###,###,###,##0.##")

    End Sub

End Class

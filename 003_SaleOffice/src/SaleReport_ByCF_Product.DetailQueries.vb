' Builds the SQL behind a per-customer-facility sales report and its drill-down grids. Summary
' queries cover year-to-date payments, split into cash and acceptance, and two kinds of negated
' invoice amounts, each limited to the company in iBu and the facilities selected through AW.
' Period queries take their range from Get_SD/Get_ED, while the _Accu variants start on 1 January
' of Ye and still end at Get_ED. ShowDetail dispatches by method name to a detail routine such as
' ShowDetail_InvLm, which merges remaining lot stock with in-transit deliveries into one table
' bound to dgvRDetail. The OnWay builders only return SQL text, and V2 returns a batch that stages
' temp tables before its final select.
Imports DataControl.DC

Partial Public Class SaleReport_ByCF_Product

#Region "Fids"
#End Region

#Region "Accumulated Payment"
    ''' <summary>
    ''' Year-to-date payments per facility, from 1 January of Ye up to but excluding Get_ED(),
    ''' counted only for invoices of the current company.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As Date
        SD = New Date(Ye, 1, 1)
        ' Subquery text spliced into an IN clause. Only facilities linked to AW.f_AW_ID that also
        ' exist in customer_facility take part.
        Dim CF_ID = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL = "Select Cu_Pay.CF_ID, Sum(CU_Pay_Invoice.PI_Money) As Pay, "
        ' A null Is_Acceptance counts as 0, i.e. cash. A value other than 0, 1 or null still adds
        ' to Pay but to neither Cash nor Acceptance.
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then CU_Pay_Invoice.PI_Money Else 0 End) As Cash, "
        SQL &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then CU_Pay_Invoice.PI_Money Else 0 End) As Acceptance "
        SQL &= " From CU_Pay "
        SQL &= DataControl.DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL &= DataControl.DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        ' Dates are concatenated as literal strings, so SD and Get_ED() rely on their default
        ' string form being readable by the database. The range is half-open: [SD, ED).
        SQL &= " And CU_Pay.CF_ID In (" & CF_ID & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " Group By CU_Pay.CF_ID "
        Return SQL
    End Function
#End Region

#Region "SQL Warrent_punish_kou"

    ''' <summary>
    ''' Per-facility total for the current period of invoice lines whose sale value carries title
    ''' 2351, excluding invoice type 4. Facilities come from AW.SQL_Get_CF().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou() As String
        Dim CF_ID = AW.SQL_Get_CF()
        Dim SQL = "Select "
        ' Each line contributes gross money with tax, negated. For example, Money 100 at TaxRate
        ' 0.1 gives -110, so the summed column is negative whenever the lines are positive.
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & CF_ID & ") "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same deduction as SQL_Warrent_Punish_Kou, but from 1 January of Ye, and with facilities
    ''' taken from the cf_aw subquery instead of AW.SQL_Get_CF().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Kou_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim CF_ID = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(SV_CII.Money*(1+SV_CII.TaxRate)) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_Cii On SV_Cii.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_Cii.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & CF_ID & ") "
        SQL &= " And Cu_Invoice.CI_Type<> 4 "
        SQL &= " And Sale_Value.Ac_Title_ID = " & 2351
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function
#End Region

#Region "SQL Warrant_Punish"
    ''' <summary>
    ''' Current-period total of type-4 invoices per facility, taken from the invoice header's
    ''' CI_MoneyPlusTax rather than from line items.
    ''' </summary>
    Private Function SQL_Warrent_Punish() As String
        Dim CF_ID = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID
        Dim SQL = "Select "
        ' Negated, so a type-4 invoice of 500 shows as -500 and lowers any total it is added to.
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & CF_ID & ") "
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date counterpart of SQL_Warrent_Punish: same type-4 filter and sign, with the range
    ''' running from 1 January of Ye to Get_ED().
    ''' </summary>
    Private Function SQL_Warrent_Punish_Accu() As String
        Dim SD As Date
        SD = New Date(Ye, 1, 1)
        Dim CF_ID = "select cf_aw.CF_ID  from cf_aw inner join customer_facility on cf_aw.cf_id=customer_facility.cf_id where cf_aw.aw_id=" & AW.f_AW_ID

        Dim SQL = "Select "
        SQL &= " Cu_Invoice.CF_ID, -Sum(CI_MoneyPlusTax) As InvoicedValue  "
        SQL &= " From Cu_Invoice "
        SQL &= " Where "
        SQL &= " Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL &= " And Cu_Invoice.CF_ID In (" & CF_ID & ") "
        SQL &= " And Cu_Invoice.CI_Type=4 "
        SQL &= " Group By Cu_Invoice.CF_ID "
        Return SQL
    End Function

#End Region

#Region "Show Detail"
    Public Sub ShowDetail(ByVal ShowDetailSubName As String, ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        ' Case-insensitive lookup of a public instance method, which is invoked with (CF_ID,
        ' Product_ID). The target must accept exactly those two Integer arguments. An unknown name
        ' makes GetMethod return Nothing, so Invoke then throws, and an exception inside the
        ' target surfaces wrapped in a TargetInvocationException.
        Me.GetType().GetMethod(ShowDetailSubName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, Product_ID})
    End Sub

    Public Sub ShowDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer)
        Dim v_Dt As DataTable = GetDetail_InvLm(CF_ID, Product_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = v_Dt
        DataControl.AA.DV_Hide_Columns(DgvDetail, "事业部", False)
        ' Thousands separators with up to two decimals. For example, 1234567.5 displays as
        ' 1,234,567.5 and 0 displays as 0.
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原批次数量,剩余数量", "###,###,###,###,###,##0.##")
    End Sub

    ''' <summary>
    ''' Returns one table that holds, first, lots still holding stock of the product for this
    ''' facility and, second, in-transit deliveries reshaped into the same columns.
    ''' </summary>
    Public Function GetDetail_InvLm(ByVal CF_ID As Integer, ByVal Product_ID As Integer) As DataTable
        ' The stock cutoff is the start of the report period, so movements dated on or after
        ' Get_SD() are ignored.
        Dim ED = Get_SD()
        ' Lot balance is the signed sum of Ac_IO*Ac_Quantity over statuses 101, 102, 106 and 107.
        ' For example, +50 and -20 leave 30, while lots that net to zero are dropped by HAVING.
        ' The loop below writes 事业部 and 客户, which this column list does not name, so the Get_CF_CC
        ' prefix must supply those columns.
        Dim SQL = "select " & Get_CF_CC(CF_ID) & "L.LotDate 入库日期, L.LotQty As 原批次数量, Lx.Qty As 剩余数量, " &
            "LotStatus.LotStatus As 状态,L.LotDescription As 描述 " &
            "from  " &
            "(Select LotID,  Sum(Ac_IO*Ac_Quantity) As Qty From [" & iBook.Ac_Table & "] " &
            " Where (Status_ID=101 Or Status_ID=106 Or Status_ID=107 Or Status_ID=102) " &
            " And Ac_Date< '" & ED & "' And Product_ID= " & Product_ID &
            " Group By LotID Having Sum(Ac_IO*Ac_Quantity)<>0) As Lx " &
            " Inner Join " & iBu.Lot_Table & " As L On Lx.LotID=L.LotID " &
            " Inner Join LotStatus On L.LotStatus_ID=LotStatus.LotStatus_ID " &
            " Where L.Des_ID=" & CF_ID

        ' Year and month for the in-transit query are derived from the first day of the report
        ' month (Ye, Mo).
        Dim LM_Ye = GetLM_Ye(New Date(Ye, Mo, 1))
        Dim LM_Mo = GetLM_Mo(New Date(Ye, Mo, 1))

        Dim Dt = GetTable(SQL_Detail_OnWay_Detail_V3(LM_Ye, LM_Mo, CF_ID, Product_ID), True)

        Dim Resutl = GetTable(SQL, True)

        ' In-transit rows are mapped onto stock columns: ship date becomes 入库日期, shipped quantity
        ' becomes 原批次数量, in-transit quantity becomes 剩余数量, and the tracking number goes into 描述
        ' under the status 在途.
        For i = 0 To Dt.Rows.Count - 1
            Dim v_DR_on As DataRow = Dt.Rows(i)
            Dim v_DR = Resutl.NewRow
            v_DR("事业部") = v_DR_on("事业部")
            v_DR("客户") = v_DR_on("客户")
            v_DR("入库日期") = v_DR_on("发货日期")
            v_DR("原批次数量") = v_DR_on("发货数")
            v_DR("剩余数量") = v_DR_on("在途数量")
            v_DR("状态") = "在途"
            v_DR("描述") = v_DR_on("跟踪号")
            Resutl.Rows.Add(v_DR)
        Next
        Return Resutl
    End Function

    ''' <summary>
    ''' Returns SQL only and displays nothing. The result lists posted quantities for the facility
    ''' and product that were still in transit at the end of period (Y, M).
    ''' </summary>
    Private Function ShowDetail_OnWay(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        ' Names are swapped relative to their helpers: ED holds the period start and SD holds the
        ' period end. Books are searched from one year before the start through the end.
        Dim ED = Get_SD(Y, M)
        Dim SD = Get_ED(Y, M)
        Dim iBooks = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Kho_Hang, DateAdd(DateInterval.Year, -1, ED), SD)
        Dim SqlDelivery, SqlOnWay As String
        'On Way
        Dim OnWaySql = ""
        For i = 0 To iBooks.Count - 1
            Dim iBook = iBooks(i)
            Dim Sql As String
            Sql = "Select Ac.Ac_Date As 入库日期, Ac_Quantity As 原批次数量, Ac_Quantity As 剩余数量,'在途' As 批次状态,'' As 描述 From Account_Delivery As AD " & vbCrLf
            Sql &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            Sql &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' First half: sheets already marked done but arriving on or after the period end, with
            ' postings before it. These were in transit at period end.
            Sql &= " Where ADS.Done=1 And ADS.Arrive_Date>='" & SD & "' And Ac.Ac_Date<'" & SD & "' " & vbCrLf
            Sql &= " And Ac.Ac_Entity=" & CF_ID & " And Ac.Product_ID=" & Product_ID
            ' Each book's query is chained with Union All, so rows from several books are kept
            ' side by side and not deduplicated.
            If i = 0 Then OnWaySql = Sql Else OnWaySql &= " Union All " & vbCrLf & Sql
        Next
        SqlDelivery = OnWaySql
        OnWaySql = ""
        For i = 0 To iBooks.Count - 1
            Dim iBook = iBooks(i)
            Dim Sql As String
            Sql = "Select Ac.Ac_Date As 入库日期, Ac_Quantity As 原批次数量, Ac_Quantity As 剩余数量,'在途' As 批次状态,'' As 描述 From Account_Delivery As AD " & vbCrLf
            Sql &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            Sql &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            ' Second half: sheets not yet done (null counts as 0) with postings before the period
            ' end.
            Sql &= " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & SD & "' " & vbCrLf
            Sql &= " And Ac.Ac_Entity =" & CF_ID & " And Product_ID=" & Product_ID
            If i = 0 Then OnWaySql = Sql Else OnWaySql &= " Union All " & vbCrLf & Sql
        Next
        SqlOnWay = OnWaySql
        Return SqlDelivery & " Union All " & SqlOnWay
    End Function

    ''' <summary>
    ''' Same two-part in-transit logic as ShowDetail_OnWay, but grouped per delivery, with carrier
    ''' name, ship date, tracking number and ETA.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        Dim ED = Get_SD(Y, M)
        Dim SD = Get_ED(Y, M)
        Dim iBooks = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Kho_Hang, DateAdd(DateInterval.Year, -1, ED), SD)
        Dim SqlDelivery, SqlOnWay As String
        'On Way
        Dim OnWaySql = ""
        For i = 0 To iBooks.Count - 1
            Dim iBook = iBooks(i)
            Dim Sql As String
            Sql = "Select Lc.LC_Name As 物流, AD.Delivery_Date As 发货日期, AD.TrackNo As 跟踪号, ETA As 运输天数, Sum(Ac_Quantity) As 数量  From Account_Delivery As AD " & vbCrLf
            Sql &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            Sql &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            Sql &= " Inner Join LC On AD.LC_ID=LC.LC_ID "
            Sql &= " Where ADS.Done=1 And ADS.Arrive_Date>='" & SD & "' And Ac.Ac_Date<'" & SD & "' " & vbCrLf
            Sql &= " And Ac.Ac_Entity=" & CF_ID & " And Ac.Product_ID=" & Product_ID
            ' Delivery_ID is in the grouping so that two deliveries sharing carrier, date and
            ' tracking number stay separate rows.
            Sql &= " Group By Lc.LC_Name, AD.Delivery_Date, AD.TrackNo, ETA, AD.Delivery_ID"
            If i = 0 Then OnWaySql = Sql Else OnWaySql &= " Union All " & vbCrLf & Sql
        Next
        SqlDelivery = OnWaySql

        OnWaySql = ""
        For i = 0 To iBooks.Count - 1
            Dim iBook = iBooks(i)
            Dim Sql As String
            Sql = "Select Lc.LC_Name As 物流, AD.Delivery_Date As 发货日期, AD.TrackNo As 跟踪号, ETA As 运输天数, Sum(Ac_Quantity) As 数量 From Account_Delivery As AD " & vbCrLf
            Sql &= " Inner Join Account_Delivery_Sheet As ADS On ADS.Delivery_ID=AD.Delivery_ID " & vbCrLf
            Sql &= " Inner Join " & iBook.Ac_Table & " As Ac On Ac.SID=ADS.SID " & vbCrLf
            Sql &= " Inner Join LC On AD.LC_ID=LC.LC_ID "
            Sql &= " Where Isnull(ADS.Done,0)=0 And Ac.Ac_Date<'" & SD & "' " & vbCrLf
            Sql &= " And Ac.Ac_Entity =" & CF_ID & " And Product_ID=" & Product_ID
            Sql &= " Group By Lc.LC_Name, AD.Delivery_Date, AD.TrackNo, ETA, AD.Delivery_ID"
            If i = 0 Then OnWaySql = Sql Else OnWaySql &= " Union All " & vbCrLf & Sql
        Next
        SqlOnWay = OnWaySql

        'End On Way
        Return SqlDelivery & " Union All " & SqlOnWay
    End Function

    ''' <summary>
    ''' Builds a batch giving, per delivery, the quantity in transit at the end of month (Y, M). It
    ''' reconstructs that past state from today's open quantity plus receipts after the month minus
    ''' shipments after the month. The receipt table used throughout is the class-level iBook.
    ''' </summary>
    Private Function ShowDetail_OnWay_Detail_V2(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Product_ID As Integer) As String
        Dim SqlSoOnWayNow, S1, SqlSoAfterIn, SqlSoAfterOut, SqlId_Book, SqlReturnValue As String
        Dim ED As Date
        SqlSoOnWayNow = ""
        'On Way
        Dim iBooksIn_On = GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
                                   " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                                   " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
                                   " Where ADS.CF_ID=" & CF_ID & " And Isnull(AD.Done,0)=0 ", True)
        ' Books are found by querying the sheets of open deliveries for this facility (Done null
        ' or 0), so only tables that can hold those postings are scanned.
        If iBooksIn_On.Rows.Count > 0 Then
            S1 = ""
            For i = 0 To iBooksIn_On.Rows.Count - 1
                Dim Ac_Table As String = iBooksIn_On.Rows(i)("Ac_Table")
                Dim Sql As String
                Sql = "Select AD.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID " &
                    " Where ADS.CF_ID=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " And Isnull(AD.Done,0)=0 " &
                    " Group By AD.Delivery_ID "
                If i = 0 Then S1 = Sql Else S1 &= vbCrLf & " Union All " & vbCrLf & Sql
            Next
            ' With several books, per-book totals for one delivery are summed again. For example,
            ' 30 in one book and 20 in another give one row of 50.
            If iBooksIn_On.Rows.Count > 1 Then S1 = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & S1 & ") As Books Group By Delivery_ID "
            Dim SqlSoIn As String
            ' Received quantity per open delivery, matched through Ac.Delivery_ID in the
            ' class-level book table.
            SqlSoIn = "Select AD.Delivery_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
                " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " &
                           " Where Ac.Ac_Entity=" & CF_ID & " And Product_ID=" & Product_ID & " And Isnull(AD.Done,0)=0 " &
                           " Group By AD.Delivery_ID "

            SqlSoOnWayNow = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " &
                            " From (" & S1 & ") As Delivery_Out " &
                            " Left Join (" & SqlSoIn & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID "

            ' Open quantity = shipped - received, with no receipt counting as 0. Only non-zero
            ' rows are kept; for example, 100 shipped and 40 received leaves 60.
            SqlSoOnWayNow = "Select Delivery_Out.Delivery_ID, Delivery_Out.Delivery_Qty,SoIn.In_Qty, Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) As OnWayQty " &
                            " From (" & S1 & ") As Delivery_Out " &
                            " Left Join (" & SqlSoIn & ") As SOIn On Delivery_Out.Delivery_ID=SOIn.Delivery_ID " &
                            " Where Delivery_Out.Delivery_Qty - Isnull(SoIn.In_Qty,0) <>0 "

        Else
            ' An empty row set with the expected columns, so the SELECT INTO below still creates
            ' #temp_SVNow.
            SqlSoOnWayNow = "Select Top 0 0 As Delivery_ID,0 As Delivery_Qty, 0 As In_Qty, 0 As OnWayQty "
        End If
        'End on way

        'Sale out after
        ED = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))
        ' ED here is the first day of the month after (Y, M). Deliveries dated on or after it were
        ' shipped after the reported month.
        Dim iBooksIn = GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " &
                                   " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                                   " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " &
                                   " Where ADS.CF_ID=" & CF_ID & " And AD.Delivery_Date>='" & ED & "' ", True)
        S1 = ""
        If iBooksIn.Rows.Count > 0 Then
            For i = 0 To iBooksIn.Rows.Count - 1
                Dim Ac_Table As String = iBooksIn.Rows(i)("Ac_Table")
                Dim Sql As String
                Sql = "Select AD.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From Account_Delivery As AD " &
                    " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID " &
                    " Where ADS.CF_ID=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " And AD.Delivery_Date>='" & ED & "' " &
                    " Group By AD.Delivery_ID "
                If i = 0 Then S1 = Sql Else S1 &= vbCrLf & " Union All " & vbCrLf & Sql
            Next
            If iBooksIn.Rows.Count > 1 Then S1 = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & S1 & ") As Books Group By Delivery_ID "
        Else
            ' Empty placeholder keeping the Delivery_ID/Delivery_Qty shape for #temp_SAfterOut.
            S1 = "Select Top 0 0 As Delivery_ID, 0 As Delivery_Qty "
        End If

        ' Receipts under title 801 dated on or after ED that reference a delivery. Rows with a
        ' null or zero Delivery_ID are excluded.
        SqlSoAfterIn = "Select Delivery_ID, Sum(Ac_Quantity) As In_Qty From " & iBook.Ac_Table & " As AC " &
            " Where Ac.Ac_Entity=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " And Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & ED & "' " &
            " Group By Delivery_ID "

        ' Plain Union removes duplicates, so each delivery appearing in any of the three staged
        ' sets is listed once.
        SqlId_Book = "Select Distinct Delivery_ID From #temp_SVNow As VNow " & vbCrLf &
        " Union Select Distinct Delivery_ID From #temp_SAfterIn As AI " & vbCrLf &
        " Union Select Distinct Delivery_ID From #temp_SAfterOut As SO "

        SqlReturnValue = ""
        ' The staged tables must exist before #tempDelivery is filled from them, and the per-book
        ' loop below reads #tempDelivery, so this statement order is required.
        SqlReturnValue = " Select * Into #temp_SVNow From (" & SqlSoOnWayNow & ") As VNow; "

        SqlReturnValue &= " Select * Into #temp_SAfterIn From (" & SqlSoAfterIn & ") As SI; "

        SqlReturnValue &= " Select * Into #temp_SAfterOut From (" & S1 & ") As SO; "

        ' Only #tempDelivery is dropped if present. The other three temp tables are created by
        ' SELECT INTO without a prior drop.
        SqlReturnValue &= " if object_id('tempdb..#tempDelivery') is not null "
        SqlReturnValue &= " drop table #tempDelivery ; "
        SqlReturnValue &= " Select * Into #tempDelivery From (" & SqlId_Book & ") As DS;  "

        'Get Out after avery book
        Dim iBook_sale_Out = GetTable(SqlReturnValue & "Select Distinct Ac_Book_ID From Account_Delivery_Sheet As ADS " &
                                      " Inner Join (" & SqlId_Book & ") As D On ADS.Delivery_ID=D.Delivery_ID ", True)
        ' The batch above is run together with a query listing every book whose sheets belong to a
        ' collected delivery. The returned text starts with the same batch, so whoever executes it
        ' rebuilds the temp tables.
        S1 = ""
        If iBook_sale_Out.Rows.Count > 0 Then
            For i = 0 To iBook_sale_Out.Rows.Count - 1
                Dim Ac_Book_ID As Integer = iBook_sale_Out.Rows(i)("Ac_Book_ID")
                ' The table name comes from the book id rather than from the earlier queries,
                ' because these books were found through delivery sheets.
                Dim Ac_Table = ERP.ERP_RALDATEC.RALDATEC.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Ac_Table
                Dim Sql As String
                Sql = "Select DS.Delivery_ID, Sum(Ac_Quantity) As Delivery_Qty From #tempDelivery As DS " &
                    " Inner Join Account_Delivery_Sheet As ADS On DS.Delivery_ID=ADS.Delivery_ID " &
                    " Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID " &
                    " Where ADS.CF_ID=" & CF_ID & " And Ac.Product_ID=" & Product_ID & " " &
                    " Group By DS.Delivery_ID "
                If i = 0 Then S1 = Sql Else S1 &= " Union All " & Sql
            Next
            ' The full shipped quantity per delivery, across all books and without a date filter,
            ' becomes the 发货数 column.
            If iBook_sale_Out.Rows.Count > 1 Then S1 = "Select Delivery_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & S1 & ") As Books Group By Delivery_ID "
        Else
            S1 = " Select Top 0 0 As Delivery_ID, 0 As Delivery_Qty "
        End If
        ' Receipts before ED give 入库数. The final select computes 在途数量 = open now + received after
        ' ED - shipped after ED and keeps only positive values. For example, a delivery shipped
        ' within the month with 100 units, 40 of them received after ED and the rest still open,
        ' gives 60 + 40 - 0 = 100. A delivery shipped after ED gives 60 + 40 - 100 = 0 and is
        ' dropped.
        SqlSoAfterOut = "Select Ds.Delivery_ID, Sum(Ac_Quantity) As InQty From " & iBook.Ac_Table & " As Ac " &
            " Inner Join #tempDelivery As DS on Ac.Delivery_ID=Ds.Delivery_ID " &
            " Where AC.Ac_Date<'" & ED & "' And Product_ID=" & Product_ID & " Group by Ds.Delivery_ID "
        'End out after
        Return SqlReturnValue &
            "Select Ad.Delivery_ID, Account_Delivery.Delivery_Date As 发货日期, Account_Delivery.TrackNo As 跟踪号, Ori_Delivery.Delivery_Qty As 发货数, Ori_In.InQty As 入库数, " &
            " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As 在途数量 " &
            " From #tempDelivery As AD " &
            " Inner Join Account_Delivery On AD.Delivery_ID=Account_Delivery.Delivery_ID " &
            " Left Join #temp_SVNow As VNow On VNow.Delivery_ID=AD.Delivery_ID " &
            " Left Join #temp_SAfterIn As AI On AD.Delivery_ID=AI.Delivery_ID " &
            " Left Join #temp_SAfterOut As SO On AD.Delivery_ID=SO.Delivery_ID  " &
            " Left Join (" & S1 & ") As Ori_Delivery On Ori_Delivery.Delivery_ID=AD.Delivery_ID " &
            " Left Join (" & SqlSoAfterOut & ") As Ori_In On Ori_In.Delivery_ID=AD.Delivery_ID " &
            " Where Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) > 0 " &
            " Order By Account_Delivery.Delivery_Date"

    End Function
#End Region

End Class

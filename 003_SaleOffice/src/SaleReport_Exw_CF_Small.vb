' Builds a monthly report of shipments, invoicing, receivables and year-to-date totals for one
' Bu's customers whose BigCustomer flag is unset. It fills the report by running SaleReport_Exw_CF
' once per customer site and stacking the results. It then formats the bound C1FlexGrid with a
' two-row header, subtotals by customer and program, and merged cells. Entering a report cell maps
' the cell's column to a detail query, and the result is shown in the DataGridView.
' CheckReportWithDetailSum calls those same detail queries by name through reflection, sums them,
' and compares each sum with the report cell. The Bu, Ye, Mo and CF_ID fields are shared by every
' SQL builder, so the period and site must be set before any query is built.
Imports ERP
Imports DataControl.DC
Imports DataControl.AA
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms

Public Class SaleReport_Exw_CF_Small
    Private iBu As Bu
    ''' <summary>
    ''' Site used by the parameterless SQL builders and by Get_Pro_Ps_List. Exe_Real_Time_Stat_Sale
    ''' sets it on each loop pass, so it holds the last site processed. The public detail methods
    ''' take their own CF_ID parameter, which hides this field inside them.
    ''' </summary>
    Private CF_ID As Integer
    Private dgvRDetail As DataGridView
    Private fgMR As C1FlexGrid
    ''' <summary>
    ''' Cancellation flag for CheckReportWithDetailSum. CheckReportWithDetailSum_Stop sets it, and
    ''' the row loop reads it at the top of each row. It can only change while the loop is yielding
    ''' in Application.DoEvents.
    ''' </summary>
    Private CheckDetailStop As Boolean = False

    Private _StatusLabel As ToolStripStatusLabel
    Private lbl As C1.Win.C1Ribbon.RibbonLabel

    ''' <summary>
    ''' Control which subtotal levels Exe_SubTotal_ByProgram adds: customer totals at level 0 and
    ''' program subtotals at level 1.
    ''' </summary>
    Private _SubTotal_CF As Boolean
    Private _SubTotal_Program As Boolean
    ''' <summary>
    ''' Report year and month, which start at the current date. Ini_Data and Exe_Real_Time_Stat_Sale
    ''' overwrite them. Get_SD/Get_ED and the year-to-date builders use them, the year-to-date
    ''' builders through January 1 of Ye.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)

    ''' <summary>
    ''' Both subtotal levels are on by default. Ini_SubTotal can change them before the next
    ''' Exe_Refresh_SubTotal.
    ''' </summary>
    Public Sub New()
        SubTotal_CF = True
        SubTotal_Program = True
    End Sub

    ''' <summary>
    ''' Label that shows progress text during long loops. Exe_Real_Time_Stat_Sale and
    ''' CheckReportWithDetailSum write to it without checking for Nothing, so it must be assigned
    ''' before either one runs.
    ''' </summary>
    Public Property StatusLabel As ToolStripStatusLabel
        Get
            Return _StatusLabel
        End Get
        Set(value As ToolStripStatusLabel)
            _StatusLabel = value
        End Set
    End Property

    Public Property Bu As Bu
        Get
            Return iBu
        End Get
        Set(value As Bu)
            iBu = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the same grid that fgMR holds. The caller binds data to it, and all formatting,
    ''' subtotal and check methods work on it.
    ''' </summary>
    Public Property fgReport As C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(value As C1FlexGrid)
            fgMR = value
        End Set
    End Property

    ''' <summary>
    ''' Grid that receives the drill-down table from each ShowDetail_* method.
    ''' </summary>
    Public Property DgvDetail As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(value As DataGridView)
            dgvRDetail = value
        End Set
    End Property

    Public Property ShowCellInfoLabel As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property

    Public Property SubTotal_CF As Boolean
        Get
            Return _SubTotal_CF
        End Get
        Set(value As Boolean)
            _SubTotal_CF = value
        End Set
    End Property

    Public Property SubTotal_Program As Boolean
        Get
            Return _SubTotal_Program
        End Get
        Set(value As Boolean)
            _SubTotal_Program = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the business unit and report period in one call. The site is not set here; it comes
    ''' from the loop in Exe_Real_Time_Stat_Sale.
    ''' </summary>
    Public Sub Ini_Data(_B As Bu, _Ye As Integer, _Mo As Integer)
        Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Stores the subtotal choices only. They take effect on the next Exe_SubTotal_ByProgram or
    ''' Exe_Refresh_SubTotal.
    ''' </summary>
    Public Sub Ini_SubTotal(_CF As Boolean, _Pm As Boolean)
        SubTotal_CF = _CF
        SubTotal_Program = _Pm
    End Sub

    ''' <summary>
    ''' Lists every (customer, site) pair with sales in Sale_Value for this Bu, skipping customers
    ''' whose BigCustomer flag is set. It runs the per-site report for each pair and concatenates
    ''' the result tables. Cal_All_Cols is passed through to the per-site report. The method returns
    ''' Nothing when no pair matches, because the accumulator is never assigned.
    ''' </summary>
    Public Function Exe_Real_Time_Stat_Sale(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo
        Dim S As New SaleReport_Exw_CF
        ' Distinct pairs, ordered by customer and then site, so the stacked table keeps each
        ' customer's sites together in that order.
        Dim dt As DataTable = GetTable("Select Distinct SV.Customer_ID,SV.CF_ID " & _
                                          "From Sale_Value As SV " & _
                                          " Inner Join Bu_Customer On SV.Customer_ID=Bu_Customer.Customer_ID " & _
                                          " Where Bu_Customer.Bu_ID=" & Bu.ID & " And Isnull(Bu_Customer.BigCustomer,0) = 0 " & _
                                          " Order By SV.Customer_ID, SV.CF_ID ", True)
        ' Stays Nothing if the pair query returns no rows.
        Dim dtT As DataTable = Nothing
        For i = 0 To dt.Rows.Count - 1
            ' Shows 1-based progress, for example "3/10" on the third of ten sites. DoEvents lets
            ' the label repaint and keeps the window responsive during the database calls.
            StatusLabel.Text = "查询中... " & (i + 1) & "/" & dt.Rows.Count
            Application.DoEvents()
            ' Writes the shared CF_ID field before Ini_Data, so this instance and the per-site
            ' instance S both point at the same site for this pass.
            CF_ID = dt.Rows(i)("CF_ID")
            ' A single SaleReport_Exw_CF instance is reused; Ini_Data re-targets it to the next
            ' site and period on every pass.
            S.Ini_Data(Bu, CF_ID, Ye, Mo)
            Dim dt1 As DataTable = S.Exe_Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            ' The first site's table becomes the accumulator, and each later table is passed to
            ' AppendTable together with it.
            If i = 0 Then
                dtT = dt1
            Else
                AppendTable(dtT, dt1)
            End If
        Next
        ' Clears the progress text once all sites are done.
        StatusLabel.Text = ""
        Application.DoEvents()
        Return dtT
    End Function

    ''' <summary>
    ''' Blanks the price and amount columns of one row with DBNull when Cal_All_Col is False, so a
    ''' report that skips price calculation shows empty cells instead of figures. When Cal_All_Col
    ''' is True the row is left untouched. The row's table must have all seven named columns.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(dr As DataRow, Optional Cal_All_Col As Boolean = True)
        If Not Cal_All_Col Then
            dr("单价含税") = Convert.DBNull
            dr("库存金额(90%)") = Convert.DBNull
            dr("库存金额汇总") = Convert.DBNull
            dr("金额") = Convert.DBNull
            dr("结余金额") = Convert.DBNull
            dr("结余金额汇总") = Convert.DBNull
            dr("本月出库金额") = Convert.DBNull
        End If
    End Sub

    ''' <summary>
    ''' Looks up the tax-inclusive batch price (批量含税价) for one site/program/product key in an
    ''' already loaded price table. Returns 0 when the key is absent or the price is null.
    ''' MarkObsoletePrice uses this overload to test whether a current price exists.
    ''' </summary>
    Private Function Get_PS_Price(dtPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Return Isnull(Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
    End Function

    ''' <summary>
    ''' Same lookup with a fallback. If the current price is within 0.0001 of zero, the price comes
    ''' from dtOldPrice instead. Example: the key is missing from dtPrice, so b is 0; dtOldPrice has
    ''' 12.5, so 12.5 is returned. If both tables lack the key, the result is 0.
    ''' </summary>
    Private Function Get_PS_Price(dtPrice As DataTable, dtOldPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Dim b As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        If Math.Abs(b) < 0.0001 Then
            b = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        End If
        Return b
    End Function

    ''' <summary>
    ''' Tax-exclusive counterpart of the fallback lookup. It reads 批量不含税价, which SQL_Get_Price and
    ''' SQL_Get_OldPrice already derive from the contract price and the tax rate.
    ''' </summary>
    Private Function Get_PS_Price_NoTax(dtPrice As DataTable, dtOldPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Dim b As Decimal = Isnull(Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        If Math.Abs(b) < 0.0001 Then
            b = Isnull(Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        End If
        Return b
    End Function


    ''' <summary>
    ''' Prices the not-yet-invoiced quantity of one site. Each row of dtNotInvoice for the site is
    ''' multiplied by its price from the fallback lookup, and the products are summed. Example: 40
    ''' units at 2.5 plus -4 units at 2.5 gives 90.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(CF_ID As Integer, dtNotInvoice As DataTable, dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        ' DataTable.Select filter; dtNotInvoice must have CF_ID, Program_ID, PS_ID and Qty
        ' columns, as SQL_Not_Invoiced_Qty produces.
        Dim drs As DataRow() = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim v As Decimal = 0
        For i = 0 To drs.Length - 1
            Dim Program_ID As Long = drs(i)("Program_ID")
            Dim PS_ID As Long = drs(i)("PS_ID")
            Dim Price As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
            Dim v1 As Decimal = drs(i)("Qty") * Price
            v += v1
        Next
        Return Format(v, "###,###,###,###,###,##0.##")
    End Function


    ''' <summary>
    ''' Collects the distinct CF_ID values found in any of the given tables. Every table must have a
    ''' CF_ID column.
    ''' </summary>
    Private Function GetCFList(ParamArray dt As DataTable()) As List(Of Long)
        Dim CFList As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim dtT As DataTable = dt(j)
            For i = 0 To dtT.Rows.Count - 1
                Dim CF_ID As Integer = dtT.Rows(i)("CF_ID")
                If Not CFList.Contains(CF_ID) Then
                    CFList.Add(CF_ID)
                End If
            Next
        Next
        ' Re-reads the collected IDs from Customer_Facility to get them ordered by customer and
        ' then site. Only IDs that exist in Customer_Facility come back.
        CFList = Column_To_ListOfLong(GetTable("Select CF_ID From Customer_Facility " & _
                                               "Where CF_ID In " & SQL_Get_List_For_In(CFList) & " " & _
                                               "Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return CFList
    End Function

    ''' <summary>
    ''' Distinct Program_ID values from all given tables, in order of first appearance, with no
    ''' database round trip.
    ''' </summary>
    Private Function GetProgramList(ParamArray dt As DataTable()) As List(Of Long)
        Dim ProList As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim dtT As DataTable = dt(j)
            For i = 0 To dtT.Rows.Count - 1
                Dim Program_ID As Integer = dtT.Rows(i)("Program_ID")
                If Not ProList.Contains(Program_ID) Then
                    ProList.Add(Program_ID)
                End If
            Next
        Next
        Return ProList
    End Function

    ''' <summary>
    ''' Distinct PS_ID values from all given tables, in order of first appearance.
    ''' </summary>
    Private Function GetPSList(ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim dtT As DataTable = dt(j)
            For i = 0 To dtT.Rows.Count - 1
                Dim PS_ID As Integer = dtT.Rows(i)("PS_ID")
                If Not PSList.Contains(PS_ID) Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next
        Return PSList
    End Function

    ''' <summary>
    ''' Collects the distinct PS_ID values that the given tables hold for one site. It then
    ''' re-queries them to order them by the site's program sequence (Cu_PM.CF_PM_NO), then by
    ''' program, then by the product's position in the program.
    ''' </summary>
    Private Function GetCF_PSList(CF_ID As Integer, ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim dtT As DataTable = dt(j)
            Dim drs As DataRow() = dtT.Select("CF_ID=" & CF_ID)
            For i = 0 To drs.Length - 1
                Dim PS_ID As Integer = drs(i)("PS_ID")
                If Not PSList.Contains(PS_ID) Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next
        ' The left joins return a product once per program it belongs to; Distinct removes those
        ' repeats before returning.
        PSList = Column_To_ListOfLong(GetTable("Select PS_Version.PS_ID From PS_Version " & _
                                                     " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                                     " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                     " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & " " & _
                                                     "Where PS_Version.PS_ID In " & SQL_Get_List_For_In(PSList) & " " & _
                                                     "Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
        Return PSList
    End Function

    ''' <summary>
    ''' Distinct PS_ID values for one program, filtered on the shared CF_ID field rather than a
    ''' parameter. The field must already point at the intended site.
    ''' </summary>
    Private Function Get_Pro_Ps_List(Pro As Long, ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j = 0 To dt.Length - 1
            Dim dtT As DataTable = dt(j)
            Dim drs As DataRow() = dtT.Select("CF_ID=" & CF_ID & " And Program_ID=" & Pro)
            For i = 0 To drs.Length - 1
                Dim PS_ID As Integer = drs(i)("PS_ID")
                If Not PSList.Contains(PS_ID) Then
                    PSList.Add(PS_ID)
                End If
            Next
        Next
        Return PSList
    End Function

    ''' <summary>
    ''' First day of the report month held in Ye/Mo; this is the inclusive lower bound of every
    ''' monthly range.
    ''' </summary>
    Private Function Get_SD() As Date
        Dim SD As New Date(Ye, Mo, 1)
        Return SD
    End Function

    ''' <summary>
    ''' Same as Get_SD but for an explicit year and month, used when the detail builders work on a
    ''' month other than the report month.
    ''' </summary>
    Private Function Get_SD(Ye As Integer, Mo As Integer) As Date
        Dim SD As New Date(Ye, Mo, 1)
        Return SD
    End Function

    ''' <summary>
    ''' Exclusive upper bound: the first day of the following month. DateAdd rolls the year, so
    ''' month 12 of year Y gives the first of January of Y+1. Queries use "&lt; ED" and so include
    ''' the whole last day of the month.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim ED As New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Explicit-period form of Get_ED, with the same year roll-over in DateAdd.
    ''' </summary>
    Private Function Get_ED(Ye As Integer, Mo As Integer) As Date
        Dim ED As New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Net shipped quantity per program and product for the current site within the report month.
    ''' S_Qty is multiplied by Ac_IO, so rows whose Ac_IO is negative subtract. Example: +100 and
    ''' -10 give 90. The site ID is selected as a literal so the result has a CF_ID column like the
    ''' other builders.
    ''' </summary>
    Private Function SQL_Sale()
        Dim SQL As String = " Select " & CF_ID & " As CF_ID, Program_ID, PS_ID,"
        SQL &= " Sum(Ac_IO*S_Qty) As Qty "
        SQL &= "  From Sale_Value "
        ' Half-open month range, from Get_SD inclusive to Get_ED exclusive, limited to this Bu and
        ' the current site.
        SQL &= " Where Sale_Value.Bu_ID=" & iBu.ID & " And Sale_Value.CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        ' Only the two listed account titles count, and rows with no product (PS_ID 0 or less) are
        ' dropped.
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL &= " Group By Program_ID,PS_ID " & vbCrLf
        Return SQL
    End Function


    ''' <summary>
    ''' Year-to-date version of SQL_Sale: the range starts on January 1 of Ye and still ends at
    ''' Get_ED, so it includes the report month.
    ''' </summary>
    Private Function SQL_Sale_Accu()
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = " Select " & CF_ID & " As CF_ID,Program_ID, PS_ID,"
        SQL &= " Sum(Ac_IO*S_Qty) As Qty "
        SQL &= "  From Sale_Value "
        SQL &= " Where  Sale_Value.Bu_ID=" & iBu.ID & " And Sale_Value.CF_ID= " & CF_ID & " And S_Date>='" & SD & "' And S_Date< '" & Get_ED() & "'"
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350)  And Sale_Value.PS_ID>0 "
        SQL &= " Group By  Program_ID,PS_ID " & vbCrLf
        Return SQL
    End Function

    ''' <summary>
    ''' Quantity invoiced in the report month, per program and product, for the current site. It
    ''' follows each invoice through its lines (CII) and the SV_CII link rows to the sale rows they
    ''' settle. The filters are the invoice's Bu and date, the account titles and the product on the
    ''' sale side.
    ''' </summary>
    Private Function SQL_Invoiced_Qty()
        Dim SQL As String = "Select "
        SQL &= " " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, " & _
                "Sum(SV_CII.Qty) As InvoicedQty "

        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "

        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ' Invoices of type 4 are left out of this quantity.
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "

        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        ' Products whose invoiced quantities net to zero are dropped.
        SQL &= " Having Sum(SV_CII.Qty)<>0  "

        Return SQL
    End Function

    ''' <summary>
    ''' Invoiced value in the report month per program and product, split into three buckets by the
    ''' sale row's account title. The value is Qty × (1 + TaxRate) × Price with a null rate taken as
    ''' 0. Example: 10 × 1.13 × 5 = 56.5. InvoicedValueTotal sums the stored SV_CII.Money instead of
    ''' recomputing it. It has no account-title filter, so it covers all titles.
    ''' </summary>
    Private Function SQL_Invoiced_Value()
        Dim SQL As String = "Select "
        SQL &= " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price  Else 0 End) As InvoicedValue,  " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, " & _
                "   Sum(SV_CII.Money) As InvoicedValueTotal "

        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "

        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And Sale_Value.PS_ID>0 "

        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date invoiced quantity: from January 1 of Ye to the end of the report month, with
    ''' the same type-4 exclusion, account titles and nonzero filter as the monthly query.
    ''' </summary>
    Private Function SQL_Invoiced_Qty_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " " & CF_ID & " As CF_ID,  Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL &= " Sum(SV_CII.Qty) As InvoicedQty "

        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "

        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL &= " And Sale_Value.PS_ID>0 "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL &= " Having Sum(SV_CII.Qty)<>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date invoiced value in the same three buckets. Here the total is computed with the
    ''' same formula as the buckets rather than read from SV_CII.Money. All invoice types are
    ''' included.
    ''' </summary>
    Private Function SQL_Invoiced_Value_Accu()
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL &= " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedValue,  " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  " & _
                "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, " & _
                "   Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As InvoicedValueTotal "

        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "

        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Sale_Value.PS_ID>0 "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Outstanding (shipped but not yet invoiced) quantity per program and product for the current
    ''' site, as of the end of month Y/M. It is the net shipped quantity minus the quantity invoiced
    ''' on invoices dated before that month end. Example: 100 shipped and 60 invoiced leave 40.
    ''' Products with nothing outstanding are dropped.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(Y As Integer, M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim SQL As String = "Select "
        SQL &= "Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, " & _
                "Sum(S_Qty*Ac_IO) As SV_Qty "

        SQL &= " From Sale_Value "
        SQL &= " Where "
        SQL &= " CF_ID=" & CF_ID
        ' Shipments are counted from a fixed start date. Before a second fixed cutoff, only rows
        ' whose S_Invoice flag is nonzero are included.
        SQL &= " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL &= " And Sale_Value.PS_ID>0 "
        SQL &= " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "
        ' Invoiced side of the balance. It applies the same sale-row filters, so both sides cover
        ' the same set of shipments.
        Dim SQL_Invoiced As String = " Select "
        SQL_Invoiced &= CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, " & _
                "Sum(SV_Cii.Qty) As Invoiced_Qty "

        SQL_Invoiced &= " From Sale_Value "
        SQL_Invoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "

        SQL_Invoiced &= " Where Sale_Value.CF_ID=" & CF_ID
        SQL_Invoiced &= " And S_Date>='2014-1-1' And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced &= " And Sale_Value.PS_ID>0 "
        ' Only invoices issued before the period end reduce the balance; a later invoice for an
        ' old shipment still leaves it outstanding at this month end.
        SQL_Invoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced &= " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' Left join so that products with shipments but no invoices keep their full quantity,
        ' since isnull turns the missing invoiced amount into 0.
        SQL = "Select SV.Cf_ID,Sv.Program_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty " & _
              " From (" & SQL & ") As SV " & _
              " Left Join (" & SQL_Invoiced & ") As Invoiced " & _
              " On SV.CF_ID=Invoiced.CF_ID And Sv.Program_ID = Invoiced.Program_ID " & _
              " And Sv.PS_ID = Invoiced.PS_ID " & _
              " Where Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0)<>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' Prices whose validity window contains the first day of the report month, taken from both the
    ''' live table (cu_pr) and the history table (cu_pr_his). The tax-exclusive price is Price
    ''' itself when ContractPriceIncludeTax is 0; otherwise it is Price / (1 + TaxRate). Example:
    ''' 113 with a rate of 0.13 gives 100. Rows where both tax-inclusive prices are zero or null are
    ''' skipped.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SQL As String = "Select CU_PR.CF_ID,Cu_Pr.Program_ID, Cu_PR.PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, " & _
                            "PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, " & _
                            "SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr  " & _
                             " Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
                             " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        ' Same columns and window from the history table, so a price replaced after the report
        ' month still applies to that month.
        Dim SQLPriceHis As String = "Select CF_ID, Program_ID, PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, " & _
                            "PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, " & _
                            "SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr_his  " & _
                             " Where '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate " & _
                             " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        ' UNION ALL keeps duplicates, so one key can appear once from each table.
        Return SQL & " union all " & SQLPriceHis
    End Function

    ''' <summary>
    ''' Live prices whose ExpireDate is on or before the first day of the report month. These are
    ''' the expired prices that the fallback overloads of Get_PS_Price use when no current price
    ''' exists.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SQL As String = "Select CU_PR.CF_ID, Cu_Pr.Program_ID, Cu_PR.PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, " & _
                            "PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, " & _
                            "SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr  " & _
                             " Where " & _
                             " '" & Get_SD() & "' >= ExpireDate " & _
                             " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        Return SQL
    End Function

    ''' <summary>
    ''' Product_BBP values (PS_ID, BBP) for the company whose ID is ERP_RALDATEC.RALDATEC.ID.
    ''' </summary>
    Private Function SQL_Get_Price_BBP() As String
        Dim SQL As String = "Select PS_ID, BBP " & _
                             "From Product_BBP " & _
                             "Where Company_ID=" & ERP_RALDATEC.RALDATEC.ID
        Return SQL
    End Function

    ''' <summary>
    ''' Receivable balance per site before the report month starts, for every site of the Bu's
    ''' company: total tax-inclusive invoice amount minus payments, both dated before Get_SD.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SD As Date = Get_SD()
        Dim SQL_Invoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice &= " And CI_Date<'" & SD & "' "
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "
        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SQL_Pay &= " Where Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And Pay_Date<'" & SD & "' "
        SQL_Pay &= " Group By CF_ID "

        ' Payments recorded under another company but allocated through CU_Pay_Invoice to this
        ' company's invoices; Distinct stops one payment with several allocations from being
        ' counted more than once.
        Dim SQL_Invoice_CPI As String = "Select Distinct  Cu_Pay.CP_ID From CU_Pay "
        SQL_Invoice_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Invoice_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Invoice_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay_C_R As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        SQL_Pay_C_R &= " From Cu_Pay "
        SQL_Pay_C_R &= " Inner Join (" & SQL_Invoice_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay_C_R &= " Where  Pay_Date<'" & SD & "' "
        SQL_Pay_C_R &= " Group By CF_ID "

        ' Own-company payments and cross-company payments are stacked and summed per site.
        Dim SQL_Pay_Plus As String = "Select CF_ID, Sum(Pay) As Pay From ((" & SQL_Pay & ") " & _
                                     " Union All " & _
                                     " (" & SQL_Pay_C_R & ")) As PPlus " & _
                                     " Group By CF_ID "
        ' A full outer join keeps sites that have only invoices or only payments. Example:
        ' invoices 1000 and payments 600 give LeftPay 400; a site with only a 200 payment gives
        ' -200.
        Dim SQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay " & _
                            "From (" & SQL_Invoice & ") As IV " & _
                            " Full Outer Join (" & SQL_Pay_Plus & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same balance as SQL_NotPay_Lm but for the current site only and up to the end of the report
    ''' month (before Get_ED), which gives the closing balance.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim CF As Integer = CF_ID
        Dim ED As Date = Get_ED()
        Dim SQL_Invoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SQL_Invoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice &= " And CF_ID In (" & CF & ") And CI_Date<'" & ED & "' "
        SQL_Invoice &= " Group By Cu_Invoice.CF_ID "
        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SQL_Pay &= " Where Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CF_ID In (" & CF & ") And Pay_Date<'" & ED & "' "
        SQL_Pay &= " Group By CF_ID "

        Dim SQL_Invoice_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_Invoice_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Invoice_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Invoice_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay_C_R As String = "Select CF_ID, Sum(Pay_Money) As Pay "
        SQL_Pay_C_R &= " From Cu_Pay "
        SQL_Pay_C_R &= " Inner Join (" & SQL_Invoice_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay_C_R &= " Where CF_ID In (" & CF & ") And Pay_Date<'" & ED & "' "
        SQL_Pay_C_R &= " Group By CF_ID "

        Dim SQL_Pay_Plus As String = "Select CF_ID, Sum(Pay) As Pay From ((" & SQL_Pay & ") " & _
                                     " Union All " & _
                                     " (" & SQL_Pay_C_R & ")) As PPlus " & _
                                     " Group By CF_ID "
        Dim SQL As String = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay " & _
                            "From (" & SQL_Invoice & ") As IV " & _
                            " Full Outer Join (" & SQL_Pay_Plus & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Payments received in the report month by the current site, own-company and cross-company
    ''' together, summed per site. Pay counts every payment, Cash counts those whose Is_Acceptance
    ''' is null or 0, and Acceptance counts those where it is 1. Example: 300 cash and 200
    ''' acceptance give Pay 500. A row with any other Is_Acceptance value is counted in Pay only.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim CF As String = CF_ID
        Dim SQL_Pay_Own As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
                                "From Cu_Pay "
        SQL_Pay_Own &= " Where Company_ID=" & iBu.Company.ID
        SQL_Pay_Own &= " And CF_ID In (" & CF & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay_Own &= " Group By CF_ID "

        Dim SQL_Invoice_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_Invoice_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Invoice_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Invoice_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay_C_R As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
                                "From Cu_Pay "
        SQL_Pay_C_R &= " Inner Join (" & SQL_Invoice_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay_C_R &= " Where CF_ID In (" & CF & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay_C_R &= " Group By CF_ID "

        ' Union of the two sources re-summed, so each site returns one row.
        Dim SQL As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance  " & _
                            "From ((" & SQL_Pay_Own & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay_C_R & ")) As PPlus " & _
                            " Group By CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date payments, with the same split and sources as SQL_Pay, from January 1 of Ye to
    ''' the end of the report month.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As New Date(Ye, 1, 1)
        Dim CF As String = CF_ID
        Dim SQL_Pay As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
                                "From Cu_Pay "
        SQL_Pay &= " Where Company_ID=" & iBu.Company.ID
        SQL_Pay &= " And CF_ID In (" & CF & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay &= " Group By CF_ID "

        Dim SQL_Invoice_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_Invoice_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Invoice_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Invoice_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        Dim SQL_Pay_C_R As String = "Select CF_ID, Sum(Pay_Money) As Pay, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, " & _
                                "Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance " & _
                                "From Cu_Pay "
        SQL_Pay_C_R &= " Inner Join (" & SQL_Invoice_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay_C_R &= " Where CF_ID In (" & CF & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay_C_R &= " Group By CF_ID "

        Dim SQL As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance  " & _
                            "From ((" & SQL_Pay & ") " & _
                            " Union All " & _
                            " (" & SQL_Pay_C_R & ")) As PPlus " & _
                            " Group By CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Invokes a public instance method by name, ignoring case, with (CF_ID, PS_ID) as its
    ''' arguments. The named method must exist and take exactly two Integer parameters; GetMethod
    ''' also needs the name to be unique among public instance methods.
    ''' </summary>
    Public Sub ShowDetail(ShowDetailSubName As String, CF_ID As Integer, PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub


    ''' <summary>
    ''' Drill-down handler for the current report cell. When the cell sits on a product row, the
    ''' column's name selects which detail query is loaded into dgvRDetail.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        ' The current cell must be a data row, not column 0, inside the bound row range of a bound
        ' grid.
        If Not fgMR Is Nothing AndAlso Not (fgMR.Col <= 0 Or fgMR.Row < fgMR.Rows.Fixed) AndAlso _
            Not fgMR.DataSource Is Nothing AndAlso fgMR.Rows.Count > fgMR.Row Then
            If fgMR.Cols.Contains("CF_ID") Then
                If Not IsDBNull(fgMR(fgMR.Row, "CF_ID")) Then
                    ' Rows without a site or product (PS_ID empty or 0) are ignored, so subtotal
                    ' rows do not open a detail; the detail grid keeps whatever it showed.
                    If fgMR(fgMR.Row, "CF_ID") <> 0 Then
                        If Not IsDBNull(fgMR(fgMR.Row, "PS_ID")) Then
                            If fgMR(fgMR.Row, "PS_ID") <> 0 Then
                                Dim CF_ID As Integer = fgMR(fgMR.Row, "CF_ID")
                                Dim Program_ID As Integer = fgMR(fgMR.Row, "Program_ID")
                                Dim PS_ID As Integer = fgMR(fgMR.Row, "PS_ID")
                                ' The internal column name is used rather than the caption;
                                ' Exe_SetupColumnHeader changes only captions, so these keys still
                                ' match.
                                Select Case fgMR.Cols(fgMR.Col).Name

                                    Case "结算上月结余"
                                        ShowDetail_NotInvoicedLm(CF_ID, Program_ID, PS_ID)
                                    Case "结算本月入库"
                                        ShowDetail_Sale(CF_ID, Program_ID, PS_ID)
                                    ' Quantity and amount cells share one detail table, which
                                    ' shows both the invoiced quantity and its tax-inclusive value
                                    ' per invoice line.
                                    Case "结算数量", "金额"
                                        ShowDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
                                    Case "结算本月结余"
                                        ShowDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
                                    Case "应收款上月结余"
                                        ShowDetail_NotPayLM(CF_ID)
                                    Case "本月结算"
                                        ShowDetail_Invoiced(CF_ID, Program_ID)
                                    Case "模具费"
                                        ShowDetail_Invoiced_Plus(CF_ID, Program_ID)
                                    Case "扣款"
                                        ShowDetail_Invoiced_Minus(CF_ID, Program_ID)
                                    Case "转账"
                                        ShowDetail_Cash(CF_ID)
                                    Case "承兑"
                                        ShowDetail_Acceptance(CF_ID)
                                    Case "应收款本月结余"
                                        ShowDetail_NotPay(CF_ID)
                                    Case "累计发货数量"
                                        ShowDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
                                    Case "累计结算数量", "累计结算金额"
                                        ShowDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
                                    Case "累计结算金额汇总"
                                        ShowDetail_Invoiced_Value_Accu(CF_ID)
                                    Case "累计回款"
                                        ShowDetail_Pay_Accu(CF_ID)
                                    Case "累计扣款"
                                        ShowDetail_Invoiced_Minus_Accu(CF_ID)
                                    ' Any column without a mapped detail clears the detail grid.
                                    Case Else
                                        dgvRDetail.DataSource = Nothing
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the sale rows still uninvoiced at the end of the period that GetLM_Ye/GetLM_Mo return,
    ''' with number formats applied. Each ShowDetail_* method sets DataSource to Nothing before
    ''' assigning, so the grid rebuilds its columns for the new table.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoicedLM(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
        ' Hides the two literal label columns that Get_CF_CC puts at the front of the select list.
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Gets the year and month from GetLM_Ye/GetLM_Mo, both applied to the first day of the report
    ''' month, and runs the per-sale-row query for that period. CheckSum sums its 未开票数 column
    ''' against the report's 结算上月结余 cell.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim TYe As Integer = GetLM_Ye(New Date(Ye, Mo, 1))
        Dim TMo As Integer = GetLM_Mo(New Date(Ye, Mo, 1))
        Return GetTable(SQL_Not_Invoiced_Qty_Detail_LM(TYe, TMo, CF_ID, Program_ID, PS_ID), True)
    End Function

    ''' <summary>
    ''' Lists each sale row for one site, program and product that was still not fully invoiced at
    ''' the end of month Y/M: its original signed quantity, its quantity invoiced before that month
    ''' end, and the remainder. It also shows the invoices issued in the period from
    ''' GetNM_Ye/GetNM_Mo that are linked to the same row.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(Y As Integer, M As Integer, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim TYe As Integer = GetNM_Ye(Y, M)
        Dim TMo As Integer = GetNM_Mo(Y, M)
        Dim SD1 As Date = Get_SD(TYe, TMo)
        Dim ED1 As Date = Get_ED(TYe, TMo)

        ' Invoice lines in the GetNM period for this site and product, one row per
        ' invoice/sale-row link; type-4 invoices are excluded.
        Dim SQL_Novice As String = "Select "
        SQL_Novice &= " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        SQL_Novice &= " From Cu_Invoice "
        SQL_Novice &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Novice &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL_Novice &= " Where "
        SQL_Novice &= " Cu_Invoice.CI_Date> = '" & SD1 & "' And Cu_Invoice.CI_Date< '" & ED1 & "' "
        SQL_Novice &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL_Novice &= " And Not Cu_Invoice.CI_Type=4 "

        ' Collapses those links into one row per sale row: the quantities are summed and the
        ' invoice numbers joined. FOR XML PATH('') concatenates ",No" pieces and STUFF removes the
        ' first character. Example: invoices A (3) and B (2) on one sale row give Qty 5 and CI_No
        ' "A,B".
        Dim SQL_Novice2 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No=" & _
                                    "stuff((Select ',' + CI_No From (" & SQL_Novice & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') " & _
                                    "From (" & SQL_Novice & ") As a "
        SQL_Novice2 &= " Group By a.SV_ID "

        ' Quantity invoiced per sale row on invoices dated before the period end, using the same
        ' sale-row filters as the outer query.
        Dim SQL_Invoiced As String = " Select "
        SQL_Invoiced &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced &= " From Sale_Value "
        SQL_Invoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced &= " Where "
        SQL_Invoiced &= " Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced &= " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Invoiced &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Invoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced &= " Group By Sale_Value.SV_ID "

        ' Left joins keep sale rows that have no invoice at all, whose 已开票数 is then null. The
        ' final filter keeps rows whose remaining quantity is nonzero.
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, " & _
                            " n.CI_No As 本月开票号, n.Qty As 本月开票数 " & _
                            " From Sale_Value " & _
                            " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID " & _
                            " Left Join (" & SQL_Invoiced & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID " & _
                            " Left Join (" & SQL_Novice2 & ") As n On Sale_Value.SV_ID=n.SV_ID " & _
                            " Where " & _
                            " S_Date>='2014-1-1' And S_Date <'" & ED & "' " & _
                            " And Not (S_Date<'2015-1-1' And S_Invoice=0) " & _
                            " And Sale_Value.Ac_Title_ID In (2302,2350) " & _
                            " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID & _
                            " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' Current-month version: sale rows for one site, program and product still not fully invoiced
    ''' at the end of month Y/M, with every linked invoice number and its date attached.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(Y As Integer, M As Integer, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim SQL_Invoiced As String = " Select "
        SQL_Invoiced &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced &= " From Sale_Value "
        SQL_Invoiced &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "

        SQL_Invoiced &= " Where "
        SQL_Invoiced &= " " & " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Invoiced &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Invoiced &= " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced &= " Group By Sale_Value.SV_ID "

        ' Sale rows that are outstanding and already partly invoiced; used only to limit which
        ' SV_IDs the invoice-number lookup below considers.
        Dim SQL_Sale As String = "Select "
        SQL_Sale &= " Sale_Value.SV_ID, S_Date As 日期, " & _
                     " Ac_Title.Ac_Title As 科目,"
        SQL_Sale &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL_Sale &= " From Sale_Value "
        SQL_Sale &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_Sale &= " Inner Join (" & SQL_Invoiced & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_Sale &= " Where "
        SQL_Sale &= " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Sale &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Sale &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Sale &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Sale &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        ' Invoice links for those sale rows, for this site and product with no date limit; type-4
        ' invoices are excluded.
        Dim SQL_Novice As String = "Select "
        SQL_Novice &= " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        SQL_Novice &= " From Cu_Invoice "
        SQL_Novice &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Novice &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL_Novice &= " Inner Join (" & SQL_Sale & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        SQL_Novice &= " Where "
        SQL_Novice &= " " & " Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL_Novice &= " And Not Cu_Invoice.CI_Type=4 "

        ' Per sale row, joins "number date" pairs, with the date as CONVERT style 111, separated
        ' by commas; STUFF removes the leading comma.
        Dim SQL_Novice2 As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No=" & _
                                    "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & SQL_Novice & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') " & _
                                    "From (" & SQL_Novice & ") As a "
        SQL_Novice2 &= " Group By a.SV_ID "

        ' The final list left-joins both subqueries, so fully uninvoiced rows appear with empty
        ' invoiced quantity and invoice numbers; only rows with a nonzero remainder are kept.
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "Sale_Value.SV_ID, S_Date As 日期, Ac_Title.Ac_Title As 科目," & _
                            "Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, " & _
                            "Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  " & _
                            "From Sale_Value " & _
                            "Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID " & _
                            "Left Join (" & SQL_Invoiced & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID " & _
                            "Left Join (" & SQL_Novice2 & ") As n on N.SV_ID=Sale_Value.SV_ID " & _
                            "Where " & _
                            "S_Date>='2014-1-1' And S_Date <'" & ED & "' " & _
                            "And Not (S_Date<'2015-1-1' And S_Invoice=0) " & _
                            "And Sale_Value.Ac_Title_ID In (2302,2350) " & _
                            "And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID & _
                            " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' Shows the individual shipment rows of the report month behind the 结算本月入库 cell.
    ''' </summary>
    Public Sub ShowDetail_Sale(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Signed shipment rows (Ac_IO × S_Qty) for this Bu, site, program and product within the
    ''' report month, ordered by date; their sum matches SQL_Sale's Qty for the same key.
    ''' </summary>
    Public Function GetDetail_Sale(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            " Sale_Value.S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*S_Qty As 数量 " & _
                             " From Sale_Value " & _
                             " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID " & _
                             " Where Sale_Value.Bu_ID=" & iBu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL &= " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL &= " Order By S_Date "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows month-by-month shipment totals for the year to date.
    ''' </summary>
    Public Sub ShowDetail_Sale_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Year-to-date shipments grouped by month number of S_Date, from January 1 of Ye to the end of
    ''' the report month, one row per month that has sales.
    ''' </summary>
    Public Function GetDetail_Sale_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                             "DatePart(month,S_Date) As 月份, Sum(Sale_Value.Ac_IO*S_Qty) As 数量 " & _
                             " From Sale_Value " & _
                             " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID " & _
                             " Where Sale_Value.Bu_ID=" & iBu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & SD & "' And S_Date< '" & Get_ED() & "'"
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL &= " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL &= "Group By DatePart(month,S_Date) "
        SQL &= " Order By DatePart(month,S_Date) "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows invoice lines for the month with quantity, unit price including tax and value; the
    ''' unit price keeps up to ten decimals so small prices stay visible.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' One row per invoice/sale-row link in the report month, excluding type-4 invoices. 含税单价 is (1
    ''' + TaxRate) × Price and 含税金额 is that times the linked quantity. CheckSum sums 开票数量 for 结算数量
    ''' and 含税金额 for 金额.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                                "Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码,  SV_CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价,  SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price As 含税金额 " & _
                                "From Cu_Invoice " & _
                                "Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID " & _
                                "Inner Join SV_Cii On Sv_Cii.CII_ID=Cii.Cii_ID  " & _
                                "Inner Join Sale_Value as SV On Sv.Sv_ID=Sv_Cii.Sv_ID  " & _
                                "Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & "And SV.Program_ID=" & Program_ID & " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And Sv.Ac_Title_ID In (2302,2350) "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows outstanding sale rows at the current month end. DV_Hide_Columns_Empty runs first on
    ''' the label and SV_ID columns, then DV_Hide_Columns hides those three columns.
    ''' </summary>
    Public Sub ShowDetail_NotInvoiced(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Hide_Columns_Empty(dgvRDetail, "事业部,客户,SV_ID")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户,SV_ID", False)
    End Sub

    ''' <summary>
    ''' Runs the detail builder for the report month itself (Ye/Mo), not the month from
    ''' GetLM_Ye/GetLM_Mo.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Return GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Program_ID, PS_ID), True)
    End Function

    ''' <summary>
    ''' Shows the invoices still unpaid at the start of the report month behind the opening
    ''' receivable cell.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Invoices of the company and site dated before the report month, with the unpaid remainder:
    ''' tax-inclusive amount minus the sum of PI_Money allocations from payments dated before that
    ''' month. Example: 1000 invoiced and 700 allocated give 300. Fully settled invoices are
    ''' dropped.
    ''' </summary>
    Public Function GetDetail_NotPayLM(CF_ID As Integer) As DataTable
        Dim SD As Date = Get_SD()
        Dim SQL_CPI As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL_CPI &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL_CPI &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL_CPI &= " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL_CPI &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        SQL_CPI &= " Group By Cu_Pay_Invoice.CI_ID "
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        SQL &= " Left Join (" & SQL_CPI & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        SQL &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows the invoices behind the 本月结算 cell for one site and program.
    ''' </summary>
    Public Sub ShowDetail_Invoiced(CF_ID As Integer, Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' One row per invoice of the report month for this Bu, site and program. 金额 is the whole
    ''' invoice's tax-inclusive total, while 结算金额 sums only the lines tied to sale rows with the two
    ''' main account titles. The two can differ on invoices that mix titles or programs.
    ''' </summary>
    Public Function GetDetail_Invoiced(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Sale_Value.Program_ID=" & Program_ID
        SQL &= " And Sale_Value.Ac_Title_ID in (2302,2350) "
        ' Grouping by CI_ID as well keeps two invoices that share a number and date as separate
        ' rows.
        SQL &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows invoices for the account-title set summed into the 模具费 column.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Plus(CF_ID As Integer, Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Plus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Same per-invoice layout as GetDetail_Invoiced, restricted to the account titles that
    ''' SQL_Invoiced_Value puts into InvoicedPlusValue.
    ''' </summary>
    Public Function GetDetail_Invoiced_Plus(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Sale_Value.Program_ID=" & Program_ID
        SQL &= " And Sale_Value.Ac_Title_ID in (2300,2305,2349) "
        SQL &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(SQL, True)
    End Function


    ''' <summary>
    ''' Shows invoices for the account-title set summed into the 扣款 column.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Minus(CF_ID As Integer, Program_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Same per-invoice layout, restricted to the account titles that SQL_Invoiced_Value puts into
    ''' InvoicedMinusValue.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Sale_Value.Program_ID=" & Program_ID
        SQL &= " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(SQL, True)
    End Function


    ''' <summary>
    ''' Shows the report month's non-acceptance payments behind the 转账 column.
    ''' </summary>
    Public Sub ShowDetail_Cash(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Own-company payments of the site in the report month whose Is_Acceptance is null or 0.
    ''' </summary>
    Public Function GetDetail_Cash(CF_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=0 "

        ' Payments booked under another company for this site that are allocated to this company's
        ' invoices.
        Dim SQL_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_CPI &= " And CU_Pay.CF_ID=" & CF_ID
        ' Cross-company payment rows use the same columns as the own-company rows so the two sets
        ' can be stacked with UNION ALL.
        Dim SQL_Cross As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SQL_Cross &= " From Cu_Pay "
        SQL_Cross &= " Inner Join (" & SQL_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Cross &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Cross &= " And  isnull(Is_Acceptance,0)=0 "

        Return GetTable(SQL & " Union All " & SQL_Cross, True)
    End Function

    ''' <summary>
    ''' Shows the report month's acceptance payments with their number and due date.
    ''' </summary>
    Public Sub ShowDetail_Acceptance(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Same two sources as GetDetail_Cash, keeping only rows whose Is_Acceptance is 1.
    ''' </summary>
    Public Function GetDetail_Acceptance(CF_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQL &= " From Cu_Pay "
        SQL &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL &= " And  isnull(Is_Acceptance,0)=1 "

        Dim SQL_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_CPI &= " And CU_Pay.CF_ID=" & CF_ID
        Dim SQL_Cross As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SQL_Cross &= " From Cu_Pay "
        SQL_Cross &= " Inner Join (" & SQL_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Cross &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Cross &= " And  isnull(Is_Acceptance,0)=1 "

        Return GetTable(SQL & " Union All " & SQL_Cross, True)
    End Function

    ''' <summary>
    ''' Shows the invoices still unpaid at the end of the report month, with their expected payment
    ''' date.
    ''' </summary>
    Public Sub ShowDetail_NotPay(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Closing counterpart of GetDetail_NotPayLM: invoices and allocations both cut off at Get_ED,
    ''' so invoices issued during the month are included.
    ''' </summary>
    Public Function GetDetail_NotPay(CF_ID As Integer) As DataTable
        Dim ED As Date = Get_ED()
        Dim SQL_CPI As String = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        SQL_CPI &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        SQL_CPI &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        SQL_CPI &= " Where Cu_Invoice.CF_ID=" & CF_ID
        SQL_CPI &= " And Cu_Pay.Pay_Date<'" & ED & "' "
        SQL_CPI &= " Group By Cu_Pay_Invoice.CI_ID "
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        SQL &= " Left Join (" & SQL_CPI & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        SQL &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Returns a select-list prefix with two literal columns, the Bu's CC name as 事业部 and the
    ''' site's Chinese name as 客户, followed by a comma so the caller can append its own columns. It
    ''' loads the site record on every call.
    ''' </summary>
    Public Function Get_CF_CC(CF_ID As Integer) As String
        Dim cf As New t_Customer_Facility(CF_ID)
        Return " '" & Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & Y(cf.f_CF_Chinese_Name) & "' As 客户, "
    End Function

    ''' <summary>
    ''' Shows the year-to-date invoiced quantity and value per month for one site, program and
    ''' product.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Groups invoice links by invoice month from January 1 of Ye to the end of the report month,
    ''' excluding type-4 invoices. CheckSum compares 开票数量 with 累计结算数量 and 含税金额 with 累计结算金额.
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty) As 开票数量, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额  "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL &= " And Not Cu_Invoice.CI_Type=4 "
        SQL &= " And Sale_Value.Program_ID=" & Program_ID
        SQL &= " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL &= " Group by DatePart(Month,CI_Date)"
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows year-to-date invoiced value per month for a whole site.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Value_Accu(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Site-level monthly invoiced value with no account-title, program or invoice-type filter,
    ''' matching the total column of SQL_Invoiced_Value_Accu.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(CF_ID As Integer) As DataTable
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID=" & CF_ID
        SQL &= " Group by DatePart(Month,CI_Date)"
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows year-to-date payments per month for one site.
    ''' </summary>
    Public Sub ShowDetail_Pay_Accu(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Builds own-company and cross-company monthly payment sums for the year to date, both cash
    ''' and acceptance.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(CF_ID As Integer) As DataTable
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL_Pay As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额"
        SQL_Pay &= " From Cu_Pay "
        SQL_Pay &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay &= "  Group by DatePart(Month,Pay_Date)"

        Dim SQL_Invoice_CPI As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SQL_Invoice_CPI &= Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SQL_Invoice_CPI &= Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SQL_Invoice_CPI &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SQL_Invoice_CPI &= " And CU_Pay.CF_ID=" & CF_ID
        Dim SQL_Pay_C_R As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额 "
        SQL_Pay_C_R &= " From Cu_Pay "
        SQL_Pay_C_R &= " Inner Join (" & SQL_Invoice_CPI & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SQL_Pay_C_R &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay_C_R &= "  Group by DatePart(Month,Pay_Date)"

        ' Stacks the two monthly sets and sums them again by month, so a month that has both kinds
        ' of payment shows one row.
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 " & _
                            "From (" & SQL_Pay & " Union All " & SQL_Pay_C_R & ") As Ux " & _
                            "Group By 月份 Order By 月份 "
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Shows year-to-date invoices in the deduction account titles for one site.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Minus_Accu(CF_ID As Integer)
        Dim dt As DataTable = GetDetail_Invoiced_Minus_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = dt
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户", False)
    End Sub

    ''' <summary>
    ''' Per-invoice rows for the deduction titles from January 1 of Ye to the end of the report
    ''' month, for the whole site with no program filter.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus_Accu(CF_ID As Integer) As DataTable
        Dim SD As New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & " " & _
                            "CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL &= " From Cu_Invoice "
        SQL &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL &= " Where "
        SQL &= " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL &= " And Cu_Invoice.CF_ID = " & CF_ID
        SQL &= " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Turns the bound grid's single header into two rows. Short captions go in the lower row and
    ''' group labels in the upper row, and equal neighbouring labels merge. Run it after binding: it
    ''' needs every named column to exist and a fixed row at index 1.
    ''' </summary>
    Public Sub Exe_SetupColumnHeader()
        fgMR.Cols("结算上月结余").Caption = "上月结余"
        fgMR.Cols("结算本月入库").Caption = "本月入库"
        fgMR.Cols("结算数量").Caption = "数量"
        fgMR.Cols("结算本月结余").Caption = "本月结余"
        fgMR.Cols("结余金额").Caption = "客户处结余金额"
        fgMR.Cols("结余金额汇总").Caption = "客户处结余金额汇总"
        fgMR.Cols("应收款上月结余").Caption = "上月结余"
        fgMR.Cols("应收款本月结余").Caption = "本月结余"
        fgMR.Cols("累计发货数量").Caption = "发货数量"
        fgMR.Cols("累计结算数量").Caption = "结算数量"
        fgMR.Cols("累计结算金额").Caption = "结算金额"
        fgMR.Cols("累计结算金额汇总").Caption = "结算汇总"
        fgMR.Cols("累计回款").Caption = "回款"
        fgMR.Cols("累计扣款").Caption = "扣款"

        ' Moves the original caption row down to index 1, which leaves row 0 free for group
        ' labels.
        fgMR.Rows(0).Move(1)
        Dim lst1 As New List(Of String)
        ' Holds 34 labels for columns 1 onward, so the grid may have at most 35 columns including
        ' column 0. Repeated labels such as 本月结算 become one merged group heading.
        lst1.AddRange(New String() {"CF_ID", "客户", "Program_ID", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "客户处结余金额", "客户处结余金额汇总", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "本年累计", "本年累计", "本年累计", "本年累计", "本年累计", "本年累计"})

        ' Label i−1 goes to column i because column 0 holds row numbers.
        For i = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = lst1(i - 1)
        Next
        ' Merging on both header rows and all columns lets equal adjacent header texts join
        ' horizontally and vertically; Exe_Merge_Data later switches the grid to custom merging.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        For i = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next

        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID", False)
        C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本", 0)

        ' Every column from 结算上月结余 to the last one gets the same width of 65.
        Dim xSt As Integer = fgMR.Cols("结算上月结余").Index
        For i = xSt To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 65
        Next


        ' Sorting is turned off on every column except column 0.
        For i = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next
    End Sub

    ''' <summary>
    ''' Freezes the leading columns, hides ID and descriptive columns, numbers the data rows, and
    ''' applies number formats. Amounts get two decimals, quantities up to two, and unit prices up
    ''' to ten.
    ''' </summary>
    Public Sub Exe_Format_Data()
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index

        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "Product_ID,No,Program_ID", False)
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "客户图号,名称", False)
        C1_Common.CCommon.cfg_Set_Width(fgMR, "项目", 100)

        ' Writes 1-based row numbers into column 0. Example: with two fixed rows, grid row 2 shows
        ' 1.
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            fgMR(i, 0) = i + 1 - fgMR.Rows.Fixed
        Next


        C1_Common.CCommon.cfg_Format_Columns(fgMR, "金额,结余金额汇总,应收款上月结余,本月结算,模具费,扣款,转账,承兑,应收款本月结余,本月出库金额汇总,累计结算金额,累计结算金额汇总,累计回款,累计扣款", "###,###,###,###,###,##0.00")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "不变价,单价不含税,单价含税", "###,###,###,###,###,##0.##########")

        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "CF_ID,No,版本,PS_ID,编码", 0)
        ' The price columns get a format but are then hidden.
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "不变价,单价含税", False)
    End Sub

    ''' <summary>
    ''' Rebuilds grouped subtotals on the report grid. Customer totals at level 0 are grouped on 客户,
    ''' program subtotals at level 1 on 项目, and the outline tree is drawn in the 项目 column. Each
    ''' SubTotal flag turns its level on or off for every listed column.
    ''' </summary>
    Public Sub Exe_SubTotal_ByProgram()
        Dim Cf_ID_Col As Integer = fgMR.Cols("客户").Index
        Dim Program_ID_Col As Integer = fgMR.Cols("项目").Index

        fgMR.Tree.Column = Program_ID_Col

        ' Removes existing subtotal rows first, so repeated calls do not stack duplicate totals.
        fgMR.Subtotal(AggregateEnum.Clear)

        Dim cSTa As Integer = fgMR.Cols("结算上月结余").Index
        Dim cSTb As Integer = fgMR.Cols("结余金额").Index

        ' The caption template "{0} 合计" or "{0} 小计" puts the group value before the word.
        ' Exe_Merge_Data later finds these rows by searching for those words in the 项目 column.
        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算上月结余", "{0} 合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算上月结余", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月入库", "{0} 合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月入库", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算数量", "{0} 合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算数量", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "金额", "合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "金额", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月结余", "{0} 合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月结余", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结余金额", "{0} 合计")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结余金额", "{0} 小计")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计发货数量")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计发货数量")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算数量")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算数量")

        If SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算金额")
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算金额")

        ' Copies the smallest CF_ID of each program group into its subtotal row. Site-level checks
        ' can then see the site on program subtotal rows and skip them as nodes.
        If SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Min, 1, "项目", "CF_ID")

        ' Subtotal rows leave 客户 empty, so this pass carries the last non-empty customer name down
        ' into them. Example: A, blank, B, blank becomes A, A, B, B.
        Dim LastCFName As String = ""
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            If fgMR(i, "客户") <> "" And LastCFName = "" Then LastCFName = fgMR(i, "客户")
            If fgMR(i, "客户") = "" And LastCFName <> "" Then
                fgMR(i, "客户") = LastCFName
            End If
            If fgMR(i, "客户") <> "" And LastCFName <> "" AndAlso fgMR(i, "客户") <> LastCFName Then LastCFName = fgMR(i, "客户")
        Next

    End Sub

    ''' <summary>
    ''' Re-runs subtotals and merging on a bound grid, with the grid hidden during the change so it
    ''' repaints only once. Subtotals must come first because the merge pass reads the subtotal
    ''' rows' labels.
    ''' </summary>
    Public Sub Exe_Refresh_SubTotal()
        If Not fgReport Is Nothing AndAlso Not fgReport.DataSource Is Nothing Then
            fgReport.Visible = False
            Exe_SubTotal_ByProgram()
            Exe_Merge_Data()
            fgReport.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the custom merge layout: it clears old ranges, merges repeated values in the key
    ''' columns, and gives each subtotal or total row one merged label cell.
    ''' </summary>
    Public Sub Exe_Merge_Data()
        fgMR.MergedRanges.Clear()
        ' Custom mode makes the grid follow MergedRanges and the MergeCol calls instead of merging
        ' on equal values by itself.
        fgMR.AllowMerging = AllowMergingEnum.Custom
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目")
        C1_Common.CCommon.MergeCol(fgMR, 2, "客户")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "结余金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款上月结余")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "本月结算")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "模具费")
        C1_Common.CCommon.MergeCol(fgMR, 2, "项目", "扣款")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "转账")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "承兑")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "应收款本月结余")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "本月出库金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计结算金额汇总")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计回款")
        C1_Common.CCommon.MergeCol(fgMR, 2, "CF_ID", "累计扣款")
        ' A row whose 项目 text contains 小计 or 合计 is a subtotal or total; its label is spread across
        ' 项目 through 版本 in a single merged range.
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Dim ProName As Object = fgMR.Rows(i)("项目")
            If CStr(ProName).Contains("小计") Then
                Dim cr As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cr.Data = ProName
                fgMR.MergedRanges.Add(cr, True)
            End If
            If CStr(ProName).Contains("合计") Then
                Dim cr As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cr.Data = ProName
                fgMR.MergedRanges.Add(cr, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recomputes each report cell from its detail query and marks cells whose sum differs by one
    ''' unit or more. It checks the selected rows, or the whole grid when only one cell is selected.
    ''' It can be stopped through CheckReportWithDetailSum_Stop.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim SRi As Integer
        Dim ERi As Integer

        ' A multi-cell selection gives its top and bottom rows, whichever way it was dragged. A
        ' single-cell selection leaves both bounds at 0.
        If fgMR.Selection.r1 <> fgMR.Selection.r2 Or fgMR.Selection.c1 <> fgMR.Selection.c2 Then
            SRi = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            ERi = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        ' Both bounds at 0 means no range was chosen, so every data row is checked.
        If SRi = 0 And ERi = 0 Then
            SRi = fgMR.Rows.Fixed
            ERi = fgMR.Rows.Count - 1
        End If

        ' Starting at Rows.Fixed or later keeps header rows out of the check even when a selection
        ' began in them.
        Dim Cr As Integer = Math.Max(SRi, fgMR.Rows.Fixed)

        ' Each row can run about twenty queries. DoEvents updates the row counter and lets a Stop
        ' click set CheckDetailStop before the next row.
        For i = Cr To Math.Min(ERi, fgMR.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            StatusLabel.Text = "第" & (i - fgMR.Rows.Fixed + 1) & "行"
            Application.DoEvents()
            ' CheckSum checks product-level columns, CheckSum_CF checks site-level ones, and
            ' CheckSum_CF_Pm checks site-and-program ones. The detail method name must match a
            ' public method exactly (case aside) and take the matching number of arguments.
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(i, "结算本月入库", "GetDetail_Sale", "数量")
            CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            CheckSum_CF(i, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")

            CheckSum_CF_Pm(i, "本月结算", "GetDetail_Invoiced", "结算金额")
            CheckSum_CF_Pm(i, "模具费", "GetDetail_Invoiced_Plus", "结算金额")
            CheckSum_CF_Pm(i, "扣款", "GetDetail_Invoiced_Minus", "结算金额")

            CheckSum_CF(i, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(i, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(i, "应收款本月结余", "GetDetail_NotPay", "未支付金额")
            CheckSum(i, "累计发货数量", "GetDetail_Sale_Accu", "数量")
            CheckSum(i, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum(i, "累计结算金额", "GetDetail_Invoiced_Accu", "含税金额")
            CheckSum_CF(i, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(i, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(i, "累计扣款", "GetDetail_Invoiced_Minus_Accu", "结算金额")
            Application.DoEvents()
        Next
        StatusLabel.Text = ""
    End Sub

    ''' <summary>
    ''' Sets the stop flag; the running check loop exits before its next row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Applies the grid style "DetailNotMatch", which must already exist in fgMR.Styles.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(Ri As Integer, Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Product-level check: gets the detail table for the row's site, program and product, sums
    ''' DetailCol, and styles the cell when the sum and the report value differ by one or more.
    ''' </summary>
    Private Sub CheckSum(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        Dim Program_ID As Integer = Isnull(fgMR.Item(Ri, "Program_ID"), 0)
        Dim PS_ID As Integer = Isnull(fgMR.Item(Ri, "PS_ID"), 0)
        ' Rows without all three IDs, including subtotal rows that lack a product, are skipped.
        If Not CF_ID = 0 And Not Program_ID = 0 And Not PS_ID = 0 Then
            Dim NotMatch As Boolean = False
            Dim Ci As Integer = fgMR.Cols(ColName).Index
            Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID, PS_ID)
            ' An empty or zero report cell with no detail rows counts as agreement and is not
            ' styled. Despite its name, NotMatch ends up True when the values agree.
            If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                NotMatch = True
            Else
                Dim Val1 As Decimal = Isnull(fgMR(Ri, Ci), 0)
                Dim Val2 As Decimal = Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
                ' Tolerance of one unit. Example: 100.4 against 99.6 differs by 0.8 and is not
                ' styled; 101 against 99.6 differs by 1.4 and is styled.
                If Math.Abs(Val1 - Val2) >= 1 Then NotMatch = False Else NotMatch = True
            End If
            If Not NotMatch Then SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

    ''' <summary>
    ''' Site-level variant that needs only CF_ID. Program subtotal rows, which carry the site's
    ''' CF_ID through the Min subtotal in Exe_SubTotal_ByProgram, are skipped. The detail
    ''' method is called with CF_ID alone.
    ''' </summary>
    Private Sub CheckSum_CF(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        If Not CF_ID = 0 AndAlso Not fgMR.Rows(Ri).IsNode Then
            Dim NotMatch As Boolean = False
            Dim Ci As Integer = fgMR.Cols(ColName).Index
            ' Every product row of a site carries the same site-level value, so this query runs
            ' again for each such row and each row's copy is styled on its own.
            Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
            If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                NotMatch = True
            Else
                Dim Val1 As Decimal = Isnull(fgMR(Ri, Ci), 0)
                Dim Val2 As Decimal = Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
                If Math.Abs(Val1 - Val2) >= 1 Then NotMatch = False Else NotMatch = True
            End If
            If Not NotMatch Then SetDetailSumNotMatchStyle(Ri, Ci)
        End If
    End Sub

    ''' <summary>
    ''' Site-and-program check used for the invoiced value columns, whose detail methods take
    ''' (CF_ID, Program_ID). Rows whose Program_ID cell is empty or zero are skipped.
    ''' </summary>
    Private Sub CheckSum_CF_Pm(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        If Not CF_ID = 0 Then
            Dim Program_ID As Integer = Isnull(fgMR.Item(Ri, "Program_ID"), 0)
            If Not Program_ID = 0 Then
                Dim NotMatch As Boolean = False
                Dim Ci As Integer = fgMR.Cols(ColName).Index
                Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID)
                If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                    NotMatch = True
                Else
                    Dim Val1 As Decimal = Isnull(fgMR(Ri, Ci), 0)
                    Dim Val2 As Decimal = Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
                    If Math.Abs(Val1 - Val2) >= 1 Then NotMatch = False Else NotMatch = True
                End If
                If Not NotMatch Then SetDetailSumNotMatchStyle(Ri, Ci)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Overloads are chosen by argument count, and the chosen one invokes a public instance detail
    ''' method by name, ignoring case. A result that is not a DataTable becomes Nothing, which the
    ''' CheckSum methods treat as empty when the report cell is also empty or zero.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim Obj As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, Program_ID, PS_ID})
        If TypeOf Obj Is DataTable Then Return CType(Obj, DataTable) Else Return Nothing
    End Function

    ''' <summary>
    ''' Two-argument form; the second value is passed on unchanged. CheckSum_CF_Pm passes a
    ''' Program_ID here.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim Obj As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf Obj Is DataTable Then Return CType(Obj, DataTable) Else Return Nothing
    End Function

    ''' <summary>
    ''' One-argument form for the site-level detail methods.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer) As DataTable
        Dim Obj As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID})
        If TypeOf Obj Is DataTable Then Return CType(Obj, DataTable) Else Return Nothing
    End Function

    ''' <summary>
    ''' Checks each row that shows a positive 单价含税 against the prices valid on the first day of the
    ''' report month. Cells whose key has no such price, meaning a looked-up value of 0.001 or less,
    ''' get the "ObsoletePrice" style. Nothing happens when the column is absent.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("单价含税") Then
            ' Loads the price table once and reuses it for every row lookup.
            Dim dtPrice As DataTable = GetTable(SQL_Get_Price(), True)
            Dim PriceCol As Integer = fgReport.Cols("单价含税").Index
            For i = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
                Dim PS_ID As Integer = fgReport(i, "PS_ID")
                Dim Program_ID As Integer = fgReport(i, "Program_ID")
                Dim CF_ID As Integer = fgReport(i, "CF_ID")
                If Isnull(fgReport(i, PriceCol), 0) > 0 AndAlso Get_PS_Price(dtPrice, CF_ID, Program_ID, PS_ID) <= 0.001 Then
                    fgMR.SetCellStyle(i, PriceCol, "ObsoletePrice")
                End If
            Next
        End If
    End Sub
End Class

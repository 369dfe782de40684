''' <summary>
''' Produces the multi-facility monthly sales, settlement and receivables report for one business
''' unit and month, together with the drill-down and self-check behind its grid.
''' Exe_Real_Time_Stat_Sale walks the unit's delivery facilities, has a per-facility
''' SaleReport_Exw_CF_Sample compute each one, and stacks the results into one DataTable. The caller
''' binds that table to the flex grid and then calls the Exe_ header, formatting, subtotal and merge
''' methods. fgMR_EnterCell maps the clicked column to a ShowDetail_ method, which runs the matching
''' GetDetail_ query into the detail DataGridView; CheckReportWithDetailSum calls those same
''' GetDetail_ functions by name through reflection and styles cells whose detail sum differs from
''' the grid. Bu, Ye and Mo fix the month window that Get_SD and Get_ED give the queries, and the
''' CF_ID field feeds the SQL_ builders, so Ini_Data or the properties must be set first, and
''' StatusLabel and both grids must be assigned before the methods that use them run.
''' </summary>
Public Class SaleReport_Exw_CF_Sample_All
    ''' <summary>
    ''' Backing field of Bu. Its ID restricts sales and invoices to the unit, its Company.ID
    ''' restricts payments and the Until invoice totals, and its CC name is written into the detail
    ''' tables by Get_CF_CC. It has no default, so it must be set before any query is built.
    ''' </summary>
    Private iBu As ERP.Bu
    ''' <summary>
    ''' Facility currently being computed. Only the loop in Exe_Real_Time_Stat_Sale assigns it. The
    ''' private SQL_ builders and Get_Pro_Ps_List read it, while the public detail methods and the
    ''' Until builders take a parameter of the same name that hides this field.
    ''' </summary>
    Private CF_ID As Integer

    ''' <summary>
    ''' Detail grid that each ShowDetail_ method rebinds; it must be assigned before fgMR_EnterCell
    ''' or ShowDetail runs.
    ''' </summary>
    Private dgvRDetail As DataGridView
    ''' <summary>
    ''' Report grid, also exposed as fgReport. The header, subtotal, merge and check code looks
    ''' columns up by the names the report table carries, such as 客户, 项目, 版本 and 结算上月结余, and expects
    ''' them to exist.
    ''' </summary>
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Stop request for CheckReportWithDetailSum. That method clears it on entry and tests it
    ''' before each row. Because the loop calls Application.DoEvents, a UI handler can run
    ''' CheckReportWithDetailSum_Stop mid-run, and the loop then ends before the next row.
    ''' </summary>
    Private CheckDetailStop As Boolean = False

    ''' <summary>
    ''' Progress text target for the facility loop and the sum check. Those methods write to it
    ''' without a Nothing test, so it has to be assigned first.
    ''' </summary>
    Private _StatusLabel As ToolStripStatusLabel

    Private lbl As C1.Win.C1Ribbon.RibbonLabel

    Public Property StatusLabel As ToolStripStatusLabel
        Get
            Return _StatusLabel
        End Get
        Set(value As ToolStripStatusLabel)
            _StatusLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Whether Exe_SubTotal_ByProgram adds level-0 total rows grouped on 客户; on by default.
    ''' </summary>
    Private _SubTotal_CF As Boolean = True
    ''' <summary>
    ''' Whether Exe_SubTotal_ByProgram adds level-1 rows grouped on 项目 and copies CF_ID onto them;
    ''' on by default.
    ''' </summary>
    Private _SubTotal_Program As Boolean = True
    ''' <summary>
    ''' Report year and month, initialised from today when the object is built. Ini_Data and
    ''' Exe_Real_Time_Stat_Sale overwrite them. Get_SD, Get_ED and the year-to-date builders, which
    ''' start at January 1 of Ye, read them.
    ''' </summary>
    Private Ye As Integer = Year(Today)
    Private Mo As Integer = Month(Today)

    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property

    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property

    Public Property DgvDetail() As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal value As DataGridView)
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
    ''' Sets the unit and period without touching CF_ID or the grids; the queries read Bu, which has
    ''' no default.
    ''' </summary>
    Public Sub Ini_Data(_B As ERP.Bu, _Ye As Integer, _Mo As Integer)
        Bu = _B
        Ye = _Ye
        Mo = _Mo
    End Sub

    ''' <summary>
    ''' Sets both subtotal flags in one call; they take effect on the next Exe_SubTotal_ByProgram or
    ''' Exe_Refresh_SubTotal.
    ''' </summary>
    Public Sub Ini_SubTotal(_CF As Boolean, _Pm As Boolean)
        SubTotal_CF = _CF
        SubTotal_Program = _Pm
    End Sub

    ''' <summary>
    ''' Builds the report table for the unit and month. The facility list comes from one query. A
    ''' single SaleReport_Exw_CF_Sample instance is then re-initialised per facility, and its table
    ''' is appended in facility order. Cal_All_Cols is passed through unchanged. With no facility
    ''' rows the loop never runs, and the function returns Nothing after clearing the status text.
    ''' </summary>
    Public Function Exe_Real_Time_Stat_Sale(_Ye As Integer, _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye
        Mo = _Mo

        Dim Obj As New SaleReport_Exw_CF_Sample
        ' Distinct customer and facility pairs that have deliveries in this unit with Mass 0.
        ' Ordering by Customer_ID and then CF_ID keeps one customer's facilities adjacent in the
        ' result. The 客户 subtotals and merges need that, because they group runs of equal adjacent
        ' values.
        Dim C As DataTable = DataControl.DC.GetTable("Select Distinct CF.Customer_ID,AD.CF_ID From Account_Delivery As AD " _
                                  & " Inner Join Customer_Facility As CF On AD.CF_ID=CF.CF_ID " _
                                  & " Where AD.Bu_ID=" & Bu.ID & " And AD.Mass=0 " _
                                  & " Order By CF.Customer_ID, AD.CF_ID ")
        Dim dtStat As DataTable = Nothing
        For i As Integer = 0 To C.Rows.Count - 1
            ' Progress is 1-based: with 12 facilities, the third pass shows 查询中... 3/12. DoEvents
            ' lets the label repaint and keeps the window responsive between queries.
            StatusLabel.Text = "查询中... " & (i + 1) & "/" & C.Rows.Count
            Application.DoEvents()
            ' Sets the shared field as well. After the loop it still holds the last facility for
            ' any SQL_ builder called later on this instance.
            CF_ID = C.Rows(i).Item("CF_ID")
            Obj.Ini_Data(Bu, CF_ID, Ye, Mo)
            Dim dt As DataTable = Obj.Exe_Real_Time_Stat_Sale(Ye, Mo, Cal_All_Cols)
            ' The first facility's table becomes the result, so its columns define the schema into
            ' which AppendTable adds the later tables.
            If i = 0 Then
                dtStat = dt
            Else
                DataControl.DC.AppendTable(dtStat, dt)
            End If
        Next
        '----------
        StatusLabel.Text = ""
        Application.DoEvents()
        Return dtStat
    End Function

    ''' <summary>
    ''' Blanks the price and amount columns of one report row when Cal_All_Col is False; with True
    ''' the row is left alone. The row must have all seven columns named here, since the DataRow
    ''' indexer throws ArgumentException for a missing column.
    ''' </summary>
    Public Shared Sub Block_Price_Cols(dr As DataRow, Optional Cal_All_Col As Boolean = True)
        If Cal_All_Col = False Then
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
    ''' Current tax-inclusive batch price for the facility, program and product key, or 0 when
    ''' Find_In_Table finds no value. MarkObsoletePrice treats a result of 0.001 or less as having
    ''' no current price.
    ''' </summary>
    Private Function Get_PS_Price(dtPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Return DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", CF_ID, Program_ID, PS_ID, "批量含税价"), 0)
    End Function

    ''' <summary>
    ''' Tax-inclusive batch price with a fallback. A value within 0.0001 of zero in the current
    ''' table counts as missing, and the expired price table is searched instead. Example: current 0
    ''' and old 11.3 give 11.3; both missing give 0. A real zero price in dtPrice is therefore
    ''' replaced by an old price when one exists.
    ''' </summary>
    Private Function Get_PS_Price(dtPrice As DataTable, dtOldPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Dim Price_Plus_Tax As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", CF_ID, Program_ID, PS_ID, "批量含税价"), 0)
        If Math.Abs(Price_Plus_Tax) < 0.0001 Then
            Price_Plus_Tax = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", CF_ID, Program_ID, PS_ID, "批量含税价"), 0)
        End If
        Return Price_Plus_Tax
    End Function

    ''' <summary>
    ''' Same lookup and fallback as the tax-inclusive overload, reading the 批量不含税价 column that
    ''' SQL_Get_Price and SQL_Get_OldPrice derive from Price and TaxRate.
    ''' </summary>
    Private Function Get_PS_Price_NoTax(dtPrice As DataTable, dtOldPrice As DataTable, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As Decimal
        Dim Price As Decimal = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", CF_ID, Program_ID, PS_ID, "批量不含税价"), 0)
        If Math.Abs(Price) < 0.0001 Then
            Price = DataControl.DC.Isnull(DataControl.DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", CF_ID, Program_ID, PS_ID, "批量不含税价"), 0)
        End If
        Return Price
    End Function

    ''' <summary>
    ''' Values the facility's not-yet-invoiced quantities at the tax-inclusive batch price. Each row
    ''' of dtNotInvoice with this CF_ID adds Qty times Get_PS_Price; a row whose price is missing
    ''' from both tables adds 0. Example: 10 at 2.5 plus 4 at 1.25 gives 30.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(CF_ID As Integer, dtNotInvoice As DataTable, dtPrice As DataTable, dtOldPrice As DataTable) As Decimal
        Dim dr() As DataRow = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim Total As Decimal = 0
        For i As Integer = 0 To dr.Length - 1
            Dim Program_ID As Long = dr(i).Item("Program_ID")
            Dim PS_ID As Long = dr(i).Item("PS_ID")
            Dim Price_Plus_Tax As Decimal = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
            Dim Cur_Value As Decimal = dr(i).Item("Qty") * Price_Plus_Tax

            Total = Total + Cur_Value
        Next
        ' The .## pattern rounds to at most two decimals, and CDec reads the text back with its
        ' group separators: 1234.567 becomes "1,234.57" and then 1234.57.
        Return CDec(Format(Total, "###,###,###,###,###,##0.##"))
    End Function

    ''' <summary>
    ''' Distinct CF_IDs from the given tables, each of which needs a CF_ID column; Contains makes
    ''' the gathering quadratic in the number of IDs. The list is then replaced by a
    ''' Customer_Facility query, so it comes back ordered by customer and facility. An ID with no
    ''' Customer_Facility row drops out.
    ''' </summary>
    Private Function GetCFList(ParamArray dt() As DataTable) As List(Of Long)
        Dim List As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim tb As DataTable = dt(i)
            For j As Integer = 0 To tb.Rows.Count - 1
                Dim CF As Integer = tb.Rows(j).Item("CF_ID")
                If List.Contains(CF) = False Then
                    List.Add(CF)
                End If
            Next
        Next
        '-------------------------------
        List = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DataControl.DC.SQL_Get_List_For_In(List) _
                                                & " Order By Customer_ID,CF_ID "), "CF_ID")

        Return List
    End Function

    ''' <summary>
    ''' Distinct Program_IDs across the tables in first-seen order, with no database reordering; the
    ''' tables need a Program_ID column.
    ''' </summary>
    Private Function GetProgramList(ParamArray dt() As DataTable) As List(Of Long)
        Dim List As New List(Of Long)
        For i As Integer = 0 To dt.Length - 1
            Dim tb As DataTable = dt(i)
            For j As Integer = 0 To tb.Rows.Count - 1
                Dim Pro As Integer = tb.Rows(j).Item("Program_ID")
                If List.Contains(Pro) = False Then
                    List.Add(Pro)
                End If
            Next
        Next
        Return List
    End Function

    ''' <summary>
    ''' Distinct PS_IDs across the tables in first-seen order. Unlike GetCF_PSList, it does not
    ''' filter by facility or reorder.
    ''' </summary>
    Private Function GetPSList(ParamArray dt() As DataTable) As List(Of Long)
        Dim List As New List(Of Long)

        For i As Integer = 0 To dt.Length - 1
            Dim tb As DataTable = dt(i)
            For j As Integer = 0 To tb.Rows.Count - 1
                Dim PS As Integer = tb.Rows(j).Item("PS_ID")
                If List.Contains(PS) = False Then
                    List.Add(PS)
                End If
            Next
        Next
        Return List
    End Function

    ''' <summary>
    ''' PS_IDs that occur for one facility in the given tables, reordered to the facility's program
    ''' layout: Cu_PM.CF_PM_NO, then Program_ID, then Pm_PD.No. The left joins return a product once
    ''' for each program it belongs to, so a PS_ID can come back several times; Distinct removes
    ''' those repeats. A PS_ID whose PS_Version row has no Product match drops out through the inner
    ''' join.
    ''' </summary>
    Private Function GetCF_PSList(CF_ID As Integer, ParamArray dt() As DataTable) As List(Of Long)
        Dim List As New List(Of Long)

        For i As Integer = 0 To dt.Length - 1
            Dim tb As DataTable = dt(i)
            Dim dr() As DataRow = tb.Select("CF_ID=" & CF_ID)
            For j As Integer = 0 To dr.Length - 1
                Dim PS As Integer = dr(j).Item("PS_ID")
                If List.Contains(PS) = False Then
                    List.Add(PS)
                End If
            Next
        Next
        '-----------
        List = DataControl.DC.Column_To_ListOfLong(DataControl.DC.GetTable("Select PS_Version.PS_ID From PS_Version " _
            & " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " _
            & " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " _
            & " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID _
            & " Where PS_Version.PS_ID In " & DataControl.DC.SQL_Get_List_For_In(List) _
            & " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No "), "PS_ID").Distinct().ToList()

        Return List
    End Function


    ''' <summary>
    ''' Distinct PS_IDs for one program. The facility comes from the CF_ID field rather than a
    ''' parameter, so this reads whichever facility Exe_Real_Time_Stat_Sale set last.
    ''' </summary>
    Private Function Get_Pro_Ps_List(Pro As Long, ParamArray dt() As DataTable) As List(Of Long)
        Dim List As New List(Of Long)

        For i As Integer = 0 To dt.Length - 1
            Dim tb As DataTable = dt(i)
            Dim dr() As DataRow = tb.Select("CF_ID=" & CF_ID & " And Program_ID=" & Pro)
            For j As Integer = 0 To dr.Length - 1
                Dim PS As Integer = dr(j).Item("PS_ID")
                If List.Contains(PS) = False Then
                    List.Add(PS)
                End If
            Next
        Next
        Return List
    End Function

    ''' <summary>
    ''' First day of the report month; with Get_ED it forms the half-open window [SD, ED) that the
    ''' monthly queries use.
    ''' </summary>
    Private Function Get_SD() As Date
        Return New Date(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' Same as Get_SD for an explicit year and month, leaving the Ye and Mo fields untouched.
    ''' </summary>
    Private Function Get_SD(Ye As Integer, Mo As Integer) As Date
        Return New Date(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' First day of the following month, used as an exclusive upper bound so that times on the
    ''' month's last day still fall inside. For Mo = 12, DateAdd rolls into January of Ye + 1.
    ''' </summary>
    Private Function Get_ED() As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Same as Get_ED for an explicit year and month, leaving the fields untouched.
    ''' </summary>
    Private Function Get_ED(Ye As Integer, Mo As Integer) As Date
        Dim ED As Date = New Date(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Monthly shipped quantity for the CF_ID field, per program and product. Each S_Qty is
    ''' multiplied by Ac_IO before summing: lines of 100 with Ac_IO 1 and 20 with Ac_IO -1 net to
    ''' 80. CF_ID is written in as a constant column, so the result is keyed like the invoice
    ''' queries. Only lines with titles 2302 or 2350, a positive PS_ID and a delivery whose Mass is
    ''' 0 count.
    ''' </summary>
    Private Function SQL_Sale()
        Dim SQL1 As String = _
            " Select " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL1 = SQL1 & " Sum(Ac_IO*S_Qty) As Qty "
        SQL1 = SQL1 & " " _
            & " From Sale_Value "
        SQL1 = SQL1 _
            & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL1 = SQL1 & " Where Sale_Value.Bu_ID=" & Bu.ID _
            & " And Sale_Value.CF_ID= " & CF_ID _
            & " And S_Date>='" & Get_SD() _
            & "' And S_Date< '" & Get_ED() & "'"
        SQL1 = SQL1 & " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL1 = SQL1 & " Group By Sale_Value.Program_ID,Sale_Value.PS_ID " & vbNewLine
        Return SQL1
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Sale. The window runs from January 1 of Ye up to Get_ED, so it
    ''' includes the report month; the other filters match.
    ''' </summary>
    Private Function SQL_Sale_Accu()
        Dim SQL1 As String
        Dim SD As Date = New Date(Ye, 1, 1)

        SQL1 = " Select " & CF_ID & " As CF_ID,Program_ID, PS_ID,"
        SQL1 = SQL1 & " Sum(Ac_IO*S_Qty) As Qty "
        SQL1 = SQL1 & " " _
            & " From Sale_Value "
        SQL1 = SQL1 _
            & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL1 = SQL1 & " Where  Sale_Value.Bu_ID=" & Bu.ID _
            & " And Sale_Value.CF_ID= " & CF_ID _
            & " And S_Date>='" & SD _
            & "' And S_Date< '" & Get_ED() & "'"
        SQL1 = SQL1 & " And Sale_Value.Ac_Title_ID In (2302,2350)  And Sale_Value.PS_ID>0 "
        SQL1 = SQL1 & " Group By  Program_ID,PS_ID " & vbNewLine
        Return SQL1
    End Function

    ''' <summary>
    ''' Quantity invoiced in the month for the CF_ID field, per program and product, chosen by
    ''' invoice date rather than sale date. Invoices of CI_Type 4 are left out. Having drops groups
    ''' that net to zero, so a +5 and a -5 link for the same product yield no row.
    ''' </summary>
    Private Function SQL_Invoiced_Qty()
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "Sum(SV_CII.Qty) As InvoicedQty "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "

        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL = SQL & " Having Sum(SV_CII.Qty)<>0  "
        Return SQL
    End Function

    ''' <summary>
    ''' Tax-inclusive invoiced value in the month, split by the title of the linked sale line into
    ''' three CASE columns. Each line's value is Qty × (1 + TaxRate) × Price, with a null TaxRate
    ''' read as 0: 10 at 2 with 0.13 gives 22.6. No title filter applies here, so lines outside the
    ''' three title sets still count in InvoicedValueTotal, which sums the stored SV_CII.Money
    ''' rather than recomputing the product.
    ''' </summary>
    Private Function SQL_Invoiced_Value()
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price  Else 0 End) As InvoicedValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        SQL = SQL & "   Sum(SV_CII.Money) As InvoicedValueTotal "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Invoiced_Qty, from January 1 of Ye to Get_ED, with the same title,
    ''' type and zero-sum rules.
    ''' </summary>
    Private Function SQL_Invoiced_Qty_Accu() As String
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,  Sale_Value.Program_ID, Sale_Value.PS_ID,"
        SQL = SQL & " Sum(SV_CII.Qty) As InvoicedQty "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & SD _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "

        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        SQL = SQL & " Having Sum(SV_CII.Qty)<>0 "
        Return SQL
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Invoiced_Value. Here InvoicedValueTotal is recomputed from Qty,
    ''' TaxRate and Price rather than read from SV_CII.Money.
    ''' </summary>
    Private Function SQL_Invoiced_Value_Accu()
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select "
        SQL = SQL & " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        SQL = SQL & "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        SQL = SQL & "   Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As InvoicedValueTotal "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & Bu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" & SD _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Uninvoiced quantity per program and product for the CF_ID field as of the end of month Y/M.
    ''' The first query nets the shipped quantity from the fixed start date up to ED. The second
    ''' sums what invoices dated before ED have invoiced on those same sale lines. Sale lines dated
    ''' before the later cutoff with S_Invoice = 0 are excluded on both sides, so they never count
    ''' as open. Unlike SQL_Sale, no Bu_ID filter applies.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(Y As Integer, M As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim SQL As String = "Select "
        SQL = SQL & "Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty "
        SQL = SQL & " From Sale_Value "
        SQL = SQL & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Sale_Value.CF_ID=" & CF_ID
        SQL = SQL & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL = SQL & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Sale_Value.PS_ID>0 "
        SQL = SQL & " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        Dim SQL_Invoiced As String = " Select "
        SQL_Invoiced = SQL_Invoiced & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Invoiced = SQL_Invoiced & " From Sale_Value "
        SQL_Invoiced = SQL_Invoiced & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Invoiced = SQL_Invoiced & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Invoiced = SQL_Invoiced & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Invoiced = SQL_Invoiced & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Invoiced = SQL_Invoiced & " Where Sale_Value.CF_ID=" & CF_ID
        SQL_Invoiced = SQL_Invoiced & " And S_Date>='2014-1-1' And Sale_Value.S_Date <'" & ED & "' "
        SQL_Invoiced = SQL_Invoiced & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Invoiced = SQL_Invoiced & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Invoiced = SQL_Invoiced & " And Sale_Value.PS_ID>0 "
        SQL_Invoiced = SQL_Invoiced & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Invoiced = SQL_Invoiced & " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        ' The left join keeps products with nothing invoiced, whose open quantity is then the full
        ' SV_Qty. Example: shipped 100 and invoiced 60 gives 40; shipped 100 and invoiced 100
        ' gives 0, and the Where drops that row.
        Dim SQL_JOIN As String = "Select SV.Cf_ID,Sv.Program_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty "
        SQL_JOIN = SQL_JOIN & " From (" & SQL & ") As SV "
        SQL_JOIN = SQL_JOIN & " Left Join (" & SQL_Invoiced & ") As Invoiced "
        SQL_JOIN = SQL_JOIN & " On SV.CF_ID=Invoiced.CF_ID And Sv.Program_ID = Invoiced.Program_ID  And Sv.PS_ID = Invoiced.PS_ID  "
        SQL_JOIN = SQL_JOIN & " Where Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0)<>0 "
        Return SQL_JOIN
    End Function

    ''' <summary>
    ''' Batch and sample prices in force on the first of the report month, from cu_pr and its
    ''' history table; a price is in force when EffectiveDate &lt;= SD &lt; ExpireDate. The net
    ''' columns take Price as net when ContractPriceIncludeTax is 0 and otherwise divide it by 1 +
    ''' TaxRate: 113 at a rate of 0.13 gives 100. Rows with neither a batch nor a sample
    ''' tax-inclusive price are left out.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim SQL As String = "Select CU_PR.CF_ID,Cu_Pr.Program_ID, Cu_PR.PS_ID,"
        SQL = SQL & "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, "
        SQL = SQL & "PricePlusTax As 批量含税价, "
        SQL = SQL & "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, "
        SQL = SQL & "SamplePricePlusTax As 样品含税价 "
        SQL = SQL & "From cu_pr "
        SQL = SQL & "  Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate" _
            & " And '" & Get_SD() & "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) " _
            & ""
        Dim SQL_His As String = "Select CF_ID, Program_ID, PS_ID,"
        SQL_His = SQL_His & "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, "
        SQL_His = SQL_His & "PricePlusTax As 批量含税价, "
        SQL_His = SQL_His & "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, "
        SQL_His = SQL_His & "SamplePricePlusTax As 样品含税价 "
        SQL_His = SQL_His & "From cu_pr_his "
        SQL_His = SQL_His & "  Where '" & Get_SD() & "' >= EffectiveDate" _
            & " And '" & Get_SD() & "' < ExpireDate " _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) " _
            & ""

        ' Union All keeps duplicates, so a key with a row in both cu_pr and cu_pr_his appears
        ' twice in the price table.
        Return SQL & " union all " & SQL_His

    End Function

    ''' <summary>
    ''' Prices in cu_pr that had already expired by the first of the report month (ExpireDate &lt;=
    ''' SD). Get_PS_Price and Get_PS_Price_NoTax search this table only when the current price is
    ''' zero or missing. No ordering is applied among several expired rows of one key.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim SQL As String = "Select CU_PR.CF_ID, Cu_Pr.Program_ID, Cu_PR.PS_ID,"
        SQL = SQL & "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, "
        SQL = SQL & "PricePlusTax As 批量含税价, "
        SQL = SQL & "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, "
        SQL = SQL & "SamplePricePlusTax As 样品含税价 "
        SQL = SQL & "From cu_pr "
        SQL = SQL & "  Where  '" & Get_SD() & "' >= ExpireDate" _
            & " And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) " _
            & ""
        Return SQL

    End Function

    ''' <summary>
    ''' PS_ID and BBP pairs from Product_BBP for the company whose ID ERP.ERP_SHB.SHB supplies,
    ''' independent of Bu.
    ''' </summary>
    Private Function SQL_Get_Price_BBP() As String
        Dim SQL As String = "Select PS_ID, BBP From Product_BBP "
        SQL = SQL & "Where Company_ID=" & ERP.ERP_SHB.SHB.ID
        Return SQL
    End Function

    ''' <summary>
    ''' Receivable balance for the CF_ID field before the report month: everything invoiced before
    ''' SD minus everything paid before SD. The full outer join keeps a facility that has only
    ''' invoices or only payments, reading the missing side as 0. Invoiced 5000 and paid 3200 gives
    ''' 1800; paid 200 with no invoices gives -200.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim SQL As String
        Dim SD As Date = Get_SD()
        Dim SQL_Invoiced As String = SQL_Invoiced_Until(CF_ID, SD)
        Dim SQL_Paid As String = SQL_Pay_Until(CF_ID, SD)
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " _
            & "(" & SQL_Invoiced & ") As IV " _
            & " Full Outer Join (" & SQL_Paid & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Same balance at the end of the report month, with Get_ED as the cutoff.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim SQL As String
        Dim CF As Integer = CF_ID
        Dim ED As Date = Get_ED()
        Dim SQL_Invoiced As String = SQL_Invoiced_Until(CF_ID, ED)
        Dim SQL_Paid As String = SQL_Pay_Until(CF_ID, ED)
        SQL = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " _
            & "(" & SQL_Invoiced & ") As IV " _
            & " Full Outer Join (" & SQL_Paid & ") As P On IV.CF_ID=P.CF_ID "
        Return SQL
    End Function

    ''' <summary>
    ''' Payments received in the month for the CF_ID field, split into Cash (Is_Acceptance null or
    ''' 0) and Acceptance (1). The inner query keeps only the payment-invoice pairs whose invoice
    ''' reaches, through CII, SV_CII and Sale_Value, a delivery with Mass 0. Distinct matters here:
    ''' an invoice with three lines would otherwise match three times, and a 900 allocation would
    ''' count as 2700.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim CF As String = CF_ID
        Dim SQL_CP_ID As String = ""
        SQL_CP_ID = SQL_CP_ID & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " From Cu_Pay "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_CP_ID = SQL_CP_ID & " Where Cu_Pay.Company_ID=" & iBu.Company.ID _
            & " And Cu_Pay.CF_ID In (" & CF & ") And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "

        Dim SQL_P As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL_P = SQL_P & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL_P = SQL_P & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL_P = SQL_P & " From Cu_Pay "
        SQL_P = SQL_P & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_P = SQL_P & " Inner Join (" & SQL_CP_ID & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_P = SQL_P & " Where Company_ID=" & iBu.Company.ID _
            & " And CF_ID In (" & CF & ") And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_P = SQL_P & " Group By CF_ID "
        Return SQL_P
    End Function

    ''' <summary>
    ''' Tax-inclusive value invoiced to one facility before ED, summed over the linked sale lines
    ''' whose delivery has Mass 0. It filters by company rather than business unit and applies no
    ''' title or CI_Type filter.
    ''' </summary>
    Private Function SQL_Invoiced_Until(CF_ID As Integer, ED As Date) As String
        Dim SQL_IV As String = "Select Cu_Invoice.CF_ID, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As Invoice From Cu_Invoice "
        SQL_IV = SQL_IV & " Inner Join CII On CII.CI_ID = Cu_Invoice.CI_ID "
        SQL_IV = SQL_IV & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_IV = SQL_IV & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_IV = SQL_IV & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_IV = SQL_IV & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID _
            & " And CI_Date<'" & ED & "' "
        SQL_IV = SQL_IV & " And Cu_Invoice.CF_ID=" & CF_ID

        SQL_IV = SQL_IV & " Group By Cu_Invoice.CF_ID "
        Return SQL_IV
    End Function

    ''' <summary>
    ''' Per-invoice form of SQL_Invoiced_Until, keyed by CI_ID, for the unpaid-invoice detail lists.
    ''' </summary>
    Private Function SQL_Invoiced_CI_Until(CF_ID As Integer, ED As Date) As String
        Dim SQL_IV As String = "Select Cu_Invoice.CI_ID, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As Invoice From Cu_Invoice "
        SQL_IV = SQL_IV & " Inner Join CII On CII.CI_ID = Cu_Invoice.CI_ID "
        SQL_IV = SQL_IV & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_IV = SQL_IV & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_IV = SQL_IV & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_IV = SQL_IV & " Where Cu_Invoice.Company_ID=" & iBu.Company.ID _
            & " And CI_Date<'" & ED & "' "
        SQL_IV = SQL_IV & " And Cu_Invoice.CF_ID=" & CF_ID

        SQL_IV = SQL_IV & " Group By Cu_Invoice.CI_ID "
        Return SQL_IV
    End Function

    ''' <summary>
    ''' Payments for one facility dated before ED. It uses the same Distinct pair subquery and
    ''' Cash/Acceptance split as SQL_Pay but has no lower date bound.
    ''' </summary>
    Private Function SQL_Pay_Until(CF_ID As Integer, ED As Date) As String
        Dim CF As String = CF_ID
        Dim SQL_CP_ID As String = ""
        SQL_CP_ID = SQL_CP_ID & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " From Cu_Pay "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_CP_ID = SQL_CP_ID & " Where Cu_Pay.Company_ID=" & iBu.Company.ID _
            & " And Cu_Pay.CF_ID In (" & CF & ")" _
            & " And Pay_Date<'" & ED & "' "

        Dim SQL_Pay As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL_CP_ID & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID _
            & " And CF_ID In (" & CF & ")" _
            & " And Pay_Date<'" & ED & "' "
        SQL_Pay = SQL_Pay & " Group By CF_ID "
        Return SQL_Pay
    End Function

    ''' <summary>
    ''' Per-invoice form of SQL_Pay_Until, grouped by the CI_ID of the pair subquery, so that
    ''' GetDetail_NotPay and GetDetail_NotPayLM can subtract payments invoice by invoice.
    ''' </summary>
    Private Function SQL_Pay_CI_Until(CF_ID As Integer, ED As Date) As String
        Dim CF As String = CF_ID
        Dim SQL_CP_ID As String = ""
        SQL_CP_ID = SQL_CP_ID & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " From Cu_Pay "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_CP_ID = SQL_CP_ID & " Where Cu_Pay.Company_ID=" & iBu.Company.ID _
            & " And Cu_Pay.CF_ID In (" & CF & ")" _
            & " And Pay_Date<'" & ED & "' "

        Dim SQL_Pay As String = "Select P_I.CI_ID, Sum(CPI.PI_Money) As Pay, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL_CP_ID & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID _
            & " And CF_ID In (" & CF & ")" _
            & " And Pay_Date<'" & ED & "' "
        SQL_Pay = SQL_Pay & " Group By P_I.CI_ID "
        Return SQL_Pay
    End Function

    ''' <summary>
    ''' Year-to-date payments for the CF_ID field, from January 1 of Ye up to Get_ED, built like
    ''' SQL_Pay.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim CF As String = CF_ID
        Dim SQL_CP_ID As String = ""
        SQL_CP_ID = SQL_CP_ID & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " From Cu_Pay "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_CP_ID = SQL_CP_ID & " Where Cu_Pay.Company_ID=" & iBu.Company.ID _
            & " And Cu_Pay.CF_ID In (" & CF & ") And Pay_Date>='" & SD _
            & "' And Pay_Date<'" & Get_ED() & "' "

        Dim SQL_Pay As String = "Select CF_ID, Sum(CPI.PI_Money) As Pay, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=0 Then CPI.PI_Money Else 0 End) As Cash, "
        SQL_Pay = SQL_Pay & " Sum(Case When isnull(Is_Acceptance,0)=1 Then CPI.PI_Money Else 0 End) As Acceptance "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL_CP_ID & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID _
            & " And CF_ID In (" & CF & ") And Pay_Date>='" & SD _
            & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & " Group By CF_ID "
        Return SQL_Pay
    End Function

    ''' <summary>
    ''' Calls a public instance method found by name, ignoring case, with CF_ID and PS_ID as its two
    ''' arguments in that order. GetMethod returns Nothing for an unknown name, so Invoke then
    ''' throws NullReferenceException. An overloaded name throws AmbiguousMatchException, and a
    ''' method that does not take exactly two Integer-compatible arguments throws at Invoke.
    ''' </summary>
    Public Sub ShowDetail(ShowDetailSubName As String, CF_ID As Integer, PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub

    ''' <summary>
    ''' Drill-down for the current grid cell. It returns early for column 0, which Exe_Format_Data
    ''' fills with row numbers, and for fixed header rows, an unbound grid and a row index past the
    ''' end. A detail is shown only when the row has a non-zero CF_ID and PS_ID; subtotal rows get
    ''' no PS_ID from Exe_SubTotal_ByProgram. Otherwise the previous detail stays visible.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        If (fgMR IsNot Nothing) Then
            If fgMR.Col <= 0 Or fgMR.Row < fgMR.Rows.Fixed Then Exit Sub
            If (fgMR.DataSource IsNot Nothing) Then
                If fgMR.Rows.Count <= fgMR.Row Then Exit Sub
                Dim CF_ID As Integer, Program_ID As Integer, PS_ID As Integer
                If fgMR.Cols.Contains("CF_ID") AndAlso Not IsDBNull(fgMR.Item(fgMR.Row, "CF_ID")) AndAlso fgMR.Item(fgMR.Row, "CF_ID") <> 0 Then
                    If Not IsDBNull(fgMR.Item(fgMR.Row, "PS_ID")) AndAlso fgMR.Item(fgMR.Row, "PS_ID") <> 0 Then
                        CF_ID = fgMR.Item(fgMR.Row, "CF_ID")
                        Program_ID = fgMR.Item(fgMR.Row, "Program_ID")
                        PS_ID = fgMR.Item(fgMR.Row, "PS_ID")
                        ' The column name picks the detail. Product-level columns pass all three
                        ' IDs, program-level columns pass CF_ID and Program_ID, and facility-level
                        ' columns pass only CF_ID, matching the keys CheckReportWithDetailSum uses
                        ' for the same columns. 结算数量 and 金额 both open the invoice lines of
                        ' GetDetail_InvoicedQty. Any other column clears the detail grid.
                        Select Case fgMR.Cols(fgMR.Col).Name
                            Case "结算上月结余"
                                ShowDetail_NotInvoicedLm(CF_ID, Program_ID, PS_ID)
                            Case "结算本月入库"
                                ShowDetail_Sale(CF_ID, Program_ID, PS_ID)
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

                            Case Else
                                dgvRDetail.DataSource = Nothing
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing DataSource before rebinding makes the grid drop the previous table's columns, since
    ''' each detail query returns a different column set. 事业部 and 客户, the constant columns from
    ''' Get_CF_CC, are hidden after formatting.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_NotInvoicedLM(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Open sale lines as of the end of the month before the report month, with the report-month
    ''' invoices that reduced them. The previous year and month come from GetLM_Ye and GetLM_Mo
    ''' applied to the first of the report month. CheckSum compares the 未开票数 sum with 结算上月结余.
    ''' </summary>
    Public Function GetDetail_NotInvoicedLM(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String
        Dim Ye_LM As Integer = DataControl.DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim Mo_LM As Integer = DataControl.DC.GetLM_Mo(New Date(Ye, Mo, 1))
        SQL = SQL_Not_Invoiced_Qty_Detail_LM(Ye_LM, Mo_LM, CF_ID, Program_ID, PS_ID)
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Sale lines of one facility, program and product that were shipped before the end of month
    ''' Y/M and not fully invoiced by then. Each comes with the invoices dated in the month after
    ''' Y/M that touch it. Called with the month before the report month, that following month is
    ''' the report month itself, so the extra columns show how last month's balance was invoiced
    ''' this month.
    ''' </summary>
    Public Function SQL_Not_Invoiced_Qty_Detail_LM(Y As Integer, M As Integer, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)
        Dim Ye_NM As Integer = DataControl.DC.GetNM_Ye(Y, M)
        Dim Mo_NM As Integer = DataControl.DC.GetNM_Mo(Y, M)
        Dim SD_NM As Date = Get_SD(Ye_NM, Mo_NM)
        Dim ED_NM As Date = Get_ED(Ye_NM, Mo_NM)

        Dim SQL_Inv_Q As String = "Select "
        SQL_Inv_Q = SQL_Inv_Q & " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        SQL_Inv_Q = SQL_Inv_Q & " From Cu_Invoice "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass =0 "
        SQL_Inv_Q = SQL_Inv_Q & " Where "
        ' The invoice window is the month after Y/M, not Y/M itself.
        SQL_Inv_Q = SQL_Inv_Q & " Cu_Invoice.CI_Date> = '" & SD_NM _
            & "' And Cu_Invoice.CI_Date< '" & ED_NM & "' "
        ' The product filter is on the invoice line's PS_ID, so the invoice list matches what was
        ' invoiced rather than the sale line's product.
        SQL_Inv_Q = SQL_Inv_Q & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL_Inv_Q = SQL_Inv_Q & " And Not Cu_Invoice.CI_Type=4 "

        Dim SQL_CI_No As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' FOR XML PATH joins the invoice numbers of one sale row, each with a leading comma, and
        ' STUFF removes the first character: ",A1,A2" becomes "A1,A2". XML special characters in
        ' CI_No come back entity-encoded, for example & as &amp;.
        SQL_CI_No = SQL_CI_No & "stuff((Select ',' + CI_No From (" & SQL_Inv_Q & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'')" _
                    & " From (" & SQL_Inv_Q & ") As a "
        SQL_CI_No = SQL_CI_No & " Group By a.SV_ID "

        ' Quantity invoiced per sale line by invoices dated before ED, limited to the same
        ' facility, program and product as the main query, so the subtraction below lines up line
        ' by line.
        Dim SQL_Inv As String = " Select "
        SQL_Inv = SQL_Inv & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Inv = SQL_Inv & " From Sale_Value "
        SQL_Inv = SQL_Inv & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv = SQL_Inv & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Inv = SQL_Inv & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv = SQL_Inv & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Inv = SQL_Inv & " Where "
        SQL_Inv = SQL_Inv & " Sale_Value.S_Date <'" & ED & "' "
        SQL_Inv = SQL_Inv & " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Inv = SQL_Inv & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Inv = SQL_Inv & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Inv = SQL_Inv & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Inv = SQL_Inv & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Inv = SQL_Inv & " Group By Sale_Value.SV_ID "

        Dim Str_CC_Name As String = Get_CF_CC(CF_ID)
        Dim SQL_Main As String = "Select " & Str_CC_Name & ""
        ' 已开票数 is null for a line with no invoice, and 未开票数 reads that as 0. Example: 原数量 50 with
        ' 已开票数 20 gives 30; 原数量 50 with no invoice gives 50.
        SQL_Main = SQL_Main & " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        SQL_Main = SQL_Main & " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        SQL_Main = SQL_Main & " From Sale_Value "
        SQL_Main = SQL_Main & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        SQL_Main = SQL_Main & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Main = SQL_Main & " Left Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        ' The second left join adds the report-month invoice numbers and quantity. A line with
        ' none gets nulls there but stays listed.
        SQL_Main = SQL_Main & " Left Join (" & SQL_CI_No & ") As n On Sale_Value.SV_ID=n.SV_ID "
        SQL_Main = SQL_Main & " Where "
        SQL_Main = SQL_Main & " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Main = SQL_Main & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Main = SQL_Main & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Main = SQL_Main & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        ' Fully invoiced lines drop out, so the 未开票数 column sums to the open quantity.
        SQL_Main = SQL_Main & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return SQL_Main
    End Function

    ''' <summary>
    ''' Open sale lines of one facility, program and product as of the end of month Y/M. Each is
    ''' listed with the number and date of each invoice linked to it, other than CI_Type 4. SQL_Main
    ''' is built first but only restricts the invoice list to partly invoiced lines. SQL1, the
    ''' returned query, lists the open lines through left joins, so lines with no invoice at all
    ''' also appear.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(Y As Integer, M As Integer, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As String
        Dim SD As Date = Get_SD(Y, M)
        Dim ED As Date = Get_ED(Y, M)

        Dim SQL_Inv As String = " Select "
        SQL_Inv = SQL_Inv & " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        SQL_Inv = SQL_Inv & " From Sale_Value "
        SQL_Inv = SQL_Inv & " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv = SQL_Inv & " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_Inv = SQL_Inv & " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv = SQL_Inv & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Inv = SQL_Inv & " Where "
        SQL_Inv = SQL_Inv & "  S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Inv = SQL_Inv & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Inv = SQL_Inv & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Inv = SQL_Inv & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Inv = SQL_Inv & " And CU_Invoice.CI_Date <'" & ED & "' "
        SQL_Inv = SQL_Inv & " Group By Sale_Value.SV_ID "

        Dim SQL_Main As String = "Select "
        SQL_Main = SQL_Main & " Sale_Value.SV_ID, S_Date As 日期,  Ac_Title.Ac_Title As 科目,"
        SQL_Main = SQL_Main & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL_Main = SQL_Main & " From Sale_Value "
        SQL_Main = SQL_Main & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL_Main = SQL_Main & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' Inner join, so SQL_Main keeps only lines that have at least one invoice dated before ED.
        SQL_Main = SQL_Main & " Inner Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL_Main = SQL_Main & " Where "
        SQL_Main = SQL_Main & " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL_Main = SQL_Main & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL_Main = SQL_Main & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL_Main = SQL_Main & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL_Main = SQL_Main & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        '--------------------结算部分------------------------
        Dim SQL_Inv_Q As String = "Select "
        SQL_Inv_Q = SQL_Inv_Q & " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        SQL_Inv_Q = SQL_Inv_Q & " From Cu_Invoice "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass =0 "
        ' Joining on SQL_Main limits the listed invoices to those lines. SQL_Inv_Q has no date
        ' filter, so invoices dated after ED are listed too.
        SQL_Inv_Q = SQL_Inv_Q & " Inner Join (" & SQL_Main & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        SQL_Inv_Q = SQL_Inv_Q & " Where "
        SQL_Inv_Q = SQL_Inv_Q & "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL_Inv_Q = SQL_Inv_Q & " And Not Cu_Invoice.CI_Type=4 "

        Dim SQL_CI_No As String = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' Each entry is the invoice number, a space and CI_Date in style 111, which is
        ' year/month/day with slashes; STUFF and FOR XML join the entries as in the previous-month
        ' form.
        SQL_CI_No = SQL_CI_No & "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & SQL_Inv_Q & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'')" _
                    & " From (" & SQL_Inv_Q & ") As a "
        SQL_CI_No = SQL_CI_No & " Group By a.SV_ID "


        '----------
        Dim CF_CC As String = Get_CF_CC(CF_ID)

        ' Get_CF_CC ends with a comma, so its fragment sits directly before the first real column.
        Dim SQL1 As String = "Select " & CF_CC & ""
        SQL1 = SQL1 & " Sale_Value.SV_ID, S_Date As 日期, Ac_Title.Ac_Title As 科目,"
        SQL1 = SQL1 & " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        SQL1 = SQL1 & " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        SQL1 = SQL1 & " From Sale_Value "
        SQL1 = SQL1 & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL1 = SQL1 & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        ' Left joins keep lines with no invoice; their 已开票数 and 发票号 are null, and 未开票数 equals 原数量.
        SQL1 = SQL1 & " Left Join (" & SQL_Inv & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        SQL1 = SQL1 & " Left Join (" & SQL_CI_No & ") As n on N.SV_ID=Sale_Value.SV_ID "
        SQL1 = SQL1 & " Where "
        SQL1 = SQL1 & " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        SQL1 = SQL1 & " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        SQL1 = SQL1 & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL1 = SQL1 & " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        SQL1 = SQL1 & " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Return SQL1
    End Function

    ''' <summary>
    ''' Shows GetDetail_Sale in the detail grid, with 数量 formatted to at most two decimals.
    ''' </summary>
    Public Sub ShowDetail_Sale(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_Sale(CF_ID, Program_ID, PS_ID)

        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Individual sale lines behind 结算本月入库: the SQL_Sale filters for one program and product,
    ''' ordered by date. CheckSum compares the sum of the signed 数量 column with that grid value.
    ''' </summary>
    Public Function GetDetail_Sale(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " Sale_Value.S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*S_Qty As 数量 "
        SQL = SQL & "  From Sale_Value "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL = SQL & " Where Sale_Value.Bu_ID=" & Bu.ID _
            & " And Sale_Value.CF_ID= " & CF_ID _
            & " And S_Date>='" & Get_SD() _
            & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL = SQL & " Order By S_Date "
        Return DataControl.DC.GetTable(SQL)
    End Function


    ''' <summary>
    ''' Shows the monthly year-to-date shipment totals of GetDetail_Sale_Accu.
    ''' </summary>
    Public Sub ShowDetail_Sale_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date shipments of one product, one row per month number; CheckSum compares their sum
    ''' with 累计发货数量. Grouping by DatePart(month) is unambiguous because the window starts at January
    ''' 1 of Ye and ends at Get_ED. For Mo = 12 that end is the next January 1, which the &lt;
    ''' comparison keeps out.
    ''' </summary>
    Public Function GetDetail_Sale_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " DatePart(month,S_Date) As 月份, Sum(Sale_Value.Ac_IO*S_Qty) As 数量 "
        SQL = SQL & "  From Sale_Value "
        SQL = SQL & " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where Sale_Value.Bu_ID=" & Bu.ID _
            & " And Sale_Value.CF_ID= " & CF_ID _
            & " And S_Date>='" & SD _
            & "' And S_Date< '" & Get_ED() & "'"
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        SQL = SQL & "Group By DatePart(month,S_Date) "
        SQL = SQL & " Order By DatePart(month,S_Date) "
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Unit prices show up to ten decimals; quantities and amounts show up to two.
    ''' </summary>
    Public Sub ShowDetail_InvoicedQty(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Invoice lines of the report month for one product and program, one row per SV_CII link. 含税单价
    ''' is (1 + TaxRate) × Price, and 含税金额 multiplies it by the linked quantity: 10 at 2 with 0.13
    ''' gives 2.26 and 22.6. CheckSum compares the sums of 开票数量 and 含税金额 with 结算数量 and 金额.
    ''' </summary>
    Public Function GetDetail_InvoicedQty(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " _
        & " SV_CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价,  SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price As 含税金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_Cii On Sv_Cii.CII_ID=Cii.Cii_ID "
        SQL = SQL & " Inner Join Sale_Value as SV On Sv.Sv_ID=Sv_Cii.Sv_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=sv.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        ' The product is matched on the invoice line (CII.PS_ID) and the program on the sale line.
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID & "And SV.Program_ID=" & Program_ID & " And CII.PS_ID=" & PS_ID
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "

        SQL = SQL & " And Sv.Ac_Title_ID In (2302,2350) "
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows the open sale lines at the end of the report month. SV_ID, which is needed only to
    ''' join the invoice list, is hidden along with the constant columns.
    ''' </summary>
    Public Sub ShowDetail_NotInvoiced(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Hide_Columns_Empty(dgvRDetail, "事业部,客户,SV_ID")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户,SV_ID")
    End Sub

    ''' <summary>
    ''' Uses the report month itself, unlike GetDetail_NotInvoicedLM. CheckSum compares its 未开票数 sum
    ''' with 结算本月结余.
    ''' </summary>
    Public Function GetDetail_NotInvoiced(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SQL As String = SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Program_ID, PS_ID)
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows the invoices still unpaid before the report month for one facility.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Unpaid invoices of a facility before the report month. IV gives each invoice's tax-inclusive
    ''' value from its linked sale lines, and P gives what was paid against it before SD. 未支付金额 is
    ''' the difference, with no payment read as 0, and 金额 is the invoice's own CI_MoneyPlusTax.
    ''' Paid-up invoices are not filtered out and show 0, which leaves unchanged the 未支付金额 sum that
    ''' CheckSum_CF compares with 应收款上月结余.
    ''' </summary>
    Public Function GetDetail_NotPayLM(CF_ID As Integer) As DataTable
        Dim SQL As String
        Dim SD As Date = Get_SD()
        Dim SQL_Invoiced As String = SQL_Invoiced_CI_Until(CF_ID, SD)
        Dim SQL_Paid As String = SQL_Pay_CI_Until(CF_ID, SD)


        SQL = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码, " _
            & " CI_MoneyPlusTax  As 金额, IV.Invoice - Isnull(P.Pay,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice " _
            & " Inner Join (" & SQL_Invoiced & ") AS IV On IV.CI_ID=Cu_Invoice.CI_ID " _
            & " Left Join (" & SQL_Paid & ") As P On P.CI_ID=IV.CI_ID "


        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows GetDetail_Invoiced, formatting 金额 and 结算金额.
    ''' </summary>
    Public Sub ShowDetail_Invoiced(CF_ID As Integer, Program_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Invoices of the report month that carry lines of one program with titles 2302 or 2350. 金额 is
    ''' the whole invoice total, while 结算金额 sums only that program's lines, so the two differ when
    ''' an invoice covers several programs. CheckSum_CF_Pm compares the 结算金额 sum with 本月结算. Grouping
    ''' includes CI_ID, so two invoices that share a number stay apart.
    ''' </summary>
    Public Function GetDetail_Invoiced(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2302,2350) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows GetDetail_Invoiced_Plus with the same formatting as the plain invoiced view.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Plus(CF_ID As Integer, Program_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced_Plus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same per-invoice listing as GetDetail_Invoiced for titles 2300, 2305 and 2349, the set
    ''' SQL_Invoiced_Value puts in InvoicedPlusValue; it is checked against 模具费.
    ''' </summary>
    Public Function GetDetail_Invoiced_Plus(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2300,2305,2349) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows GetDetail_Invoiced_Minus with the same formatting as the plain invoiced view.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Minus(CF_ID As Integer, Program_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced_Minus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same listing for titles 2351 and 2399, the InvoicedMinusValue set; it is checked against 扣款.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus(CF_ID As Integer, Program_ID As Integer) As DataTable
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & Get_SD() _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows the month's cash allocations for one facility.
    ''' </summary>
    Public Sub ShowDetail_Cash(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Cash allocations of the month for one facility, one row per payment-invoice allocation. The
    ''' first query is the same Distinct pair filter as SQL_Pay, limiting allocations to invoices
    ''' tied to deliveries with Mass 0. The outer query keeps rows with Is_Acceptance null or 0.
    ''' CheckSum_CF compares the 金额 sum with 转账.
    ''' </summary>
    Public Function GetDetail_Cash(CF_ID As Integer) As DataTable
        Dim SQL As String = ""
        SQL = SQL & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL = SQL & " From Cu_Pay "
        SQL = SQL & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL = SQL & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL = SQL & " Where Cu_Pay.Company_ID=" & iBu.Company.ID & " And Cu_Pay.CF_ID =" & CF_ID _
            & " And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "
        Dim SQL_Pay As String = "Select " & Get_CF_CC(CF_ID) & " Pay_Date As 支付日期, CPI.PI_Money As 金额  "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID _
            & " And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & " And  isnull(Is_Acceptance,0)=0 "
        Return DataControl.DC.GetTable(SQL_Pay)
    End Function

    ''' <summary>
    ''' Shows the month's acceptance allocations for one facility.
    ''' </summary>
    Public Sub ShowDetail_Acceptance(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Acceptance counterpart of GetDetail_Cash: the same pair filter with Is_Acceptance = 1, plus
    ''' the acceptance number and due date. It is checked against 承兑.
    ''' </summary>
    Public Function GetDetail_Acceptance(CF_ID As Integer) As DataTable
        Dim SQL As String = ""
        SQL = SQL & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL = SQL & " From Cu_Pay "
        SQL = SQL & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL = SQL & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL = SQL & " Where Cu_Pay.Company_ID=" & iBu.Company.ID & " And Cu_Pay.CF_ID =" & CF_ID _
            & " And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "
        Dim SQL_Pay As String = "Select " & Get_CF_CC(CF_ID) & " Pay_Date As 支付日期, CPI.PI_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日  "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID _
            & " And Pay_Date>='" & Get_SD() _
            & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & " And  isnull(Is_Acceptance,0)=1 "
        Return DataControl.DC.GetTable(SQL_Pay)
    End Function

    ''' <summary>
    ''' Shows the invoices still unpaid at the end of the report month.
    ''' </summary>
    Public Sub ShowDetail_NotPay(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Unpaid invoices as of the end of the report month, built like GetDetail_NotPayLM with Get_ED
    ''' as the cutoff; checked against 应收款本月结余.
    ''' </summary>
    Public Function GetDetail_NotPay(CF_ID As Integer) As DataTable
        Dim ED As Date = Get_ED()
        Dim SQL_Invoiced As String = SQL_Invoiced_CI_Until(CF_ID, ED)
        Dim SQL_Paid As String = SQL_Pay_CI_Until(CF_ID, ED)

        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码, " _
            & " CI_MoneyPlusTax  As 金额, IV.Invoice - Isnull(P.Pay,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice " _
            & " Inner Join (" & SQL_Invoiced & ") AS IV On IV.CI_ID=Cu_Invoice.CI_ID " _
            & " Left Join (" & SQL_Paid & ") As P On P.CI_ID=IV.CI_ID "
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' SQL fragment of two constant text columns, 事业部 from the unit and 客户 from the facility. It
    ''' ends in a comma and a space, so callers append their first real column right after it. The
    ''' names pass through DataControl.DC.Y before being placed between single quotes. A new
    ''' ERP.t_Customer_Facility is built on each call, so each detail query constructs one.
    ''' </summary>
    Public Function Get_CF_CC(CF_ID As Integer) As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DataControl.DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DataControl.DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function

    ''' <summary>
    ''' Shows the year-to-date invoice months of GetDetail_Invoiced_Accu; its amounts use a fixed
    ''' two decimals.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date invoicing of one product and program, one row per invoice month. CheckSum
    ''' compares 开票数量 with 累计结算数量 and 含税金额 with 累计结算金额. Months cannot collide, because the window
    ''' stays inside year Ye.
    ''' </summary>
    Public Function GetDetail_Invoiced_Accu(CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty) As 开票数量, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额  "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Account_Delivery.Delivery_ID=Sale_Value.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & SD _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        SQL = SQL & " And Not Cu_Invoice.CI_Type=4 "
        SQL = SQL & " And Sale_Value.Program_ID=" & Program_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID In (2302,2350) "
        SQL = SQL & " Group by DatePart(Month,CI_Date)"
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows the monthly year-to-date invoiced value of one facility.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Value_Accu(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date tax-inclusive invoicing of a facility per month, across programs, products and
    ''' titles and with no CI_Type filter; checked against 累计结算金额汇总.
    ''' </summary>
    Public Function GetDetail_Invoiced_Value_Accu(CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & SD _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID=" & CF_ID
        SQL = SQL & " Group by DatePart(Month,CI_Date)"
        Return DataControl.DC.GetTable(SQL)
    End Function

    ''' <summary>
    ''' Shows the monthly year-to-date payments of one facility.
    ''' </summary>
    Public Sub ShowDetail_Pay_Accu(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date payments of a facility per payment month, using the same pair filter as
    ''' SQL_Pay_Accu and counting both cash and acceptance; checked against 累计回款. No Get_CF_CC
    ''' columns are selected here.
    ''' </summary>
    Public Function GetDetail_Pay_Accu(CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim CF As String = CF_ID
        Dim SQL_CP_ID As String = ""
        SQL_CP_ID = SQL_CP_ID & " Select Distinct Cu_Pay.CP_ID, CPI.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " From Cu_Pay "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Cu_Invoice On CPI.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join CII On CII.CI_ID=Cu_Invoice.CI_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL_CP_ID = SQL_CP_ID & " Inner Join Account_Delivery As AD On AD.Delivery_ID=Sale_Value.Delivery_ID And AD.Mass=0 "
        SQL_CP_ID = SQL_CP_ID & " Where Cu_Pay.Company_ID=" & iBu.Company.ID _
            & " And Cu_Pay.CF_ID In (" & CF & ") And Pay_Date>='" & SD _
            & "' And Pay_Date<'" & Get_ED() & "' "

        Dim SQL_Pay As String = "Select DatePart(Month,Pay_Date) 月份, Sum(CPI.PI_Money) As 金额  "
        SQL_Pay = SQL_Pay & " From Cu_Pay "
        SQL_Pay = SQL_Pay & " Inner Join CU_Pay_Invoice As CPI On Cu_Pay.CP_ID = CPI.CP_ID "
        SQL_Pay = SQL_Pay & " Inner Join (" & SQL_CP_ID & ") As P_I On CPI.CP_ID=P_I.CP_ID And CPI.CI_ID=P_I.CI_ID "
        SQL_Pay = SQL_Pay & " Where Company_ID=" & iBu.Company.ID _
            & " And CF_ID In (" & CF & ") And Pay_Date>='" & SD _
            & "' And Pay_Date<'" & Get_ED() & "' "
        SQL_Pay = SQL_Pay & " Group by DatePart(Month,Pay_Date) "
        Return DataControl.DC.GetTable(SQL_Pay)
    End Function

    ''' <summary>
    ''' Shows the year-to-date deduction invoices of one facility.
    ''' </summary>
    Public Sub ShowDetail_Invoiced_Minus_Accu(CF_ID As Integer)
        Dim tb As DataTable = GetDetail_Invoiced_Minus_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = tb
        DataControl.AA.DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DataControl.AA.DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date invoices of a facility with titles 2351 or 2399, one row per invoice across
    ''' programs; checked against 累计扣款.
    ''' </summary>
    Public Function GetDetail_Invoiced_Minus_Accu(CF_ID As Integer) As DataTable
        Dim SD As Date = New Date(Ye, 1, 1)
        Dim SQL As String = "Select " & Get_CF_CC(CF_ID) & ""
        SQL = SQL & " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        SQL = SQL & " From Cu_Invoice "
        SQL = SQL & " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        SQL = SQL & " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        SQL = SQL & " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        SQL = SQL & " Inner Join Account_Delivery On Sale_Value.Delivery_ID=Account_Delivery.Delivery_ID And Account_Delivery.Mass=0 "
        SQL = SQL & " Where "
        SQL = SQL & " Cu_Invoice.Bu_ID=" & iBu.ID
        SQL = SQL & " And Cu_Invoice.CI_Date> = '" _
            & SD _
            & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        SQL = SQL & " And Cu_Invoice.CF_ID = " & CF_ID
        SQL = SQL & " And Sale_Value.Ac_Title_ID in (2351,2399) "
        SQL = SQL & " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return DataControl.DC.GetTable(SQL)
    End Function


    ''' <summary>
    ''' Turns the single caption row into a two-row header. Columns are first renamed by name. Then
    ''' .Rows(0).Move(1) moves the caption row down, and row 0 receives group labels from L by
    ''' position, with L(i - 1) going to column i. L has 34 entries, so the grid needs these 34
    ''' columns after column 0, in this order; with more columns the loop reads past the end of L
    ''' and throws.
    ''' </summary>
    Public Sub Exe_SetupColumnHeader()

        With fgMR
            .Cols("结算上月结余").Caption = "上月结余"
            .Cols("结算本月入库").Caption = "本月入库"
            .Cols("结算数量").Caption = "数量"
            .Cols("结算本月结余").Caption = "本月结余"
            .Cols("结余金额").Caption = "客户处结余金额"
            .Cols("结余金额汇总").Caption = "客户处结余金额汇总"

            .Cols("应收款上月结余").Caption = "上月结余"
            .Cols("应收款本月结余").Caption = "本月结余"
            '-----------本年累计等-----
            .Cols("累计发货数量").Caption = "发货数量"
            .Cols("累计结算数量").Caption = "结算数量"
            .Cols("累计结算金额").Caption = "结算金额"
            .Cols("累计结算金额汇总").Caption = "结算汇总"
            .Cols("累计回款").Caption = "回款"
            .Cols("累计扣款").Caption = "扣款"
            '----------------------
            .Rows(0).Move(1)
            Dim L As New List(Of String)
            ' A repeated label, such as 本月结算 eight times, marks one group spanning that many
            ' adjacent columns. With merging allowed on both header rows and on the columns, equal
            ' neighbouring labels can join into one cell.
            L.AddRange({"CF_ID", "客户", "Program_ID", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                                  "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", _
                                  "客户处结余金额", "客户处结余金额汇总", _
                                  "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                   "本年累计", "本年累计", "本年累计", "本年累计", "本年累计", "本年累计"})
            For i = 1 To .Cols.Count - 1
                .Item(0, i) = L(i - 1)
            Next
            .Rows(0).AllowMerging = True
            .Rows(1).AllowMerging = True
            .Rows(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Rows(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            For i = 0 To .Cols.Count - 1
                .Cols(i).AllowMerging = True
            Next
            ' CF_ID is hidden but stays in the grid, because the merges and the sum checks read
            ' it.
            C1_Common.CCommon.cfg_Hide_Columns(fgMR, "CF_ID")
            C1_Common.CCommon.cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
            C1_Common.CCommon.cfg_Set_Width(fgMR, "客户", 40)
            C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "PS_ID,版本")
            ' Each column from 结算上月结余 to the last gets the same width of 65.
            Dim i1 As Integer = .Cols("结算上月结余").Index
            For i = i1 To .Cols.Count - 1
                .Cols(i).Width = 65
            Next
            ' Header-click sorting is turned off for the data columns. A re-sort would pull
            ' product rows away from the subtotal and merge groups built around their order.
            For i = 1 To .Cols.Count - 1
                .Cols(i).AllowSorting = False
            Next
        End With
    End Sub
    ''' <summary>
    ''' Final formatting after binding: freezes columns up to 版本, hides helper and price columns,
    ''' numbers the data rows in column 0, and applies number formats by column name.
    ''' </summary>
    Public Sub Exe_Format_Data()
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "Product_ID,No,Program_ID")
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "客户图号,名称")
        C1_Common.CCommon.cfg_Set_Width(fgMR, "项目", 100)

        ' Row numbers start at 1 below the fixed rows; with two fixed rows, row 2 shows 1 and row
        ' 5 shows 4.
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            fgMR.Item(i, 0) = i - fgMR.Rows.Fixed + 1
        Next
        ' Money columns use a fixed two decimals, quantities up to two, and unit prices up to ten.
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "金额,结余金额汇总,应收款上月结余,本月结算,模具费,扣款,转账,承兑,应收款本月结余,本月出库金额汇总,累计结算金额,累计结算金额汇总,累计回款,累计扣款", "###,###,###,###,###,##0.00")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        C1_Common.CCommon.cfg_Format_Columns(fgMR, "不变价,单价不含税,单价含税", "###,###,###,###,###,##0.##########")
        C1_Common.CCommon.cfg_AutoSize_Columns(fgMR, "CF_ID,No,版本,PS_ID,编码")
        C1_Common.CCommon.cfg_Hide_Columns(fgMR, "不变价,单价含税")
    End Sub

    ''' <summary>
    ''' Rebuilds the subtotal rows. Tree.Column is set to 项目, so the outline and the subtotal
    ''' captions appear there, where Exe_Merge_Data looks for 小计 and 合计. Clear removes earlier
    ''' subtotal rows, so repeated calls do not stack them. Level 0 groups on 客户 and level 1 on 项目,
    ''' each switched by its flag; later calls for the same level and group column add further
    ''' columns to the same total rows.
    ''' </summary>
    Public Sub Exe_SubTotal_ByProgram()
        Dim I0 As Integer = fgMR.Cols("客户").Index
        Dim I1 As Integer = fgMR.Cols("项目").Index

        fgMR.Tree.Column = I1
        Dim S As String
        fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        Dim ColStart As Integer = fgMR.Cols("结算上月结余").Index
        Dim ColEnd As Integer = fgMR.Cols("结余金额").Index
        For i1 = ColStart To ColEnd
            If fgMR.Cols(i1).Name = "单价含税" Then

            End If
        Next

        If SubTotal_CF = True Then
            ' In the caption, {0} becomes the group value, so a customer named A gets the row A
            ' 合计.
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算上月结余", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算上月结余", "{0} 小计")
        End If

        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算本月入库", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算本月入库", "{0} 小计")
        End If

        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算数量", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算数量", "{0} 小计")
        End If

        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "金额", "合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "金额", "{0} 小计")
        End If

        '----------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结算本月结余", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结算本月结余", "{0} 小计")
        End If

        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "结余金额", "{0} 合计")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "结余金额", "{0} 小计")
        End If


        '----------------本年累计等-------------------
        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计发货数量")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计发货数量")
        End If
        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计结算数量")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计结算数量")
        End If
        If SubTotal_CF = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, "客户", "累计结算金额")
        End If
        If SubTotal_Program = True Then
            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, "项目", "累计结算金额")
        End If
        ' The Min of identical CF_IDs copies the facility id onto each program subtotal row. Code
        ' keyed on CF_ID, such as the CF_ID merges, therefore treats that row as part of its
        ' facility; CheckSum_CF skips it.
        If SubTotal_Program = True Then

            fgMR.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Min, 1, "项目", "CF_ID")
        End If

        ' Rows with an empty 客户, such as inserted subtotal rows, receive the nearest customer name
        ' above them. Rows A, A, (subtotal), B become A, A, A, B, so the 客户 merges run across a
        ' customer's subtotal rows. Empty cells before the first name stay empty.
        S = ""
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            If fgMR.Item(i, "客户") <> "" And S = "" Then
                S = fgMR.Item(i, "客户")
            End If
            If fgMR.Item(i, "客户") = "" And S <> "" Then
                fgMR.Item(i, "客户") = S
            End If
            If fgMR.Item(i, "客户") <> "" And S <> "" AndAlso fgMR.Item(i, "客户") <> S Then
                S = fgMR.Item(i, "客户")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-applies subtotals and merges, for example after the flags change. The grid is hidden
    ''' during the rebuild so it is not repainted while rows are inserted. The merge pass runs
    ''' second because it reads the captions the subtotal pass writes.
    ''' </summary>
    Public Sub Exe_Refresh_SubTotal()
        If fgReport IsNot Nothing AndAlso fgReport.DataSource IsNot Nothing Then
            fgReport.Visible = False
            Exe_SubTotal_ByProgram()
            Exe_Merge_Data()
            fgReport.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the custom merges. Clearing first stops ranges from an earlier call piling up, and
    ''' Custom mode makes the grid follow MergedRanges. Facility-level figures are merged along
    ''' CF_ID and program-level settlement figures along 项目, the levels at which those values repeat
    ''' on product rows.
    ''' </summary>
    Public Sub Exe_Merge_Data()        'merge các cell giống nhau trên fg
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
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

        Dim PreValue As Object = ""
        Dim Ra As C1.Win.C1FlexGrid.CellRange

        ' Subtotal rows, found by 小计 or 合计 in 项目, get one merged cell from 项目 through 版本 that
        ' holds the caption, so the label spans the product columns.
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Dim V As Object = fgMR.Rows(i)("项目")
            If CStr(V).Contains("小计") Then
                Ra = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                Ra.Data = V
                fgMR.MergedRanges.Add(Ra, True)
            End If
            If CStr(V).Contains("合计") Then
                Ra = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                Ra.Data = V
                fgMR.MergedRanges.Add(Ra, True)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Re-derives grid cells from the detail queries and marks differences. With a multi-cell
    ''' selection, only its rows are checked, whichever way it was dragged: a selection from row 7
    ''' to row 3 checks rows 3 to 7. A single-cell selection leaves both bounds at 0, which selects
    ''' every data row. The bounds are then clamped to the data rows.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False
        Dim RiStart As Integer
        Dim RiEnd As Integer
        If (fgMR.Selection.r1 <> fgMR.Selection.r2) Or (fgMR.Selection.c1 <> fgMR.Selection.c2) Then
            'Danh sách được chọn
            RiStart = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            RiEnd = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)
        End If

        If RiStart = 0 And RiEnd = 0 Then
            'khong chon danh sach
            RiStart = fgMR.Rows.Fixed
            RiEnd = fgMR.Rows.Count - 1
        End If

        ' A row can run up to 18 detail queries through reflection, so the status text, DoEvents
        ' and the stop flag are handled per row.
        For Ri = Math.Max(RiStart, fgMR.Rows.Fixed) To Math.Min(RiEnd, fgMR.Rows.Count - 1)
            If CheckDetailStop = True Then Exit For
            ' 1-based data row: with two fixed rows, grid row 5 shows 第4行.
            StatusLabel.Text = "第" & Ri - fgMR.Rows.Fixed + 1 & "行"
            Application.DoEvents()

            '--------------------新----------------------------
            CheckSum(Ri, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(Ri, "结算本月入库", "GetDetail_Sale", "数量")
            CheckSum(Ri, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(Ri, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(Ri, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")

            CheckSum_CF(Ri, "应收款上月结余", "GetDetail_NotPayLM", "未支付金额")

            ' Program-level columns need CF_ID and Program_ID; the facility-level columns around
            ' them need only CF_ID and exclude node rows.
            CheckSum_CF_Pm(Ri, "本月结算", "GetDetail_Invoiced", "结算金额")
            CheckSum_CF_Pm(Ri, "模具费", "GetDetail_Invoiced_Plus", "结算金额")
            CheckSum_CF_Pm(Ri, "扣款", "GetDetail_Invoiced_Minus", "结算金额")
            CheckSum_CF(Ri, "转账", "GetDetail_Cash", "金额")
            CheckSum_CF(Ri, "承兑", "GetDetail_Acceptance", "金额")
            CheckSum_CF(Ri, "应收款本月结余", "GetDetail_NotPay", "未支付金额")


            CheckSum(Ri, "累计发货数量", "GetDetail_Sale_Accu", "数量")
            CheckSum(Ri, "累计结算数量", "GetDetail_Invoiced_Accu", "开票数量")
            CheckSum(Ri, "累计结算金额", "GetDetail_Invoiced_Accu", "含税金额")
            CheckSum_CF(Ri, "累计结算金额汇总", "GetDetail_Invoiced_Value_Accu", "含税金额")
            CheckSum_CF(Ri, "累计回款", "GetDetail_Pay_Accu", "金额")
            CheckSum_CF(Ri, "累计扣款", "GetDetail_Invoiced_Minus_Accu", "结算金额")

            Application.DoEvents()
        Next
        StatusLabel.Text = ""
    End Sub

    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Needs a style named DetailNotMatch created on the grid by the caller. Nothing in this class
    ''' resets a cell's style, so a cell marked by an earlier check keeps the mark after a later
    ''' check finds it matching.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(Ri As Integer, Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub

    ''' <summary>
    ''' Compares one product-level cell with its detail. All three IDs are read from the row, with
    ''' null as 0, and must be non-zero. The detail function is called by name with (CF_ID,
    ''' Program_ID, PS_ID), and its DetailCol is summed with DataTable.Compute, which yields DBNull
    ''' for no rows, read as 0. An empty or zero cell with no detail rows counts as matching.
    ''' Differences under 1 are tolerated: 100.4 against 99.6 passes, while 101 against 99.6 is
    ''' marked.
    ''' </summary>
    Private Sub CheckSum(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        Dim Program_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "Program_ID"), 0)
        Dim PS_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "PS_ID"), 0)
        If CF_ID <> 0 AndAlso Program_ID <> 0 AndAlso PS_ID <> 0 Then
            Dim CI As Integer = fgMR.Cols(ColName).Index
            Dim DetailTb As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID, PS_ID)
            Dim SkipCheck As Boolean = False
            If (IsDBNull(fgMR.Item(Ri, CI)) OrElse fgMR.Item(Ri, CI) = 0) And (DetailTb Is Nothing OrElse DetailTb.Rows.Count = 0) Then
                SkipCheck = True
                Exit Sub
            End If
            Dim Value1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, CI), 0)
            Dim Value2 As Decimal = DataControl.DC.Isnull(DetailTb.Compute("Sum(" & DetailCol & ")", ""), 0)

            If Math.Abs(Value1 - Value2) >= 1 Then
                SkipCheck = False
            Else
                SkipCheck = True
                Exit Sub
            End If

            If SkipCheck = False Then
                SetDetailSumNotMatchStyle(Ri, CI)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-facility form of CheckSum; only CF_ID has to be non-zero, and subtotal rows are skipped.
    ''' </summary>
    Private Sub CheckSum_CF(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        ' It calls the one-argument reflection overload, so the named function must take only a
        ' CF_ID. The facility figure repeats on the facility's product rows, so its detail query
        ' runs again for each of them.
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        If CF_ID <> 0 AndAlso Not fgMR.Rows(Ri).IsNode Then
            Dim CI As Integer = fgMR.Cols(ColName).Index
            Dim DetailTb As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
            Dim SkipCheck As Boolean = False
            If (IsDBNull(fgMR.Item(Ri, CI)) OrElse fgMR.Item(Ri, CI) = 0) And (DetailTb Is Nothing OrElse DetailTb.Rows.Count = 0) Then
                SkipCheck = True
                Exit Sub
            End If
            Dim Value1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, CI), 0)
            Dim Value2 As Decimal = DataControl.DC.Isnull(DetailTb.Compute("Sum(" & DetailCol & ")", ""), 0)

            If Math.Abs(Value1 - Value2) >= 1 Then
                SkipCheck = False
            Else
                SkipCheck = True
                Exit Sub
            End If

            If SkipCheck = False Then
                SetDetailSumNotMatchStyle(Ri, CI)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Program-level form of CheckSum. CF_ID and Program_ID must be non-zero, PS_ID is not read,
    ''' and the named function is called with (CF_ID, Program_ID). The same 1-unit tolerance and
    ''' empty-means-match rule apply.
    ''' </summary>
    Private Sub CheckSum_CF_Pm(Ri As Integer, ColName As String, GetDetailFuncName As String, DetailCol As String)
        Dim CF_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "CF_ID"), 0)
        If CF_ID <> 0 Then
            Dim Program_ID As Integer = DataControl.DC.Isnull(fgMR.Item(Ri, "Program_ID"), 0)
            If Program_ID <> 0 Then
                Dim CI As Integer = fgMR.Cols(ColName).Index
                Dim DetailTb As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID)
                Dim SkipCheck As Boolean = False
                If (IsDBNull(fgMR.Item(Ri, CI)) OrElse fgMR.Item(Ri, CI) = 0) And (DetailTb Is Nothing OrElse DetailTb.Rows.Count = 0) Then
                    SkipCheck = True
                    Exit Sub
                End If
                Dim Value1 As Decimal = DataControl.DC.Isnull(fgMR.Item(Ri, CI), 0)
                Dim Value2 As Decimal = DataControl.DC.Isnull(DetailTb.Compute("Sum(" & DetailCol & ")", ""), 0)

                If Math.Abs(Value1 - Value2) >= 1 Then
                    SkipCheck = False
                Else
                    SkipCheck = True
                    Exit Sub
                End If

                If SkipCheck = False Then
                    SetDetailSumNotMatchStyle(Ri, CI)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a public instance method by name, ignoring case, and returns its result when that is a
    ''' DataTable, otherwise Nothing. The name must not be overloaded, since GetMethod by name alone
    ''' then throws AmbiguousMatchException. An unknown name makes Invoke fail on Nothing, and the
    ''' target must take exactly these three arguments.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, Program_ID As Integer, PS_ID As Integer) As DataTable
        Dim Res As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance) _
            .Invoke(Me, New Object() {CF_ID, Program_ID, PS_ID})
        If TypeOf Res Is DataTable Then
            Return Res
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Two-argument variant; CheckSum_CF_Pm passes CF_ID and Program_ID through it, whatever the
    ''' second parameter is called.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer, PS_ID As Integer) As DataTable
        Dim Res As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance) _
            .Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf Res Is DataTable Then
            Return Res
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' One-argument variant, for the facility-level detail functions.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(FuncName As String, CF_ID As Integer) As DataTable
        Dim Res As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance) _
            .Invoke(Me, New Object() {CF_ID})
        If TypeOf Res Is DataTable Then
            Return Res
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Marks unit prices that have no price in force on the first of the report month. For each row
    ''' with a positive 单价含税, the key is looked up in the table from SQL_Get_Price. A result of
    ''' 0.001 or less, as for a key with no row, applies the ObsoletePrice style, which must exist
    ''' on the grid. Example: a shown 2.26 with no current row marks the cell.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        If fgReport.Cols.Contains("单价含税") = False Then Exit Sub
        Dim TbPrice As DataTable = DataControl.DC.GetTable(SQL_Get_Price())
        Dim Col_单价含税 As Integer = fgReport.Cols("单价含税").Index

        For Ri As Integer = fgReport.Rows.Fixed To fgReport.Rows.Count - 1
            Dim PS_ID As Integer = fgReport.Item(Ri, "PS_ID")
            Dim Program_ID As Integer = fgReport.Item(Ri, "Program_ID")
            Dim CF_ID As Integer = fgReport.Item(Ri, "CF_ID")
            If DataControl.DC.Isnull(fgReport.Item(Ri, Col_单价含税), 0) > 0 _
            AndAlso Get_PS_Price(TbPrice, CF_ID, Program_ID, PS_ID) <= 0.001 Then
                fgMR.SetCellStyle(Ri, Col_单价含税, "ObsoletePrice")
            End If
        Next
    End Sub

End Class

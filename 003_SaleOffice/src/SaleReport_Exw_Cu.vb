' Builds one customer's monthly sales, invoicing and receivables report and drives the C1FlexGrid
' and the detail DataGridView that show it. Exe_Real_Time_Stat_Sale reads the customer's
' facilities and runs one SaleReport_Exw_CF per facility, joining their tables into one result.
' The SQL builders and detail queries all read the shared fields Bu, Ye and Mo. Several also read
' CF_ID, so Ini_Data, or the report call that sets Ye and Mo, must run before them. After the grid
' is bound, the expected order is Exe_SetupColumnHeader, then Exe_Format_Data, then
' Exe_Refresh_SubTotal. fgMR_EnterCell then shows the detail rows behind a clicked cell, and
' CheckReportWithDetailSum sums those same detail queries to mark cells whose values differ.
Imports DataControl
Imports DataControl.DC
Imports DataControl.AA
Imports C1_Common.CCommon
Imports ERP.CData
Imports ERP.CFunc
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

Public Class SaleReport_Exw_Cu

    ''' <summary>
    ''' Business unit behind the Bu property. Its ID filters Sale_Value and Cu_Invoice through
    ''' Bu_ID, and its Company.ID filters invoices and payments, so it must be set before any query
    ''' is built.
    ''' </summary>
    Private iBu As ERP.Bu
    ''' <summary>
    ''' Facility used by the SQL builders that take no facility argument, and by Get_Pro_Ps_List.
    ''' Exe_Real_Time_Stat_Sale overwrites it for each facility in turn. The ShowDetail and
    ''' GetDetail methods declare a parameter with the same name, which hides this field inside
    ''' them.
    ''' </summary>
    Dim CF_ID As Integer
    ''' <summary>
    ''' Customer whose facilities Get_CF_List selects. Of the shown methods, only Ini_Data sets it.
    ''' </summary>
    Dim Cu_ID As Integer
    Private dgvRDetail As DataGridView
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Polled once per row by CheckReportWithDetailSum and set by CheckReportWithDetailSum_Stop.
    ''' The stop call can run while the loop yields through Application.DoEvents.
    ''' </summary>
    Dim CheckDetailStop As Boolean = False
    Private _StatusLabel As ToolStripStatusLabel
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    ''' <summary>
    ''' Decides whether Exe_SubTotal_ByProgram adds customer-level (level 0) subtotal rows grouped
    ''' on 客户. The next flag does the same for project-level (level 1) rows grouped on 项目.
    ''' </summary>
    Private _SubTotal_CF As Boolean = True
    Private _SubTotal_Program As Boolean = True
    ''' <summary>
    ''' Ye and Mo start at today's year and month when the object is built. Ini_Data and
    ''' Exe_Real_Time_Stat_Sale replace them, and every argument-less Get_SD/Get_ED call and every
    ''' year-to-date start date reads them.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)
    ''' <summary>
    ''' Must be assigned before CheckReportWithDetailSum runs, because that method writes row
    ''' progress into it on every row.
    ''' </summary>
    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            Return _StatusLabel
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            _StatusLabel = Value
        End Set
    End Property

    Public Property Bu() As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal Value As ERP.Bu)
            iBu = Value
        End Set
    End Property

    ''' <summary>
    ''' Same grid object as fgMR. Code in this class uses both names for it interchangeably.
    ''' </summary>
    Public Property fgReport() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = Value
        End Set
    End Property

    ''' <summary>
    ''' Target of every ShowDetail method. fgMR_EnterCell writes into it, so it must be assigned
    ''' before cell events are forwarded.
    ''' </summary>
    Public Property DgvDetail() As DataGridView
        Get
            Return dgvRDetail
        End Get
        Set(ByVal Value As DataGridView)
            dgvRDetail = Value
        End Set
    End Property

    Public Property ShowCellInfoLabel() As C1.Win.C1Ribbon.RibbonLabel
        Get
            Return lbl
        End Get
        Set(ByVal Value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = Value
        End Set
    End Property

    Public Property SubTotal_CF() As Boolean
        Get
            Return _SubTotal_CF
        End Get
        Set(ByVal Value As Boolean)
            _SubTotal_CF = Value
        End Set
    End Property

    Public Property SubTotal_Program() As Boolean
        Get
            Return _SubTotal_Program
        End Get
        Set(ByVal Value As Boolean)
            _SubTotal_Program = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the state that the SQL builders read. It does not set CF_ID; the report loop or a
    ''' detail method's own parameter supplies the facility.
    ''' </summary>
    Sub Ini_Data(ByVal _B As ERP.Bu, ByVal _Cu_ID As Integer, ByVal _Ye As Integer, ByVal _Mo As Integer)
        Bu = _B
        Cu_ID = _Cu_ID
        Ye = _Ye : Mo = _Mo
    End Sub

    ''' <summary>
    ''' Stores both subtotal switches. They take effect the next time Exe_Refresh_SubTotal runs.
    ''' </summary>
    Sub Ini_SubTotal(ByVal _CF As Boolean, ByVal _Pm As Boolean)
        SubTotal_CF = _CF
        SubTotal_Program = _Pm
    End Sub

    ''' <summary>
    ''' Sets the report month, then runs the per-facility report for each of the customer's
    ''' facilities and stacks the results. The returned table's columns are whatever
    ''' SaleReport_Exw_CF produces.
    ''' </summary>
    Function Exe_Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional Cal_All_Cols As Boolean = True) As DataTable
        Ye = _Ye : Mo = _Mo
        Dim LM_Y, LM_M As Integer
        LM_Y = GetLM_Ye(New DateTime(Ye, Mo, 1))
        LM_M = GetLM_Mo(New DateTime(Ye, Mo, 1))

        ' Facilities come from Get_CF_List in CF_ID order, so rows in the combined table follow
        ' that order facility by facility.
        Dim dtCf As DataTable = GetTable(Get_CF_List)
        Dim DtRet As DataTable = Nothing
        For i As Integer = 0 To dtCf.Rows.Count - 1
            ' Writing the shared field means that after the loop CF_ID holds the last facility.
            ' Any later call to an argument-less SQL builder therefore targets that facility.
            CF_ID = dtCf.Rows(i)("CF_ID")
            ' Each facility gets a fresh SaleReport_Exw_CF with the same business unit and month,
            ' so no state carries over between facilities.
            Dim iR As New SaleReport_Exw_CF
            iR.Ini_Data(Bu, CF_ID, Ye, Mo)
            Dim dt As DataTable = iR.Exe_Real_Time_Stat_Sale(Ye, Mo)
            ' The first facility's table becomes the accumulator. Each later table is handed to
            ' AppendTable with DtRet as the first argument.
            If i = 0 Then
                DtRet = dt
            Else
                AppendTable(DtRet, dt)
            End If
        Next
        ' When the customer has no facility with CF_Country=1, the loop never runs and Nothing is
        ' returned. Callers must handle that before binding.
        Return DtRet
    End Function

    ''' <summary>
    ''' When Cal_All_Col is False, blanks seven price and amount cells to DBNull so only quantities
    ''' remain visible. The row must have all seven columns, or the DataRow indexer throws. When
    ''' Cal_All_Col is True the row is left untouched.
    ''' </summary>
    Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional ByVal Cal_All_Col As Boolean = True)
        If Not Cal_All_Col Then
            dr("单价含税") = DBNull.Value
            dr("库存金额(90%)") = DBNull.Value
            dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            dr("本月出库金额") = DBNull.Value
        End If
    End Sub

#Region "Get PS Unit Price"
    ''' <summary>
    ''' Only facilities with CF_Country=1 are returned, sorted by CF_ID. Cu_ID is placed straight
    ''' into the SQL text.
    ''' </summary>
    Private Function Get_CF_List() As String
        Return "Select * From Customer_Facility Where Customer_ID=" & Cu_ID & " And CF_Country=1  Order By CF_ID "
    End Function

    ''' <summary>
    ''' Single-table lookup on the key CF_ID + Program_ID + PS_ID, reading column 批量含税价 and passing
    ''' 0 as the default. MarkObsoletePrice uses this form because it needs to know whether a
    ''' current price exists.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Return DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
    End Function

    ''' <summary>
    ''' Two-step lookup: the current-price table first, then the expired-price table when the first
    ''' result is effectively zero. Example: current 0 and old 12.5 gives 12.5; current 0.00005 also
    ''' counts as missing and falls back.
    ''' </summary>
    Private Function Get_PS_Price(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim P As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        If System.Math.Abs(P) < 0.0001 Then
            P = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量含税价"), 0)
        End If
        Return P
    End Function

    ''' <summary>
    ''' Same fallback as the tax-inclusive overload, but reads column 批量不含税价, which SQL_Get_Price
    ''' derives from the contract price and the tax rate.
    ''' </summary>
    Private Function Get_PS_Price_NoTax(ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim P As Decimal = DC.Isnull(DC.Find_In_Table(dtPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        If System.Math.Abs(P) < 0.0001 Then
            P = DC.Isnull(DC.Find_In_Table(dtOldPrice, "CF_ID,Program_ID,PS_ID", New Object() {CF_ID, Program_ID, PS_ID}, "批量不含税价"), 0)
        End If
        Return P
    End Function

    ''' <summary>
    ''' Values the uninvoiced quantities of one facility: each row's Qty times its fallback price,
    ''' summed. Example: rows of 100 and -20 at 2.5 give 200. The total goes through Format with at
    ''' most two decimals before returning as Decimal, so 1234.567 comes back as 1234.57.
    ''' </summary>
    Private Function Cal_Invoiced_Value_Not_Pay(ByVal CF_ID As Integer, ByVal dtNotInvoice As DataTable, ByVal dtPrice As DataTable, ByVal dtOldPrice As DataTable) As Decimal
        Dim drs As DataRow() = dtNotInvoice.Select("CF_ID=" & CF_ID)
        Dim T, P, V As Decimal
        T = 0
        For i As Integer = 0 To drs.Length - 1
            Dim Program_ID, PS_ID As Long
            Program_ID = drs(i)("Program_ID")
            PS_ID = drs(i)("PS_ID")
            P = Get_PS_Price(dtPrice, dtOldPrice, CF_ID, Program_ID, PS_ID)
            V = drs(i)("Qty") * P
            T += V
        Next
        Return Format(T, "###,###,###,###,###,##0.##")
    End Function
#End Region

#Region "Select Section"
    ''' <summary>
    ''' Collects each distinct CF_ID found in every given table. It then reloads those IDs from
    ''' Customer_Facility so the list is ordered by Customer_ID and then CF_ID. IDs missing from
    ''' that table are dropped.
    ''' </summary>
    Private Function GetCFList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim CFList As New List(Of Long)
        For j As Integer = 0 To dt.Length - 1
            With dt(j)
                For i = 0 To .Rows.Count - 1
                    Dim iCF_ID As Integer = .Rows(i)("CF_ID")
                    If Not CFList.Contains(iCF_ID) Then CFList.Add(iCF_ID)
                Next
            End With
        Next
        CFList = Column_To_ListOfLong(GetTable("Select CF_ID From Customer_Facility Where CF_ID In " & DC.SQL_Get_List_For_In(CFList) & " Order By Customer_ID,CF_ID ", True), "CF_ID")
        Return CFList
    End Function

    ''' <summary>
    ''' Distinct Program_IDs in the order first seen across the tables. Unlike GetCFList, no
    ''' database reordering is applied.
    ''' </summary>
    Private Function GetProgramList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim PMList As New List(Of Long)
        For j As Integer = 0 To dt.Length - 1
            With dt(j)
                For i = 0 To .Rows.Count - 1
                    Dim iP_ID As Integer = .Rows(i)("Program_ID")
                    If Not PMList.Contains(iP_ID) Then PMList.Add(iP_ID)
                Next
            End With
        Next
        Return PMList
    End Function

    ''' <summary>
    ''' Distinct PS_IDs in first-seen order across all rows of all tables, with no facility filter.
    ''' </summary>
    Private Function GetPSList(ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j As Integer = 0 To dt.Length - 1
            With dt(j)
                For i = 0 To .Rows.Count - 1
                    Dim iPS_ID As Integer = .Rows(i)("PS_ID")
                    If Not PSList.Contains(iPS_ID) Then PSList.Add(iPS_ID)
                Next
            End With
        Next
        Return PSList
    End Function

    ''' <summary>
    ''' Takes the PS_IDs a single facility uses in the given tables. It then reorders them by the
    ''' customer's project order (Cu_PM.CF_PM_NO), Program_ID and Pm_PD.No. A product linked to
    ''' several projects returns several rows, so Distinct removes the repeats.
    ''' </summary>
    Private Function GetCF_PSList(ByVal CF_ID As Integer, ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j As Integer = 0 To dt.Length - 1
            With dt(j)
                Dim drs As DataRow() = .Select("CF_ID=" & CF_ID)
                For i = 0 To drs.Length - 1
                    Dim iPS_ID As Integer = drs(i)("PS_ID")
                    If Not PSList.Contains(iPS_ID) Then PSList.Add(iPS_ID)
                Next
            End With
        Next
        PSList = Column_To_ListOfLong(GetTable("Select PS_Version.PS_ID" & _
                                        " From PS_Version " & _
                                        " Inner Join Product On PS_Version.Product_ID=Product.Product_ID " & _
                                        " Left Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                        " Left Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID And Cu_Pm.CF_ID=" & CF_ID & _
                                        " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PSList) & _
                                        " Order By Cu_PM.CF_PM_NO, Pm_PD.Program_ID, Pm_PD.No ", True), "PS_ID").Distinct().ToList()
        Return PSList
    End Function

    ''' <summary>
    ''' Filters on the CF_ID field, not on a parameter, so the field must already hold the intended
    ''' facility. Only rows with Program_ID equal to Pro are read.
    ''' </summary>
    Private Function Get_Pro_Ps_List(ByVal Pro As Long, ByVal ParamArray dt As DataTable()) As List(Of Long)
        Dim PSList As New List(Of Long)
        For j As Integer = 0 To dt.Length - 1
            With dt(j)
                Dim drs As DataRow() = .Select("CF_ID=" & CF_ID & " And Program_ID=" & Pro)
                For i = 0 To drs.Length - 1
                    Dim iPS_ID As Integer = drs(i)("PS_ID")
                    If Not PSList.Contains(iPS_ID) Then PSList.Add(iPS_ID)
                Next
            End With
        Next
        Return PSList
    End Function

    ''' <summary>
    ''' Inclusive start of the report month. The queries pair it with Get_ED as &gt;= start and &lt;
    ''' end.
    ''' </summary>
    Private Function Get_SD() As DateTime
        Return New DateTime(Ye, Mo, 1)
    End Function
    ''' <summary>
    ''' The parameters hide the Ye and Mo fields, so this overload works for any month without
    ''' touching shared state.
    ''' </summary>
    Private Function Get_SD(ByVal Ye As Integer, ByVal Mo As Integer) As DateTime
        Return New DateTime(Ye, Mo, 1)
    End Function

    ''' <summary>
    ''' Exclusive end is the first day of the next month. DateAdd rolls the year, so Mo=12 gives 1
    ''' January of the following year and every day of December is covered exactly once.
    ''' </summary>
    Private Function Get_ED() As DateTime
        Dim ED As New DateTime(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function
    Private Function Get_ED(ByVal Ye As Integer, ByVal Mo As Integer) As DateTime
        Dim ED As New DateTime(Ye, Mo, 1)
        ED = DateAdd(DateInterval.Month, 1, ED)
        Return ED
    End Function

    ''' <summary>
    ''' Net quantity moved for the current facility and business unit in the report month, grouped
    ''' by project and product version. Ac_IO gives each S_Qty its sign. CF_ID is written in as a
    ''' constant column so the result carries the same keys as the other tables.
    ''' </summary>
    Private Function SQL_Sale()
        Dim S As String
        S = " Select " & CF_ID & " As CF_ID, Program_ID, PS_ID,"
        S &= " Sum(Ac_IO*S_Qty) As Qty "
        S &= "  From Sale_Value "
        S &= " Where Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        S &= " And Ac_Title_ID In (2300,2302,2350) "
        S &= " Group By Program_ID,PS_ID " & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Same quantity as SQL_Sale, but from 1 January of Ye up to the end of Mo. Example: Mo=3
    ''' covers January through March.
    ''' </summary>
    Private Function SQL_Sale_Accu()
        Dim S As String
        Dim SD As New DateTime(Ye, 1, 1)
        S = " Select " & CF_ID & " As CF_ID,Program_ID, PS_ID,"
        S &= " Sum(Ac_IO*S_Qty) As Qty "
        S &= "  From Sale_Value "
        S &= " Where  Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & SD & "' And S_Date< '" & Get_ED() & "'"
        S &= " And Ac_Title_ID In (2300,2302,2350) "
        S &= " Group By  Program_ID,PS_ID " & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Quantity invoiced in the month, reached through Cu_Invoice → CII → SV_CII → Sale_Value.
    ''' CI_Type 4 invoices are excluded and only the first account-title group is counted. HAVING
    ''' drops keys whose net quantity is zero.
    ''' </summary>
    Private Function SQL_Invoiced_Qty()
        Dim S As String = "Select "
        S &= " " & CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, "
        S &= "Sum(SV_CII.Qty) As InvoicedQty "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & Bu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        S &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        S &= " Having Sum(SV_CII.Qty)<>0  "
        Return S
    End Function

    ''' <summary>
    ''' One row per project and product version. The tax-inclusive value is split three ways by the
    ''' sale row's account-title group. The total is taken from SV_CII.Money over every title, and
    ''' there is no HAVING, so zero rows stay.
    ''' </summary>
    Private Function SQL_Invoiced_Value()
        Dim S As String = "Select "
        S &= " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        ' The tax-inclusive line value is Qty*(1+TaxRate)*Price, with a missing TaxRate treated as
        ' 0. Example: Qty 10, Price 2, TaxRate 0.13 gives 22.6.
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price  Else 0 End) As InvoicedValue,  "
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        S &= "   Sum(SV_CII.Money) As InvoicedValueTotal "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & Bu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        S &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return S
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Invoiced_Qty: invoices from 1 January of Ye up to the end of the
    ''' report month.
    ''' </summary>
    Private Function SQL_Invoiced_Qty_Accu() As String
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select "
        S &= " " & CF_ID & " As CF_ID,  Sale_Value.Program_ID, Sale_Value.PS_ID,"
        S &= " Sum(SV_CII.Qty) As InvoicedQty "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & Bu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        S &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        S &= " Having Sum(SV_CII.Qty)<>0 "
        Return S
    End Function

    ''' <summary>
    ''' Year-to-date value split. Here InvoicedValueTotal is recomputed from Qty, TaxRate and Price
    ''' instead of being read from SV_CII.Money as in the monthly form.
    ''' </summary>
    Private Function SQL_Invoiced_Value_Accu()
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select "
        S &= " " & CF_ID & " As CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID, "
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2300,2302,2350) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedValue,  "
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2305,2349) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedPlusValue,  "
        S &= "   Sum(Case When Sale_Value.Ac_Title_ID In (2351,2399) Then SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price Else 0 End) As InvoicedMinusValue, "
        ' Adds every line regardless of account title, so the total covers all three CASE groups
        ' plus any titles outside them.
        S &= "   Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As InvoicedValueTotal "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & Bu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        S &= " Group By Sale_Value.Program_ID, Sale_Value.PS_ID "
        Return S
    End Function

    ''' <summary>
    ''' Open (sold but not yet invoiced) quantity per project and product version for the current
    ''' facility at the end of month Y/M. It is sales since a fixed start date minus quantities on
    ''' invoices dated before that month end. Example: 100 sold and 60 invoiced gives 40; 100
    ''' invoiced drops the row.
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty(ByVal Y As Integer, ByVal M As Integer) As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        'Calculate sale qty ' Occure year 2014 and from 2015 is FOC
        Dim Sale_Sql As String = "Select "
        ' Sums signed sale quantities from the fixed start date up to the exclusive month end.
        ' Older rows before the second cutoff are dropped when S_Invoice is 0.
        Sale_Sql &= "CF_ID, Program_ID, PS_ID, Sum(S_Qty*Ac_IO) As SV_Qty "
        Sale_Sql &= " From Sale_Value "
        Sale_Sql &= " Where "
        Sale_Sql &= " CF_ID=" & CF_ID
        Sale_Sql &= " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        Sale_Sql &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        Sale_Sql &= " And Ac_Title_ID In (2300,2302,2350) "
        Sale_Sql &= " Group By CF_ID,Program_ID, PS_ID "

        'Calculate qty had Invoiced ' Occure year 2014 and from 2015 is FOC
        Dim Qty_Invoiced_Sql As String = " Select "
        ' Applies the same sale-row filters as the sales part, so both sides count the same
        ' Sale_Value rows. It also requires the invoice date to be before ED, so later invoices do
        ' not reduce this month's balance.
        Qty_Invoiced_Sql &= CF_ID & " As CF_ID, Sale_Value.Program_ID, Sale_Value.PS_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        Qty_Invoiced_Sql &= " From Sale_Value "
        Qty_Invoiced_Sql &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        Qty_Invoiced_Sql &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        Qty_Invoiced_Sql &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        Qty_Invoiced_Sql &= " Where Sale_Value.CF_ID=" & CF_ID
        Qty_Invoiced_Sql &= " And S_Date>='2014-1-1' And Sale_Value.S_Date <'" & ED & "' "
        Qty_Invoiced_Sql &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        Qty_Invoiced_Sql &= " And Ac_Title_ID In (2300,2302,2350) "
        Qty_Invoiced_Sql &= " And CU_Invoice.CI_Date <'" & ED & "' "
        Qty_Invoiced_Sql &= " Group By Sale_Value.CF_ID,Sale_Value.Program_ID, Sale_Value.PS_ID "

        Dim S As String
        ' The LEFT JOIN keeps sales with no invoice at all, and Isnull then treats their invoiced
        ' quantity as 0.
        S = "Select SV.Cf_ID,Sv.Program_ID, SV.PS_ID, Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0) As Qty "
        S &= " From (" & Sale_Sql & ") As SV "
        S &= " Left Join (" & Qty_Invoiced_Sql & ") As Invoiced "
        S &= " On SV.CF_ID=Invoiced.CF_ID And Sv.Program_ID = Invoiced.Program_ID  And Sv.PS_ID = Invoiced.PS_ID  "
        ' The expression is repeated because a SELECT alias cannot be referenced in the WHERE
        ' clause of the same query.
        S &= " Where Sv.SV_Qty - isnull(Invoiced.Invoiced_Qty,0)<>0 "
        Return S
    End Function

    ''' <summary>
    ''' Prices in force on the first day of the report month, taken from both cu_pr and cu_pr_his.
    ''' Without-tax price: Price is used as is when ContractPriceIncludeTax=0, otherwise divided by
    ''' 1+TaxRate. Example: Price 113 at TaxRate 0.13 with tax included gives 100.
    ''' </summary>
    Private Function SQL_Get_Price() As String
        Dim S As String = "Select CU_PR.CF_ID,Cu_Pr.Program_ID, Cu_PR.PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr  " & _
                            " Where  '" & Get_SD() & "' >= cu_pr.EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        ' The history table gets the same column list in the same order, which UNION ALL requires.
        Dim S_His As String = "Select CF_ID, Program_ID, PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr_his  " & _
                            " Where '" & Get_SD() & "' >= EffectiveDate And '" & Get_SD() & "' < ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        ' There is no facility filter, so prices for every facility are returned. Callers pick
        ' rows by the CF_ID, Program_ID and PS_ID key.
        Return S & " union all " & S_His
    End Function

    ''' <summary>
    ''' Expired cu_pr prices, meaning rows whose ExpireDate is on or before the month start. The
    ''' Get_PS_Price fallback overloads use this table when no current price is found.
    ''' </summary>
    Private Function SQL_Get_OldPrice() As String
        Dim S As String = "Select CU_PR.CF_ID, Cu_Pr.Program_ID, Cu_PR.PS_ID," & _
                            "Case When ContractPriceIncludeTax=0 Then Price Else Price/(1+isnull(TaxRate,0)) End As 批量不含税价, PricePlusTax As 批量含税价, " & _
                            "Case When ContractPriceIncludeTax=0 Then SamplePrice Else SamplePrice/(1+isnull(TaxRate,0)) End As 样品不含税价, SamplePricePlusTax As 样品含税价 " & _
                            "From cu_pr  " & _
                            " Where  '" & Get_SD() & "' >= ExpireDate  And (isnull(PricePlusTax,0)<>0 Or Isnull(SamplePricePlusTax,0)<>0) "
        Return S
    End Function

    ''' <summary>
    ''' Reads the BBP value per PS_ID for the fixed company whose ID comes from the ERP module, not
    ''' from Bu.
    ''' </summary>
    Private Function SQL_Get_Price_BBP() As String
        Dim S As String
        S = "Select PS_ID, BBP From Product_BBP Where Company_ID=" & ERP.ERP_RALDATEC.RALDATEC.ID
        Return S
    End Function

    ''' <summary>
    ''' Receivable balance per facility at the start of the month, for every facility of the
    ''' company. It is the total tax-inclusive invoice amount before the month start minus the
    ''' payments before it. Example: invoices 1000, direct payments 300 and offset payments 200 give
    ''' 500.
    ''' </summary>
    Private Function SQL_NotPay_Lm() As String
        Dim iDateSD As DateTime
        iDateSD = Get_SD()
        Dim S As String

        Dim SInvoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SInvoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CI_Date<'" & iDateSD & "' "
        SInvoice &= " Group By Cu_Invoice.CF_ID "

        Dim SPay_Direct As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And Pay_Date<'" & iDateSD & "' "
        SPay_Direct &= " Group By CF_ID "

        ' Payment IDs recorded under another company but allocated to this company's invoices.
        ' Distinct keeps a payment linked to several invoices from being summed more than once in
        ' the next join.
        Dim sJoin As String = "Select Distinct  Cu_Pay.CP_ID From CU_Pay "
        sJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID

        ' Offset payments are filtered by date only. Their company is already fixed by the
        ' subquery.
        Dim SPay_Offset As String = "Select CF_ID, Sum(Pay_Money) As Pay " & _
                                  " From Cu_Pay " & _
                                  " Inner Join (" & sJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID " & _
                                  " Where  Pay_Date<'" & iDateSD & "' " & _
                                  " Group By CF_ID "

        ' Direct and offset payments are combined with UNION ALL and summed again, so each
        ' facility ends up with one payment total.
        Dim SPay As String = "Select CF_ID, Sum(Pay) As Pay " & _
                             " From ((" & SPay_Direct & ")  Union All  (" & SPay_Offset & ")) As PPlus " & _
                             " Group By CF_ID "

        ' The FULL OUTER JOIN keeps facilities that have only invoices or only payments. Isnull
        ' supplies 0 for the missing side and the facility ID from whichever side exists.
        S = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
            "(" & SInvoice & ") As IV " & _
            " Full Outer Join (" & SPay & ") As P On IV.CF_ID=P.CF_ID "
        Return S
    End Function

    ''' <summary>
    ''' Same balance as SQL_NotPay_Lm, but measured at the exclusive end of the report month and
    ''' limited to the current CF_ID field.
    ''' </summary>
    Private Function SQL_NotPay() As String
        Dim CFC As Integer = CF_ID
        Dim iDateED As DateTime
        iDateED = Get_ED()
        Dim S As String

        Dim SInvoice As String = "Select Cu_Invoice.CF_ID,Sum(CI_MoneyPlusTax) As Invoice From Cu_Invoice "
        SInvoice &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CFC & ") And CI_Date<'" & iDateED & "' "
        SInvoice &= " Group By Cu_Invoice.CF_ID "

        Dim SPay_Direct As String = "Select CF_ID, Sum(Pay_Money) As Pay From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CFC & ") And Pay_Date<'" & iDateED & "' "
        SPay_Direct &= " Group By CF_ID "

        Dim sJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        sJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        sJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        sJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        sJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim SPay_Offset As String = "Select CF_ID, Sum(Pay_Money) As Pay " & _
                                  " From Cu_Pay " & _
                                  " Inner Join (" & sJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID " & _
                                  " Where CF_ID In (" & CFC & ") And Pay_Date<'" & iDateED & "' " & _
                                  " Group By CF_ID "

        Dim SPay As String = "Select CF_ID, Sum(Pay) As Pay " & _
                             " From ((" & SPay_Direct & ")  Union All  (" & SPay_Offset & ")) As PPlus " & _
                             " Group By CF_ID "

        S = "Select Isnull(IV.CF_ID, P.CF_ID) AS CF_ID, Isnull(Invoice,0) - Isnull(Pay,0) As LeftPay From " & _
            "(" & SInvoice & ") As IV " & _
            " Full Outer Join (" & SPay & ") As P On IV.CF_ID=P.CF_ID "
        Return S
    End Function

    ''' <summary>
    ''' Payments in the report month for the current facility, direct plus offset. Is_Acceptance
    ''' null or 0 counts as Cash and 1 counts as Acceptance, while Pay counts every row. Example:
    ''' 500 cash and 300 acceptance give Pay 800.
    ''' </summary>
    Private Function SQL_Pay() As String
        Dim CF_List As String = CF_ID

        'Direct Pay
        Dim SPay_Direct As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        ' A payment whose Is_Acceptance holds any value other than 0, 1 or null counts only in
        ' Pay, not in Cash or Acceptance.
        SPay_Direct &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SPay_Direct &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SPay_Direct &= " From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_List & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Direct &= " Group By CF_ID "

        'Offset Pay
        Dim SJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim SPay_Offset As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SPay_Offset &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SPay_Offset &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SPay_Offset &= " From Cu_Pay "
        SPay_Offset &= " Inner Join (" & SJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SPay_Offset &= " Where CF_ID In (" & CF_List & ") And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Offset &= " Group By CF_ID "

        ' Re-summing after UNION ALL merges direct and offset rows of the same facility into one
        ' row.
        Dim SPay As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
                             " From ((" & SPay_Direct & ")  Union All  (" & SPay_Offset & ")) As PPlus " & _
                             " Group By CF_ID "

        Return SPay
    End Function

    ''' <summary>
    ''' Year-to-date form of SQL_Pay, running from 1 January of Ye to the end of the report month.
    ''' </summary>
    Private Function SQL_Pay_Accu() As String
        Dim SD As New DateTime(Ye, 1, 1)
        Dim CF_List As String = CF_ID

        'Direct Pay
        Dim SPay_Direct As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SPay_Direct &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SPay_Direct &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SPay_Direct &= " From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID In (" & CF_List & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Direct &= " Group By CF_ID "

        'Offset Pay
        Dim SJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID

        Dim SPay_Offset As String = "Select CF_ID, Sum(Pay_Money) As Pay, "
        SPay_Offset &= " Sum(Case When isnull(Is_Acceptance,0)=0 Then Pay_Money Else 0 End) As Cash, "
        SPay_Offset &= " Sum(Case When isnull(Is_Acceptance,0)=1 Then Pay_Money Else 0 End) As Acceptance "
        SPay_Offset &= " From Cu_Pay "
        SPay_Offset &= " Inner Join (" & SJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SPay_Offset &= " Where CF_ID In (" & CF_List & ") And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Offset &= " Group By CF_ID "

        Dim SPay As String = "Select CF_ID, Sum(Pay) As Pay, Sum(Cash) As Cash, Sum(Acceptance) As Acceptance " & _
                             " From ((" & SPay_Direct & ")  Union All  (" & SPay_Offset & ")) As PPlus " & _
                             " Group By CF_ID "

        Return SPay
    End Function
#End Region

#Region "Show Detail"
    ''' <summary>
    ''' Calls a method by name through reflection. The name is matched case-insensitively against
    ''' public instance methods, and the target must take exactly two Integer arguments. A missing
    ''' name leaves GetMethod returning Nothing, and a name shared by overloads makes GetMethod
    ''' throw.
    ''' </summary>
    Sub ShowDetail(ByVal ShowDetailSubName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer)
        Me.GetType().GetMethod(ShowDetailSubName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
    End Sub
    ''' <summary>
    ''' Called by the grid's owner when a cell is entered. It shows the details behind the cell,
    ''' choosing by the column's Name, not by the caption Exe_SetupColumnHeader assigns.
    ''' </summary>
    Public Sub fgMR_EnterCell()
        'EnterCell Event
        If fgMR Is Nothing Then Exit Sub
        ' Column 0 holds the row numbers written by Exe_Format_Data, and rows above Rows.Fixed are
        ' headers, so neither has details.
        If fgMR.Col <= 0 Or fgMR.Row < fgMR.Rows.Fixed Then Exit Sub
        If Not fgMR.DataSource Is Nothing AndAlso fgMR.Rows.Count > fgMR.Row Then
            If fgMR.Cols.Contains("CF_ID") Then
                ' Subtotal rows have no PS_ID, so they are skipped here and the detail grid keeps
                ' whatever it showed before.
                If Not IsDBNull(fgMR(fgMR.Row, "CF_ID")) AndAlso fgMR(fgMR.Row, "CF_ID") <> 0 _
                    AndAlso Not IsDBNull(fgMR(fgMR.Row, "PS_ID")) AndAlso fgMR(fgMR.Row, "PS_ID") <> 0 Then
                    Dim CFID As Integer = fgMR(fgMR.Row, "CF_ID")
                    Dim PMID As Integer = fgMR(fgMR.Row, "Program_ID")
                    Dim PSID As Integer = fgMR(fgMR.Row, "PS_ID")

                    Select Case fgMR.Cols(fgMR.Col).Name
                        Case "结算上月结余"
                            ShowDetail_NotInvoicedLm(CFID, PMID, PSID)
                        Case "结算本月入库"
                            ShowDetail_Sale(CFID, PMID, PSID)
                        Case "结算数量", "金额"
                            ShowDetail_InvoicedQty(CFID, PMID, PSID)
                        Case "结算本月结余"
                            ShowDetail_NotInvoiced(CFID, PMID, PSID)
                        Case "应收款上月结余"
                            ShowDetail_NotPayLM(CFID)
                        Case "本月结算"
                            ShowDetail_Invoiced(CFID, PMID)
                        Case "模具费"
                            ShowDetail_Invoiced_Plus(CFID, PMID)
                        Case "扣款"
                            ShowDetail_Invoiced_Minus(CFID, PMID)
                        Case "转账"
                            ShowDetail_Cash(CFID)
                        Case "承兑"
                            ShowDetail_Acceptance(CFID)
                        Case "应收款本月结余"
                            ShowDetail_NotPay(CFID)
                        Case "累计发货数量"
                            ShowDetail_Sale_Accu(CFID, PMID, PSID)
                        Case "累计结算数量", "累计结算金额"
                            ShowDetail_Invoiced_Accu(CFID, PMID, PSID)
                        Case "累计结算金额汇总"
                            ShowDetail_Invoiced_Value_Accu(CFID)
                        Case "累计回款"
                            ShowDetail_Pay_Accu(CFID)
                        Case "累计扣款"
                            ShowDetail_Invoiced_Minus_Accu(CFID)
                        ' Clearing the detail grid keeps an unrelated column from showing details
                        ' left over from the previous cell.
                        Case Else
                            DgvDetail.DataSource = Nothing
                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each ShowDetail method binds its GetDetail result and then formats and hides columns by the
    ''' names that query produced. 事业部 and 客户 come from Get_CF_CC and are hidden after binding.
    ''' </summary>
    Public Sub ShowDetail_NotInvoicedLm(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_NotInvoicedLM(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数,本月开票数", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Builds the detail for the month before the report month, so its 未开票数 sum lines up with the
    ''' grid's 结算上月结余. The helpers GetLM_Ye and GetLM_Mo receive the first day of the report month.
    ''' </summary>
    Function GetDetail_NotInvoicedLM(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim LM_Y, LM_M As Integer
        LM_Y = GetLM_Ye(New DateTime(Ye, Mo, 1))
        LM_M = GetLM_Mo(New DateTime(Ye, Mo, 1))
        Return GetTable(SQL_Not_Invoiced_Qty_Detail_LM(LM_Y, LM_M, CF_ID, Program_ID, PS_ID))
    End Function

    ''' <summary>
    ''' One row per sale row of the facility, project and product up to the end of Y/M that still
    ''' has an open quantity. It also lists the invoices dated in the following month that settle
    ''' it. Because the caller passes the previous month, that following month is the report month.
    ''' </summary>
    Function SQL_Not_Invoiced_Qty_Detail_LM(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) _
        As String
        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)
        Dim NM_Y, NM_M As Integer
        NM_Y = GetNM_Ye(Y, M)
        NM_M = GetNM_Mo(Y, M)
        Dim NM_SD As DateTime = Get_SD(NM_Y, NM_M)
        Dim NM_ED As DateTime = Get_ED(NM_Y, NM_M)

        Dim GetInvoice As String

        GetInvoice = "Select "
        GetInvoice &= " Cu_Invoice.CI_No, SV_CII.SV_ID, SV_CII.Qty "
        GetInvoice &= " From Cu_Invoice "
        GetInvoice &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        GetInvoice &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        GetInvoice &= " Where "
        GetInvoice &= " Cu_Invoice.CI_Date> = '" & NM_SD & "' And Cu_Invoice.CI_Date< '" & NM_ED & "' "
        GetInvoice &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        GetInvoice &= " And Not Cu_Invoice.CI_Type=4 "

        Dim GetInvoice_Gp As String
        ' Groups the next month's invoice lines per sale row: Qty is summed and the invoice
        ' numbers are joined into one string.
        GetInvoice_Gp = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' STUFF around FOR XML PATH('') joins ',' + CI_No for every matching row and then removes
        ' the leading comma. Example: invoices A1 and B2 give "A1,B2". The same GetInvoice text is
        ' embedded twice, once for the inner lookup b and once for the outer rows a.
        GetInvoice_Gp &= "stuff((Select ',' + CI_No From (" & GetInvoice & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & GetInvoice & ") As a "
        GetInvoice_Gp &= " Group By a.SV_ID "

        Dim Qty_Invoiced_Sql_Lm As String = " Select "
        Qty_Invoiced_Sql_Lm &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        Qty_Invoiced_Sql_Lm &= " From Sale_Value "
        Qty_Invoiced_Sql_Lm &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        Qty_Invoiced_Sql_Lm &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        Qty_Invoiced_Sql_Lm &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        Qty_Invoiced_Sql_Lm &= " Where "
        Qty_Invoiced_Sql_Lm &= " Sale_Value.S_Date <'" & ED & "' "
        Qty_Invoiced_Sql_Lm &= " And S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        Qty_Invoiced_Sql_Lm &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        Qty_Invoiced_Sql_Lm &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        Qty_Invoiced_Sql_Lm &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        Qty_Invoiced_Sql_Lm &= " And CU_Invoice.CI_Date <'" & ED & "' "
        Qty_Invoiced_Sql_Lm &= " Group By Sale_Value.SV_ID "

        ' Open quantity is the signed original quantity minus what was invoiced before ED, with
        ' Isnull giving 0 when nothing was invoiced. Example: 50 shipped and 20 invoiced gives 30.
        Dim S As String = "Select " & Get_CF_CC(CF_ID) & " S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数, "
        S &= " n.CI_No As 本月开票号, n.Qty As 本月开票数 "
        S &= " From Sale_Value "
        S &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        S &= " Left Join (" & Qty_Invoiced_Sql_Lm & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        ' A LEFT JOIN, so open rows with no invoice in the report month still appear with empty
        ' invoice columns.
        S &= " Left Join (" & GetInvoice_Gp & ") As n On Sale_Value.SV_ID=n.SV_ID "

        S &= " Where "
        S &= " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        S &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        ' Fully invoiced sale rows are dropped, which matches the zero filter in
        ' SQL_Not_Invoiced_Qty.
        S &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return S

    End Function

    ''' <summary>
    ''' Per-sale-row detail of the open quantity at the end of Y/M. It lists every invoice already
    ''' linked to each row as "number date", with dates in CONVERT style 111 (yyyy/mm/dd).
    ''' </summary>
    Private Function SQL_Not_Invoiced_Qty_Detail(ByVal Y As Integer, ByVal M As Integer, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As String


        Dim SD As DateTime = Get_SD(Y, M)
        Dim ED As DateTime = Get_ED(Y, M)

        Dim Qty_Invoiced_Sql As String = " Select "
        Qty_Invoiced_Sql &= " Sale_Value.SV_ID, Sum(SV_Cii.Qty) As Invoiced_Qty "
        Qty_Invoiced_Sql &= " From Sale_Value "
        Qty_Invoiced_Sql &= " Inner Join SV_CII On Sale_Value.SV_ID=SV_CII.SV_ID "
        Qty_Invoiced_Sql &= " Inner Join CII On SV_CII.CII_ID=CII.CII_ID "
        Qty_Invoiced_Sql &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID "
        Qty_Invoiced_Sql &= " Where "
        Qty_Invoiced_Sql &= "  S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        Qty_Invoiced_Sql &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        Qty_Invoiced_Sql &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        Qty_Invoiced_Sql &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        Qty_Invoiced_Sql &= " And CU_Invoice.CI_Date <'" & ED & "' "
        Qty_Invoiced_Sql &= " Group By Sale_Value.SV_ID "

        ' The INNER JOIN limits this subquery to open sale rows that already have some invoiced
        ' quantity. It only restricts which invoices the next step looks up.
        Dim Get_SV_Qty As String = "Select "
        Get_SV_Qty &= " Sale_Value.SV_ID, S_Date As 日期,  Ac_Title.Ac_Title As 科目,"
        Get_SV_Qty &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        Get_SV_Qty &= " From Sale_Value "
        Get_SV_Qty &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        Get_SV_Qty &= " Inner Join (" & Qty_Invoiced_Sql & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        Get_SV_Qty &= " Where "
        Get_SV_Qty &= " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        Get_SV_Qty &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        Get_SV_Qty &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        Get_SV_Qty &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        Get_SV_Qty &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "

        Dim GetInvoice As String

        GetInvoice = "Select "
        GetInvoice &= " Cu_Invoice.CI_No,Cu_Invoice.CI_Date,  SV_CII.SV_ID, SV_CII.Qty "
        GetInvoice &= " From Cu_Invoice "
        GetInvoice &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        GetInvoice &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        ' Joining on the open-row list confines the invoice numbers to sale rows still in the
        ' result. CI_Type 4 invoices are excluded, and there is no date limit here.
        GetInvoice &= " Inner Join (" & Get_SV_Qty & ") As sl on sl.SV_ID=SV_CII.SV_ID "
        GetInvoice &= " Where "
        GetInvoice &= "  Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        GetInvoice &= " And Not Cu_Invoice.CI_Type=4 "

        Dim GetInvoice_Gp As String
        GetInvoice_Gp = "Select a.SV_ID, Sum(a.Qty) As Qty, CI_No="
        ' Same FOR XML PATH joining as in the previous-month query, but each item is the invoice
        ' number followed by its date.
        GetInvoice_Gp &= "stuff((Select ',' + CI_No+' '+ CONVERT(varchar(100), CI_Date,111) From (" & GetInvoice & ") As b where b.SV_ID=a.SV_ID for xml path('')),1,1,'') From (" & GetInvoice & ") As a "
        GetInvoice_Gp &= " Group By a.SV_ID "

        ' The final SELECT starts again from Sale_Value and LEFT-joins both subqueries. Open rows
        ' with no invoice at all are therefore kept, with a null 已开票数 and 发票号.
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " Sale_Value.SV_ID, S_Date As 日期, Ac_Title.Ac_Title As 科目,"
        S &= " Sale_Value.Ac_IO*Sale_Value.S_Qty As 原数量, IVed.Invoiced_Qty As 已开票数, n.CI_No As 发票号, "
        S &= " Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0) As 未开票数  "
        S &= " From Sale_Value "
        S &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID = Ac_Title.Ac_Title_ID "
        S &= " Left Join (" & Qty_Invoiced_Sql & ") As IVed On Sale_Value.SV_ID=IVed.SV_ID "
        S &= " Left Join (" & GetInvoice_Gp & ") As n on N.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " S_Date>='2014-1-1' And S_Date <'" & ED & "' "
        S &= " And Not (S_Date<'2015-1-1' And S_Invoice=0) "
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Sale_Value.CF_ID=" & CF_ID & "And Sale_Value.Program_ID=" & Program_ID & " And Sale_Value.PS_ID=" & PS_ID
        S &= " And (Sale_Value.Ac_IO*Sale_Value.S_Qty - Isnull(Invoiced_Qty,0)) <>0 "
        Return S

    End Function

    Public Sub ShowDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Sale(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Individual sale rows of the report month for one facility, project and product, signed by
    ''' Ac_IO and ordered by date. Their 数量 sum is what CheckSum compares with 结算本月入库.
    ''' </summary>
    Function GetDetail_Sale(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " Sale_Value.S_Date As 日期, Ac_Title.Ac_Title As 科目, Sale_Value.Ac_IO*S_Qty As 数量 "
        S &= "  From Sale_Value "
        S &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        S &= " Where Sale_Value.Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & Get_SD() & "' And S_Date< '" & Get_ED() & "'"
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        S &= " Order By S_Date "
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Sale_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "数量", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date sale quantity grouped by calendar month number. Months without sales return no
    ''' row. Example: Mo=3 gives at most rows 1, 2 and 3.
    ''' </summary>
    Function GetDetail_Sale_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " DatePart(month,S_Date) As 月份, Sum(Sale_Value.Ac_IO*S_Qty) As 数量 "
        S &= "  From Sale_Value "
        S &= " Inner Join Ac_Title On Sale_Value.Ac_Title_ID=Ac_Title.Ac_Title_ID "
        S &= " Where Sale_Value.Bu_ID=" & Bu.ID & " And CF_ID= " & CF_ID & " And S_Date>='" & SD & "' And S_Date< '" & Get_ED() & "'"
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " And Program_ID=" & Program_ID & " And PS_ID=" & PS_ID
        S &= "Group By DatePart(month,S_Date) "
        S &= " Order By DatePart(month,S_Date) "
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_InvoicedQty(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(dgvRDetail, "含税单价", "###,###,###,###,###,##0.##########")
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Each invoice link of the month for one facility, project and product. 含税单价 is
    ''' (1+TaxRate)*Price and 含税金额 is Qty times that. Example: Qty 10 at 2.26 gives 22.6. Both the
    ''' 结算数量 and 金额 columns show and check against this one table.
    ''' </summary>
    Function GetDetail_InvoicedQty(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " Cu_Invoice.CI_Date As 开票日期, CI_No As 发票号码, " & _
            " SV_CII.Qty As 开票数量, (1+ isnull(CII.TaxRate,0))*CII.Price As 含税单价, " & _
            " SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price As 含税金额 "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_Cii On Sv_Cii.CII_ID=Cii.Cii_ID "
        S &= " Inner Join Sale_Value as SV On Sv.Sv_ID=Sv_Cii.Sv_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID & "And SV.Program_ID=" & Program_ID & " And CII.PS_ID=" & PS_ID
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Sv.Ac_Title_ID In (2300,2302,2350) "
        Return GetTable(S)
    End Function

    ''' <summary>
    ''' Hides empty columns first, then applies formats, then hides the identity columns and SV_ID
    ''' by name.
    ''' </summary>
    Public Sub ShowDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_NotInvoiced(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Hide_Columns_Empty(dgvRDetail, "事业部,客户,SV_ID")
        DV_Format_Columns(dgvRDetail, "原数量,已开票数,未开票数", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户,SV_ID")
    End Sub

    ''' <summary>
    ''' Uses the report month itself, so its 未开票数 sum lines up with 结算本月结余.
    ''' </summary>
    Function GetDetail_NotInvoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Return GetTable(SQL_Not_Invoiced_Qty_Detail(Ye, Mo, CF_ID, Program_ID, PS_ID))
    End Function

    ''' <summary>
    ''' Unlike the other ShowDetail methods, this one binds the new table without first setting
    ''' DataSource to Nothing.
    ''' </summary>
    Public Sub ShowDetail_NotPayLM(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_NotPayLM(CF_ID)
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Invoices of the company and facility dated before the month start that were still unpaid at
    ''' that date. Paid amounts come from Cu_Pay_Invoice allocations (PI_Money) on payments dated
    ''' before the month start, summed per invoice. Example: invoice 1000 with 400 allocated shows
    ''' 600 unpaid.
    ''' </summary>
    Function GetDetail_NotPayLM(ByVal CF_ID As Integer) As DataTable
        Dim SD As DateTime = Get_SD()
        Dim GetPay As String
        GetPay = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        GetPay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        GetPay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        GetPay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        GetPay &= " And Cu_Pay.Pay_Date<'" & SD & "' "
        GetPay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim S As String
        S = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额 From Cu_Invoice "
        S &= " Left Join (" & GetPay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        S &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & SD & "' "
        ' Invoices fully covered by allocations drop out. Overpaid invoices stay, with a negative
        ' 未支付金额.
        S &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return GetTable(S)

    End Function

    ''' <summary>
    ''' Returns a SELECT-list fragment of two quoted constants, the business unit's CC name and the
    ''' facility's Chinese name, each passed through DC.Y. It ends with ", " so callers append the
    ''' remaining columns straight after it. A facility object is built on every call.
    ''' </summary>
    Function Get_CF_CC(ByVal CF_ID As Integer) As String
        Dim CF As New ERP.t_Customer_Facility(CF_ID)
        Return " '" & DC.Y(iBu.CC.f_CC_Name) & "' As 事业部, '" & DC.Y(CF.f_CF_Chinese_Name) & "' As 客户, "
    End Function

    Public Sub ShowDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced_Accu(CF_ID, Program_ID, PS_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(DgvDetail, "开票数量", "###,###,###,###,###,##0.##")
        DV_Format_Columns(DgvDetail, "含税金额", "###,###,###,###,###,##0.00")
        DV_Hide_Columns(DgvDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date invoiced quantity and tax-inclusive value per invoice month for one facility,
    ''' project and product. It serves both the 累计结算数量 and 累计结算金额 checks.
    ''' </summary>
    Function GetDetail_Invoiced_Accu(ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty) As 开票数量, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额  "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID & " And CII.PS_ID=" & PS_ID
        S &= " And Not Cu_Invoice.CI_Type=4 "
        S &= " And Sale_Value.Program_ID=" & Program_ID
        S &= " And Sale_Value.Ac_Title_ID In (2300,2302,2350) "
        S &= " Group by DatePart(Month,CI_Date)"
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced_Value_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "含税金额", "###,###,###,###,###,##0.00")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Facility-level year-to-date tax-inclusive value per invoice month. No project, account-title
    ''' or CI_Type filter is applied, so every invoice line of the facility in the business unit is
    ''' counted.
    ''' </summary>
    Function GetDetail_Invoiced_Value_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " DatePart(Month,CI_Date) As 月份, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 含税金额 "
        S &= " From Cu_Invoice "
        S &= " Inner Join Cii On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On Cii.CII_ID=SV_CII.CII_ID "
        S &= " Inner Join Sale_Value On SV_CII.SV_ID=Sale_Value.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID=" & CF_ID
        S &= " Group by DatePart(Month,CI_Date)"
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Pay_Accu(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Pay_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date payments per month for one facility: direct payments of the company plus offset
    ''' payments recorded under other companies.
    ''' </summary>
    Function GetDetail_Pay_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As New DateTime(Ye, 1, 1)

        'Direct Pay
        Dim SPay_Direct As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额"
        SPay_Direct &= " From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Direct &= "  Group by DatePart(Month,Pay_Date)"

        'Offset Pay
        Dim SJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        ' Payments linked to this company's invoices but recorded under another company. The
        ' subquery is narrowed to this facility.
        SJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SJoin &= " And CU_Pay.CF_ID=" & CF_ID

        Dim SPay_Offset As String = "Select DatePart(Month,Pay_Date) As 月份, Sum(Pay_Money) As 金额 "
        SPay_Offset &= " From Cu_Pay "
        SPay_Offset &= " Inner Join (" & SJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SPay_Offset &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & SD & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Offset &= "  Group by DatePart(Month,Pay_Date)"

        ' The outer GROUP BY merges direct and offset rows of the same month. Example: March
        ' direct 300 and offset 200 give one March row of 500.
        Return GetTable("Select " & Get_CF_CC(CF_ID) & "月份, Sum(金额) As 金额 " & _
                        "From (" & SPay_Direct & " Union All " & SPay_Offset & ") As Ux " & _
                        "Group By 月份 " & _
                        "Order By 月份 ", True)
    End Function

    Public Sub ShowDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' One row per invoice in the month that has lines for the project in the first account-title
    ''' group. 金额 is the whole invoice total, while 结算金额 sums only the matching lines, so the two
    ''' differ when an invoice spans several projects.
    ''' </summary>
    Function GetDetail_Invoiced(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, " & _
            "Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        S &= " From Cu_Invoice "
        S &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        S &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID = " & CF_ID
        S &= " And Sale_Value.Program_ID=" & Program_ID
        S &= " And Sale_Value.Ac_Title_ID in (2300,2302,2350) "
        ' CI_ID is in the grouping, so two invoices that share a date, number and total still stay
        ' as separate rows.
        S &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced_Plus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same shape as GetDetail_Invoiced but for the second account-title group, so its 结算金额 sum
    ''' lines up with the 模具费 column.
    ''' </summary>
    Function GetDetail_Invoiced_Plus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额, Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额  "
        S &= " From Cu_Invoice "
        S &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        S &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID = " & CF_ID
        S &= " And Sale_Value.Program_ID=" & Program_ID
        S &= " And Sale_Value.Ac_Title_ID in (2305,2349) "
        S &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced_Minus(CF_ID, Program_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same shape but for the third account-title group, so its 结算金额 sum lines up with the 扣款
    ''' column.
    ''' </summary>
    Function GetDetail_Invoiced_Minus(ByVal CF_ID As Integer, ByVal Program_ID As Integer) As DataTable
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        S &= " From Cu_Invoice "
        S &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        S &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & Get_SD() & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID = " & CF_ID
        S &= " And Sale_Value.Program_ID=" & Program_ID
        S &= " And Sale_Value.Ac_Title_ID in (2351,2399) "
        S &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(S)
    End Function

    Public Sub ShowDetail_Cash(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Cash(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Each non-acceptance payment in the month for one facility, direct and offset. Both halves of
    ''' the UNION ALL must produce the same columns in the same order, so each half calls Get_CF_CC
    ''' itself.
    ''' </summary>
    Function GetDetail_Cash(ByVal CF_ID As Integer) As DataTable
        Dim SPay_Direct As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SPay_Direct &= " From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Direct &= " And  isnull(Is_Acceptance,0)=0 "

        'Offset Pay
        Dim SJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        ' Offset payments are found through their invoice allocations to this company and limited
        ' to this facility before the outer query filters them by date.
        SJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SJoin &= " And CU_Pay.CF_ID=" & CF_ID

        Dim SPay_Offset As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额 "
        SPay_Offset &= " From Cu_Pay "
        SPay_Offset &= " Inner Join (" & SJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SPay_Offset &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Offset &= " And  isnull(Is_Acceptance,0)=0 "

        Return GetTable(SPay_Direct & " Union All " & SPay_Offset)
    End Function

    Public Sub ShowDetail_Acceptance(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Acceptance(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same two-part union as GetDetail_Cash but for acceptance payments (Is_Acceptance=1), with
    ''' the acceptance number and due date added to both halves.
    ''' </summary>
    Function GetDetail_Acceptance(ByVal CF_ID As Integer) As DataTable
        Dim SPay_Direct As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SPay_Direct &= " From Cu_Pay "
        SPay_Direct &= " Where Company_ID=" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Direct &= " And  isnull(Is_Acceptance,0)=1 "

        'Offset Pay
        Dim SJoin As String = "Select Distinct Cu_Pay.CP_ID From CU_Pay "
        SJoin &= DC.Join("CU_Pay", "CU_Pay_Invoice", "CP_ID")
        SJoin &= DC.Join("CU_Pay_Invoice", "Cu_Invoice", "CI_ID")
        SJoin &= " Where CU_Invoice.Company_ID=" & iBu.Company.ID
        SJoin &= " And CU_Pay.Company_ID<>" & iBu.Company.ID
        SJoin &= " And CU_Pay.CF_ID=" & CF_ID

        Dim SPay_Offset As String = "Select " & Get_CF_CC(CF_ID) & "Pay_Date As 支付日期, Pay_Money As 金额, Acceptance_No As 承兑号码, Acceptance_Due_Date As 到期日 "
        SPay_Offset &= " From Cu_Pay "
        SPay_Offset &= " Inner Join (" & SJoin & ") As P2 On P2.CP_ID=Cu_Pay.CP_ID "
        SPay_Offset &= " Where Company_ID<>" & iBu.Company.ID & " And CF_ID =" & CF_ID & " And Pay_Date>='" & Get_SD() & "' And Pay_Date<'" & Get_ED() & "' "
        SPay_Offset &= " And  isnull(Is_Acceptance,0)=1 "

        Return GetTable(SPay_Direct & " Union All " & SPay_Offset)
    End Function

    Public Sub ShowDetail_NotPay(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_NotPay(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(dgvRDetail, "金额,未支付金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Same unpaid-invoice logic as GetDetail_NotPayLM, but the cutoff is the exclusive end of the
    ''' report month and each row also shows the expected payment date.
    ''' </summary>
    Function GetDetail_NotPay(ByVal CF_ID As Integer) As DataTable
        Dim ED As DateTime = Get_ED()
        Dim GetPay As String
        GetPay = "Select Cu_Pay_Invoice.CI_ID, Sum(PI_Money) As CPI_Money From Cu_Pay_Invoice "
        GetPay &= " Inner Join Cu_Pay On Cu_Pay.CP_ID=Cu_Pay_Invoice.CP_ID "
        GetPay &= " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID "
        GetPay &= " Where Cu_Invoice.CF_ID=" & CF_ID
        GetPay &= " And Cu_Pay.Pay_Date<'" & ED & "' "
        GetPay &= " Group By Cu_Pay_Invoice.CI_ID "

        Dim S As String
        S = "Select " & Get_CF_CC(CF_ID) & "CI_Date As 发票日期, CI_No As 号码,  CI_MoneyPlusTax  As 金额, CI_MoneyPlusTax - Isnull(CPI_Money,0) As 未支付金额, Expect_Pay_Date As 应付日期 From Cu_Invoice "
        S &= " Left Join (" & GetPay & ") As CPI On CPI.CI_ID=Cu_Invoice.CI_ID "
        S &= " Where Cu_Invoice.Company_ID=" & iBu.Company.ID & " And CF_ID = " & CF_ID & " And CI_Date<'" & ED & "' "
        S &= " And Not CI_MoneyPlusTax - Isnull(CPI_Money,0) = 0 "
        Return GetTable(S)
    End Function

#Region "Pay And Invoiced Till Last Month Tab"

    Public Sub ShowDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer)
        Dim DT As DataTable
        DT = GetDetail_Invoiced_Minus_Accu(CF_ID)
        dgvRDetail.DataSource = Nothing
        dgvRDetail.DataSource = DT
        DV_Format_Columns(DgvDetail, "金额,结算金额", "###,###,###,###,###,##0.##")
        DV_Hide_Columns(dgvRDetail, "事业部,客户")
    End Sub

    ''' <summary>
    ''' Year-to-date invoices with lines in the third account-title group, across all projects of
    ''' the facility. 结算金额 sums only those lines.
    ''' </summary>
    Function GetDetail_Invoiced_Minus_Accu(ByVal CF_ID As Integer) As DataTable
        Dim SD As New DateTime(Ye, 1, 1)
        Dim S As String = "Select " & Get_CF_CC(CF_ID)
        S &= " CI_Date As 发票日期, CI_No As 号码, CI_MoneyPlusTax As 金额,Sum(SV_CII.Qty*(1+ isnull(CII.TaxRate,0))*CII.Price) As 结算金额 "
        S &= " From Cu_Invoice "
        S &= " Inner Join CII On Cu_Invoice.CI_ID=CII.CI_ID "
        S &= " Inner Join SV_CII On SV_CII.CII_ID=CII.CII_ID "
        S &= " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID "
        S &= " Where "
        S &= " Cu_Invoice.Bu_ID=" & iBu.ID
        S &= " And Cu_Invoice.CI_Date> = '" & SD & "' And Cu_Invoice.CI_Date< '" & Get_ED() & "' "
        S &= " And Cu_Invoice.CF_ID = " & CF_ID
        S &= " And Sale_Value.Ac_Title_ID in (2351,2399) "
        S &= " Group By Cu_Invoice.CI_ID, CI_Date,CI_No,CI_MoneyPlusTax"
        Return GetTable(S)
    End Function
#End Region

#End Region
    ''' <summary>
    ''' Expects a bound grid that contains every column name used below. Looking up a missing name
    ''' through Cols(...) fails.
    ''' </summary>
    Sub Exe_SetupColumnHeader()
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

        ' Moves the caption row to index 1, which frees row 0 for the group labels written below.
        ' The grid therefore needs at least two fixed rows.
        fgMR.Rows(0).Move(1)

        'Setup Header
        Dim ColToMerge As New List(Of String)

        ' One label for each column from index 1 onward, 34 entries in all. A grid with more than
        ' 35 columns makes ColToMerge(i - 1) go out of range. Repeated labels such as 本月结算 mark
        ' the columns that share a group header.
        ColToMerge.AddRange(New String() {"CF_ID", "客户", "Program_ID", "项目", "No", "Product_ID", "PS_ID", "名称", "编码", "客户图号", "版本", _
                                          "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", "本月结算", _
                                          "客户处结余金额", "客户处结余金额汇总", _
                                          "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", "应收款", _
                                          "本年累计", "本年累计", "本年累计", "本年累计", "本年累计", "本年累计"})

        For i = 1 To fgMR.Cols.Count - 1
            fgMR(0, i) = ColToMerge(i - 1)
        Next

        ' Both header rows and every column allow merging, so cells holding equal text can join
        ' into one header cell under the grid's merge mode.
        fgMR.Rows(0).AllowMerging = True
        fgMR.Rows(1).AllowMerging = True
        fgMR.Rows(0).TextAlign = TextAlignEnum.CenterCenter
        fgMR.Rows(1).TextAlign = TextAlignEnum.CenterCenter
        For i = 0 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowMerging = True
        Next
        ' CF_ID stays in the grid for the detail and check lookups but is hidden from view.
        cfg_Hide_Columns(fgMR, "CF_ID")
        cfg_Set_Col_Merging(fgMR, "CF_ID,客户", True)
        cfg_Set_Width(fgMR, "客户", 40)
        cfg_AutoSize_Columns(fgMR, "PS_ID,版本")

        ' Every column from 结算上月结余 onward is a quantity or amount column and gets the same width
        ' of 65.
        Dim StartCol As Integer = fgMR.Cols("结算上月结余").Index

        For i = StartCol To fgMR.Cols.Count - 1
            fgMR.Cols(i).Width = 65
        Next
        ' Sorting is turned off so the row order that the subtotals and merged ranges depend on
        ' cannot change.
        For i = 1 To fgMR.Cols.Count - 1
            fgMR.Cols(i).AllowSorting = False
        Next

    End Sub
    Sub Exe_Format_Data()
        ' Freezes the columns up to 版本 so the identifying columns stay visible while the amount
        ' columns scroll.
        fgMR.Cols.Frozen = fgMR.Cols("版本").Index

        cfg_Hide_Columns(fgMR, "Product_ID,No,Program_ID")
        cfg_Hide_Columns(fgMR, "客户图号,名称")
        cfg_Set_Width(fgMR, "项目", 100)

        ' Writes a 1-based data row number into column 0. Example: with two fixed rows, grid row 2
        ' shows 1.
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            fgMR(i, 0) = i - fgMR.Rows.Fixed + 1
        Next

        cfg_Format_Columns(fgMR, "金额,结余金额汇总,应收款上月结余,本月结算,模具费,扣款,转账,承兑,应收款本月结余,本月出库金额汇总,累计结算金额,累计结算金额汇总,累计回款,累计扣款", _
                           "###,###,###,###,###,##0.00")
        cfg_Format_Columns(fgMR, "累计入库,累计出库,累计结算数量", "###,###,###,###,###,##0.##")
        cfg_Format_Columns(fgMR, "不变价,单价不含税,单价含税", "###,###,###,###,###,##0.##########")

        cfg_AutoSize_Columns(fgMR, "CF_ID,No,版本,PS_ID,编码")

        ' These two price columns are formatted first and then hidden. They keep their values,
        ' which MarkObsoletePrice reads.
        cfg_Hide_Columns(fgMR, "不变价,单价含税")

    End Sub
    Sub Exe_SubTotal_ByProgram()

        Dim IcolCF As Integer = fgMR.Cols("客户").Index
        Dim IcolProgram As Integer = fgMR.Cols("项目").Index
        ' Sets the outline tree column to 项目, the column that holds the subtotal captions.
        fgMR.Tree.Column = IcolProgram

        ' Removes the existing subtotal rows first, so repeated refreshes rebuild the subtotals
        ' instead of stacking new ones on top.
        fgMR.Subtotal(AggregateEnum.Clear)
        Dim StartCol As Integer = fgMR.Cols("结算上月结余").Index
        Dim EndCol As Integer = fgMR.Cols("结余金额").Index
        Dim i As Integer
        For i = StartCol To EndCol
            If fgMR.Cols(i).Name = "单价含税" Then Continue For
        Next
        ' Each total column is summed at level 0, grouped on 客户, and at level 1, grouped on 项目.
        ' The rows must already be ordered by customer and project so that each group is
        ' contiguous.
        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算上月结余", "{0} 合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算上月结余", "{0} 小计")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月入库", "{0} 合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月入库", "{0} 小计")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算数量", "{0} 合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算数量", "{0} 小计")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "金额", "合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "金额", "{0} 小计")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结算本月结余", "{0} 合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结算本月结余", "{0} 小计")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "结余金额", "{0} 合计")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "结余金额", "{0} 小计")
        ' No caption format is passed for the year-to-date columns.
        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计发货数量")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计发货数量")

        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算数量")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算数量")
        If _SubTotal_CF Then fgMR.Subtotal(AggregateEnum.Sum, 0, "客户", "累计结算金额")
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Sum, 1, "项目", "累计结算金额")
        ' Gives each project subtotal row the group's minimum CF_ID, so code that reads CF_ID on a
        ' row also finds one on those rows.
        If _SubTotal_Program Then fgMR.Subtotal(AggregateEnum.Min, 1, "项目", "CF_ID")
        ' Fills blank 客户 cells, such as those on subtotal rows, with the last customer name seen
        ' above them. Example: rows A, blank, B end up as A, A, B.
        Dim CF_SbLastVal As String = ""
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            If (fgMR(i, "客户") <> "" And CF_SbLastVal = "") Then CF_SbLastVal = fgMR(i, "客户")
            If (fgMR(i, "客户") = "" And CF_SbLastVal <> "") Then fgMR(i, "客户") = CF_SbLastVal
            If (fgMR(i, "客户") <> "" And CF_SbLastVal <> "") AndAlso fgMR(i, "客户") <> CF_SbLastVal Then CF_SbLastVal = fgMR(i, "客户")
        Next

    End Sub
    ''' <summary>
    ''' Does nothing until a grid with a data source is set. The grid stays hidden while subtotals
    ''' and merges rebuild, and subtotals run first because Exe_Merge_Data looks for the 小计/合计
    ''' captions they write.
    ''' </summary>
    Sub Exe_Refresh_SubTotal()
        If fgReport Is Nothing Then Return
        If fgReport.DataSource Is Nothing Then Exit Sub
        fgReport.Visible = False
        Exe_SubTotal_ByProgram()
        Exe_Merge_Data()
        fgReport.Visible = True
    End Sub

    Sub Exe_Merge_Data()
        ' Drops the ranges left by the previous refresh, then switches to Custom merging so the
        ' MergeCol and MergedRanges settings below drive the layout.
        fgMR.MergedRanges.Clear()
        fgMR.AllowMerging = AllowMergingEnum.Custom
        MergeCol(fgMR, 2, "CF_ID")
        MergeCol(fgMR, 2, "项目")
        MergeCol(fgMR, 2, "客户")
        MergeCol(fgMR, 2, "CF_ID", "结余金额汇总")
        MergeCol(fgMR, 2, "CF_ID", "应收款上月结余")
        MergeCol(fgMR, 2, "项目", "本月结算")
        MergeCol(fgMR, 2, "项目", "模具费")
        MergeCol(fgMR, 2, "项目", "扣款")
        MergeCol(fgMR, 2, "CF_ID", "转账")
        MergeCol(fgMR, 2, "CF_ID", "承兑")
        MergeCol(fgMR, 2, "CF_ID", "应收款本月结余")
        MergeCol(fgMR, 2, "CF_ID", "本月出库金额汇总")
        MergeCol(fgMR, 2, "CF_ID", "累计结算金额汇总")
        MergeCol(fgMR, 2, "CF_ID", "累计回款")
        MergeCol(fgMR, 2, "CF_ID", "累计扣款")

        'Mark Value Subtotal
        For i = fgMR.Rows.Fixed To fgMR.Rows.Count - 1
            Dim PM_Val As Object = fgMR.Rows(i)("项目")
            ' The Subtotal captions put "小计" or "合计" into 项目 on subtotal rows. Each such row gets
            ' one merged range from 项目 to 版本 that carries the caption across the hidden and narrow
            ' identifying columns.
            If CStr(PM_Val).Contains("小计") Then
                Dim cr As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cr.Data = PM_Val
                fgMR.MergedRanges.Add(cr, True)
            End If
            If CStr(PM_Val).Contains("合计") Then
                Dim cr As CellRange = fgMR.GetCellRange(i, fgMR.Cols("项目").Index, i, fgMR.Cols("版本").Index)
                cr.Data = PM_Val
                fgMR.MergedRanges.Add(cr, True)
            End If
        Next

    End Sub

#Region "Check Sum With Detail"
    ''' <summary>
    ''' Recomputes each checked column from its detail query and marks cells whose value differs by
    ''' 1 or more. Rows come from a selection spanning more than one cell, taken in either direction
    ''' (rows 5 to 3 become 3 to 5). A single-cell selection leaves both bounds at 0, which selects
    ''' every data row.
    ''' </summary>
    Public Sub CheckReportWithDetailSum()
        CheckDetailStop = False

        Dim StartRow As Integer
        Dim StopRow As Integer

        If Not fgMR.Selection.r1 = fgMR.Selection.r2 Or Not fgMR.Selection.c1 = fgMR.Selection.c2 Then
            StartRow = Math.Min(fgMR.Selection.r1, fgMR.Selection.r2)
            StopRow = Math.Max(fgMR.Selection.r1, fgMR.Selection.r2)

        End If

        If StartRow = 0 And StopRow = 0 Then
            StartRow = fgMR.Rows.Fixed
            StopRow = fgMR.Rows.Count - 1
        End If

        ' The bounds are clamped so header rows and rows past the end are never checked.
        For i = Math.Max(StartRow, fgMR.Rows.Fixed) To Math.Min(StopRow, fgMR.Rows.Count - 1)
            If CheckDetailStop Then Exit For
            StatusLabel.Text = "第" & i - fgMR.Rows.Fixed + 1 & "行"
            ' Yielding lets the grid repaint and lets a stop request set CheckDetailStop before
            ' the next row starts.
            Application.DoEvents()
            ' Each call gives the grid column, the name of the public detail method to run, and
            ' the detail column whose sum should equal the cell.
            CheckSum(i, "结算上月结余", "GetDetail_NotInvoicedLM", "未开票数")
            CheckSum(i, "结算本月入库", "GetDetail_Sale", "数量")
            CheckSum(i, "结算数量", "GetDetail_InvoicedQty", "开票数量")
            CheckSum(i, "金额", "GetDetail_InvoicedQty", "含税金额")
            CheckSum(i, "结算本月结余", "GetDetail_NotInvoiced", "未开票数")
            ' Facility-level columns are checked against queries that need only CF_ID, so these
            ' calls also run on rows that have a CF_ID but no project or product.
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

    Public Sub CheckReportWithDetailSum_Stop()
        CheckDetailStop = True
    End Sub

    ''' <summary>
    ''' Uses the "DetailNotMatch" style, which must already be defined in the grid's Styles
    ''' collection by the grid's owner.
    ''' </summary>
    Private Sub SetDetailSumNotMatchStyle(ByVal Ri As Integer, ByVal Ci As Integer)
        fgMR.SetCellStyle(Ri, Ci, fgMR.Styles("DetailNotMatch"))
    End Sub
    ''' <summary>
    ''' Runs only on rows that have CF_ID, Program_ID and PS_ID, which excludes subtotal rows. An
    ''' empty or zero cell with no detail rows counts as agreement.
    ''' </summary>
    Private Sub CheckSum(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        Dim Program_ID As Integer = DC.Isnull(fgMR(Ri, "Program_ID"), 0)
        Dim PS_ID As Integer = DC.Isnull(fgMR(Ri, "PS_ID"), 0)
        If Not CF_ID = 0 AndAlso Not Program_ID = 0 AndAlso Not PS_ID = 0 Then
            Dim NoMatch As Boolean = False
            Dim Ci As Integer = fgMR.Cols(ColName).Index
            Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID, PS_ID)
            If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                NoMatch = True : Exit Sub
            End If

            ' An empty cell is compared as 0, so a blank cell over non-empty details can still be
            ' marked.
            Dim SumVal As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
            Dim DetailVal As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
            Dim DV As Decimal = Math.Abs(SumVal - DetailVal)
            ' A tolerance of 1 absorbs rounding between the report and the detail sums. Example:
            ' 100.4 against 99.8 is not marked, while 100 against 98.5 is.
            If DV >= 1 Then
                NoMatch = False
            Else : NoMatch = True : Exit Sub
            End If

            If Not NoMatch Then
                SetDetailSumNotMatchStyle(Ri, Ci)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same comparison as CheckSum, keyed only by CF_ID. It runs on any row with a CF_ID, including
    ''' project subtotal rows that got one from the Min subtotal.
    ''' </summary>
    Private Sub CheckSum_CF(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        If Not CF_ID = 0 Then
            Dim NoMatch As Boolean = False
            Dim Ci As Integer = fgMR.Cols(ColName).Index
            Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID)
            If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                NoMatch = True : Exit Sub
            End If

            Dim SumVal As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
            Dim DetailVal As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
            Dim DV As Decimal = Math.Abs(SumVal - DetailVal)
            If DV >= 1 Then
                NoMatch = False
            Else : NoMatch = True : Exit Sub
            End If

            If Not NoMatch Then
                SetDetailSumNotMatchStyle(Ri, Ci)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Needs CF_ID and Program_ID. The detail methods it names take (CF_ID, Program_ID) and are
    ''' reached through the two-argument Exe_Query_By_Func_Name overload, which passes the values by
    ''' position.
    ''' </summary>
    Private Sub CheckSum_CF_Pm(ByVal Ri As Integer, ByVal ColName As String, ByVal GetDetailFuncName As String, ByVal DetailCol As String)
        Dim CF_ID As Integer = DC.Isnull(fgMR(Ri, "CF_ID"), 0)
        If Not CF_ID = 0 Then
            Dim Program_ID As Integer = DC.Isnull(fgMR(Ri, "Program_ID"), 0)
            If Not Program_ID = 0 Then
                Dim NoMatch As Boolean = False
                Dim Ci As Integer = fgMR.Cols(ColName).Index
                Dim dt As DataTable = Exe_Query_By_Func_Name(GetDetailFuncName, CF_ID, Program_ID)
                If (IsDBNull(fgMR(Ri, Ci)) OrElse fgMR(Ri, Ci) = 0) And (dt Is Nothing OrElse dt.Rows.Count = 0) Then
                    NoMatch = True : Exit Sub
                End If

                Dim SumVal As Decimal = DC.Isnull(fgMR(Ri, Ci), 0)
                Dim DetailVal As Decimal = DC.Isnull(dt.Compute("Sum(" & DetailCol & ")", ""), 0)
                Dim DV As Decimal = Math.Abs(SumVal - DetailVal)
                If DV >= 1 Then
                    NoMatch = False
                Else : NoMatch = True : Exit Sub
                End If

                If Not NoMatch Then
                    SetDetailSumNotMatchStyle(Ri, Ci)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs a detail method by name through reflection, matching case-insensitively among public
    ''' instance methods. The GetDetail functions have no access modifier, which makes them Public
    ''' in a VB class and so visible here. A result that is not a DataTable becomes Nothing.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal Program_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim rt As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, Program_ID, PS_ID})
        If TypeOf (rt) Is DataTable Then
            Return CType(rt, DataTable)
        Else : Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Two-argument form. The second value is passed by position, so callers use it for Program_ID
    ''' even though the parameter is named PS_ID.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer, ByVal PS_ID As Integer) As DataTable
        Dim rt As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID, PS_ID})
        If TypeOf (rt) Is DataTable Then
            Return CType(rt, DataTable)
        Else : Return Nothing
        End If
    End Function
    ''' <summary>
    ''' One-argument form, used by CheckSum_CF for the facility-level detail methods.
    ''' </summary>
    Public Function Exe_Query_By_Func_Name(ByVal FuncName As String, ByVal CF_ID As Integer) As DataTable
        Dim rt As Object = Me.GetType().GetMethod(FuncName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Invoke(Me, New Object() {CF_ID})
        If TypeOf (rt) Is DataTable Then
            Return CType(rt, DataTable)
        Else : Return Nothing
        End If
    End Function
#End Region

    ''' <summary>
    ''' Marks 单价含税 cells whose product no longer has a price in force at the start of the report
    ''' month. Returns at once when that column is absent.
    ''' </summary>
    Public Sub MarkObsoletePrice()
        If Not fgReport.Cols.Contains("单价含税") Then Exit Sub
        With fgReport
            ' The current-price table is loaded once for all facilities, and each row is then
            ' looked up by its key.
            Dim DT As DataTable = GetTable(SQL_Get_Price(), True)
            Dim Ci As Integer = .Cols("单价含税").Index

            For i = .Rows.Fixed To .Rows.Count - 1
                Dim PS_ID As Integer = .Item(i, "PS_ID")
                Dim Program_ID As Integer = .Item(i, "Program_ID")
                Dim CF As Integer = .Item(i, "CF_ID")

                ' Only positive prices are checked, so empty or zero cells are never marked.
                If DC.Isnull(.Item(i, Ci), 0) > 0 Then
                    ' Uses the overload without the expired-price fallback. A key with no current
                    ' price returns 0 and is marked, for example a row showing 5 whose key is
                    ' missing from the current table.
                    If Get_PS_Price(DT, CF, Program_ID, PS_ID) <= 0.001 Then
                        fgMR.SetCellStyle(i, Ci, "ObsoletePrice")
                    End If
                End If

            Next
        End With
    End Sub

End Class

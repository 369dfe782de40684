''' <summary>
''' Table: Sale_Report. A sale report saved as it was shown: its keys (company, outside warehouse, cost centre,
''' business unit, account book, year, month and report type), the report's product table (Product_Data, as XML) and
''' the currencies it showed (Currency_List, CIDs in order). Fill_New_Report sets the keys (and the data to save);
''' Save_New_Report stores it, Load finds the newest saved report with the same keys.
''' </summary>
Public Class t_Sale_Report
    Inherits BaseTable

    Public Const c_Company_ID As String = "Company_ID"
    Public Const c_AW_ID As String = "AW_ID"
    Public Const c_CC_ID As String = "CC_ID"
    Public Const c_Bu_ID As String = "Bu_ID"
    Public Const c_Ac_Book_ID As String = "Ac_Book_ID"
    Public Const c_SR_Year As String = "SR_Year"
    Public Const c_SR_Month As String = "SR_Month"
    Public Const c_SR_Type As String = "SR_Type"
    Public Const c_Product_Data As String = "Product_Data"
    Public Const c_Currency_List As String = "Currency_List"
    Public Const c_Editor As String = "Editor"
    Public Const c_Editor_Name As String = "Editor_Name"
    Public Const c_Insert_Time As String = "Insert_Time"

    Private Shared ReadOnly mIDCol As String = "SR_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sr_id", "company_id", "aw_id", "cc_id", "bu_id", "ac_book_id", "sr_year", "sr_month", "sr_type", "product_data", "currency_list", "editor", "editor_name", "insert_time"
        })
    Dim mTable As String = "Sale_Report"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Sale_Report.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Sale_Report"
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property
    Public Property f_AW_ID() As Long
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
        End Set
    End Property
    Public Property f_CC_ID() As Long
        Get
            Return GetValue(c_CC_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CC_ID, Value)
            NewDirtyCol(c_CC_ID)
        End Set
    End Property
    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property
    Public Property f_Ac_Book_ID() As Long
        Get
            Return GetValue(c_Ac_Book_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Ac_Book_ID, Value)
            NewDirtyCol(c_Ac_Book_ID)
        End Set
    End Property
    Public Property f_SR_Year() As Integer
        Get
            Return GetValue(c_SR_Year)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_SR_Year, Value)
            NewDirtyCol(c_SR_Year)
        End Set
    End Property
    Public Property f_SR_Month() As Integer
        Get
            Return GetValue(c_SR_Month)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_SR_Month, Value)
            NewDirtyCol(c_SR_Month)
        End Set
    End Property
    ''' <summary>
    ''' The report type (SaleReportType) as its number.
    ''' </summary>
    Public Property f_SR_Type() As Integer
        Get
            Return GetValue(c_SR_Type)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_SR_Type, Value)
            NewDirtyCol(c_SR_Type)
        End Set
    End Property
    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property
    Public Property f_Editor_Name() As String
        Get
            Return GetValue(c_Editor_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Editor_Name, Value)
            NewDirtyCol(c_Editor_Name)
        End Set
    End Property
    Public Property f_Insert_Time() As Date
        Get
            Return GetValue(c_Insert_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Insert_Time, Value)
            NewDirtyCol(c_Insert_Time)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' The kinds of sale report. Members that name the same report under the names used by different
    ''' windows carry the same number: the report builders of frmSO set the Cal_* names that its
    ''' drill-down tests as SaleReportBy*; frmSO opens frmSR with the SR_By* names that frmSR handles as
    ''' SR2016_*; frmSR_Union hands its AW/AWS/Company*/Companys* on to ucSaleReport, which handles them as
    ''' BU_Warehouse*/Bu*/Bus*. The types stored with a saved report (MonthReport ... Zenlevo_I) name the
    ''' report object that saved it.
    ''' </summary>
    Public Enum SaleReportType
        Cal_ByCF = 1
        SaleReportByCF = 1
        Cal_ByCu = 2
        SaleReportByCustomer = 2
        Cal_Group_ManySHB_CF = 3
        SaleReportByCFManySHB = 3
        Cal_ByCu_ManySHB = 4
        SaleReportByCustomerManySHB = 4
        Cal_ByCF_Product = 5
        SaleReportByCP = 5
        Cal_Group_ManySHB_CF_Product = 6
        SaleReportByCFManySHBCP = 6
        SaleReportByCPManySHB = 7

        ''' <summary>Stock above need, per facility and product (frmSO); 203 is its many-unit form, set as a number there.</summary>
        SR_ByCF_Stat_Inv_Too_Much = 202

        SR2016_AW = 301
        SR_ByCF_Spec = 301
        AW = 301
        BU_Warehouse = 301
        SR2016_AWS = 302
        SR_ByWa_Bus = 302
        AWS = 302
        BU_Warehouse_Businesser = 302
        SR2016_Company = 303
        SR_ByCompany = 303
        Company = 303
        Bu = 303
        SR2016_Companys = 304
        SR_ByCompanys = 304
        Companys = 304
        Bus = 304
        SR2016_Company_ZenleVo = 305
        Company_Zenlevo_Business = 305
        Bu_ZenleVo_Account = 305
        SR2016_Company_Shanghai = 306
        Company_Shanghai_DF = 306
        Bu_Shanghai_Account = 306
        SR2016_Companys_ZenleVo = 307
        Companys_Zenlevo_Business = 307
        Bus_ZenleVo_Account = 307
        SR2016_Companys_Shanghai = 308
        Companys_Shanghai_DF = 308
        Bus_Shanghai_Account = 308

        MonthReport = 401
        AWarehousePlusType = 402
        Assemble = 403
        各个公司销售表2018 = 404
        上海分公司月报 = 405
        Zenlevo_I = 406
        SaleMonth_ZenleVo = 407
        Product_Report_Shanghai = 408

        Price = 501
    End Enum

    ''' <summary>
    ''' Which rows a report figure or detail takes. 全部/All/结算都考虑 (1, the default of the detail
    ''' queries) filters nothing; 结算/No_Hbrz keep the products without an open settlement (ZenleVo_CP),
    ''' 未完全结算/Only_Hbrz those with one; the others are tested by the single query that names them.
    ''' </summary>
    Public Enum SettleScope
        全部 = 1
        All = 1
        结算都考虑 = 1
        结算 = 2
        No_Hbrz = 2
        未完全结算 = 3
        Only_Hbrz = 3
        锐安 = 4
        非锐安 = 5
        SH = 6
        NO_SH = 7
        本公司 = 8
        其它公司 = 9
        客户 = 10
        Customer = 10
        Facility = 11
        ZenlevoFacility = 12
        Suzhou = 13
        Yancheng = 14
        AfterKPI = 15
        Company_Segement_End_Date_Sold_Qty = 16
        SettleMonth = 17
        Until_LastDay = 18
        Mo = 19
        AllSettleCol = 20
        运营结算 = 21
    End Enum

    Private mdtProduct As DataTable
    Private mCurrencyList As List(Of t_Currency)
    Private mSR_Sub As New List(Of t_Sale_Report_Sub)

    ''' <summary>
    ''' The report's product table: set by Fill_New_Report to be saved, read back by Load.
    ''' </summary>
    Public Property dtProduct As DataTable
        Get
            Return mdtProduct
        End Get
        Set(ByVal value As DataTable)
            mdtProduct = value
        End Set
    End Property

    ''' <summary>
    ''' The currencies the report showed, in order (the first is the one shown on loading).
    ''' </summary>
    Public Property CurrencyList As List(Of t_Currency)
        Get
            Return mCurrencyList
        End Get
        Set(ByVal value As List(Of t_Currency))
            mCurrencyList = value
        End Set
    End Property

    ''' <summary>
    ''' The units a report over several units covers (Sale_Report_Sub rows). Empty for a one-unit report.
    ''' </summary>
    Public Property SR_Sub As List(Of t_Sale_Report_Sub)
        Get
            Return mSR_Sub
        End Get
        Set(ByVal value As List(Of t_Sale_Report_Sub))
            mSR_Sub = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the keys of the report and, for saving, its product table and currencies (Nothing when the
    ''' report is only to be loaded).
    ''' </summary>
    Public Sub Fill_New_Report(ByVal Company_ID As Integer, ByVal AW_ID As Long, ByVal CC_ID As Long, ByVal Bu_ID As Integer,
                               ByVal Ac_Book_ID As Long, ByVal Ye As Integer, ByVal Mo As Integer, ByVal Type As SaleReportType,
                               ByVal dtProduct As DataTable, ByVal CurrencyList As List(Of t_Currency))
        f_Company_ID = Company_ID
        f_AW_ID = AW_ID
        f_CC_ID = CC_ID
        f_Bu_ID = Bu_ID
        f_Ac_Book_ID = Ac_Book_ID
        f_SR_Year = Ye
        f_SR_Month = Mo
        f_SR_Type = Type
        mdtProduct = dtProduct
        mCurrencyList = CurrencyList
    End Sub

    ''' <summary>
    ''' Saves one report (see the list form).
    ''' </summary>
    Public Shared Function Save_New_Report(ByVal R As t_Sale_Report) As Op
        Return Save_New_Report(New List(Of t_Sale_Report) From {R})
    End Function

    ''' <summary>
    ''' Saves a report over the units of the list in one transaction: the first record gives the keys and
    ''' the data of the Sale_Report row, and every record adds a Sale_Report_Sub row for its unit when the
    ''' list holds more than one. The saved record is returned as the Op's OP_Result_Object (OP_Result = SR_ID);
    ''' Nothing when the list is empty or the save failed (the failure is shown).
    ''' </summary>
    Public Shared Function Save_New_Report(ByVal RList As List(Of t_Sale_Report)) As Op
        If RList Is Nothing OrElse RList.Count = 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "保存销售报表", True, True, "")
            Dim R As t_Sale_Report = RList(0)
            R.SetValue(c_Product_Data, DataTable_To_Xml(R.dtProduct))
            R.SetValue(c_Currency_List, Currency_To_List(R.CurrencyList))
            R.f_Editor = ERP_RALDATEC.theRole.HR_ID
            R.f_Editor_Name = ERP_RALDATEC.theRole.HR_Name
            R.f_Insert_Time = DC.Get_Db_Now_ByLocal()
            R.Insert(mop)
            Dim Subs As New List(Of t_Sale_Report_Sub)
            If RList.Count > 1 Then
                For Each X As t_Sale_Report In RList
                    Dim S As New t_Sale_Report_Sub
                    S.f_SR_ID = R.IDValue
                    S.f_Bu_ID = X.f_Bu_ID
                    S.f_CC_ID = X.f_CC_ID
                    S.f_Company_ID = X.f_Company_ID
                    S.Insert(mop)
                    Subs.Add(S)
                Next
            End If
            R.SR_Sub = Subs
            mop.Commit()
            mop.OP_Result = R.IDValue
            mop.OP_Result_Object = R
            Return mop
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("报表保存失败：" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the newest saved report with the keys Fill_New_Report set (and, when SR_Sub holds units, with
    ''' exactly those units) and fills this record, dtProduct and CurrencyList from it. False when there is none.
    ''' </summary>
    Public Function Load() As Boolean
        Dim dt As DataTable = ERP_Sql.PTable("Select SR_ID From Sale_Report Where Company_ID=@p0 And AW_ID=@p1 And CC_ID=@p2 And Bu_ID=@p3" &
                                             " And Ac_Book_ID=@p4 And SR_Year=@p5 And SR_Month=@p6 And SR_Type=@p7 Order By SR_ID Desc",
                                             f_Company_ID, f_AW_ID, f_CC_ID, f_Bu_ID, f_Ac_Book_ID, f_SR_Year, f_SR_Month, f_SR_Type)
        Dim Wanted As New List(Of Integer)
        For Each S As t_Sale_Report_Sub In mSR_Sub
            If Not Wanted.Contains(S.f_Bu_ID) Then Wanted.Add(S.f_Bu_ID)
        Next
        Wanted.Sort()
        For Each r As DataRow In dt.Rows
            Dim SR_ID As Long = CLng(r("SR_ID"))
            Dim dtSub As DataTable = ERP_Sql.PTable("Select * From Sale_Report_Sub Where SR_ID=@p0", SR_ID)
            If Wanted.Count > 0 Then
                Dim Saved As New List(Of Integer)
                For Each rs As DataRow In dtSub.Rows
                    Dim B As Integer = CInt(DC.Isnull(rs("Bu_ID"), 0))
                    If Not Saved.Contains(B) Then Saved.Add(B)
                Next
                Saved.Sort()
                If Not Saved.SequenceEqual(Wanted) Then Continue For
            End If
            If Not IDExistAndFill(SR_ID) Then Continue For
            mdtProduct = Xml_To_DataTable(DC.NotNull(GetValue(c_Product_Data)))
            mCurrencyList = List_To_Currency(DC.NotNull(GetValue(c_Currency_List)))
            Dim Subs As New List(Of t_Sale_Report_Sub)
            For Each rs As DataRow In dtSub.Rows
                Subs.Add(New t_Sale_Report_Sub(rs))
            Next
            mSR_Sub = Subs
            Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The table with its schema as XML text ("" for Nothing).
    ''' </summary>
    Private Shared Function DataTable_To_Xml(ByVal dt As DataTable) As String
        If dt Is Nothing Then Return ""
        Dim T As DataTable = dt.Copy()
        If T.TableName = "" Then T.TableName = "Product"
        Using W As New IO.StringWriter
            T.WriteXml(W, XmlWriteMode.WriteSchema)
            Return W.ToString
        End Using
    End Function

    Private Shared Function Xml_To_DataTable(ByVal Xml As String) As DataTable
        Dim dt As New DataTable
        If Xml = "" Then Return dt
        Using Rd As New IO.StringReader(Xml)
            dt.ReadXml(Rd)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' The CIDs of the list, comma separated, in order.
    ''' </summary>
    Private Shared Function Currency_To_List(ByVal L As List(Of t_Currency)) As String
        If L Is Nothing Then Return ""
        Return String.Join(",", L.Select(Function(C) C.f_CID.ToString))
    End Function

    Private Shared Function List_To_Currency(ByVal S As String) As List(Of t_Currency)
        Dim L As New List(Of t_Currency)
        For Each P As String In S.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            L.Add(New t_Currency(CLng(P)))
        Next
        Return L
    End Function
End Class

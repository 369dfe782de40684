' Builds a monthly sales and stock statement with one row per customer site and part, for a given
' year and month. The host sets the warehouse, book, grids and label through the properties or
' Ini_Data, then calls Real_Time_Stat_Sale. That method runs 22 queries, collects site and part
' IDs from them, and fills rows from lookups keyed by CF_ID and PS_ID. Sites that have no part in
' the part tables get one row for receivables. Block_Price_Cols can then blank the price and value
' columns of a row.
Imports DataControl

Partial Public Class SaleReport_ByCF
    Private Wa As ERP.WareHouse
    Private AW As ERP.t_Awarehouse
    Private iBook As ERP.Ac_Book
    Private iBu As ERP.Bu
    Private dgvRDetail As DataGridView
    Private fgMR As C1.Win.C1FlexGrid.C1FlexGrid
    Private CheckDetailStop As Boolean = False
    Private fgInvTM As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Optional; when set, Real_Time_Stat_Sale clears its text at the start of each run.
    ''' </summary>
    Private lbl As C1.Win.C1Ribbon.RibbonLabel
    Public Property Warehouse As ERP.WareHouse
        Get
            Return Wa
        End Get
        Set(ByVal value As ERP.WareHouse)
            Wa = value
        End Set
    End Property
    Public Property AWarehouse As ERP.t_Awarehouse
        Get
            Return AW
        End Get
        Set(ByVal value As ERP.t_Awarehouse)
            AW = value
        End Set
    End Property
    Public Property Bu As ERP.Bu
        Get
            Return iBu
        End Get
        Set(ByVal value As ERP.Bu)
            iBu = value
        End Set
    End Property

    Public Property Ac_Book As ERP.Ac_Book
        Get
            Return iBook
        End Get
        Set(ByVal value As ERP.Ac_Book)
            iBook = value
        End Set
    End Property
    Public Property fgReport As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgMR
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgMR = value
        End Set
    End Property
    Public Property fgInvTooMuch As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return fgInvTM
        End Get
        Set(ByVal value As C1.Win.C1FlexGrid.C1FlexGrid)
            fgInvTM = value
        End Set
    End Property
    Public Property DgvDetail As DataGridView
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
        Set(ByVal value As C1.Win.C1Ribbon.RibbonLabel)
            lbl = value
        End Set
    End Property
    ''' <summary>
    ''' Default to the current year and month until Ini_Data or Real_Time_Stat_Sale replaces them.
    ''' </summary>
    Dim Ye As Integer = Year(Today)
    Dim Mo As Integer = Month(Today)
    ''' <summary>
    ''' Bu and Ac_Book go through their property setters while Wa and AW are assigned directly;
    ''' since those setters only assign, both routes store the same value.
    ''' </summary>
    Public Sub Ini_Data(ByVal _W As ERP.WareHouse, ByVal _AW As ERP.t_Awarehouse, ByVal _B As ERP.Bu, _Ab As ERP.Ac_Book, _Ye As Integer, _Mo As Integer)
        Wa = _W
        AW = _AW
        Bu = _B
        Ac_Book = _Ab
        Ye = _Ye
        Mo = _Mo
    End Sub
    ''' <summary>
    ''' With Cal_All_Cols False the figures are still computed, then each part row's price and value
    ''' columns are blanked after it is added.
    ''' </summary>
    Function Real_Time_Stat_Sale(ByVal _Ye As Integer, ByVal _Mo As Integer, Optional ByVal Cal_All_Cols As Boolean = True) As DataTable
        If lbl IsNot Nothing Then lbl.Text = ""
        ' The month is stored in the fields before any query is built, so every later call in this
        ' method, including the parameterless SQL_ builders, runs after Ye and Mo hold the
        ' requested month.
        Ye = _Ye : Mo = _Mo

        ' Derived from the first day of the requested month, so Mo must be 1 to 12 or the Date
        ' constructor throws; this pair feeds the previous-month in-transit and not-invoiced
        ' queries.
        Dim _Ye_LM As Integer = DC.GetLM_Ye(New Date(Ye, Mo, 1))
        Dim _Mo_LM As Integer = DC.GetLM_Mo(New Date(Ye, Mo, 1))

        Dim dtInv_LM As DataTable = DC.GetTable(SQL_Inv_Lm(), True) '上月结余的库存
        Dim dtOWLm As DataTable = DC.GetTable(SQL_OnWay_V2(_Ye_LM, _Mo_LM), True) '上月在途
        Dim dtOW As DataTable = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True) '在途
        Dim dtOut As DataTable = DC.GetTable(SQL_Local_Out(), True)   '本月公司出库
        Dim dtInOutAcc As DataTable = DC.GetTable(SQL_In_Out(), True)
        Dim dtInv As DataTable = DC.GetTable(SQL_Inv(), True) '将已完全入库的交货单统计到完成入库，完成入库的合格数-累积交货单入库数=库存
        ' Always asks for month 12 of the prior year: for report year Y and any Mo the call is
        ' (Y-1, 12).
        Dim dtNotInvLm As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye - 1, 12), True) '上年余数
        Dim dtNotInvLmMo As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(_Ye_LM, _Mo_LM), True) '上月 未结算数是上个余额 减掉交货单 
        Dim dtInvoiced As DataTable = DC.GetTable(SQL_Invoiced(), True)
        Dim dtNotInv As DataTable = DC.GetTable(SQL_Not_Invoiced_Qty(Ye, Mo), True) '未结算数
        Dim dtPrice As DataTable = DC.GetTable(SQL_Get_Price(), True)
        Dim dtPriceOld As DataTable = DC.GetTable(SQL_Get_OldPrice(), True)
        Dim dtLeftLm As DataTable = DC.GetTable(SQL_NotPay_Lm(), True)
        Dim dtPay As DataTable = DC.GetTable(SQL_Pay(), True)
        Dim dtLeft As DataTable = DC.GetTable(SQL_NotPay(), True)

        Dim dtW As DataTable = DC.GetTable(SQL_Warrent_Punish(), True) '罚款
        Dim dtWKou As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou(), True) '罚款 冲账
        Dim dtInOutAccumulate As DataTable = DC.GetTable(SQL_In_Out_Accu(), True)

        Dim dtInvAcc As DataTable = DC.GetTable(SQL_Invoiced_Accu(), True)
        Dim dtPayAcc As DataTable = DC.GetTable(SQL_Pay_Accu(), True)
        Dim dtWAcc As DataTable = DC.GetTable(SQL_Warrent_Punish_Accu(), True)
        Dim dtWKouAcc As DataTable = DC.GetTable(SQL_Warrent_Punish_Kou_Accu(), True)

        ' A Top 0 select returns no rows and only defines the result columns; every dr("...")
        ' below must match one of these names.
        Dim dtR As DataTable = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, " _
                                            & "0 As 上月结余, 0 As 公司出库, 0 As 配套入库,0 As 不合格入库, 0 As 配套出库, 0 As 备品出库, 0 As 零售出库, 0 As [0公里],0 As 三包, 0 As 其它," _
                                            & " 0.0 As 本月出库金额,0 As 本月结余, 0 As 合格结余, 0 As 不合格结余,0 As 在途," _
                                            & " 0.0 As [库存金额(75%)], 0.0 As 库存金额汇总,0 As 结算上月结余, 0 As 结算本月入库, 0 As 结算数量, 0.0 As 单价含税, 0.0 As 金额," _
                                            & " 0 As 本月退件, 0 As 结算本月结余, 0.0 As 结余金额,0.0 As 结余金额汇总,0.0 As 应收款上月结余, 0.0 As 本月票额, 0.0 As 转账, 0.0 as 承兑, 0.0 As 三包罚款, 0.0 As 应收款本月结余," _
                                            & "0 As 期初未结算数量, 0.0 As 期初未结算金额, 0.0 As 期初未结算金额汇总,0.0 As 累计入库, 0.0 As 累计出库, " _
                                            & " 0.0 As 本月出库金额汇总, 0.0 As 累计出库金额, 0.0 As 累计结算数量, 0.0 As 累计结算金额汇总, 0.0 As 累计回款, 0.0 As 累计三包 ", True)
        ' The site list is drawn from ten tables, the part list from eight; only the site list
        ' also uses dtLeft and dtLeftLm.
        Dim lCF As List(Of Long) = GetCFList({dtInv_LM, dtOWLm, dtInOutAccumulate, dtInv, dtOW, dtNotInvLmMo, dtInvAcc, dtNotInv, dtLeft, dtLeftLm})
        Dim lPS As List(Of Long) = GetPSList({dtInv_LM, dtOWLm, dtInOutAccumulate, dtInv, dtOW, dtNotInvLmMo, dtInvAcc, dtNotInv})
        ' Descriptive data for all parts is fetched in one query limited to the collected site and
        ' part IDs, instead of one lookup per row.
        Dim dtPMPD As DataTable = DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version,Cu_Pm.CF_ID " & _
                          " From PS_Version  Inner Join Product On Product.Product_ID=PS_Version.Product_ID  Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                          " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                          " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                          " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(lPS) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(lCF), True)
        ' Lets the UI process pending messages after the queries and before the long row loop.
        Application.DoEvents()
        For Each CF_ID As Long In lCF
            Dim lCF_PS As List(Of Long) = GetCF_PSList(CF_ID, {dtInv_LM, dtOWLm, dtInOutAccumulate, dtInv, dtOW, dtNotInvLmMo, dtInvAcc, dtNotInv})
            Dim oTCustomerFacilityMini As New ERP.t_Customer_Facility(CF_ID)
            ' A site with no part still gets one row, with PS_ID 0, for its receivable figures.
            If lCF_PS.Count = 0 Then
                Dim drCF = dtR.NewRow()
                drCF("CF_ID") = CF_ID : drCF("客户") = oTCustomerFacilityMini.f_CF_Chinese_Name : drCF("PS_ID") = 0
                drCF("应收款上月结余") = DC.Find_In_Table(dtLeftLm, "CF_ID", CF_ID, "LeftPay")
                drCF("转账") = DC.Find_In_Table(dtPay, "CF_ID", CF_ID, "Cash")
                drCF("承兑") = DC.Find_In_Table(dtPay, "CF_ID", CF_ID, "Acceptance")
                drCF("三包罚款") = DC.FormatDot2(DC.PlusNullable(DC.Find_In_Table(dtW, "CF_ID", CF_ID, "InvoicedValue"), DC.Find_In_Table(dtWKou, "CF_ID", CF_ID, "InvoicedValue")))
                drCF("应收款本月结余") = DC.Find_In_Table(dtLeft, "CF_ID", CF_ID, "LeftPay")
                drCF("累计回款") = DC.Find_In_Table(dtPayAcc, "CF_ID", CF_ID, "Pay")
                dtR.Rows.Add(drCF)
            End If
            For Each _PS_ID As Long In lCF_PS
                Dim PM_PD_ID As Integer
                Dim dr = dtR.NewRow()
                ' The filter string is built from the two Long IDs; when several rows match, only
                ' the first is used.
                Dim drsT As DataRow() = dtPMPD.Select("CF_ID=" & CF_ID & " And PS_ID=" & _PS_ID)
                Dim drT As DataRow = If(drsT.Length > 0, drsT(0), Nothing)
                If Not drT Is Nothing Then
                    dr("CF_ID") = CF_ID : dr("客户") = oTCustomerFacilityMini.f_CF_Chinese_Name
                    dr("项目") = drT("Program_Name") : dr("No") = drT("NO") : dr("Product_ID") = drT("Product_ID")
                    dr("PS_ID") = _PS_ID : dr("名称") = drT("Product_Chinese_Name") : dr("编码") = drT("Abb") : dr("客户图号") = drT("Product_PartNo")
                    dr("版本") = drT("PS_Version")

                Else
                    ' Fallback for parts that are missing from dtPMPD; in this branch "No" is
                    ' never assigned.
                    Dim oTPsVersionMini As New ERP.t_Ps_Version(_PS_ID)
                    dr("CF_ID") = CF_ID : dr("客户") = oTCustomerFacilityMini.f_CF_Chinese_Name
                    dr("项目") = oTPsVersionMini.Product.Program.f_Program_Name : dr("Product_ID") = oTPsVersionMini.f_Product_ID
                    dr("PS_ID") = _PS_ID : dr("名称") = oTPsVersionMini.Product.f_Product_Chinese_Name : dr("编码") = oTPsVersionMini.Product.f_Abb : dr("客户图号") = oTPsVersionMini.Product.f_Product_PartNo
                    dr("版本") = oTPsVersionMini.f_PS_Version
                End If
                ' PM_PD_ID takes the row's Product_ID and is passed to the price helpers as their
                ' product key.
                PM_PD_ID = dr("Product_ID")
                Dim dOWLm As Decimal = DC.Isnull(DC.Find_In_Table(dtOWLm, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty"), 0)
                Dim dLm As Decimal = DC.Isnull(DC.Find_In_Table(dtInv_LM, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty"), 0)
                ' Opening balance is last month's in-transit plus last month's stock, e.g. 10 + 40
                ' = 50.
                dr("上月结余") = dOWLm + dLm
                dr("公司出库") = DC.Find_In_Table(dtOut, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty")
                Dim dIn As Decimal = DC.Isnull(DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "SetIn"), 0)
                Dim OWTmp As Decimal = DC.Isnull(DC.Find_In_Table(dtOW, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty"), 0)
                ' Set-in for the month moves in-transit from the old month to the new one; with
                ' SetIn 100, last month's in-transit 10 and this month's 15 it gives 100 - 10 + 15
                ' = 105.
                dr("配套入库") = (dIn - dOWLm) + OWTmp
                dr("不合格入库") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "NGIn")
                dr("配套出库") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "SetOut")
                dr("备品出库") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "BackOut")
                dr("零售出库") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "RetailOut")
                dr("0公里") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "NGOut")
                dr("三包") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "WarrantIn")
                dr("其它") = DC.Find_In_Table(dtInOutAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "OtherOut")

                dr("合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", CF_ID, _PS_ID, "GoodQty")
                dr("不合格结余") = DC.Find_In_Table(dtInv, "CF_ID,PS_ID", CF_ID, _PS_ID, "NGQty")
                dr("在途") = OWTmp
                ' Closing balance adds good stock, NG stock and in-transit, each given a 0
                ' fallback through DC.Isnull: 50 + 5 + 15 = 70.
                dr("本月结余") = DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("不合格结余"), 0) + OWTmp

                Dim dPrice As Decimal = Get_PS_Price(dtPrice, dtPriceOld, CF_ID, _PS_ID, PM_PD_ID)
                ' A zero price leaves 单价含税 unassigned, but dPrice still enters the value formulas
                ' below.
                If dPrice <> 0 Then dr("单价含税") = dPrice
                ' Good stock plus in-transit, times price, times 0.75, stored as a grouped string
                ' with at most two decimals: (50 + 15) × 10 × 0.75 gives "487.5".
                dr("库存金额(75%)") = Format((((DC.Isnull(dr("合格结余"), 0) + DC.Isnull(dr("在途"), 0)) * dPrice) * 0.75), "###,###,###,###,###,##0.##")
                ' Takes no PS_ID, so every part row of one site gets the same figure.
                dr("库存金额汇总") = Cal_Inv_Value_90P_CF(CF_ID, dtInv, dtOW, dtPrice, dtPriceOld)

                dr("结算上月结余") = DC.Find_In_Table(dtNotInvLmMo, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty")
                ' When 备品出库 is DBNull, 配套出库 is copied unchanged and may stay DBNull; otherwise the
                ' two are added with 0 fallbacks, e.g. 30 + 5 = 35.
                If IsDBNull(dr("备品出库")) Then
                    dr("结算本月入库") = dr("配套出库")
                Else
                    dr("结算本月入库") = DC.Isnull(dr("配套出库"), 0) + DC.Isnull(dr("备品出库"), 0)
                End If

                dr("结算数量") = DC.Find_In_Table(dtInvoiced, "CF_ID,PS_ID", CF_ID, _PS_ID, "InvoicedQty")
                dr("金额") = DC.Find_In_Table(dtInvoiced, "CF_ID,PS_ID", CF_ID, _PS_ID, "InvoicedValue")
                dr("本月退件") = dr("不合格入库")
                dr("结算本月结余") = DC.Find_In_Table(dtNotInv, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty")
                dr("结余金额") = Format(DC.Isnull(DC.Find_In_Table(dtNotInv, "CF_ID,PS_ID", CF_ID, _PS_ID, "Value"), 0), "###,###,###,###,###,##0.##")
                ' Site total of Value over all of the site's parts in dtNotInv, repeated on each
                ' of its rows.
                dr("结余金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtNotInv, "CF_ID", CF_ID, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")

                dr("应收款上月结余") = DC.Find_In_Table(dtLeftLm, "CF_ID", CF_ID, "LeftPay")
                ' Invoice amount summed over the whole site, not just this part.
                dr("本月票额") = DC.Find_In_Table_Compute(dtInvoiced, "CF_ID", CF_ID, "Sum(InvoicedValue)")
                dr("转账") = DC.Find_In_Table(dtPay, "CF_ID", CF_ID, "Cash")
                dr("承兑") = DC.Find_In_Table(dtPay, "CF_ID", CF_ID, "Acceptance")
                dr("三包罚款") = DC.Find_In_Table(dtW, "CF_ID", CF_ID, "InvoicedValue")
                ' The dtW and dtWKou amounts for the site are combined by DC.PlusNullable and
                ' written back to the same column.
                dr("三包罚款") = DC.FormatDot2(DC.PlusNullable(dr("三包罚款"), DC.Find_In_Table(dtWKou, "CF_ID", CF_ID, "InvoicedValue")))
                dr("应收款本月结余") = DC.Find_In_Table(dtLeft, "CF_ID", CF_ID, "LeftPay")

                ' Opening figures come from the prior year's December table dtNotInvLm, not from
                ' last month.
                dr("期初未结算数量") = DC.Isnull(DC.Find_In_Table(dtNotInvLm, "CF_ID,PS_ID", CF_ID, _PS_ID, "Qty"), 0)
                dr("期初未结算金额") = DC.Isnull(DC.Find_In_Table(dtNotInvLm, "CF_ID,PS_ID", CF_ID, _PS_ID, "Value"), 0)
                dr("期初未结算金额汇总") = Format(DC.Isnull(DC.Find_In_Table_Compute(dtNotInvLm, "CF_ID", CF_ID, "Sum(Value)"), 0), "###,###,###,###,###,##0.##")
                dr("累计入库") = DC.Find_In_Table(dtInOutAccumulate, "CF_ID,PS_ID", CF_ID, _PS_ID, "SetIn")

                ' Cumulative out follows the same rule as 结算本月入库: without a back-out value the
                ' set-out value is copied as is; otherwise the two are added.
                Dim BackOutTmp As Object = DC.Find_In_Table(dtInOutAccumulate, "CF_ID,PS_ID", CF_ID, _PS_ID, "BackOut")
                If IsDBNull(BackOutTmp) Then
                    dr("累计出库") = DC.Find_In_Table(dtInOutAccumulate, "CF_ID,PS_ID", CF_ID, _PS_ID, "SetOut")
                Else
                    dr("累计出库") = DC.Isnull(DC.Find_In_Table(dtInOutAccumulate, "CF_ID,PS_ID", CF_ID, _PS_ID, "SetOut"), 0) + DC.Isnull(BackOutTmp, 0)
                End If
                ' Back-out quantities are valued with their own price from Get_PS_Price_Back: 30 ×
                ' 10 + 5 × 8 = 340; without back-out, only set-out × dPrice is used.
                If IsDBNull(dr("备品出库")) Then
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * dPrice)
                Else
                    Dim dtPriceBack As Decimal = Get_PS_Price_Back(dtPrice, dtPriceOld, CF_ID, _PS_ID, PM_PD_ID)
                    dr("本月出库金额") = DC.FormatDot4(DC.Isnull(dr("配套出库"), 0) * dPrice + DC.Isnull(dr("备品出库"), 0) * dtPriceBack)
                End If
                ' The same helper runs on the month table and on the cumulative table, giving the
                ' site's monthly and running out-values.
                dr("本月出库金额汇总") = Cal_SetOut_BackOut_Value(CF_ID, dtInOutAcc, dtPrice, dtPriceOld)
                dr("累计出库金额") = Cal_SetOut_BackOut_Value(CF_ID, dtInOutAccumulate, dtPrice, dtPriceOld)

                dr("累计结算数量") = DC.Find_In_Table(dtInvAcc, "CF_ID,PS_ID", CF_ID, _PS_ID, "InvoicedQty")
                dr("累计结算金额汇总") = DC.Find_In_Table_Compute(dtInvAcc, "CF_ID", CF_ID, "Sum(InvoicedValue)")
                dr("累计回款") = DC.Find_In_Table(dtPayAcc, "CF_ID", CF_ID, "Pay")
                dr("累计三包") = DC.Find_In_Table(dtWAcc, "CF_ID", CF_ID, "InvoicedValue")
                dr("累计三包") = DC.FormatDot2(DC.PlusNullable(dr("累计三包"), DC.Find_In_Table(dtWKouAcc, "CF_ID", CF_ID, "InvoicedValue")))

                ' The row is added before Block_Price_Cols runs; edits on the added row still
                ' reach dtR.
                dtR.Rows.Add(dr)
                Block_Price_Cols(dr, Cal_All_Cols)
            Next
        Next
        ' Runs once over the finished table, after every row is in place, on the listed movement
        ' and value columns.
        DC.CleanZero(dtR, "公司出库,配套入库,不合格入库,配套出库,备品出库,零售出库,0公里,三包,其它,不合格结余,在途,单价含税,库存金额(75%),结算本月入库,本月退件,结余金额,本月出库金额,累计出库,累计入库")
        Return dtR
    End Function
    ''' <summary>
    ''' Shared, so callers can apply it to any row that has these columns; with the default True the
    ''' row is left untouched.
    ''' </summary>
    Shared Sub Block_Price_Cols(ByVal dr As DataRow, Optional Cal_All_Col As Boolean = True)
        ' Only these seven price and value columns are set to DBNull; the quantity columns keep
        ' their values.
        If Cal_All_Col = False Then
            dr("单价含税") = DBNull.Value
            dr("库存金额(75%)") = DBNull.Value
            dr("库存金额汇总") = DBNull.Value
            dr("金额") = DBNull.Value
            dr("结余金额") = DBNull.Value
            dr("结余金额汇总") = DBNull.Value
            dr("本月出库金额") = DBNull.Value
        End If
    End Sub
End Class

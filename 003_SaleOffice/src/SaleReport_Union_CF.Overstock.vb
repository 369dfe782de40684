' Builds an overstock report for month Y/M. It loads inventory, in/out, in-transit and price
' tables, then writes one row per customer facility and product version found in them. Each row
' compares the stock held with a required stock of days times daily shipments, and prices any
' excess. Product details come from one joined query, with a per-version lookup when that query
' has no match.
Imports DataControl

Partial Public Class SaleReport_Union_CF
    ''' <summary>
    ''' 实时统计 -- 库存超出
    ''' </summary>
    ''' <param name="Y">年</param>
    ''' <param name="M">月</param>
    Public Function Real_Time_Stat_Inv_Too_Much(ByVal Y As Integer, ByVal M As Integer) As DataTable
        Dim Dt_Inv As DataTable
        Dim Dt_In_Out As DataTable
        Dim Dt_OnWay As DataTable
        Dim Dt_Price As DataTable
        Dim Dt_OldPrice As DataTable
        Dim Dt_Look As DataTable

        ' Ye and Mo are set before any query text is built; SQL_OnWay_V2 also receives them
        ' directly.
        Ye = Y
        Mo = M

        Dt_Inv = DC.GetTable(SQL_Inv(), True)
        Dt_In_Out = DC.GetTable(SQL_In_Out(), True)
        Dt_OnWay = DC.GetTable(SQL_OnWay_V2(Ye, Mo), True)
        Dt_Price = DC.GetTable(SQL_Get_Price(), True)
        Dt_OldPrice = DC.GetTable(SQL_Get_OldPrice(), True)

        ' Top 0 returns no rows, only the result columns, and the literals set each column's type.
        Dt_Look = DC.GetTable("Select Top 0 0 As CF_ID, '' As 客户,'' As 项目,0 As No,0 As Product_ID, 0 As PS_ID, '' As 名称,'' As 编码, '' As 客户图号,'' As 版本, 0 As 本月结余, " & _
                              "0 As 本月出库, 0 As 日装车量, 0 As 天数, 0 As 公司要求库存, 0 As 库存超出数量,0.0 As 单价含税, 0.0 As 库存超出金额, 0.01 As 超出率, 0.0 As 库存超出罚款额 ", True)

        ' The customer facility and product version lists are collected from the inventory,
        ' in-transit and in/out tables together, so a pair found in any one of them gets a row.
        Dim CF_List As List(Of Long) = GetCFList(New DataTable() {Dt_Inv, Dt_OnWay, Dt_In_Out})
        Dim PS_List As List(Of Long) = GetPSList(New DataTable() {Dt_Inv, Dt_OnWay, Dt_In_Out})

        ' One query fetches program and product details for every listed version, so the loop
        ' needs no query per row.
        Dim Dt_Program As DataTable = DC.GetTable("Select Pm_PD.No, Product.Product_ID,PS_Version.PS_ID,Program.Program_ID,Program_Name,Product_Chinese_Name,Abb,Product_PartNo,PS_Version " & _
                                                  " From PS_Version  " & _
                                                  " Inner Join Product On Product.Product_ID=PS_Version.Product_ID " & _
                                                  " Inner Join Pm_PD On Product.Product_ID=Pm_PD.Product_ID " & _
                                                  " Inner Join Cu_Pm On Cu_Pm.Program_ID=Pm_PD.Program_ID " & _
                                                  " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " & _
                                                  " Where PS_Version.PS_ID In " & DC.SQL_Get_List_For_In(PS_List) & " And Cu_Pm.CF_ID In " & DC.SQL_Get_List_For_In(CF_List), True)
        Dim CF As Long
        Dim CF_PS_List As List(Of Long)
        Dim T_CF As ERP.t_Customer_Facility

        For Each CF In CF_List

            CF_PS_List = GetCF_PSList(CF, New DataTable() {Dt_Inv, Dt_OnWay, Dt_In_Out})
            T_CF = New ERP.t_Customer_Facility(CF)

            For Each PS_ID As Long In CF_PS_List
                Dim Dr_DT As DataRow = Dt_Look.NewRow
                ' The match is on PS_ID alone, so the first row for that version is used whatever
                ' its customer facility.
                Dim Dr_Program As DataRow = DC.Find_In_Table_First_Row(Dt_Program, "PS_ID", PS_ID)
                Dim PD_ID As Integer

                ' With no program row, details come from the version object, No stays empty and 天数
                ' is 0. That makes the required stock 0, so any positive balance counts as excess.
                If Dr_Program Is Nothing Then
                    Dim Ps As New ERP.t_Ps_Version(PS_ID)
                    Dr_DT("CF_ID") = CF
                    Dr_DT("客户") = T_CF.f_CF_Chinese_Name
                    Dr_DT("项目") = Ps.Product.Program.f_Program_Name
                    Dr_DT("Product_ID") = Ps.f_Product_ID
                    Dr_DT("PS_ID") = PS_ID
                    Dr_DT("名称") = Ps.Product.f_Product_Chinese_Name
                    Dr_DT("编码") = Ps.Product.f_Abb
                    Dr_DT("客户图号") = Ps.Product.f_Product_PartNo
                    Dr_DT("版本") = Ps.f_PS_Version
                    Dr_DT("天数") = 0
                Else
                    Dr_DT("CF_ID") = CF
                    Dr_DT("客户") = T_CF.f_CF_Chinese_Name
                    Dr_DT("项目") = Dr_Program("Program_Name")
                    Dr_DT("No") = Dr_Program("NO")
                    Dr_DT("Product_ID") = Dr_Program("Product_ID")
                    Dr_DT("PS_ID") = PS_ID
                    Dr_DT("名称") = Dr_Program("Product_Chinese_Name")
                    Dr_DT("编码") = Dr_Program("Abb")
                    Dr_DT("客户图号") = Dr_Program("Product_PartNo")
                    Dr_DT("版本") = Dr_Program("PS_Version")
                    Dr_DT("天数") = DC.Isnull(T_CF.f_OutInvDays, 0)
                End If

                PD_ID = Dr_DT("Product_ID")

                Dim Price As Decimal = Get_PS_Price(Dt_Price, Dt_OldPrice, CF, PS_ID, PD_ID)

                ' A zero price leaves 单价含税 unset, while the excess amounts below become 0.
                If Price <> 0 Then Dr_DT("单价含税") = Price

                Dr_DT("超出率") = 0.01

                Dim SetOut As Decimal = DC.Find_In_Table_Qty(Dt_In_Out, "CF_ID,PS_ID", New Object() {CF, PS_ID}, "SetOut")
                Dim BackOut As Decimal = DC.Find_In_Table_Qty(Dt_In_Out, "CF_ID,PS_ID", New Object() {CF, PS_ID}, "BackOut")

                Dim Out As Decimal = SetOut + BackOut
                Dr_DT("本月出库") = Out

                ' In-transit rows can be missing, so a null quantity is treated as 0.
                Dim OnWay As Decimal = DC.Isnull(DC.Find_In_Table(Dt_OnWay, "CF_ID,PS_ID", New Object() {CF, PS_ID}, "Qty"), 0)
                Dim Goods As Decimal = DC.Find_In_Table_Qty(Dt_Inv, "CF_ID,PS_ID", New Object() {CF, PS_ID}, "GoodQty")
                Dim NGs As Decimal = DC.Find_In_Table_Qty(Dt_Inv, "CF_ID,PS_ID", New Object() {CF, PS_ID}, "NGQty")

                ' The balance counts good stock, NG stock and goods in transit.
                Dim Bal As Decimal = Goods + NGs + OnWay

                Dr_DT("本月结余") = Bal

                ' The division gives a Double, and assigning it to Integer rounds half to even:
                ' Out 520 gives 20, and Out 65 gives 2.5, which becomes 2.
                Dim DayCarQty As Integer = Out / 26
                Dr_DT("日装车量") = DayCarQty

                Dim Company_Need As Integer = CType(Dr_DT("天数"), Integer) * DayCarQty
                Dr_DT("公司要求库存") = Company_Need

                ' Example: Bal 300, 天数 10 and DayCarQty 20 give a required stock of 200, so 100 is
                ' excess. At price 5 the excess amount is 500 and the fine at rate 0.01 is 5.
                If Bal > Company_Need Then
                    Dim Inv_Out As Integer = Bal - Company_Need
                    Dr_DT("库存超出数量") = Inv_Out
                    Dr_DT("库存超出金额") = Inv_Out * Price
                    Dr_DT("库存超出罚款额") = Inv_Out * Price * Dr_DT("超出率")
                End If

                Dt_Look.Rows.Add(Dr_DT)
            Next
        Next

        DC.CleanZero(Dt_Look, "本月结余,本月出库,日装车量,公司要求库存")

        Return Dt_Look
    End Function

#Region "数据处理"

#Region "Sql处理"

#End Region

#End Region

End Class

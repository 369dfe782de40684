' Queries sales-value rows that are marked checked but not yet invoiced for one business unit and
' customer, and returns them as detail rows, product-level totals or delivery-bill reports. Every
' method uses the same core filter, built as SQL text and run through DC.GetTable: Bu_ID, the date
' option passed to Bu.MakeUp_Query_Date, the customer, Checked=1, S_Invoice=0 and an optional
' facility. The three Bill methods first find which account books hold the customer's sales. They
' union one subquery per book to reach each book's SID and Delivery_ID, then join the delivery
' sheets for bill numbers and dates. Bill2 and Bill3 then pivot that result in memory into a table
' with one column per part or per date, a subtotal column and a closing total row.
Imports DataControl
Imports ERP_SHB
Partial Public Class t_sale_value
    Inherits BaseTable

    Public Shared Function _Sale_Get_Authorized_Checked(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String _
                                                        , ByVal Customer_ID As Integer, ByVal Cur_CF_ID As Integer) As DataTable
        Dim Str = ""
        Str = "Select "
        Str &= " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID,"
        Str &= "Isnull(Customer_Facility.CF_Chinese_Name,CF_English_name) As 客户工厂,Sale_Value.CF_ID,Sale_Value.Sub_Entity_Name As 生产基地,"
        Str &= " Sale_Value.Program_ID, Program.Program_Name As 项目,"
        Str &= " Account_Delivery.Contract_No As 客户运单号,"
        Str &= "Sale_Value.Ac_Title_ID, Ac_Title.Ac_Title As 科目,S_Date As 发生日期,"
        Str &= "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,"
        Str &= " Invoice_Item_name As 开票品名, Invoice_Item_Spec As 开票规格, "
        ' Only the quantity is multiplied by Ac_IO here, so return rows show a negative quantity,
        ' while price and both amounts are returned exactly as stored.
        Str &= "Sale_Value.Ac_IO*S_Qty As 数量,S_Price As 单价,S_Value As 金额,S_ValuePlusTax As 含税金额, Currency.Currency As 币种, "
        Str &= "Sale_Value.PayDate As 应收期限,"
        Str &= "dbo.SV_Get_Invoiced(Sale_Value.SV_ID) as 开票,"
        Str &= "SV_Remark As 备注 "
        Str &= " From Sale_Value "
        Str &= DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        Str &= DC.LeftJoin("Sale_Value", "Item", c_Item_ID)
        Str &= DC.LeftJoin("Sale_Value", "Product", c_Product_ID)
        Str &= DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID)
        ' Customer_Facility is added with DC.Join rather than LeftJoin, and the Where clause on
        ' Customer_Facility.Customer_ID drops any row without a matching facility in any case.
        Str &= DC.Join("Sale_Value", "Customer_Facility", c_CF_ID)
        Str &= DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID")
        Str &= DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Invoice, "IS_ID")
        Str &= DC.LeftJoin("Sale_Value", "Program", c_Program_ID)
        ' This join is written out by hand because it matches on two columns, book and SID.
        ' Account_Delivery is then reached through the sheet to get Contract_No, and both joins
        ' are left joins, so a sale with no delivery sheet still appears with an empty 客户运单号.
        Str &= " Left Join Account_Delivery_Sheet On Account_Delivery_Sheet.Ac_Book_ID=Sale_Value.Ac_Book_ID And Account_Delivery_Sheet.SID=Sale_Value.SID "
        Str &= DC.LeftJoin("Account_Delivery_Sheet", "Account_Delivery", c_Delivery_ID)
        Str &= DC.LeftJoin("Sale_Value", "Ac_Title", c_Ac_Title_ID)
        Str &= " Where Sale_Value.Bu_ID=" & Bu_ID
        Str &= Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#)
        Str &= " And " & SQL_Sale_Value_Filter(F)
        Str &= " And Customer_Facility.Customer_ID=" & Customer_ID
        ' Isnull maps a null Checked to unchecked and a null S_Invoice to not invoiced, so only
        ' rows explicitly set to Checked=1 and not yet invoiced pass.
        Str &= " And Isnull(Sale_Value.Checked,0)=1 And Isnull(Sale_Value.S_Invoice,0)=0 "
        ' A Cur_CF_ID of zero or less leaves the query open to all facilities of the customer.
        If Cur_CF_ID > 0 Then
            Str &= " And Sale_Value.CF_ID=" & Cur_CF_ID
        End If
        Dim Tb = DC.GetTable(Str, True)

        Return Tb
    End Function
    Public Shared Function _Sale_Get_Authorized_Checked_Sum(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String _
                                                            , ByVal C As Customer, ByVal Cur_CF_ID As Integer) As DataTable
        Dim Str = ""
        Str = "Select "
        Str &= "Sale_Value.PS_ID,"
        ' The facility name comes from Sale_Value's own CF_Name column, not Customer_Facility, and
        ' it sits in the Group By next to CF_ID.
        Str &= "Sale_Value.CF_Name As 客户工厂,Sale_Value.CF_ID,"
        Str &= "Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,"
        Str &= " Invoice_Item_name As 开票品名, Invoice_Item_Spec As 开票规格, "
        ' The quantity and both amount sums are signed by Ac_IO, so 100 shipped at Ac_IO 1 and 30
        ' at Ac_IO -1 give a 数量合计 of 70. Avg(S_Price) is an unsigned plain mean of row prices:
        ' prices 10 and 12 give 11 whatever the quantities.
        Str &= "Sum(S_Qty*Sale_Value.Ac_IO) As 数量合计,Avg(S_Price) As 平均单价,Sum(S_Value*Sale_Value.Ac_IO) As 金额合计, Sum(S_ValuePlusTax*Sale_Value.Ac_IO) As 含税金额合计, Currency.Currency As 币种 "
        Str &= " From Sale_Value "
        Str &= DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID)
        Str &= DC.LeftJoin("Sale_Value", "Item", c_Item_ID)
        Str &= DC.LeftJoin("Sale_Value", "Product", c_Product_ID)
        Str &= DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID)
        Str &= DC.Join("Sale_Value", "Customer_Facility", c_CF_ID)
        Str &= DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID")
        Str &= DC.LeftJoin("Sale_Value", "Invoice_Status", c_S_Invoice, "IS_ID")
        Str &= DC.LeftJoin("Sale_Value", "Program", c_Program_ID)
        Str &= DC.LeftJoin("Sale_Value", "Ac_Title", c_Ac_Title_ID)
        Str &= " Where Sale_Value.Bu_ID=" & Bu_ID
        Str &= Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#)
        Str &= " And " & SQL_Sale_Value_Filter(F)
        Str &= " And Customer_Facility.Customer_ID=" & C.ID
        Str &= " And Isnull(Sale_Value.Checked,0)=1 And Isnull(Sale_Value.S_Invoice,0)=0 "
        If Cur_CF_ID > 0 Then
            Str &= " And Sale_Value.CF_ID=" & Cur_CF_ID
        End If
        ' Invoice name and spec are part of the grouping key, so the same PS_ID with two different
        ' invoice texts yields two total rows.
        Str &= " Group By Sale_Value.CF_ID,Sale_Value.CF_Name,"
        Str &= "Sale_Value.PS_ID,Product.Abb,Product.Product_PartNo,PS_Version.PS_Version,Sale_Value.Invoice_Item_Name,Sale_Value.Invoice_Item_Spec,Currency.Currency "
        Dim Tb = DC.GetTable(Str, True)

        Return Tb
    End Function
    Public Shared Function _Sale_Get_Authorized_Checked_Bill(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String _
                                                             , ByVal C As Customer, ByVal Cur_CF_ID As Integer) As DataTable
        ' This pass only discovers which account books the customer's sales sit in. It ignores
        ' Checked, S_Invoice and F, so it can list a book whose branch later returns no rows.
        Dim Str = "Select Distinct Sale_Value.Ac_Book_ID From Sale_Value " &
            DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) &
            " Where Sale_Value.Bu_ID=" & Bu_ID & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) &
            " And Customer_Facility.Customer_ID=" & C.ID &
            " And Not Isnull(Sale_Value.Ac_book_ID,0)=0 "
        If Cur_CF_ID > 0 Then Str &= " And Customer_Facility.CF_ID=" & Cur_CF_ID
        Dim Tb = DC.GetTable(Str, True)
        Dim Acs As New List(Of Ac_Book)
        ' With no book found, the business unit's active 成品帐 book is used, so the loop below
        ' always builds at least one branch and Str1 is never empty.
        If Tb.Rows.Count = 0 Then
            Acs.Add(SHB.GetBu(Bu_ID).Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐))
        Else
            For i = 0 To Tb.Rows.Count - 1
                Acs.Add(SHB.GetBu(Bu_ID).Get_Ac_Book_ByID(CInt(Tb.Rows(i)(c_Ac_Book_ID))))
            Next
        End If
        Dim Str1, str2 As String
        Str1 = ""
        For i = 0 To Acs.Count - 1
            Dim Ac = Acs(i)
            ' Each branch stamps its book ID as a literal Ac_Book_ID and inner-joins that book's
            ' own table on Ac_ID. Sales without an entry in the book drop out, and SID and
            ' Delivery_ID come from the book row.
            str2 = "Select " & Ac.ID & " As Ac_Book_ID, Ac.SID,Ac.Delivery_ID,Sale_Value.Ac_IO, Sale_Value.PS_ID,Sale_Value.Product_ID,Sale_Value.Item_ID,Sale_Value.CF_ID,Sale_Value.S_Date,Sale_Value.S_Qty, " &
                " Sale_Value.Invoice_Item_Name,Sale_Value.Invoice_Item_Spec " &
                " From Sale_Value " & vbCrLf &
                " Inner Join " & Ac.Ac_Table & " As Ac On Sale_Value.Ac_Book_ID=" & Ac.ID & " And Sale_Value.Ac_ID=Ac.Ac_ID " & vbCrLf &
                " Where Sale_Value.Bu_ID=" & Bu_ID & " And Sale_Value.Customer_ID=" & C.ID & vbCrLf &
                " And Isnull(Sale_Value.Checked,0)=1 And Isnull(Sale_Value.S_Invoice,0)=0 " & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) & vbCrLf
            If Cur_CF_ID > 0 Then str2 &= " And Sale_Value.CF_ID=" & Cur_CF_ID
            ' The first branch starts the text, and each later one is prefixed with Union All.
            ' Union All keeps duplicate rows, so identical lines from different books are not
            ' collapsed before their quantities are summed.
            If i = 0 Then
                Str1 = str2
            Else
                Str1 &= " Union All " & vbCrLf & str2
            End If
        Next

        ' The inner joins to ADS and AD keep only sales whose SID has a delivery sheet in the same
        ' book. Ac_IO is in the Group By, so outgoing and returned quantities for one bill stay on
        ' separate rows. Ordering by Ac_IO Desc puts the positive row first within a date.
        Return DC.GetTable("Select Customer_Facility.CF_Chinese_Name As 客户工厂, AD.Contract_No As 运单号" &
                           ",Invoice_Item_Name As 开票品名,Invoice_Item_Spec As 开票型号" &
                           ",SV.PS_ID,Product.Abb As 产品通称, PS_Version.PS_Version As 版本, " &
                           " Sum(Ac_IO*S_Qty) As 数量, ADS.Arrive_Date As 到达日期 " &
                           " From (" & Str1 & ") As SV " & vbCrLf &
        DC.Join("SV", "PS_Version", c_PS_ID) &
        DC.Join("SV", "Product", c_Product_ID) &
        DC.Join("SV", "Customer_Facility", c_CF_ID) &
        " Inner Join Account_Delivery_Sheet As ADS On ADS.SID = SV.SID And ADS.Ac_Book_ID=SV.Ac_Book_ID " &
        " Inner Join Account_Delivery As AD On ADS.Delivery_ID=AD.Delivery_ID " &
        " Where " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,CF_Chinese_Name,CF_English_Name",
                                                         "SV.Product_ID,SV.PS_ID,SV.Item_ID",
                                                         "SV.S_Date", F) &
        " Group By Customer_Facility.CF_ID,Customer_Facility.CF_Chinese_Name, " &
        " SV.PS_ID,Invoice_Item_Name,Invoice_Item_Spec,Product.Abb,PS_Version.PS_Version, " &
        " ADS.Arrive_Date, AD.Contract_No, Ac_IO " &
        " Order By Customer_Facility.CF_ID, SV.PS_ID, ADS.Arrive_Date, AC_IO Desc ", True)
    End Function
    Public Shared Function _Sale_Get_Authorized_Checked_Bill2(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String _
                                                              , ByVal C As Customer, ByVal Cur_CF_ID As Integer) As DataTable
        Dim Str = "Select Distinct Sale_Value.Ac_Book_ID From Sale_Value " &
            DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) &
            " Where Sale_Value.Bu_ID=" & Bu_ID & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) &
            " And Customer_Facility.Customer_ID=" & C.ID &
            " And Not Isnull(Sale_Value.Ac_book_ID,0)=0 "
        If Cur_CF_ID > 0 Then Str &= " And Customer_Facility.CF_ID=" & Cur_CF_ID
        Dim Tb = DC.GetTable(Str, True)
        Dim Acs As New List(Of Ac_Book)
        If Tb.Rows.Count = 0 Then
            Acs.Add(SHB.GetBu(Bu_ID).Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐))
        Else
            For i = 0 To Tb.Rows.Count - 1
                Acs.Add(SHB.GetBu(Bu_ID).Get_Ac_Book_ByID(CInt(Tb.Rows(i)(c_Ac_Book_ID))))
            Next
        End If
        Dim Str1, str2 As String
        Str1 = ""
        For i = 0 To Acs.Count - 1
            Dim Ac = Acs(i)
            ' PartX falls back to Product_PartNo when the invoice spec is null or empty. This is
            ' why Product is inner-joined inside each branch, and PartX later becomes a pivot
            ' column name.
            str2 = "Select " & Ac.ID & " As Ac_Book_ID, Ac.SID,Ac.Delivery_ID,Sale_Value.Ac_IO, Sale_Value.PS_ID,Sale_Value.Product_ID,Sale_Value.Item_ID,Sale_Value.CF_ID,Sale_Value.S_Date,Sale_Value.S_Qty, " &
                " (Case When Isnull(Sale_Value.Invoice_Item_Spec,'') = '' Then Product.Product_PartNo Else Sale_Value.Invoice_Item_Spec End) As PartX " &
                " From Sale_Value " & vbCrLf &
                " Inner Join " & Ac.Ac_Table & " As Ac On Sale_Value.Ac_Book_ID=" & Ac.ID & " And Sale_Value.Ac_ID=Ac.Ac_ID " & vbCrLf &
                " Inner Join Product On Sale_Value.Product_ID=Product.Product_ID " &
                " Where Sale_Value.Bu_ID=" & Bu_ID & " And Sale_Value.Customer_ID=" & C.ID & vbCrLf &
                " And Isnull(Sale_Value.Checked,0)=1 And Isnull(Sale_Value.S_Invoice,0)=0 " & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) & vbCrLf
            If Cur_CF_ID > 0 Then str2 &= " And Sale_Value.CF_ID=" & Cur_CF_ID
            If i = 0 Then
                Str1 = str2
            Else
                Str1 &= " Union All " & vbCrLf & str2
            End If
        Next

        ' This has the same grouping as _Sale_Get_Authorized_Checked_Bill, but with PartX in place
        ' of the invoice name and spec. Each row is one facility, PS, part, arrival date, bill and
        ' Ac_IO combination.
        Dim Tb1 = DC.GetTable("Select Customer_Facility.CF_Chinese_Name As 客户工厂, AD.Contract_No As 运单号, SV.PS_ID,SV.PartX, " &
                              " Sum(Ac_IO*S_Qty) As 数量, ADS.Arrive_Date As 到达日期 " &
                              " From (" & Str1 & ") As SV " & vbCrLf &
                              DC.Join("SV", "PS_Version", c_PS_ID) &
                              DC.Join("SV", "Product", c_Product_ID) &
                              DC.Join("SV", "Customer_Facility", c_CF_ID) &
                              " Inner Join Account_Delivery_Sheet As ADS On ADS.SID = SV.SID And ADS.Ac_Book_ID=SV.Ac_Book_ID " &
                              " Inner Join Account_Delivery As AD On ADS.Delivery_ID=AD.Delivery_ID " &
                              " Where " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,CF_Chinese_Name,CF_English_Name",
                                                               "SV.Product_ID,SV.PS_ID,SV.Item_ID",
                                                               "SV.S_Date", F) &
                              " Group By Customer_Facility.CF_ID,Customer_Facility.CF_Chinese_Name, " &
                              " SV.PS_ID,SV.PartX,Product.Abb,PS_Version.PS_Version, " &
                              " ADS.Arrive_Date, AD.Contract_No, Ac_IO " &
                              " Order By Customer_Facility.CF_ID, ADS.Arrive_Date, AC_IO Desc ", True)
        ' An empty result returns Nothing rather than an empty table, so callers have to test for
        ' it.
        If Tb1.Rows.Count = 0 Then Return Nothing
        ' This collects the distinct part keys, with a null shown as 未知, and sorts them so the
        ' part columns appear in a fixed order.
        Dim Ps As New List(Of String)
        For i = 0 To Tb1.Rows.Count - 1
            Dim r = Tb1.Rows(i)
            Dim PartX As String = DC.Isnull(r("PartX"), "未知")
            If Ps.Contains(PartX) = False Then Ps.Add(PartX)
        Next
        Ps.Sort()

        ' The pivot has one row per arrival date and bill, one Int32 column per part, and 小计 for
        ' the row total.
        Dim M As New DataTable
        DC.Build_DataTable_Add_Column(M, "到达日期", "System.String", Nothing)
        DC.Build_DataTable_Add_Column(M, "运单号", "System.String", Nothing)
        For i = 0 To Ps.Count - 1
            DC.Build_DataTable_Add_Column(M, Ps(i), "System.Int32", Nothing)
        Next
        DC.Build_DataTable_Add_Column(M, "小计", "System.Int32", Nothing)
        For i = 0 To Tb1.Rows.Count - 1
            Dim R = Tb1.Rows(i)
            ' The arrival date becomes text, and together with the bill number it forms the row
            ' key.
            Dim Arrive_Date As String = CDate(R("到达日期")).ToShortDateString
            Dim Bill As String = DC.Isnull(R("运单号"), "")
            Dim PartX As String = DC.Isnull(R("PartX"), "未知")
            Dim Q As Decimal = DC.Isnull(R("数量"), 0)
            ' The key ignores facility and Ac_IO, so those rows merge into one. For example, bill
            ' X on one date with part A at 100 (Ac_IO 1) and part A at -20 (Ac_IO -1) ends as A=80
            ' and 小计=80.
            Dim Found = DC.Find_In_Table_First_Row(M, "到达日期,运单号", {Arrive_Date, Bill})
            If Found Is Nothing Then
                Dim Rw = M.NewRow
                Rw("到达日期") = Arrive_Date
                Rw("运单号") = Bill
                Rw(PartX) = Q
                Rw("小计") = Q
                M.Rows.Add(Rw)
            Else
                ' A part that first appears on an existing row still has a DBNull cell, which
                ' DC.Isnull turns into 0 before adding. 小计 was set when the row was created, so it
                ' can be added to directly.
                Found(PartX) = DC.Isnull(Found(PartX), 0) + Q
                Found("小计") += Q
            End If
        Next
        ' The total row is built before it is added to M, so the Compute calls sum only the data
        ' rows and not the total itself.
        Dim RSum = M.NewRow
        RSum("到达日期") = "小计"
        For i = 0 To Ps.Count - 1
            Dim P = Ps(i)
            ' The brackets let part numbers with spaces or symbols be used as column names in the
            ' Compute expression.
            RSum(P) = M.Compute("Sum([" & P & "])", "")
        Next
        RSum("小计") = M.Compute("Sum([小计])", "")
        M.Rows.Add(RSum)

        Return M
    End Function
    ''' <summary>
    ''' This is the reverse pivot of _Sale_Get_Authorized_Checked_Bill2, with one row per PS_ID and
    ''' part and one column per shipping date.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized_Checked_Bill3(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String _
                                                              , ByVal C As Customer, ByVal Cur_CF_ID As Integer) As DataTable
        Dim Str = "Select Distinct Sale_Value.Ac_Book_ID From Sale_Value " &
            DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) &
            " Where Sale_Value.Bu_ID=" & Bu_ID & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) &
            " And Customer_Facility.Customer_ID=" & C.ID &
            " And Not Isnull(Sale_Value.Ac_book_ID,0)=0 "
        If Cur_CF_ID > 0 Then Str &= " And Customer_Facility.CF_ID=" & Cur_CF_ID
        Dim Tb = DC.GetTable(Str, True)
        Dim Acs As New List(Of Ac_Book)
        If Tb.Rows.Count = 0 Then
            Acs.Add(SHB.GetBu(Bu_ID).Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐))
        Else
            For i = 0 To Tb.Rows.Count - 1
                Acs.Add(SHB.GetBu(Bu_ID).Get_Ac_Book_ByID(CInt(Tb.Rows(i)(c_Ac_Book_ID))))
            Next
        End If
        Dim Str1, str2 As String
        Str1 = ""
        For i = 0 To Acs.Count - 1
            Dim Ac = Acs(i)
            str2 = "Select " & Ac.ID & " As Ac_Book_ID, Ac.SID,Ac.Delivery_ID,Sale_Value.Ac_IO, Sale_Value.PS_ID,Sale_Value.Product_ID,Sale_Value.Item_ID,Sale_Value.CF_ID,Sale_Value.S_Date,Sale_Value.S_Qty, " &
                " (Case When Isnull(Sale_Value.Invoice_Item_Spec,'') = '' Then Product.Product_PartNo Else Sale_Value.Invoice_Item_Spec End) As PartX " &
                " From Sale_Value " & vbCrLf &
                " Inner Join " & Ac.Ac_Table & " As Ac On Sale_Value.Ac_Book_ID=" & Ac.ID & " And Sale_Value.Ac_ID=Ac.Ac_ID " & vbCrLf &
                " Inner Join Product On Sale_Value.Product_ID=Product.Product_ID " &
                " Where Sale_Value.Bu_ID=" & Bu_ID & " And Sale_Value.Customer_ID=" & C.ID & vbCrLf &
                " And Isnull(Sale_Value.Checked,0)=1 And Isnull(Sale_Value.S_Invoice,0)=0 " & Bu.MakeUp_Query_Date(c_S_Date, D, #1/1/1900#, #1/1/1900#) & vbCrLf
            If Cur_CF_ID > 0 Then str2 &= " And Sale_Value.CF_ID=" & Cur_CF_ID
            If i = 0 Then
                Str1 = str2
            Else
                Str1 &= " Union All " & vbCrLf & str2
            End If
        Next

        ' This groups by S_Date instead of arrival date and bill, and Ac_IO is not grouped, so the
        ' signed sum nets shipments and returns per date. The ADS and AD inner joins still limit
        ' the result to sales that have a delivery sheet.
        Dim Tb1 = DC.GetTable("Select Customer_Facility.CF_Chinese_Name As 客户工厂, SV.PS_ID,SV.PartX,SV.S_Date As 发货日期, " &
                              " Sum(Ac_IO*S_Qty) As 数量 " &
                              " From (" & Str1 & ") As SV " & vbCrLf &
                              DC.Join("SV", "PS_Version", c_PS_ID) &
                              DC.Join("SV", "Product", c_Product_ID) &
                              DC.Join("SV", "Customer_Facility", c_CF_ID) &
                              " Inner Join Account_Delivery_Sheet As ADS On ADS.SID = SV.SID And ADS.Ac_Book_ID=SV.Ac_Book_ID " &
                              " Inner Join Account_Delivery As AD On ADS.Delivery_ID=AD.Delivery_ID " &
                              " Where " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,CF_Chinese_Name,CF_English_Name",
                                                               "SV.Product_ID,SV.PS_ID,SV.Item_ID",
                                                               "SV.S_Date", F) &
                              " Group By Customer_Facility.CF_ID,Customer_Facility.CF_Chinese_Name, " &
                              " SV.PS_ID,SV.PartX,SV.S_Date,Product.Abb,PS_Version.PS_Version " &
                              " Order By SV.PartX, Customer_Facility.CF_ID,SV.S_Date Desc ", True)
        ' An empty result returns Nothing rather than an empty table.
        If Tb1.Rows.Count = 0 Then Return Nothing
        ' The column keys are formatted date strings. Ps.Sort compares them as text, so column
        ' order follows the short-date text of the current culture.
        Dim Ps As New List(Of String)
        For i = 0 To Tb1.Rows.Count - 1
            Dim r = Tb1.Rows(i)
            Dim Arrive_Date As String = CDate(r("发货日期")).ToShortDateString
            If Ps.Contains(Arrive_Date) = False Then Ps.Add(Arrive_Date)
        Next
        Ps.Sort()

        Dim M As New DataTable
        ' The pivot keeps PS_ID next to the part label, followed by the date columns and 小计.
        DC.Build_DataTable_Add_Column(M, c_PS_ID, "System.Int32", Nothing)
        DC.Build_DataTable_Add_Column(M, "产品", "System.String", Nothing)
        For i = 0 To Ps.Count - 1
            DC.Build_DataTable_Add_Column(M, Ps(i), "System.Int32", Nothing)
        Next
        DC.Build_DataTable_Add_Column(M, "小计", "System.Int32", Nothing)
        For i = 0 To Tb1.Rows.Count - 1
            Dim R = Tb1.Rows(i)
            ' This date must be formatted exactly as in the first pass, or it would not name an
            ' existing column.
            Dim Arrive_Date As String = CDate(R("发货日期")).ToShortDateString
            Dim PS_ID As Integer = R(c_PS_ID)
            Dim PartX As String = DC.Isnull(R("PartX"), "未知")
            Dim Q As Decimal = R("数量")
            ' The key ignores facility, so two facilities shipping PS 5, part A on the same date,
            ' 40 and 60, end in one cell of 100.
            Dim Found = DC.Find_In_Table_First_Row(M, "PS_ID,产品", {PS_ID, PartX})
            If Found Is Nothing Then
                Dim Rw = M.NewRow
                Rw(c_PS_ID) = PS_ID
                Rw("产品") = PartX
                Rw(Arrive_Date) = Q
                Rw("小计") = Q
                M.Rows.Add(Rw)
            Else
                ' A date that first appears on an existing product row has a DBNull cell, which
                ' DC.Isnull treats as 0.
                Found(Arrive_Date) = DC.Isnull(Found(Arrive_Date), 0) + Q
                Found("小计") += Q
            End If
        Next
        ' The total row labels 产品 as 小计 and leaves PS_ID empty. Its date and subtotal cells are
        ' summed over the product rows before it is added.
        Dim RSum = M.NewRow
        RSum("产品") = "小计"
        For i = 0 To Ps.Count - 1
            Dim P = Ps(i)
            RSum(P) = M.Compute("Sum([" & P & "])", "")
        Next
        RSum("小计") = M.Compute("Sum([小计])", "")
        M.Rows.Add(RSum)

        Return M
    End Function
End Class

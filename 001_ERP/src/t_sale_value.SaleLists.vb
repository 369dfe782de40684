''' <summary>
''' The members of t_sale_value that its other parts and the sale-office forms call and that no other part
''' holds: the filter of the sale lists, pricing a sale from its contract, and the sale lists of one
''' facility and version that the invoice-link adjustment shows.
''' </summary>
Partial Public Class t_sale_value

    ''' <summary>
    ''' The condition (no leading And) of the sale lists' filter box: every word of F must occur in the facility,
    ''' program, part number, product name, version, title, invoice name or remark, or equal the SV_ID, PS_ID or
    ''' Product_ID; an empty filter keeps every row. The lists join Customer_Facility, Program, Product,
    ''' PS_Version and Ac_Title to Sale_Value.
    ''' </summary>
    Public Shared Function SQL_Sale_Value_Filter(ByVal F As String) As String
        Return DC.SQL_MakeUp_Multi_Filter("Customer_Facility.CF_Chinese_Name,Program.Program_Name,Product.Product_PartNo,Product.Abb," &
                                          "PS_Version.PS_Version,Ac_Title.Ac_Title,Sale_Value.Invoice_Item_Name,Sale_Value.SV_Remark",
                                          "Sale_Value.SV_ID,Sale_Value.PS_ID,Sale_Value.Product_ID", F)
    End Function

    ''' <summary>
    ''' Prices the sale from the contract in force for its facility and version on its date (t_Cu_Pr): price
    ''' without tax (the spare price for a spare-part sale, title 2306, where the contract sets one), tax rate,
    ''' currency (when the contract names one) and program (when the sale has none), then the derived tax and
    ''' amounts from the quantity. A sale without a contract keeps its price. Nothing is saved.
    ''' </summary>
    Public Sub Update_Price_Value_By_Contract()
        Dim PR As t_Cu_Pr = t_Cu_Pr.Try_To_Get_Price_For_Sale(Me)
        If PR Is Nothing Then Exit Sub
        f_S_TaxRate = DC.Isnull(PR.GetValue(t_Cu_Pr.c_TaxRate), 0D)
        f_S_Price = PR.Price_Without_Tax(f_Ac_Title_ID = 2306)
        Dim C As Integer = CInt(DC.Isnull(PR.GetValue(t_Cu_Pr.c_Currency), 0))
        If C > 0 Then f_Currency = C
        If f_Program_ID <= 0 Then f_Program_ID = CInt(DC.Isnull(PR.GetValue(t_Cu_Pr.c_Program_ID), 0))
        Recal_Value_By_Price()
    End Sub

    ''' <summary>
    ''' The tax and amounts from price, tax rate and quantity, as the sale list computes them when a price is
    ''' typed in: price 10, rate 0.13, quantity 5 give tax per unit 1.3, value 50, tax 6.5, value with tax 56.5.
    ''' </summary>
    Friend Sub Recal_Value_By_Price()
        f_S_PriceTax = f_S_Price * f_S_TaxRate
        f_S_PricePlusTax = f_S_Price + f_S_PriceTax
        f_S_Value = f_S_Price * f_S_Qty
        f_S_ValueTax = f_S_PriceTax * f_S_Qty
        f_S_ValuePlusTax = f_S_Value + f_S_ValueTax
    End Sub

    ''' <summary>
    ''' Select list and joins of _Sale_Get_Authorized / _Ex: one row per sale with its invoiced (开票数) and
    ''' uninvoiced (未开数) quantity and whether it is reconciled (对账).
    ''' </summary>
    Private Shared Function SQL_Sale_Authorized_Rows() As String
        Return "Select Sale_Value.SV_ID, Bu.Bu_Name As 业务, Sale_Value.Bu_ID, Sale_Value.Ac_Book_ID, Sale_Value.Ac_ID, Sale_Value.Ac_Title_ID," &
               " Sale_Value.Ac_IO, Sale_Value.CF_ID, Sale_Value.Program_ID, Sale_Value.Delivery_ID, Sale_Value.Product_ID, Sale_Value.Item_ID," &
               " Sale_Value.IV_ID, Sale_Value.PS_ID, Sale_Value.Sub_Entity_Name As 生产基地, Program.Program_Name As 项目," &
               " Product.Product_PartNo As 客户零件号, Product.Abb As 产品通称, PS_Version.PS_Version As 版本, Ac_Title.Ac_Title As 科目," &
               " Sale_Value.S_Date As 发生日期, Sale_Value.Ac_IO*Sale_Value.S_Qty As 数量, Sale_Value.S_Price As 单价, Sale_Value.S_TaxRate As 税率," &
               " Sale_Value.S_Value As 金额, Sale_Value.S_ValuePlusTax As 含税金额, Currency.Currency As 币种, Sale_Value.Invoice_Item_No As 开票编码," &
               " Isnull(X.Ed,0) As 开票数, Sale_Value.S_Qty-Isnull(X.Ed,0) As 未开数, Isnull(Sale_Value.Checked,0) As 对账" &
               " From Sale_Value" &
               " Left Join (Select SV_ID, Sum(Qty) As Ed From SV_CII Group By SV_ID) As X On X.SV_ID=Sale_Value.SV_ID" &
               " Left Join Bu On Bu.Bu_ID=Sale_Value.Bu_ID" &
               " Left Join Program On Program.Program_ID=Sale_Value.Program_ID" &
               " Left Join Product On Product.Product_ID=Sale_Value.Product_ID" &
               " Left Join PS_Version On PS_Version.PS_ID=Sale_Value.PS_ID" &
               " Left Join Ac_Title On Ac_Title.Ac_Title_ID=Sale_Value.Ac_Title_ID" &
               " Left Join Currency On Currency.CID=Sale_Value.Currency"
    End Function

    ''' <summary>
    ''' The sales of unit Bu_ID to facility CF_ID of version PS_ID (0: every version) dated within D, oldest first.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal CF_ID As Integer, ByVal PS_ID As Long) As DataTable
        Return ERP_Sql.PTable(SQL_Sale_Authorized_Rows() &
                              " Where Sale_Value.Bu_ID=@p0 And Sale_Value.CF_ID=@p1 And (@p2=0 Or Sale_Value.PS_ID=@p2)" &
                              Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) &
                              " Order By Sale_Value.S_Date, Sale_Value.SV_ID", Bu_ID, CF_ID, PS_ID)
    End Function

    ''' <summary>
    ''' As _Sale_Get_Authorized, over the sales of every unit of Bu_ID's company (业务 names the unit).
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized_Ex(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal CF_ID As Integer, ByVal PS_ID As Long) As DataTable
        Return ERP_Sql.PTable(SQL_Sale_Authorized_Rows() &
                              " Where Sale_Value.Bu_ID In (Select Bu_ID From Bu Where Company_ID=(Select Company_ID From Bu Where Bu_ID=@p0))" &
                              " And Sale_Value.CF_ID=@p1 And (@p2=0 Or Sale_Value.PS_ID=@p2)" &
                              Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) &
                              " Order By Sale_Value.S_Date, Sale_Value.SV_ID", Bu_ID, CF_ID, PS_ID)
    End Function

    ''' <summary>
    ''' Select list and joins of the sale list of one customer (frmSO): every sale with its facility, program, waybill,
    ''' title, product, version, invoice code/name/spec, signed quantity, price, tax rate, amounts, currency, invoiced
    ''' text (开票), reconciled flag (对账), remark and source book (来源账本). WithBu puts the unit (Bu_ID, 业务) and
    ''' the delivery (Delivery_ID) in front, for the list over several units.
    ''' </summary>
    Private Shared Function SQL_Sale_Customer_Rows(ByVal WithBu As Boolean) As String
        Dim S As String = "Select "
        If WithBu Then S &= " Sale_Value.Delivery_ID, Sale_Value.Bu_ID, Bu.Bu_Name As 业务,"
        S &= " Sale_Value.SV_ID,Sale_Value.Ac_IO,Sale_Value.Product_ID,Sale_Value.PS_ID,Sale_Value.Item_ID,Sale_Value.IV_ID," &
             " Sale_Value.Ac_Book_ID,Sale_Value.Ac_ID," &
             " Isnull(Customer_Facility.CF_Chinese_Name,CF_English_name) As 客户工厂,Sale_Value.CF_ID,Sale_Value.Sub_Entity_Name As 生产基地," &
             " Sale_Value.Program_ID, Program.Program_Name As 项目," &
             " Account_Delivery.Contract_No As 客户运单号," &
             " Sale_Value.Ac_Title_ID, Ac_Title.Ac_Title As 科目,S_Date As 发生日期," &
             " Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本," &
             " Invoice_Item_No As 开票编码, Invoice_Item_name As 开票品名, Invoice_Item_Spec As 开票规格," &
             " Sale_Value.Ac_IO*S_Qty As 数量,S_Price As 单价,S_TaxRate As 税率,S_Value As 金额,S_ValuePlusTax As 含税金额, Currency.Currency As 币种," &
             " dbo.SV_Get_Invoiced(Sale_Value.SV_ID) as 开票," &
             " Isnull(Sale_Value.Checked,0) As 对账," &
             " SV_Remark As 备注, Bu_Ac.Name As 来源账本" &
             " From Sale_Value " &
             DC.LeftJoin("Sale_Value", "Bu_Ac", c_Ac_Book_ID) &
             DC.LeftJoin("Sale_Value", "Product", c_Product_ID) &
             DC.LeftJoin("Sale_Value", "PS_Version", c_PS_ID) &
             DC.Join("Sale_Value", "Customer_Facility", c_CF_ID) &
             DC.LeftJoin("Sale_Value", c_Currency, c_Currency, "CID") &
             DC.LeftJoin("Sale_Value", "Program", c_Program_ID) &
             " Left Join Account_Delivery_Sheet On Account_Delivery_Sheet.Ac_Book_ID=Sale_Value.Ac_Book_ID And Account_Delivery_Sheet.SID=Sale_Value.SID " &
             DC.LeftJoin("Account_Delivery_Sheet", "Account_Delivery", c_Delivery_ID) &
             DC.LeftJoin("Sale_Value", "Ac_Title", c_Ac_Title_ID)
        If WithBu Then S &= " Left Join Bu On Bu.Bu_ID=Sale_Value.Bu_ID"
        Return S
    End Function

    ''' <summary>
    ''' The conditions after the unit: dated within D, passing filter F, of the customer Customer_ID, and of facility
    ''' @CF (0 or less: every facility of the customer); the order is by date.
    ''' </summary>
    Private Shared Function SQL_Sale_Customer_Where(ByVal D As DateOption, ByVal F As String, ByVal pCustomer As String, ByVal pCF As String) As String
        Return Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) &
               " And " & SQL_Sale_Value_Filter(F) &
               " And Customer_Facility.Customer_ID=" & pCustomer &
               " And (" & pCF & "<=0 Or Sale_Value.CF_ID=" & pCF & ")" &
               " Order By Sale_Value.S_Date, Sale_Value.SV_ID"
    End Function

    ''' <summary>
    ''' Every sale (reconciled or not) of unit Bu_ID to customer Customer_ID dated within D and passing filter F; a
    ''' CF_ID above 0 keeps that facility alone. 对账 tells the reconciled rows, which the list does not let edit.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal F As String,
                                                ByVal Customer_ID As Integer, ByVal CF_ID As Integer) As DataTable
        Return ERP_Sql.PTable(SQL_Sale_Customer_Rows(False) &
                              " Where Sale_Value.Bu_ID=@p0" & SQL_Sale_Customer_Where(D, F, "@p1", "@p2"),
                              Bu_ID, Customer_ID, CF_ID)
    End Function

    ''' <summary>
    ''' The same over the units Bus (the warehouse's units), with each row's unit (Bu_ID, 业务) and delivery.
    ''' No unit gives an empty list.
    ''' </summary>
    Public Shared Function _Sale_Get_Authorized(ByVal Bus As List(Of Bu), ByVal D As DateOption, ByVal F As String,
                                                ByVal Customer_ID As Integer, ByVal CF_ID As Integer) As DataTable
        Dim V As New List(Of Object) From {Customer_ID, CF_ID}
        Dim P As New List(Of String)
        For Each B As Bu In Bus
            P.Add("@p" & V.Count)
            V.Add(B.ID)
        Next
        If P.Count = 0 Then P.Add("Null")
        Return ERP_Sql.PTable(SQL_Sale_Customer_Rows(True) &
                              " Where Sale_Value.Bu_ID In (" & String.Join(",", P) & ")" & SQL_Sale_Customer_Where(D, F, "@p0", "@p1"),
                              V.ToArray)
    End Function

End Class

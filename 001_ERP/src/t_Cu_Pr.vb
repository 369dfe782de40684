''' <summary>
''' Table: Cu_Pr. A price contract with a customer facility (CF_ID) for a product (Product_ID; PS_ID when it holds
''' for one parts-list version only, 0 for every version), valid from EffectiveDate until ExpireDate (open when null):
''' the contract price (Price; with tax when ContractPriceIncludeTax is 1), the series and spare-part prices with tax
''' (PricePlusTax, BackupPlusTax), the sample prices, tax rate, currency (Currency.CID), and the days an invoice may stay
''' unpaid (MaxPayDays_Invoiced).
''' </summary>
Public Class t_Cu_Pr
    Inherits BaseTable

    Public Const c_Program_ID As String = "Program_ID"
    Public Const c_Currency As String = "Currency"
    Public Const c_TaxRate As String = "TaxRate"
    Public Const c_ContractPriceIncludeTax As String = "ContractPriceIncludeTax"
    Public Const c_Price As String = "Price"
    Public Const c_PricePlusTax As String = "PricePlusTax"
    Public Const c_BackupPlusTax As String = "BackupPlusTax"
    Public Const c_MaxPayDays_Invoiced As String = "MaxPayDays_Invoiced"

    Private Shared ReadOnly mIDCol As String = "CPR_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cpr_id", "bu_id", "cf_id", "program_id", "product_id", "ps_id", "currency", "taxrate", "contractpriceincludetax", "price", "priceplustax", "backupplustax", "sampleprice", "samplepriceplustax", "effectivedate", "expiredate", "maxpaydays_invoiced"
        })
    Dim mTable As String = "Cu_Pr"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Cu_Pr.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Cu_Pr"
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

    ''' <summary>
    ''' Days an invoice under this contract may stay unpaid (0: not set).
    ''' </summary>
    Public Property f_MaxPayDays_Invoiced() As Integer
        Get
            Return GetValue(c_MaxPayDays_Invoiced)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_MaxPayDays_Invoiced, Value)
            NewDirtyCol(c_MaxPayDays_Invoiced)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

#End Region

    ''' <summary>
    ''' The unit price without tax the contract gives: Price (divided by 1+TaxRate when it includes tax), else
    ''' PricePlusTax, else BackupPlusTax, without tax. For a spare-part sale (Spare) the spare price BackupPlusTax
    ''' comes first, when it is set.
    ''' </summary>
    Public Function Price_Without_Tax(Optional ByVal Spare As Boolean = False) As Decimal
        Dim R As Decimal = DC.Isnull(GetValue(c_TaxRate), 0D)
        If Spare AndAlso DC.Isnull(GetValue(c_BackupPlusTax), 0D) > 0 Then Return DC.Isnull(GetValue(c_BackupPlusTax), 0D) / (1 + R)
        Dim P As Decimal = DC.Isnull(GetValue(c_Price), 0D)
        If P > 0 Then
            If CInt(DC.Isnull(GetValue(c_ContractPriceIncludeTax), 0)) = 1 Then Return P / (1 + R)
            Return P
        End If
        Dim PT As Decimal = DC.Isnull(GetValue(c_PricePlusTax), 0D)
        If PT > 0 Then Return PT / (1 + R)
        Return DC.Isnull(GetValue(c_BackupPlusTax), 0D) / (1 + R)
    End Function

    ''' <summary>
    ''' The contract that prices sale SV: for its facility and parts-list version (or, failing that, its product
    ''' with no version), in force on its sale date; the latest in force wins. Nothing when there is none.
    ''' </summary>
    Public Shared Function Try_To_Get_Price_For_Sale(ByVal SV As t_sale_value) As t_Cu_Pr
        Dim dr As DataRow = ERP_Sql.PRow("Select Top 1 * From Cu_Pr Where CF_ID=@p0" &
                                         " And (PS_ID=@p1 Or (Isnull(PS_ID,0)=0 And Product_ID=@p2))" &
                                         " And (EffectiveDate Is Null Or EffectiveDate<=@p3) And (ExpireDate Is Null Or ExpireDate>@p3)" &
                                         " Order By Case When PS_ID=@p1 Then 0 Else 1 End, EffectiveDate Desc",
                                         SV.f_CF_ID, SV.f_PS_ID, SV.f_Product_ID, SV.f_S_Date)
        If dr Is Nothing Then Return Nothing
        Return New t_Cu_Pr(dr)
    End Function

    ''' <summary>
    ''' The price contracts of the customer's facilities (of facility CF_ID when above 0) for the products of unit
    ''' B, whose product names or version hold every word of Filter, newest first.
    ''' </summary>
    Public Shared Function cupr_dt_Get_Contract(ByVal B As Bu, ByVal Customer_ID As Integer, ByVal CF_ID As Integer, ByVal Filter As String) As DataTable
        Return ERP_Sql.PTable("Select Cu_Pr.CPR_ID As ID, Customer_Facility.CF_Chinese_Name As 客户工厂, Cu_Pr.Program_ID, Program.Program_Name As 项目," &
                              " Cu_Pr.Product_ID, Product.Item_ID, Product.Product_PartNo As 客户零件号, Product.Abb As 产品通称, Cu_Pr.PS_ID," &
                              " PS_Version.PS_Version As 版本, (Select Top 1 V.PS_Version From PS_Version As V Where V.Product_ID=Cu_Pr.Product_ID Order By V.PS_ID Desc) As 最新版本," &
                              " Currency.Currency As 币种, Cu_Pr.ContractPriceIncludeTax As 是否含税, Cu_Pr.TaxRate As 税率," &
                              " Cu_Pr.SamplePrice As 样品价格, Cu_Pr.Price As 批量价格, Cu_Pr.BackupPlusTax As 备品价格," &
                              " Cu_Pr.EffectiveDate As 生效日期, Cu_Pr.ExpireDate As 失效日期, Cu_Pr.MaxPayDays_Invoiced As 开票付款天数" &
                              " From Cu_Pr Inner Join Customer_Facility On Customer_Facility.CF_ID=Cu_Pr.CF_ID" &
                              " Left Join Program On Program.Program_ID=Cu_Pr.Program_ID" &
                              " Left Join Product On Product.Product_ID=Cu_Pr.Product_ID" &
                              " Left Join PS_Version On PS_Version.PS_ID=Cu_Pr.PS_ID" &
                              " Left Join Currency On Currency.CID=Cu_Pr.Currency" &
                              " Where Customer_Facility.Customer_ID=@p0 And (@p1<=0 Or Cu_Pr.CF_ID=@p1) And (Isnull(Cu_Pr.Bu_ID,0)=0 Or Cu_Pr.Bu_ID=@p2)" &
                              " And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_Chinese_Name,PS_Version.PS_Version,Program.Program_Name", "Cu_Pr.Product_ID,Cu_Pr.PS_ID", Filter) &
                              " Order By Cu_Pr.CF_ID, Cu_Pr.Product_ID, Cu_Pr.EffectiveDate Desc", Customer_ID, CF_ID, B.ID)
    End Function
End Class

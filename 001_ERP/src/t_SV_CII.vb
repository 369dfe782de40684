''' <summary>
''' Table: SV_CII. A link between a sale value (Sale_Value, SV_ID) and the invoice line (CII, CII_ID) that
''' invoices it, with the quantity, price, tax rate and amount invoiced through the link. The sale's invoiced
''' quantity (S_Real_Invoiced_Qty) and invoice status (S_Invoice) are the sums over its links.
''' </summary>
Public Class t_SV_CII
    Inherits BaseTable

    Public Const c_SV_ID As String = "SV_ID"
    Public Const c_CII_ID As String = "CII_ID"
    Public Const c_Qty As String = "Qty"
    Public Const c_Price As String = "Price"
    Public Const c_TaxRate As String = "TaxRate"
    Public Const c_Money As String = "Money"

    Private Shared ReadOnly mIDCol As String = "SV_CII_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sv_cii_id", "sv_id", "cii_id", "qty", "price", "taxrate", "money"
        })
    Dim mTable As String = "SV_CII"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to SV_CII.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "SV_CII"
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

    Public Property f_SV_ID() As Long
        Get
            Return GetValue(c_SV_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SV_ID, Value)
            NewDirtyCol(c_SV_ID)
        End Set
    End Property
    Public Property f_CII_ID() As Long
        Get
            Return GetValue(c_CII_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CII_ID, Value)
            NewDirtyCol(c_CII_ID)
        End Set
    End Property
    Public Property f_Qty() As Decimal
        Get
            Return GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    Public Property f_Price() As Decimal
        Get
            Return GetValue(c_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Price, Value)
            NewDirtyCol(c_Price)
        End Set
    End Property
    Public Property f_TaxRate() As Decimal
        Get
            Return GetValue(c_TaxRate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_TaxRate, Value)
            NewDirtyCol(c_TaxRate)
        End Set
    End Property
    Public Property f_Money() As Decimal
        Get
            Return GetValue(c_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Money, Value)
            NewDirtyCol(c_Money)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region

    ''' <summary>
    ''' What op_Customer_Invoice_Update does with the link: "Insert", "Update", or "" (unchanged).
    ''' </summary>
    Public Property EditState As String = ""

    ''' <summary>
    ''' The select list and joins of Load_SV_CII / _Ex: one row per link, with its invoice (CI_ID, number, date),
    ''' the invoice line (quantity, price), the link (关联数量, 关联价格) and the sale it invoices.
    ''' </summary>
    Private Shared Function SQL_SV_CII_Rows() As String
        Return "Select Cu_Invoice.CI_ID, Cu_Invoice.CI_No As 发票号, Cu_Invoice.CI_Date As 发票日期, CII.Qty As 发票数量, CII.Price As 发票价格," &
               " SV_CII.SV_CII_ID, Sale_Value.SV_ID, SV_CII.Qty As 关联数量, SV_CII.Price As 关联价格," &
               " Bu.Bu_Name As 业务, Sale_Value.Bu_ID, Sale_Value.CF_ID, Sale_Value.Program_ID, Program.Program_Name As 项目," &
               " Sale_Value.Product_ID, Sale_Value.PS_ID, Sale_Value.Item_ID, Sale_Value.IV_ID," &
               " Product.Product_PartNo As 客户零件号, Product.Abb As 产品通称, PS_Version.PS_Version As 版本, Ac_Title.Ac_Title As 科目," &
               " Sale_Value.S_Date As 发生日期, Sale_Value.Ac_IO*Sale_Value.S_Qty As 数量, Sale_Value.S_Price As 单价," &
               " Sale_Value.S_Value As 金额, Sale_Value.S_ValuePlusTax As 含税金额, Currency.Currency As 币种" &
               " From SV_CII" &
               " Inner Join Sale_Value On Sale_Value.SV_ID=SV_CII.SV_ID" &
               " Inner Join CII On CII.CII_ID=SV_CII.CII_ID" &
               " Inner Join Cu_Invoice On Cu_Invoice.CI_ID=CII.CI_ID" &
               " Left Join Bu On Bu.Bu_ID=Sale_Value.Bu_ID" &
               " Left Join Program On Program.Program_ID=Sale_Value.Program_ID" &
               " Left Join Product On Product.Product_ID=Sale_Value.Product_ID" &
               " Left Join PS_Version On PS_Version.PS_ID=Sale_Value.PS_ID" &
               " Left Join Ac_Title On Ac_Title.Ac_Title_ID=Sale_Value.Ac_Title_ID" &
               " Left Join Currency On Currency.CID=Sale_Value.Currency"
    End Function

    ''' <summary>
    ''' The invoice links of the sales of unit Bu_ID to facility CF_ID of version PS_ID (PS_ID 0: every version),
    ''' sales dated within D, by invoice and sale.
    ''' </summary>
    Public Shared Function Load_SV_CII(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal CF_ID As Integer, ByVal PS_ID As Long) As DataTable
        Return ERP_Sql.PTable(SQL_SV_CII_Rows() &
                              " Where Sale_Value.Bu_ID=@p0 And Sale_Value.CF_ID=@p1 And (@p2=0 Or Sale_Value.PS_ID=@p2)" &
                              Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) &
                              " Order By Cu_Invoice.CI_ID, Sale_Value.SV_ID", Bu_ID, CF_ID, PS_ID)
    End Function

    ''' <summary>
    ''' As Load_SV_CII, over the sales of every unit of Bu_ID's company (业务 names the unit).
    ''' </summary>
    Public Shared Function Load_SV_CII_Ex(ByVal Bu_ID As Integer, ByVal D As DateOption, ByVal CF_ID As Integer, ByVal PS_ID As Long) As DataTable
        Return ERP_Sql.PTable(SQL_SV_CII_Rows() &
                              " Where Sale_Value.Bu_ID In (Select Bu_ID From Bu Where Company_ID=(Select Company_ID From Bu Where Bu_ID=@p0))" &
                              " And Sale_Value.CF_ID=@p1 And (@p2=0 Or Sale_Value.PS_ID=@p2)" &
                              Bu.MakeUp_Query_Date("Sale_Value.S_Date", D, #1/1/1900#, #1/1/1900#) &
                              " Order By Cu_Invoice.CI_ID, Sale_Value.SV_ID", Bu_ID, CF_ID, PS_ID)
    End Function

    ''' <summary>
    ''' Brings the invoice links of sale SV_ID back to its quantity: what its links invoice beyond S_Qty is moved,
    ''' link by link from the newest, to other sales of the same unit, facility, version and price that still have
    ''' uninvoiced quantity (oldest first), in one transaction; the invoice status of every sale touched is
    ''' recomputed. Returns the Op, or Nothing when there is nothing to move or too little room (the reason is shown).
    ''' </summary>
    Public Shared Function Adjust_SV_CII(ByVal SV_ID As Long) As Op
        Dim S As DataRow = ERP_Sql.PRow("Select SV_ID, Bu_ID, CF_ID, PS_ID, S_Price, S_Qty From Sale_Value Where SV_ID=@p0", SV_ID)
        If S Is Nothing Then Return Nothing
        Dim Links As DataTable = ERP_Sql.PTable("Select * From SV_CII Where SV_ID=@p0 Order By SV_CII_ID Desc", SV_ID)
        Dim Linked As Decimal = 0
        For Each r As DataRow In Links.Rows
            Linked += CDec(DC.Isnull(r("Qty"), 0))
        Next
        Dim Excess As Decimal = Linked - CDec(DC.Isnull(S("S_Qty"), 0))
        If Excess <= 0 Then
            MsgBox("该销售项的开票数量没有超出销售数量，无需调整。")
            Return Nothing
        End If
        Dim Cands As DataTable = ERP_Sql.PTable("Select Sale_Value.SV_ID, Sale_Value.S_Qty - Isnull(X.Ed,0) As AvailQty From Sale_Value" &
                                                " Left Join (Select SV_ID, Sum(Qty) As Ed From SV_CII Group By SV_ID) As X On X.SV_ID=Sale_Value.SV_ID" &
                                                " Where Sale_Value.SV_ID<>@p0 And Sale_Value.Bu_ID=@p1 And Sale_Value.CF_ID=@p2 And Sale_Value.PS_ID=@p3" &
                                                " And Abs(Sale_Value.S_Price-@p4)<0.0001 And Sale_Value.S_Qty - Isnull(X.Ed,0) > 0 Order By Sale_Value.S_Date, Sale_Value.SV_ID",
                                                SV_ID, S("Bu_ID"), S("CF_ID"), S("PS_ID"), CDec(DC.Isnull(S("S_Price"), 0)))
        Dim Room As Decimal = 0
        For Each r As DataRow In Cands.Rows
            Room += CDec(r("AvailQty"))
        Next
        If Room < Excess Then
            MsgBox("未能找到足够的未开票的销售记录，来接收超出的开票数量。")
            Return Nothing
        End If
        Dim mop As Op = Nothing
        Try
            mop = New Op(706012, "调整销售项的发票关联", True, True, "")
            Dim Touched As New List(Of Long) From {SV_ID}
            For Each lr As DataRow In Links.Rows
                If Excess <= 0 Then Exit For
                Dim L As New t_SV_CII(lr)
                Dim Move As Decimal = Math.Min(Excess, L.f_Qty)
                Dim Price As Decimal = L.f_Price
                For Each c As DataRow In Cands.Rows
                    If Move <= 0 Then Exit For
                    Dim Avail As Decimal = CDec(c("AvailQty"))
                    If Avail <= 0 Then Continue For
                    Dim Q As Decimal = Math.Min(Avail, Move)
                    Dim N As New t_SV_CII
                    N.f_SV_ID = CLng(c("SV_ID"))
                    N.f_CII_ID = L.f_CII_ID
                    N.f_Qty = Q
                    N.f_Price = Price
                    N.f_TaxRate = L.f_TaxRate
                    N.f_Money = Q * Price
                    N.Insert(mop)
                    c("AvailQty") = Avail - Q
                    Move -= Q
                    Excess -= Q
                    If Not Touched.Contains(N.f_SV_ID) Then Touched.Add(N.f_SV_ID)
                    L.f_Qty -= Q
                Next
                If L.f_Qty <= 0 Then
                    L.Delete(mop)
                Else
                    L.f_Money = L.f_Qty * Price
                    L.Update_DirtyCols(mop)
                End If
            Next
            For Each ID As Long In Touched
                t_Cu_Invoice.sub_Update_SV_Invoice_Status(mop, ID)
            Next
            mop.Commit()
            mop.OP_Result = SV_ID
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("调整失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function
End Class

Imports DataControl

''' <summary>
''' A business unit of a company, loaded from table Bu. Its own tables are named from its ID
''' (Lot_&lt;ID&gt;, Account_Sheet_&lt;ID&gt;, Sale_Value_&lt;ID&gt;), and its account books come from Bu_Ac.
''' </summary>
<Serializable()> _
Public Class Bu
    Private mID As Integer
    Private mName As String
    Private mCompany As Company
    Private mCC_ID As Integer
    Private mShare_Bu_ID As Integer
    Private mID_Supplier As Integer
    Private mID_CF As Integer
    Private mOld_Bu_ID As Integer
    Private mIO As Integer
    Private mIs_Wujin As Boolean
    Private mCC As t_CC
    Private mAc_Books As Ac_Books
    Private mPart_Box_Definition As t_Bu_Part_Box_Definition
    Private mStorage_Part_Definition As t_Account_Storage_Part_Definition
    Private mStorage_Part2_Definition As t_Account_Storage_Part2_Definition

    ''' <summary>
    ''' Builds the unit from its Bu row; the definitions are looked up by Bu_ID in the dictionaries
    ''' (any of them may be Nothing, or lack the unit).
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dr As DataRow,
                   ByVal dtAsPart As Dictionary(Of Integer, t_Account_Storage_Part_Definition),
                   ByVal dtApPart2 As Dictionary(Of Integer, t_Account_Storage_Part2_Definition),
                   ByVal dtBuPartBox As Dictionary(Of Integer, t_Bu_Part_Box_Definition))
        mCompany = C
        mID = CInt(dr("Bu_ID"))
        mName = DC.NotNull(Col(dr, "Bu_Name"))
        mCC_ID = DC.Isnull(Col(dr, "CC_ID"), 0)
        mShare_Bu_ID = DC.Isnull(Col(dr, "Share_Bu_ID"), 0)
        mID_Supplier = DC.Isnull(Col(dr, "ID_Supplier"), 0)
        mID_CF = DC.Isnull(Col(dr, "ID_CF"), 0)
        mOld_Bu_ID = DC.Isnull(Col(dr, "Old_Bu_ID"), 0)
        mIO = DC.Isnull(Col(dr, "IO"), 0)
        mIs_Wujin = CBool(DC.Isnull(Col(dr, "Is_Wujin"), False))
        If dtAsPart IsNot Nothing AndAlso dtAsPart.ContainsKey(mID) Then mStorage_Part_Definition = dtAsPart(mID)
        If dtApPart2 IsNot Nothing AndAlso dtApPart2.ContainsKey(mID) Then mStorage_Part2_Definition = dtApPart2(mID)
        If dtBuPartBox IsNot Nothing AndAlso dtBuPartBox.ContainsKey(mID) Then mPart_Box_Definition = dtBuPartBox(mID)
    End Sub
    ''' <summary>
    ''' The row's value of column Name, or DBNull when the table has no such column.
    ''' </summary>
    Private Shared Function Col(ByVal dr As DataRow, ByVal Name As String) As Object
        If dr.Table.Columns.Contains(Name) Then Return dr(Name)
        Return DBNull.Value
    End Function

#Region "Property"
    Public ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property Company() As Company
        Get
            Return mCompany
        End Get
    End Property
    ''' <summary>
    ''' True for a hardware (五金) unit (Bu.Is_Wujin): its parts are kept by item label, not in packages.
    ''' </summary>
    Public ReadOnly Property Is_Wujin() As Boolean
        Get
            Return mIs_Wujin
        End Get
    End Property
    ''' <summary>
    ''' The cost centre (division) the unit books under.
    ''' </summary>
    Public ReadOnly Property CC_ID() As Integer
        Get
            Return mCC_ID
        End Get
    End Property
    Public ReadOnly Property CC() As t_CC
        Get
            If mCC Is Nothing OrElse mCC.IDValue <> mCC_ID Then mCC = New t_CC(CLng(mCC_ID))
            Return mCC
        End Get
    End Property
    ''' <summary>
    ''' The unit whose programs and products this unit shares (0 = none).
    ''' </summary>
    Public ReadOnly Property Share_Bu_ID() As Integer
        Get
            Return mShare_Bu_ID
        End Get
    End Property
    ''' <summary>
    ''' The unit's own supplier record, used when it delivers to other units.
    ''' </summary>
    Public ReadOnly Property ID_Supplier() As Integer
        Get
            Return mID_Supplier
        End Get
    End Property
    ''' <summary>
    ''' The unit's own customer-facility record, used when other units deliver to it.
    ''' </summary>
    Public ReadOnly Property ID_CF() As Integer
        Get
            Return mID_CF
        End Get
    End Property
    ''' <summary>
    ''' The unit this one replaced (0 = none).
    ''' </summary>
    Public ReadOnly Property Old_Bu_ID() As Integer
        Get
            Return mOld_Bu_ID
        End Get
    End Property
    ''' <summary>
    ''' -1 for a unit whose books carry products, otherwise parts.
    ''' </summary>
    Public ReadOnly Property IO() As Integer
        Get
            Return mIO
        End Get
    End Property
    Public ReadOnly Property Lot_Table() As String
        Get
            Return "Lot_" & mID
        End Get
    End Property
    Public ReadOnly Property Account_Sheet_Table() As String
        Get
            Return "Account_Sheet_" & mID
        End Get
    End Property
    Public ReadOnly Property SV_Table() As String
        Get
            Return "Sale_Value_" & mID
        End Get
    End Property
    Public ReadOnly Property Part_Box_Definition() As t_Bu_Part_Box_Definition
        Get
            Return mPart_Box_Definition
        End Get
    End Property
    Public ReadOnly Property Storage_Part_Definition() As t_Account_Storage_Part_Definition
        Get
            Return mStorage_Part_Definition
        End Get
    End Property
    Public ReadOnly Property Storage_Part2_Definition() As t_Account_Storage_Part2_Definition
        Get
            Return mStorage_Part2_Definition
        End Get
    End Property
#End Region

#Region "Account books"
    ''' <summary>
    ''' The unit's account books (rows of Bu_Ac), loaded on first read, oldest first.
    ''' </summary>
    Public ReadOnly Property Ac_Books() As Ac_Books
        Get
            If mAc_Books Is Nothing Then
                Dim dt As DataTable = PTable("Select * From Bu_Ac Inner Join Bu On Bu_Ac.Bu_ID=Bu.Bu_ID Where Bu_Ac.Bu_ID=@p0 Order By Bu_Ac.Ac_Book_ID", mID)
                mAc_Books = New Ac_Books(Me, dt)
            End If
            Return mAc_Books
        End Get
    End Property
    ''' <summary>
    ''' The books of type BT (every book for Ac_Book_Type.None), oldest first.
    ''' </summary>
    Public Function Get_Ac_Books_byType(ByVal BT As Ac_Book_Type) As List(Of Ac_Book)
        Dim L As New List(Of Ac_Book)
        For i As Integer = 0 To Ac_Books.Count - 1
            Dim B As Ac_Book = Ac_Books(i)
            If BT = Ac_Book_Type.None OrElse B.Ac_Type = BT Then L.Add(B)
        Next
        Return L
    End Function
    ''' <summary>
    ''' The books of type BT whose period overlaps SD to ED (a book without an end date runs on).
    ''' </summary>
    Public Function Get_Ac_Books_byType(ByVal BT As Ac_Book_Type, ByVal SD As Date, ByVal ED As Date) As List(Of Ac_Book)
        Dim L As New List(Of Ac_Book)
        For Each B As Ac_Book In Get_Ac_Books_byType(BT)
            Dim BookEnd As Date = If(B.EndDate = Date.MinValue, Date.MaxValue, B.EndDate)
            If B.StartDate <= ED AndAlso BookEnd >= SD Then L.Add(B)
        Next
        Return L
    End Function
    ''' <summary>
    ''' The active books of type BT, oldest first.
    ''' </summary>
    Public Function Get_Ac_Books_byType_Active(ByVal BT As Ac_Book_Type) As List(Of Ac_Book)
        Return Get_Ac_Books_byType(BT).FindAll(Function(B) B.Active)
    End Function
    ''' <summary>
    ''' The book of type BT in use: the newest active one, else the newest one; Nothing when the unit
    ''' has no book of that type.
    ''' </summary>
    Public Function Get_The_Ac_Book_byType(ByVal BT As Ac_Book_Type) As Ac_Book
        Dim L As List(Of Ac_Book) = Get_Ac_Books_byType_Active(BT)
        If L.Count = 0 Then L = Get_Ac_Books_byType(BT)
        If L.Count = 0 Then Return Nothing
        Return L(L.Count - 1)
    End Function
    ''' <summary>
    ''' The unit's book with that Ac_Book_ID, or Nothing.
    ''' </summary>
    Public Function Get_Ac_Book_ByID(ByVal Ac_Book_ID As Long) As Ac_Book
        For i As Integer = 0 To Ac_Books.Count - 1
            If Ac_Books(i).ID = Ac_Book_ID Then Return Ac_Books(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Ledger tables (Ac_Table) of the books of type BT, oldest first, so the last is the newest.
    ''' </summary>
    Public Function Get_Ac_Book_Names(ByVal BT As Ac_Book_Type) As List(Of String)
        Return Get_Ac_Books_byType(BT).ConvertAll(Function(B) B.Ac_Table)
    End Function
    ''' <summary>
    ''' Stock tables (Inv_Table) of the books of type BT, the one in use first, each once.
    ''' </summary>
    Public Function Get_Inv_Table_ByType(ByVal BT As Ac_Book_Type) As List(Of String)
        Dim L As New List(Of String)
        Dim TheBook As Ac_Book = Get_The_Ac_Book_byType(BT)
        If TheBook IsNot Nothing Then L.Add(TheBook.Inv_Table)
        Dim All As List(Of Ac_Book) = Get_Ac_Books_byType(BT)
        For i As Integer = All.Count - 1 To 0 Step -1
            If Not L.Contains(All(i).Inv_Table) Then L.Add(All(i).Inv_Table)
        Next
        Return L
    End Function
    ''' <summary>
    ''' Books of the unit's outside warehouses (Ac_Type 4) that serve customer facility CF_ID
    ''' (Bu_W_Ac links a book to a warehouse, CF_AW a facility to an outside warehouse).
    ''' </summary>
    Public Function Get_Ac_Books_AW_CF(ByVal CF_ID As Integer) As List(Of Ac_Book)
        Dim L As New List(Of Ac_Book)
        Dim dt As DataTable = PTable("Select Distinct Bu_Ac.Ac_Book_ID From Bu_Ac " &
                                     "Inner Join Bu_W_Ac On Bu_W_Ac.Ac_Book_ID=Bu_Ac.Ac_Book_ID " &
                                     "Inner Join Awarehouse On Awarehouse.Warehouse_ID=Bu_W_Ac.Warehouse_ID " &
                                     "Inner Join CF_AW On CF_AW.AW_ID=Awarehouse.AW_ID " &
                                     "Where Bu_Ac.Bu_ID=@p0 And Bu_Ac.Ac_Type=@p1 And CF_AW.CF_ID=@p2 Order By Bu_Ac.Ac_Book_ID",
                                     mID, CInt(Ac_Book_Type.在外仓库帐), CF_ID)
        For Each r As DataRow In dt.Rows
            Dim B As Ac_Book = Get_Ac_Book_ByID(CLng(r("Ac_Book_ID")))
            If B IsNot Nothing Then L.Add(B)
        Next
        Return L
    End Function
#End Region

#Region "Parts stock and purchases"
    ''' <summary>
    ''' Stock of every part version in the unit's active parts book (good lots only), with the
    ''' latest average daily use from the monthly reports and the days the stock lasts
    ''' (Bu_ID, 业务, Item_ID, IV_ID, Item, Item_Name, 规格, 版本, 库存, 日均用量, 库存可用天数). With
    ''' Filter, only the items the filter finds (t_Item.SQL_Item_Filter).
    ''' </summary>
    Public Function Get_Part_Inv(Optional ByVal Filter As String = "") As DataTable
        Dim P As Ac_Book = Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
        Dim ItemWhere As String = ""
        If If(Filter, "").Trim <> "" Then ItemWhere = " And Item.Item_ID In (Select Item_ID From Item Where " & t_Item.SQL_Item_Filter(Filter.Trim, False) & ")"
        If P Is Nothing OrElse DC.NotNull(P.Inv_Table) = "" Then
            ' No parts book: no stock, an empty list with the same columns.
            Dim dt As New DataTable
            For Each C As String In New String() {"Bu_ID", "业务", "Item_ID", "IV_ID", "Item", "Item_Name", "规格", "版本", "库存", "日均用量", "库存可用天数"}
                dt.Columns.Add(C, If(C = "Bu_ID" OrElse C.EndsWith("_ID"), GetType(Integer), If(C = "库存" OrElse C = "日均用量" OrElse C = "库存可用天数", GetType(Double), GetType(String))))
            Next
            Return dt
        End If
        Dim Sql As String = "Select @p0 As Bu_ID, @p1 As 业务, Inv.Item_ID, Inv.IV_ID, Item.Item, Item.Item_Name, Item.Item_Spec2 As 规格, " &
            "Item_Version.Item_Version As 版本, Inv.Inv As 库存, Isnull(AveT.Ave_Use,0) As 日均用量, " &
            "(Case When AveT.Ave_Use Is Null Or AveT.Ave_Use=0 Then Null Else Inv.Inv/AveT.Ave_Use End) As 库存可用天数 " &
            "From (Select I.Item_ID, I.IV_ID, Sum(I.Inv_Qty) As Inv From [" & P.Inv_Table & "] As I " &
            "Inner Join Lot On Lot.LotID=I.LotID And Lot.LotStatus_ID=@p2 Group By I.Item_ID, I.IV_ID) As Inv " &
            "Left Join (Select WMR_Item.IV_ID, WMR_Item.Ave_Use From WMR_Item Inner Join " &
            "(Select Max(WMR_Item.WRI_ID) As LatestID From WMR_Item Inner Join WMR On WMR_Item.WR_ID=WMR.WR_ID " &
            "Where WMR.Bu_ID=@p0 Group By WMR_Item.Item_ID, WMR_Item.IV_ID) As W On W.LatestID=WMR_Item.WRI_ID) As AveT On AveT.IV_ID=Inv.IV_ID " &
            "Inner Join Item_Version On Item_Version.IV_ID=Inv.IV_ID Inner Join Item On Item.Item_ID=Item_Version.Item_ID " &
            "Where 1=1" & ItemWhere & " Order By Item.Item"
        Return PTable(Sql, mID, mName, CInt(LotStatus.良品))
    End Function
    ''' <summary>
    ''' The condition of the production plans (MPI) that count as history from D on: not deleted
    ''' and planned on or after D.
    ''' </summary>
    Public Function mp_Get_History_Where(ByVal D As Date) As String
        Return " Isnull(MPI.Deleted,0)=0 And MPI.MPI_Date>=" & DC.Date_Y(D) & " "
    End Function
    ''' <summary>
    ''' Purchases from the supplier in the month by the units of cost centre CC_ID (table CB):
    ''' date, item, quantity, price and value.
    ''' </summary>
    Public Function Ac_Get_Purchase_CCScope(ByVal CC_ID As Integer, ByVal Supplier_ID As Integer, ByVal Ye As Integer, ByVal Mo As Integer) As DataTable
        Return PTable("Select P_Date, Item.Item_ID, Item.Item, Item.Item_Name, P_Qty, P_Price, P_Value From Purchase_Value " &
                      "Left Join Item On Item.Item_ID=Purchase_Value.Item_ID Where Purchase_Value.Supplier_ID=@p0 " &
                      "And Purchase_Value.Bu_ID In (Select BU_ID From CB Where CC_ID=@p1) " &
                      "And DatePart(yyyy,P_Date)=@p2 And DatePart(month,P_Date)=@p3 Order By P_Date", Supplier_ID, CC_ID, Ye, Mo)
    End Function
    ''' <summary>
    ''' Purchases from the supplier in the month by the whole company of the unit.
    ''' </summary>
    Public Function Ac_Get_Purchase_CompanyScope(ByVal Supplier_ID As Integer, ByVal Ye As Integer, ByVal Mo As Integer) As DataTable
        Return PTable("Select P_Date, Item.Item_ID, Item.Item, Item.Item_Name, P_Qty, P_Price, P_Value From Purchase_Value " &
                      "Left Join Item On Item.Item_ID=Purchase_Value.Item_ID Where Purchase_Value.Supplier_ID=@p0 " &
                      "And Purchase_Value.Company_ID=@p1 And DatePart(yyyy,P_Date)=@p2 And DatePart(month,P_Date)=@p3 Order By P_Date",
                      Supplier_ID, mCompany.ID, Ye, Mo)
    End Function
#End Region

#Region "Checking shipments against the outside warehouse"
    ''' <summary>
    ''' The factory's shipments to the customer facilities of outside warehouse AW (CF_AW) whose
    ''' name contains KH, delivered From to To (both days included): one row per ledger entry of
    ''' the shipping books (titles 657 and 658 through Account_Delivery_Sheet), with Ac_ID, 日期,
    ''' 客户, PS_ID, 产品 and 数量.
    ''' </summary>
    Public Function AcCheck_Get_SHB_Out(ByVal B As Bu, ByVal AW As t_Awarehouse, ByVal From As Date, ByVal [To] As Date, ByVal KH As String) As DataTable
        Dim Sql As String = SHB_Out_SQL(B)
        If Sql = "" Then Return Check_Table(True)
        Return PTable("Select * From (" & Sql & ") As O Order By 日期, 客户, PS_ID",
                      B.ID, AW.IDValue, From.Date, [To].Date.AddDays(1), If(KH, "").Trim)
    End Function
    ''' <summary>
    ''' The same shipments summed by customer and product version (客户, PS_ID, 产品, 数量).
    ''' </summary>
    Public Function AcCheck_Get_SHB_Out_Sum(ByVal B As Bu, ByVal AW As t_Awarehouse, ByVal From As Date, ByVal [To] As Date, ByVal KH As String) As DataTable
        Dim Sql As String = SHB_Out_SQL(B)
        If Sql = "" Then Return Check_Table(False)
        Return PTable("Select 客户, PS_ID, 产品, Sum(数量) As 数量 From (" & Sql & ") As O Group By 客户, PS_ID, 产品 Order By 客户, PS_ID",
                      B.ID, AW.IDValue, From.Date, [To].Date.AddDays(1), If(KH, "").Trim)
    End Function
    ''' <summary>
    ''' Union of the shipping books of unit B that hold deliveries; @p0 Bu_ID, @p1 AW_ID, @p2/@p3
    ''' the dates (end excluded), @p4 the customer text. "" when no book holds any.
    ''' </summary>
    ''' <summary>
    ''' An empty result with the columns of the check lists (with Ac_ID and 日期 for the entry lists).
    ''' </summary>
    Private Shared Function Check_Table(ByVal Entries As Boolean) As DataTable
        Dim dt As New DataTable
        If Entries Then
            dt.Columns.Add("Ac_ID", GetType(Long))
            dt.Columns.Add("日期", GetType(Date))
        End If
        dt.Columns.Add("客户", GetType(String))
        dt.Columns.Add("PS_ID", GetType(Integer))
        dt.Columns.Add("产品", GetType(String))
        dt.Columns.Add("数量", GetType(Decimal))
        Return dt
    End Function
    Private Function SHB_Out_SQL(ByVal B As Bu) As String
        Dim Books As DataTable = PTable("Select Distinct Account_Delivery_Sheet.Ac_Book_ID From Account_Delivery Inner Join Account_Delivery_Sheet " &
                                        "On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID Where Account_Delivery.Bu_ID=@p0", B.ID)
        Dim L As New List(Of String)
        For Each r As DataRow In Books.Rows
            Dim Book As Ac_Book = B.Get_Ac_Book_ByID(CLng(r("Ac_Book_ID")))
            If Book Is Nothing OrElse DC.NotNull(Book.Ac_Table) = "" Then Continue For
            L.Add("Select AC.Ac_ID, Account_Delivery.Delivery_Date As 日期, CF.CF_Chinese_Name As 客户, AC.PS_ID, " &
                  "Product.Product_Chinese_Name As 产品, AC.Ac_Quantity As 数量 From Account_Delivery " &
                  "Inner Join Account_Delivery_Sheet On Account_Delivery.Delivery_ID=Account_Delivery_Sheet.Delivery_ID " &
                  "Inner Join [" & Book.Ac_Table & "] As AC On AC.SID=Account_Delivery_Sheet.SID " &
                  "Inner Join Customer_Facility As CF On CF.CF_ID=Account_Delivery_Sheet.CF_ID " &
                  "Inner Join CF_AW On CF_AW.CF_ID=CF.CF_ID And CF_AW.AW_ID=@p1 " &
                  "Left Join PS_Version On PS_Version.PS_ID=AC.PS_ID Left Join Product On Product.Product_ID=PS_Version.Product_ID " &
                  "Where Account_Delivery.Bu_ID=@p0 And AC.Ac_Title_ID In (657,658) " &
                  "And Account_Delivery.Delivery_Date>=@p2 And Account_Delivery.Delivery_Date<@p3 " &
                  "And (@p4='' Or CF.CF_Chinese_Name Like '%'+@p4+'%')")
        Next
        Return String.Join(" Union All ", L)
    End Function
    ''' <summary>
    ''' What the outside warehouse's book Book took in from the factory's deliveries on From to To
    ''' (both days included), for customers whose name contains KH: Ac_ID, 日期, 客户, PS_ID, 产品, 数量.
    ''' </summary>
    Public Function AcCheck_Get_SO_In(ByVal Book As Ac_Book, ByVal From As Date, ByVal [To] As Date, ByVal KH As String) As DataTable
        Return PTable("Select * From (" & SO_In_SQL(Book) & ") As I Order By 日期, 客户, PS_ID",
                      From.Date, [To].Date.AddDays(1), If(KH, "").Trim)
    End Function
    ''' <summary>
    ''' The same receipts summed by customer and product version (客户, PS_ID, 产品, 数量).
    ''' </summary>
    Public Function AcCheck_Get_SO_In_Sum(ByVal Book As Ac_Book, ByVal From As Date, ByVal [To] As Date, ByVal KH As String) As DataTable
        Return PTable("Select 客户, PS_ID, 产品, Sum(数量) As 数量 From (" & SO_In_SQL(Book) & ") As I Group By 客户, PS_ID, 产品 Order By 客户, PS_ID",
                      From.Date, [To].Date.AddDays(1), If(KH, "").Trim)
    End Function
    ''' <summary>
    ''' Receipts (Ac_IO 1) of the book that came with a delivery; @p0/@p1 the dates (end excluded),
    ''' @p2 the customer text.
    ''' </summary>
    Private Function SO_In_SQL(ByVal Book As Ac_Book) As String
        Return "Select AC.Ac_ID, AC.Ac_Date As 日期, CF.CF_Chinese_Name As 客户, AC.PS_ID, Product.Product_Chinese_Name As 产品, AC.Ac_Quantity As 数量 " &
               "From [" & Book.Ac_Table & "] As AC Inner Join Account_Delivery On Account_Delivery.Delivery_ID=AC.Delivery_ID " &
               "Inner Join Customer_Facility As CF On CF.CF_ID=AC.Ac_Entity " &
               "Left Join PS_Version On PS_Version.PS_ID=AC.PS_ID Left Join Product On Product.Product_ID=PS_Version.Product_ID " &
               "Where AC.Ac_IO=1 And AC.Ac_Date>=@p0 And AC.Ac_Date<@p1 And (@p2='' Or CF.CF_Chinese_Name Like '%'+@p2+'%')"
    End Function
#End Region

#Region "Replaced units"
    ''' <summary>
    ''' The unit that replaced this one (its Old_Bu_ID is this ID), or this unit itself.
    ''' </summary>
    Public Function Get_Possible_New_Bu() As Bu
        Dim New_ID As Integer = Get_Possible_New_Bu_ID(mID)
        If New_ID = mID Then Return Me
        Dim B As Bu = ERP_RALDATEC.RALDATECGroup.GetBu(New_ID)
        If B Is Nothing Then Return Me
        Return B
    End Function
    ''' <summary>
    ''' ID of the unit that replaced Bu_ID, or Bu_ID itself when none did.
    ''' </summary>
    Public Shared Function Get_Possible_New_Bu_ID(ByVal Bu_ID As Integer) As Integer
        Dim dr As DataRow = PRow("Select Top 1 Bu_ID From Bu Where Old_Bu_ID=@p0 Order By Bu_ID Desc", Bu_ID)
        If dr Is Nothing Then Return Bu_ID
        Return CInt(dr("Bu_ID"))
    End Function
#End Region

#Region "Lists"
    ''' <summary>
    ''' "(id,...)" of the units linked to cost centre CC_ID (table CB), for an In clause; "(Null)"
    ''' when none is.
    ''' </summary>
    Public Shared Function Get_CB_Link(ByVal CC_ID As Integer) As String
        Return DC.SQL_Get_List(PTable("Select BU_ID From CB Where CC_ID=@p0", CC_ID), "BU_ID")
    End Function
    ''' <summary>
    ''' Fills the combo box with the enabled units of company C (Bu_Name shown, Bu_ID as value).
    ''' </summary>
    Public Shared Sub Bind_Company_Bus_Combobox_Enabled(ByVal C As Company, ByVal cbo As ComboBox)
        cbo.DataSource = PTable("Select Bu_ID, Bu_Name From Bu Where Company_ID=@p0 And (Enabled Is Null Or Enabled=1) Order By Bu_ID", C.ID)
        cbo.DisplayMember = "Bu_Name"
        cbo.ValueMember = "Bu_ID"
    End Sub
    ''' <summary>
    ''' Fills the combo box with the unit's customers whose Chinese or English name contains Filter
    ''' (all of them for ""); Customer_Chinese_Name shown, Customer_ID as value.
    ''' </summary>
    Public Sub Bind_Combo_Customer(ByVal cbo As ComboBox, ByVal Filter As String)
        cbo.DataSource = PTable("Select Distinct Customer.Customer_ID, Customer.Customer_Chinese_Name From Customer " &
                                "Inner Join Bu_Customer On Bu_Customer.Customer_ID=Customer.Customer_ID " &
                                "Where Bu_Customer.Bu_ID=@p0 And (@p1='' Or Customer.Customer_Chinese_Name Like '%'+@p1+'%' " &
                                "Or Customer.Customer_English_Name Like '%'+@p1+'%') Order By Customer.Customer_Chinese_Name",
                                mID, If(Filter, "").Trim)
        cbo.DisplayMember = "Customer_Chinese_Name"
        cbo.ValueMember = "Customer_ID"
    End Sub
    ''' <summary>
    ''' Fills the combo box with the facilities of the customer whose name contains Filter;
    ''' CF_Chinese_Name shown, CF_ID as value.
    ''' </summary>
    Public Sub Bind_Combo_Customer_Facility(ByVal cbo As ComboBox, ByVal Customer_ID As Integer, ByVal Filter As String)
        cbo.DataSource = PTable("Select CF_ID, CF_Chinese_Name From Customer_Facility Where Customer_ID=@p0 " &
                                "And (@p1='' Or CF_Chinese_Name Like '%'+@p1+'%' Or CF_English_Name Like '%'+@p1+'%') Order By CF_Chinese_Name",
                                Customer_ID, If(Filter, "").Trim)
        cbo.DisplayMember = "CF_Chinese_Name"
        cbo.ValueMember = "CF_ID"
    End Sub
#End Region

#Region "Dates"
    ''' <summary>
    ''' The option chosen in a date combo box, by its text ("不限", "今日", "本周", "本月", "上月",
    ''' "上上月", "本年", "去年", "前年", "前年以前", "今年+去年"); 不限 for anything else.
    ''' </summary>
    Public Shared Function Get_Date_Option(ByVal cbo As ComboBox) As DateOption
        Select Case cbo.Text.Trim
            Case "今日", "当日" : Return DateOption.当日
            Case "本周" : Return DateOption.本周
            Case "本月" : Return DateOption.本月
            Case "上月" : Return DateOption.上月
            Case "上上月" : Return DateOption.上上月
            Case "本年" : Return DateOption.本年
            Case "去年" : Return DateOption.去年
            Case "前年" : Return DateOption.前年
            Case "前年以前" : Return DateOption.前年以前
            Case "今年+去年" : Return DateOption.今年和去年
            Case Else : Return DateOption.不限
        End Select
    End Function
    ''' <summary>
    ''' Selects the item of the combo box that stands for Opt (the options without a limit select
    ''' "不限", today's "今日"); leaves it as it is when the box has no such item.
    ''' </summary>
    Public Shared Sub Set_Date_Option(ByVal cbo As ComboBox, ByVal Opt As DateOption)
        Dim T As String
        Select Case Opt
            Case DateOption.当日, DateOption.Daily : T = "今日"
            Case DateOption.本周, DateOption.ThisWeek : T = "本周"
            Case DateOption.本月, DateOption.This_Month : T = "本月"
            Case DateOption.上月 : T = "上月"
            Case DateOption.上上月 : T = "上上月"
            Case DateOption.本年 : T = "本年"
            Case DateOption.去年 : T = "去年"
            Case DateOption.前年 : T = "前年"
            Case DateOption.前年以前 : T = "前年以前"
            Case DateOption.今年和去年 : T = "今年+去年"
            Case Else : T = "不限"
        End Select
        Dim i As Integer = cbo.FindStringExact(T)
        If i >= 0 Then cbo.SelectedIndex = i
    End Sub
    ''' <summary>
    ''' First moment of the range of Opt, today being Today; for 自定义 the start of SD's day. The
    ''' options without a limit start at 1900-01-01.
    ''' </summary>
    Public Shared Function Query_Date_Start(ByVal Opt As DateOption, ByVal SD As Date) As Date
        Dim T As Date = Today
        Select Case Opt
            Case DateOption.当日, DateOption.Daily : Return T
            Case DateOption.本周, DateOption.ThisWeek : Return T.AddDays(-((T.DayOfWeek + 6) Mod 7))
            Case DateOption.本月, DateOption.This_Month : Return New Date(T.Year, T.Month, 1)
            Case DateOption.上月 : Return New Date(T.Year, T.Month, 1).AddMonths(-1)
            Case DateOption.上上月 : Return New Date(T.Year, T.Month, 1).AddMonths(-2)
            Case DateOption.本年 : Return New Date(T.Year, 1, 1)
            Case DateOption.去年, DateOption.今年和去年 : Return New Date(T.Year - 1, 1, 1)
            Case DateOption.前年 : Return New Date(T.Year - 2, 1, 1)
            Case DateOption.近一周 : Return T.AddDays(-7)
            Case DateOption.近一月 : Return T.AddMonths(-1)
            Case DateOption.最近三个月, DateOption.最近三月, DateOption.缺省, DateOption.按缺省期限 : Return T.AddMonths(-3)
            Case DateOption.自定义 : Return SD.Date
            Case Else : Return #1/1/1900#
        End Select
    End Function
    ''' <summary>
    ''' End of the range of Opt: the first moment after it (the range excludes it); for 自定义 the
    ''' day after ED. The options without a limit end at 9999-12-31.
    ''' </summary>
    Public Shared Function Query_Date_End(ByVal Opt As DateOption, ByVal ED As Date) As Date
        Dim T As Date = Today
        Select Case Opt
            Case DateOption.本周, DateOption.ThisWeek : Return Query_Date_Start(Opt, ED).AddDays(7)
            Case DateOption.本月, DateOption.This_Month : Return New Date(T.Year, T.Month, 1).AddMonths(1)
            Case DateOption.上月 : Return New Date(T.Year, T.Month, 1)
            Case DateOption.上上月 : Return New Date(T.Year, T.Month, 1).AddMonths(-1)
            Case DateOption.本年, DateOption.今年和去年 : Return New Date(T.Year + 1, 1, 1)
            Case DateOption.去年 : Return New Date(T.Year, 1, 1)
            Case DateOption.前年 : Return New Date(T.Year - 1, 1, 1)
            Case DateOption.前年以前 : Return New Date(T.Year - 2, 1, 1)
            Case DateOption.当日, DateOption.Daily, DateOption.近一周, DateOption.近一月,
                 DateOption.最近三个月, DateOption.最近三月, DateOption.缺省, DateOption.按缺省期限 : Return T.AddDays(1)
            Case DateOption.自定义 : Return ED.Date.AddDays(1)
            Case Else : Return #12/31/9999#
        End Select
    End Function
    ''' <summary>
    ''' " And Field>='start' And Field&lt;'end'" for the range of Opt (see Query_Date_Start and
    ''' Query_Date_End), to append to a Where clause; "" when Opt sets no limit. SD and ED are used
    ''' by 自定义 only.
    ''' </summary>
    Public Shared Function MakeUp_Query_Date(ByVal Field As String, ByVal Opt As DateOption, Optional ByVal SD As Date = #1/1/1900#, Optional ByVal ED As Date = #1/1/1900#) As String
        Dim S As Date = Query_Date_Start(Opt, SD)
        Dim E As Date = Query_Date_End(Opt, ED)
        Dim Str As String = ""
        If S > #1/1/1900# Then Str &= " And " & Field & ">=" & DC.Date_Y(S)
        If E < #12/31/9999# Then Str &= " And " & Field & "<" & DC.Date_Y(E)
        Return Str
    End Function
#End Region
#Region "Monthly reports (frmMR_Editor)"
    ''' <summary>
    ''' Display columns of the part stock report lines (WMRi_Item) in the editor, with the field each
    ''' one stands for; RowID, ID, Item_ID, IV_ID, 物料编码 and 名称 come before them, State after.
    ''' </summary>
    Private Shared ReadOnly mWMRi_Part_Cols As String(,) = {
        {"上月数量", "Inv_lm"}, {"重算上月库存", "Inv_Lm_Re"}, {"上月待处理数量", "InvNG_LM"}, {"本月采购数量", "PurIn_Qty"},
        {"集团内采购数量", "PurBuIn_Qty"}, {"自制车间入库", "SelfIn_Qty"}, {"生产入库", "ManuIn_Qty"}, {"委外入库", "WWIn_Qty"},
        {"其它入库", "OtherIn_Qty"}, {"本月入库数量", "In_Qty"}, {"生产出库", "ManuOut_Qty"}, {"集团内销售数量", "SellBuOut_Qty"},
        {"委外出库", "WWOut_Qty"}, {"其它出库数量", "OtherOut_Qty"}, {"本月出库数量", "Out_Qty"}, {"结转数量", "Inv_Qty"},
        {"本月待处理数量", "InvNG_Qty"}, {"本年累计入库", "Y_IN"}, {"本年累计出库", "Y_Out"}, {"上月委外库存结余", "InvWWK_Lm"},
        {"本月委外库存结余", "InvWWK_Qty"}, {"备注", "Remark"}}
    ''' <summary>
    ''' The lines of part stock report MR_ID for editing, in item-code order: RowID (MRI_ID), ID and
    ''' Item_ID (the item), IV_ID, 物料编码, 名称, the quantities under their display names, 备注 and
    ''' State ("" for a stored line). Fields is filled with the field of each column, in column order,
    ''' so that an edit of column n is logged under Fields(n).
    ''' </summary>
    Public Function WMRi_Get_Month_Report_Part_For_Edit(ByVal MR_ID As Long, ByVal Fields As List(Of String)) As DataTable
        Dim Sel As New List(Of String)(New String() {"I.MRI_ID As RowID", "I.Item_ID As ID", "I.Item_ID", "I.IV_ID", "Item.Item As 物料编码", "Item.Item_Name As 名称"})
        Dim F As New List(Of String)(New String() {"MRI_ID", "Item_ID", "Item_ID", "IV_ID", "Item", "Item_Name"})
        For i As Integer = 0 To mWMRi_Part_Cols.GetUpperBound(0)
            Sel.Add("I." & mWMRi_Part_Cols(i, 1) & " As " & mWMRi_Part_Cols(i, 0))
            F.Add(mWMRi_Part_Cols(i, 1))
        Next
        Sel.Add("'' As State")
        F.Add("State")
        Dim dt As DataTable = PTable("Select " & String.Join(",", Sel) & " From WMRi_Item As I Left Join Item On Item.Item_ID=I.Item_ID " &
                                     "Where I.MR_ID=@p0 Order By Item.Item, I.MRI_ID", MR_ID)
        If Fields IsNot Nothing Then
            Fields.Clear()
            Fields.AddRange(F)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Saves the edited financial report WR_ID (WMR_Item lines, see frmMR_Editor): its title, the
    ''' deleted, inserted and updated lines, and the edit log, in one transaction.
    ''' </summary>
    Public Sub Update_MR_WMR(ByVal WR_ID As Long, ByVal Title As String, ByVal dt As DataTable, ByVal Deleted As ArrayList, ByVal opEdits As Edits)
        Dim Map As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"ID", "Item_ID"}}
        Save_MR(New t_WMR_Item().Cols, "WMR_Item", "WRI_ID", "WR_ID", WR_ID, dt, Deleted, opEdits, Map, "WMR", Title)
    End Sub
    ''' <summary>
    ''' Saves the edited stock report MR_ID, which must be a report of books of type AcType
    ''' (WMRi_Item lines; the part view shows display names, the product view field names): title,
    ''' deleted, inserted and updated lines and the edit log, in one transaction.
    ''' </summary>
    Public Sub Update_MR(ByVal MT As MR_Type, ByVal MR_ID As Long, ByVal Title As String, ByVal dt As DataTable, ByVal Deleted As ArrayList, ByVal opEdits As Edits, ByVal AcType As Ac_Book_Type)
        Dim Map As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If MT = MR_Type.仓库库存月报_成品_仅数量 Then
            Map.Add("ID", "PS_ID")
        Else
            Map.Add("ID", "Item_ID")
            For i As Integer = 0 To mWMRi_Part_Cols.GetUpperBound(0)
                Map.Add(mWMRi_Part_Cols(i, 0), mWMRi_Part_Cols(i, 1))
            Next
        End If
        Dim R As DataRow = PRow("Select Ac_Type From WMRi Where MR_ID=@p0", MR_ID)
        If R Is Nothing OrElse CInt(DC.Isnull(R("Ac_Type"), 0)) <> CInt(AcType) Then
            Throw New ApplicationException("月报" & MR_ID & "不是这个帐套类型的月报。")
        End If
        Save_MR(New t_WMRi_Item().Cols, "WMRi_Item", "MRI_ID", "MR_ID", MR_ID, dt, Deleted, opEdits, Map, "WMRi", Title)
    End Sub
    ''' <summary>
    ''' Saves the edited months of supplier Supplier_ID (SMR_Item lines) and the edit log.
    ''' </summary>
    Public Sub Update_SMR_Supplier(ByVal Supplier_ID As Integer, ByVal dt As DataTable, ByVal opEdits As Edits)
        Save_MR(New t_SMR_Item().Cols, "SMR_Item", "MRI_ID", "", 0, dt, Nothing, opEdits, Nothing, "", Nothing)
    End Sub
    ''' <summary>
    ''' Saves the edited months of supplier Supplier_ID in the cost centre reports (SMR_CC_Item
    ''' lines) and the edit log.
    ''' </summary>
    Public Sub Update_SMR_CC_Supplier(ByVal Supplier_ID As Integer, ByVal dt As DataTable, ByVal opEdits As Edits)
        Save_MR(New t_SMR_CC_Item().Cols, "SMR_CC_Item", "MRI_ID", "", 0, dt, Nothing, opEdits, Nothing, "", Nothing)
    End Sub
    ''' <summary>
    ''' Saves the edited months of one part (WMRi_Item lines of several reports) and the edit log.
    ''' </summary>
    Public Sub Update_MR_Part_Item(ByVal Item_ID As Integer, ByVal dt As DataTable, ByVal opEdits As Edits)
        Save_MR(New t_WMRi_Item().Cols, "WMRi_Item", "MRI_ID", "", 0, dt, Nothing, opEdits, Nothing, "", Nothing)
    End Sub
    ''' <summary>
    ''' Saves the edited months of one product version (WMRi_Item lines of several reports) and the
    ''' edit log.
    ''' </summary>
    Public Sub Update_MR_Product_PS(ByVal PS_ID As Integer, ByVal dt As DataTable, ByVal opEdits As Edits)
        Save_MR(New t_WMRi_Item().Cols, "WMRi_Item", "MRI_ID", "", 0, dt, Nothing, opEdits, Nothing, "", Nothing)
    End Sub
    ''' <summary>
    ''' One transaction: deletes the lines whose keys are in Deleted, inserts the rows of dt with
    ''' RowID 0 or State "Insert" (under ParentCol = ParentID when a parent is given), updates in each
    ''' row with State "Update" the fields its edits name, sets the title of report ParentID in
    ''' HeadTable when one is given, and writes the edits to EditMsg. A column of dt stands for the
    ''' field Map gives, else for the field of its own name; only fields of Cols are written. On
    ''' success the rows are marked stored (State "", RowID the new key).
    ''' </summary>
    Private Sub Save_MR(ByVal Cols As List(Of String), ByVal Table As String, ByVal IDCol As String, ByVal ParentCol As String, ByVal ParentID As Long,
                        ByVal dt As DataTable, ByVal Deleted As ArrayList, ByVal opEdits As Edits, ByVal Map As Dictionary(Of String, String),
                        ByVal HeadTable As String, ByVal Title As String)
        Dim IsField = Function(F As String) F <> "" AndAlso Cols.Contains(F.ToLower) AndAlso String.Compare(F, IDCol, True) <> 0
        Dim FieldOf = Function(C As String) If(Map IsNot Nothing AndAlso Map.ContainsKey(C), Map(C), C)
        Dim mop As New Op(0, Table, False, False, "")
        Try
            If Deleted IsNot Nothing Then
                For Each K As Object In Deleted
                    If CLng(DC.Isnull(K, 0)) > 0 Then mop.Delete(Table, IDCol, CLng(K))
                Next
            End If
            Dim NewIDs As New Dictionary(Of DataRow, Long)
            If dt IsNot Nothing Then
                For Each R As DataRow In dt.Rows
                    If R.RowState = DataRowState.Deleted Then Continue For
                    Dim State As String = If(dt.Columns.Contains("State"), DC.NotNull(R("State")), "")
                    Dim RowID As Long = CLng(DC.Isnull(R("RowID"), 0))
                    Dim F As New List(Of String)
                    Dim V As New List(Of Object)
                    If RowID = 0 OrElse State = "Insert" Then
                        For Each C As DataColumn In dt.Columns
                            Dim Fd As String = FieldOf(C.ColumnName)
                            If Not IsField(Fd) OrElse IsDBNull(R(C)) OrElse F.Exists(Function(x) String.Compare(x, Fd, True) = 0) Then Continue For
                            F.Add(Fd)
                            V.Add(R(C))
                        Next
                        If ParentCol <> "" AndAlso Not F.Exists(Function(x) String.Compare(x, ParentCol, True) = 0) Then
                            F.Add(ParentCol)
                            V.Add(ParentID)
                        End If
                        NewIDs(R) = mop.Insert(Table, String.Join(",", F), V.ToArray, IDCol)
                    ElseIf State = "Update" AndAlso opEdits IsNot Nothing Then
                        For Each E As t_EditMsg In opEdits
                            If E.f_DML <> "Update" OrElse E.f_IDVal <> RowID Then Continue For
                            Dim Fd As String = E.f_Field
                            If Not IsField(Fd) OrElse F.Exists(Function(x) String.Compare(x, Fd, True) = 0) Then Continue For
                            Dim C As String = If(dt.Columns.Contains(E.f_FieldAlias), E.f_FieldAlias, Fd)
                            If Not dt.Columns.Contains(C) Then Continue For
                            F.Add(Fd)
                            V.Add(R(C))
                        Next
                        If F.Count > 0 Then mop.Update(Table, String.Join(",", F), V.ToArray, IDCol, RowID)
                    End If
                Next
            End If
            If HeadTable <> "" AndAlso Title IsNot Nothing Then mop.Update(HeadTable, "Title", New Object() {Title}, ParentCol, ParentID)
            If opEdits IsNot Nothing Then
                For Each E As t_EditMsg In opEdits
                    E.SetValue(t_EditMsg.c_OP_Time, Now)
                    E.Insert(mop)
                Next
            End If
            mop.Commit()
            For Each KV As KeyValuePair(Of DataRow, Long) In NewIDs
                KV.Key("RowID") = KV.Value
            Next
            If dt IsNot Nothing AndAlso dt.Columns.Contains("State") Then
                For Each R As DataRow In dt.Rows
                    If R.RowState <> DataRowState.Deleted Then R("State") = ""
                Next
            End If
        Catch ex As Exception
            Op.AfterFail(mop)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' First day of each month from Ye0-Mo0 to Ye1-Mo1 (both included).
    ''' </summary>
    Private Shared Function MR_Months(ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As List(Of Date)
        Dim L As New List(Of Date)
        Dim D As New Date(Ye0, Mo0, 1)
        Dim E As New Date(Ye1, Mo1, 1)
        Do While D <= E
            L.Add(D)
            D = D.AddMonths(1)
        Loop
        Return L
    End Function
    ''' <summary>
    ''' Quantities of KeyCol = KeyValue in the unit's books of type BT open in the month starting
    ''' SD, summed over those books: LM (stock before the month, with the month's stock-taking rows
    ''' of title 800), InQ and OutQ (the month's other rows in and out), PurQ (the month's arrivals,
    ''' titles 801 and 804), YIn and YOut (rows in and out from 1 January to the month's end). These
    ''' count rows of status 正常使用; NG_LM and NG_Qty are the stock of the other statuses before and
    ''' at the end of the month.
    ''' </summary>
    Private Function MR_Ledger_Month(ByVal BT As Ac_Book_Type, ByVal KeyCol As String, ByVal KeyValue As Long, ByVal SD As Date) As Dictionary(Of String, Decimal)
        Dim ED As Date = SD.AddMonths(1)
        Dim YS As New Date(SD.Year, 1, 1)
        Dim Names() As String = {"LM", "InQ", "OutQ", "PurQ", "YIn", "YOut", "NG_LM", "NG_Qty"}
        Dim Sum As New Dictionary(Of String, Decimal)
        For Each N As String In Names
            Sum(N) = 0
        Next
        Dim Init As String = CStr(CInt(Ac_Title.Title_No.Title_800_Stock_Init))
        Dim Mv As String = " And Ac_Title_ID<>" & Init
        Dim Ok As String = "Isnull(Status_ID," & CInt(LotStatus.正常使用) & ")=" & CInt(LotStatus.正常使用)
        Dim Arrive As String = CInt(Ac_Title.Title_No.Title_801_Material_Arrive) & "," & CInt(Ac_Title.Title_No.Title_804_Material_Arrive_Manual)
        For Each B As Ac_Book In Get_Ac_Books_byType(BT, SD, ED.AddDays(-1))
            If DC.NotNull(B.Ac_Table) = "" Then Continue For
            Dim Sql As String = "Select " &
                "Sum(Case When " & Ok & " And (Ac_Date<@p1 Or (Ac_Title_ID=" & Init & " And Ac_Date<@p2)) Then Ac_IO*Ac_Quantity Else 0 End) As LM, " &
                "Sum(Case When " & Ok & " And Ac_Date>=@p1 And Ac_Date<@p2 And Ac_IO=1" & Mv & " Then Ac_Quantity Else 0 End) As InQ, " &
                "Sum(Case When " & Ok & " And Ac_Date>=@p1 And Ac_Date<@p2 And Ac_IO=-1" & Mv & " Then Ac_Quantity Else 0 End) As OutQ, " &
                "Sum(Case When " & Ok & " And Ac_Date>=@p1 And Ac_Date<@p2 And Ac_IO=1 And Ac_Title_ID In (" & Arrive & ") Then Ac_Quantity Else 0 End) As PurQ, " &
                "Sum(Case When " & Ok & " And Ac_Date>=@p3 And Ac_Date<@p2 And Ac_IO=1" & Mv & " Then Ac_Quantity Else 0 End) As YIn, " &
                "Sum(Case When " & Ok & " And Ac_Date>=@p3 And Ac_Date<@p2 And Ac_IO=-1" & Mv & " Then Ac_Quantity Else 0 End) As YOut, " &
                "Sum(Case When Not " & Ok & " And Ac_Date<@p1 Then Ac_IO*Ac_Quantity Else 0 End) As NG_LM, " &
                "Sum(Case When Not " & Ok & " And Ac_Date<@p2 Then Ac_IO*Ac_Quantity Else 0 End) As NG_Qty " &
                "From [" & B.Ac_Table & "] Where " & KeyCol & "=@p0"
            Dim R As DataRow = PRow(Sql, KeyValue, SD, ED, YS)
            If R Is Nothing Then Continue For
            For Each N As String In Names
                Sum(N) += CDec(DC.Isnull(R(N), 0))
            Next
        Next
        Return Sum
    End Function
    ''' <summary>
    ''' The part stock report figures of item Item_ID recalculated from the unit's parts books, one
    ''' row per month from Ye0-Mo0 to Ye1-Mo1: 年, 月 and the WMRi_Item quantities under their display
    ''' names (DC.TSL): last month's stock, arrivals, other receipts, receipts, issues, closing stock,
    ''' the year's receipts and issues, and the stock held under other statuses.
    ''' </summary>
    Public Function WMRi_Part_Generate_Item(ByVal Item_ID As Integer, ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As DataTable
        Return MR_Generate_Qty(Ac_Book_Type.零部件帐, "Item_ID", Item_ID, Ye0, Mo0, Ye1, Mo1, True)
    End Function
    ''' <summary>
    ''' The finished-goods stock report figures of product version PS_ID recalculated from the
    ''' unit's finished-goods books, one row per month from Ye0-Mo0 to Ye1-Mo1: 年, 月 and the
    ''' WMRi_Item quantities under their display names (last month's stock, receipts, issues, closing
    ''' stock, the year's receipts and issues).
    ''' </summary>
    Public Function WMRi_Product_Generate_PS_ID_V2019(ByVal PS_ID As Integer, ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As DataTable
        Return MR_Generate_Qty(Ac_Book_Type.成品帐, "PS_ID", PS_ID, Ye0, Mo0, Ye1, Mo1, False)
    End Function
    Private Function MR_Generate_Qty(ByVal BT As Ac_Book_Type, ByVal KeyCol As String, ByVal KeyValue As Long,
                                     ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer, ByVal Part As Boolean) As DataTable
        Dim T As String = New t_WMRi_Item().Table
        Dim Cols As New List(Of String()) From {
            New String() {"Inv_lm", "LM"}, New String() {"In_Qty", "InQ"}, New String() {"Out_Qty", "OutQ"},
            New String() {"Inv_Qty", "Inv"}, New String() {"Y_IN", "YIn"}, New String() {"Y_Out", "YOut"}}
        If Part Then
            Cols.Add(New String() {"PurIn_Qty", "PurQ"})
            Cols.Add(New String() {"OtherIn_Qty", "OtherQ"})
            Cols.Add(New String() {"InvNG_LM", "NG_LM"})
            Cols.Add(New String() {"InvNG_Qty", "NG_Qty"})
        End If
        Dim dt As New DataTable
        dt.Columns.Add("年", GetType(Integer))
        dt.Columns.Add("月", GetType(Integer))
        For Each C As String() In Cols
            dt.Columns.Add(DC.TSL(T, C(0)), GetType(Decimal))
        Next
        For Each SD As Date In MR_Months(Ye0, Mo0, Ye1, Mo1)
            Dim S As Dictionary(Of String, Decimal) = MR_Ledger_Month(BT, KeyCol, KeyValue, SD)
            S("Inv") = S("LM") + S("InQ") - S("OutQ")
            S("OtherQ") = S("InQ") - S("PurQ")
            Dim R As DataRow = dt.NewRow
            R("年") = SD.Year
            R("月") = SD.Month
            For Each C As String() In Cols
                R(DC.TSL(T, C(0))) = S(C(1))
            Next
            dt.Rows.Add(R)
        Next
        Return dt
    End Function
    ''' <summary>
    ''' The supplier monthly report lines (SMR_Item columns with Year and Month) of supplier
    ''' Supplier_ID over the company, recalculated for each month from Ye0-Mo0 to Ye1-Mo1. The
    ''' balances carried in are those of the company's stored report of the month before Ye0-Mo0.
    ''' </summary>
    Public Function SMR_Generate_Supplier(ByVal Supplier_ID As Integer, ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As DataTable
        Dim LM As Date = New Date(Ye0, Mo0, 1).AddMonths(-1)
        Dim Prev As DataRow = PRow("Select Top 1 I.* From SMR_Item As I Inner Join SMR On SMR.MR_ID=I.MR_ID " &
                                   "Where SMR.Company_ID=@p0 And SMR.[Year]=@p1 And SMR.[Month]=@p2 And I.Supplier_ID=@p3 Order By I.MRI_ID Desc",
                                   mCompany.ID, LM.Year, LM.Month, Supplier_ID)
        Return SMR_Generate(New t_SMR_Item().Cols, Prev, Supplier_ID, "Company_ID=@p1", mCompany.ID, False, Ye0, Mo0, Ye1, Mo1)
    End Function
    ''' <summary>
    ''' The same over the units of cost centre CC_ID (table CB), by the rules of May 2012: the
    ''' purchases leave out the items the supplier's materials mark as not reported
    ''' (Supplier_Material.SMR = 0). The balances carried in are those of the stored SMR_CC report of
    ''' the month before Ye0-Mo0.
    ''' </summary>
    Public Function SMR_CC_Generate_Supplier_2012_05(ByVal CC_ID As Integer, ByVal Supplier_ID As Integer, ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As DataTable
        Dim LM As Date = New Date(Ye0, Mo0, 1).AddMonths(-1)
        Dim Prev As DataRow = PRow("Select Top 1 I.* From SMR_CC_Item As I Inner Join SMR_CC On SMR_CC.MR_ID=I.MR_ID " &
                                   "Where SMR_CC.CC_ID=@p0 And SMR_CC.[Year]=@p1 And SMR_CC.[Month]=@p2 And I.Supplier_ID=@p3 Order By I.MRI_ID Desc",
                                   CC_ID, LM.Year, LM.Month, Supplier_ID)
        Return SMR_Generate(New t_SMR_CC_Item().Cols, Prev, Supplier_ID, "Bu_ID In (Select BU_ID From CB Where CC_ID=@p1)", CC_ID, True, Ye0, Mo0, Ye1, Mo1)
    End Function
    ''' <summary>
    ''' Month by month: MPQ and MPV (purchases), MPayable (= MPV), MInvoice (invoices received),
    ''' MPay (payments); the balances MNotPay = LNotPay + MInvoice - MPay (invoiced, not paid),
    ''' MNotInvoice = LNotInvoice + MPV - MInvoice (received, not invoiced) and MNotP_I = LNotP_I +
    ''' MPayable - MPay (payable), each carried into the next month's L column; YPV, YInvoice and YPay
    ''' from 1 January. Scope is the condition on the rows' unit or company, its value being @p1.
    ''' </summary>
    Private Function SMR_Generate(ByVal Cols As List(Of String), ByVal Prev As DataRow, ByVal Supplier_ID As Integer, ByVal Scope As String, ByVal ScopeValue As Integer,
                                  ByVal SkipNotReported As Boolean, ByVal Ye0 As Integer, ByVal Mo0 As Integer, ByVal Ye1 As Integer, ByVal Mo1 As Integer) As DataTable
        Dim dt As New DataTable
        For Each C As String In Cols
            If C = "remark" Then
                dt.Columns.Add(C, GetType(String))
            Else
                dt.Columns.Add(C, If(C.EndsWith("_id"), GetType(Long), GetType(Decimal)))
            End If
        Next
        dt.Columns.Add("Year", GetType(Integer))
        dt.Columns.Add("Month", GetType(Integer))
        Dim LNotPay As Decimal = If(Prev Is Nothing, 0D, CDec(DC.Isnull(Prev("MNotPay"), 0)))
        Dim LNotInvoice As Decimal = If(Prev Is Nothing, 0D, CDec(DC.Isnull(Prev("MNotInvoice"), 0)))
        Dim LNotP_I As Decimal = If(Prev Is Nothing, 0D, CDec(DC.Isnull(Prev("MNotP_I"), 0)))
        Dim PvScope As String = Scope.Replace("Bu_ID In", "Purchase_Value.Bu_ID In").Replace("Company_ID=", "Purchase_Value.Company_ID=")
        Dim NoSMR As String = ""
        If SkipNotReported Then
            NoSMR = " And Not Exists (Select 1 From Supplier_Material As SM Where SM.Company_ID=@p4 And SM.Supplier_ID=@p0 And SM.SMR=0 And SM.Item_ID=Purchase_Value.Item_ID)"
        End If
        For Each SD As Date In MR_Months(Ye0, Mo0, Ye1, Mo1)
            Dim ED As Date = SD.AddMonths(1)
            Dim YS As New Date(SD.Year, 1, 1)
            Dim P As DataRow = PRow("Select " &
                "(Select Sum(P_Qty) From Purchase_Value Where Supplier_ID=@p0 And " & PvScope & " And P_Date>=@p2 And P_Date<@p3" & NoSMR & ") As MPQ, " &
                "(Select Sum(P_Value) From Purchase_Value Where Supplier_ID=@p0 And " & PvScope & " And P_Date>=@p2 And P_Date<@p3" & NoSMR & ") As MPV, " &
                "(Select Sum(P_Value) From Purchase_Value Where Supplier_ID=@p0 And " & PvScope & " And P_Date>=@p5 And P_Date<@p3" & NoSMR & ") As YPV, " &
                "(Select Sum(SI_MoneyPlusTax) From Supplier_Invoice Where Supplier_ID=@p0 And " & Scope & " And SI_RecDate>=@p2 And SI_RecDate<@p3) As MInvoice, " &
                "(Select Sum(SI_MoneyPlusTax) From Supplier_Invoice Where Supplier_ID=@p0 And " & Scope & " And SI_RecDate>=@p5 And SI_RecDate<@p3) As YInvoice, " &
                "(Select Sum(SP_Pay) From Supplier_Pay Where Supplier_ID=@p0 And " & Scope & " And SP_Date>=@p2 And SP_Date<@p3) As MPay, " &
                "(Select Sum(SP_Pay) From Supplier_Pay Where Supplier_ID=@p0 And " & Scope & " And SP_Date>=@p5 And SP_Date<@p3) As YPay",
                Supplier_ID, ScopeValue, SD, ED, mCompany.ID, YS)
            Dim R As DataRow = dt.NewRow
            For Each N As String In New String() {"MPQ", "MPV", "YPV", "MInvoice", "YInvoice", "MPay", "YPay"}
                R(N) = CDec(DC.Isnull(P(N), 0))
            Next
            R("Supplier_ID") = Supplier_ID
            R("MPayable") = R("MPV")
            R("LNotPay") = LNotPay
            R("LNotInvoice") = LNotInvoice
            R("LNotP_I") = LNotP_I
            LNotPay += CDec(R("MInvoice")) - CDec(R("MPay"))
            LNotInvoice += CDec(R("MPV")) - CDec(R("MInvoice"))
            LNotP_I += CDec(R("MPayable")) - CDec(R("MPay"))
            R("MNotPay") = LNotPay
            R("MNotInvoice") = LNotInvoice
            R("MNotP_I") = LNotP_I
            R("Year") = SD.Year
            R("Month") = SD.Month
            dt.Rows.Add(R)
        Next
        Return dt
    End Function
#End Region
#Region "Parts stock by storage place and package"
    ''' <summary>
    ''' The select list and From clause of the part stock in the unit's storage places
    ''' (Storage_Part2_Definition.f_Table_Storage_Inv, alias V) with the quantity still in the new
    ''' packages (the unit's basic boxes, Part_Box_Definition.f_Bu_Part_Box_Basic, by lot, place and
    ''' sub-place), grouped by the columns of GroupBy: 库存, 新包装库存 and 旧包装库存 (库存 less
    ''' 新包装库存, below zero when the boxes hold more than the place). Nothing when the unit keeps
    ''' no storage places.
    ''' </summary>
    Private Function Part_Inv_Package_Sql(ByVal Sel As String, ByVal GroupBy As String, ByVal Where As String, ByVal Having As String, ByVal OrderBy As String) As String
        If mStorage_Part2_Definition Is Nothing OrElse DC.NotNull(mStorage_Part2_Definition.f_Table_Storage_Inv) = "" Then Return Nothing
        Dim Box As String = "Convert(decimal(19,4),0)"
        If mPart_Box_Definition IsNot Nothing AndAlso DC.NotNull(mPart_Box_Definition.f_Bu_Part_Box_Basic) <> "" Then
            Box = "IsNull((Select Sum(B.Left_Qty) From [" & mPart_Box_Definition.f_Bu_Part_Box_Basic & "] As B Where B.Left_Qty>0 And B.LotID=V.LotID " &
                  "And B.IV_ID=V.IV_ID And IsNull(B.Ist_ID,0)=IsNull(V.Ist_ID,0) And IsNull(B.Sub_Ist_ID,0)=IsNull(V.Sub_Ist_ID,0)),0)"
        End If
        Return "Select " & Sel & " From (Select V.*, " & Box & " As BoxQty From [" & mStorage_Part2_Definition.f_Table_Storage_Inv & "] As V) As V " &
               "Inner Join Item On Item.Item_ID=V.Item_ID Left Join Item_Version On Item_Version.IV_ID=V.IV_ID " &
               "Left Join Lot On Lot.LotID=V.LotID " &
               "Left Join Item_Storage On Item_Storage.Ist_ID=V.Ist_ID Left Join Item_Storage_Sub On Item_Storage_Sub.Sub_Ist_ID=V.Sub_Ist_ID " &
               "Where " & Where & " Group By " & GroupBy & If(Having = "", "", " Having " & Having) & " Order By " & OrderBy
    End Function
    ''' <summary>
    ''' Part stock summed by item version for the versions Where selects (a condition on V.IV_ID):
    ''' Item_ID, IV_ID, Item, Item_Name, 规格, 版本, 库存, 新包装库存, 旧包装库存, in item-code order.
    ''' </summary>
    Private Function Part_Inv_Package_ByIV(ByVal Where As String, ByVal ParamArray Values() As Object) As DataTable
        Dim Sql As String = Part_Inv_Package_Sql("V.Item_ID, V.IV_ID, Item.Item, Item.Item_Name, Item.Item_Spec2 As 规格, Item_Version.Item_Version As 版本, " &
                                                 "Sum(V.Qty) As 库存, Sum(V.BoxQty) As 新包装库存, Sum(V.Qty)-Sum(V.BoxQty) As 旧包装库存",
                                                 "V.Item_ID, V.IV_ID, Item.Item, Item.Item_Name, Item.Item_Spec2, Item_Version.Item_Version",
                                                 Where, "Sum(V.Qty)<>0", "Item.Item, V.IV_ID")
        If Sql Is Nothing Then Sql = "Select Convert(int,0) As Item_ID, Convert(int,0) As IV_ID, '' As Item, '' As Item_Name, '' As 规格, '' As 版本, " &
                                     "Convert(decimal(19,4),0) As 库存, Convert(decimal(19,4),0) As 新包装库存, Convert(decimal(19,4),0) As 旧包装库存 Where 1=0"
        Return PTable(Sql, Values)
    End Function
    ''' <summary>
    ''' Stock of part version IV_ID in the unit's storage places, one row per place and lot (oldest
    ''' lot first): ASI_ID, Ist_ID, Sub_Ist_ID, IV_ID, LotID, Item_ID, Item, Item_Name, 规格, 版本,
    ''' 单元 (place.sub-place), 库存, 新包装库存 (left in the lot's boxes at the place), 旧包装库存
    ''' (the rest), 入库日期 (lot date) and 已打印 (a label of the lot was printed).
    ''' </summary>
    Public Function Get_Part_Inv_IV_ID(ByVal IV_ID As Integer) As DataTable
        Dim Sql As String = Part_Inv_Package_Sql("Min(V.ASI_ID) As ASI_ID, V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, V.LotID, V.Item_ID, Item.Item, Item.Item_Name, Item.Item_Spec2 As 规格, " &
                                                 "Item_Version.Item_Version As 版本, Item_Storage.Ist_Name + '.' + IsNull(Item_Storage_Sub.Ist_Name,'') As 单元, " &
                                                 "Sum(V.Qty) As 库存, Sum(V.BoxQty) As 新包装库存, Sum(V.Qty)-Sum(V.BoxQty) As 旧包装库存, Lot.LotDate As 入库日期, " &
                                                 "Convert(bit,Case When Exists(Select 1 From LotPrint Where LotPrint.LotID=V.LotID) Then 1 Else 0 End) As 已打印",
                                                 "V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, V.LotID, V.Item_ID, Item.Item, Item.Item_Name, Item.Item_Spec2, Item_Version.Item_Version, " &
                                                 "Item_Storage.Ist_Name, Item_Storage_Sub.Ist_Name, Lot.LotDate",
                                                 "V.IV_ID=@p0", "Sum(V.Qty)<>0", "Lot.LotDate, V.LotID, V.Ist_ID, V.Sub_Ist_ID")
        If Sql Is Nothing Then Return Part_Inv_Package_ByIV("1=0")
        Return PTable(Sql, IV_ID)
    End Function
    ''' <summary>
    ''' Stock (see Part_Inv_Package_ByIV) of the parts that the bills of materials of the unit's
    ''' production plans (MPI_WC, not deleted) of today and tomorrow use.
    ''' </summary>
    Public Function Get_Part_Inv_TodayTomorrow() As DataTable
        Dim T As Date = DC.Get_Db_Today()
        Return Part_Inv_Package_ByIV("V.IV_ID In (Select Abom.IV_ID From MPI_WC Inner Join Abomv On Abomv.IV_ID=MPI_WC.IV_ID And Abomv.Active=1 " &
                                     "Inner Join Abom On Abom.Abv_ID=Abomv.Abv_ID Where MPI_WC.Bu_ID=@p0 And IsNull(MPI_WC.Deleted,0)=0 " &
                                     "And MPI_WC.MPI_Date>=@p1 And MPI_WC.MPI_Date<@p2)", mID, T, T.AddDays(2))
    End Function
    ''' <summary>
    ''' Stock (see Part_Inv_Package_ByIV) of the parts of plan MW's bill of materials.
    ''' </summary>
    Public Function Get_Part_Inv_MPIWC(ByVal MW As t_MPI_WC) As DataTable
        Return Part_Inv_Package_ByIV("V.IV_ID In (Select Abom.IV_ID From Abomv Inner Join Abom On Abom.Abv_ID=Abomv.Abv_ID Where Abomv.Active=1 And Abomv.IV_ID=@p0)", MW.f_IV_ID)
    End Function
    ''' <summary>
    ''' Stock by place, sub-place and part version: Ist_ID, Sub_Ist_ID, IV_ID, Item_ID, 库存,
    ''' 新包装库存 (what the boxes there hold, at most 库存) and 旧包装库存 (the rest). A place whose
    ''' boxes hold more than its stock shows 新包装库存 below the boxes' own total.
    ''' </summary>
    Public Function Get_Part_Inv_Old_New() As DataTable
        Dim Sql As String = Part_Inv_Package_Sql("V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, V.Item_ID, Sum(V.Qty) As 库存, " &
                                                 "(Case When Sum(V.BoxQty)>Sum(V.Qty) Then Sum(V.Qty) Else Sum(V.BoxQty) End) As 新包装库存, " &
                                                 "(Case When Sum(V.BoxQty)>Sum(V.Qty) Then Convert(decimal(19,4),0) Else Sum(V.Qty)-Sum(V.BoxQty) End) As 旧包装库存",
                                                 "V.Ist_ID, V.Sub_Ist_ID, V.IV_ID, V.Item_ID", "1=1", "Sum(V.Qty)<>0", "V.IV_ID, V.Ist_ID, V.Sub_Ist_ID")
        If Sql Is Nothing Then Sql = "Select Convert(int,0) As Ist_ID, Convert(int,0) As Sub_Ist_ID, Convert(int,0) As IV_ID, Convert(int,0) As Item_ID, " &
                                     "Convert(decimal(19,4),0) As 库存, Convert(decimal(19,4),0) As 新包装库存, Convert(decimal(19,4),0) As 旧包装库存 Where 1=0"
        Return PTable(Sql)
    End Function
#End Region
#Region "Outside warehouse monthly report"
    ''' <summary>
    ''' The monthly report of outside warehouse AW_ID for the month of D (table WMR_SO_Item), from
    ''' the ledgers of unit B's books of that warehouse open in the month (Bu_W_Ac) and of Book: one
    ''' row per product version with Program_ID, Product_ID, PS_ID, Item_ID, IV_ID, 项目代码, 客户零件号,
    ''' 名称, 版本 and the quantities 上月库存 / 上月不合格库存 (good / other-status stock before the
    ''' month; good is status 101 or the spare stock 106, as the sale reports count it), 本月合格入库
    ''' (good stock received from the factory, titles 801 and 804), 本月不合格入库
    ''' (received under another status), 其它入库 (other good receipts), 配套出库 (802), 备品出库 (811), 卖售后 (810), 退工程变更
    ''' (830), 退零公里退货 (820) and 退三包索赔 (817) received, 其它出库 (other good issues), 本月合格结余 and
    ''' 本月不合格结余 (stock at the month's end). Stock-taking rows (title 800) count as stock
    ''' brought in.
    ''' </summary>
    Public Function Generate_SO_WR(ByVal AW_ID As Integer, ByVal Book As Ac_Book, ByVal B As Bu, ByVal D As Date) As DataTable
        Dim SD As New Date(D.Year, D.Month, 1)
        Dim ED As Date = SD.AddMonths(1)
        Dim Books As New List(Of Ac_Book)
        For Each r As DataRow In PTable("Select Distinct Bu_Ac.Ac_Book_ID From Bu_Ac Inner Join Bu_W_Ac On Bu_W_Ac.Ac_Book_ID=Bu_Ac.Ac_Book_ID " &
                                        "Inner Join Awarehouse On Awarehouse.Warehouse_ID=Bu_W_Ac.Warehouse_ID Where Bu_Ac.Bu_ID=@p0 And Awarehouse.AW_ID=@p1",
                                        B.ID, AW_ID).Rows
            Dim Bk As Ac_Book = B.Get_Ac_Book_ByID(CLng(r("Ac_Book_ID")))
            If Bk Is Nothing Then Continue For
            Dim BkEnd As Date = If(Bk.EndDate = Date.MinValue, Date.MaxValue, Bk.EndDate)
            If Bk.StartDate < ED AndAlso BkEnd >= SD Then Books.Add(Bk)
        Next
        If Book IsNot Nothing AndAlso Not Books.Exists(Function(x) x.ID = Book.ID) Then Books.Add(Book)
        Dim Ok As String = "IsNull(L.Status_ID," & CInt(LotStatus.正常使用) & ") In (" & CInt(LotStatus.正常使用) & "," & CInt(LotStatus.成品备货) & ")"
        Dim Init As Integer = CInt(Ac_Title.Title_No.Title_800_Stock_Init)
        Dim InM As String = " And L.Ac_Date>=@p0 And L.Ac_Date<@p1 And L.Ac_Title_ID<>" & Init
        Dim Named As String = String.Join(",", New Integer() {802, 811, 810, 830, 820, 817})
        Dim Arrive As String = CInt(Ac_Title.Title_No.Title_801_Material_Arrive) & "," & CInt(Ac_Title.Title_No.Title_804_Material_Arrive_Manual)
        Dim Q As New List(Of String()) From {
            New String() {"上月库存", Ok & " And (L.Ac_Date<@p0 Or (L.Ac_Title_ID=" & Init & " And L.Ac_Date<@p1))", "L.Ac_IO*L.Ac_Quantity"},
            New String() {"上月不合格库存", "Not " & Ok & " And L.Ac_Date<@p0", "L.Ac_IO*L.Ac_Quantity"},
            New String() {"本月合格入库", Ok & InM & " And L.Ac_IO=1 And L.Ac_Title_ID In (" & Arrive & ")", "L.Ac_Quantity"},
            New String() {"本月不合格入库", "Not " & Ok & InM & " And L.Ac_IO=1", "L.Ac_Quantity"},
            New String() {"其它入库", Ok & InM & " And L.Ac_IO=1 And L.Ac_Title_ID Not In (" & Arrive & ")", "L.Ac_Quantity"},
            New String() {"配套出库", Ok & InM & " And L.Ac_IO=-1 And L.Ac_Title_ID=802", "L.Ac_Quantity"},
            New String() {"备品出库", Ok & InM & " And L.Ac_IO=-1 And L.Ac_Title_ID=811", "L.Ac_Quantity"},
            New String() {"卖售后", Ok & InM & " And L.Ac_IO=-1 And L.Ac_Title_ID=810", "L.Ac_Quantity"},
            New String() {"退工程变更", "1=1" & InM & " And L.Ac_IO=-1 And L.Ac_Title_ID=830", "L.Ac_Quantity"},
            New String() {"退零公里退货", "1=1" & InM & " And L.Ac_IO=1 And L.Ac_Title_ID=820", "L.Ac_Quantity"},
            New String() {"退三包索赔", "1=1" & InM & " And L.Ac_IO=1 And L.Ac_Title_ID=817", "L.Ac_Quantity"},
            New String() {"其它出库", Ok & InM & " And L.Ac_IO=-1 And L.Ac_Title_ID Not In (" & Named & ")", "L.Ac_Quantity"},
            New String() {"本月合格结余", Ok & " And L.Ac_Date<@p1", "L.Ac_IO*L.Ac_Quantity"},
            New String() {"本月不合格结余", "Not " & Ok & " And L.Ac_Date<@p1", "L.Ac_IO*L.Ac_Quantity"}}
        Dim Parts As New List(Of String)
        For Each Bk As Ac_Book In Books
            If DC.NotNull(Bk.Ac_Table) = "" Then Continue For
            Dim S As String = "Select L.Product_ID, L.PS_ID, L.Item_ID, L.IV_ID"
            For Each C As String() In Q
                S &= ", Sum(Case When " & C(1) & " Then " & C(2) & " Else 0 End) As [" & C(0) & "]"
            Next
            Parts.Add(S & " From [" & Bk.Ac_Table & "] As L Where L.PS_ID Is Not Null Group By L.Product_ID, L.PS_ID, L.Item_ID, L.IV_ID")
        Next
        Dim Sums As String = ""
        For Each C As String() In Q
            Sums &= ", Convert(decimal(19,4),Sum(T.[" & C(0) & "])) As [" & C(0) & "]"
        Next
        Dim dt As DataTable
        If Parts.Count = 0 Then
            dt = New DataTable
            For Each C As String In New String() {"Program_ID", "Product_ID", "PS_ID", "Item_ID", "IV_ID"}
                dt.Columns.Add(C, GetType(Integer))
            Next
            For Each C As String In New String() {"项目代码", "客户零件号", "名称", "版本"}
                dt.Columns.Add(C, GetType(String))
            Next
            For Each C As String() In Q
                dt.Columns.Add(C(0), GetType(Decimal))
            Next
            Return dt
        End If
        dt = PTable("Select Product.Program_ID, T.Product_ID, T.PS_ID, Max(T.Item_ID) As Item_ID, Max(T.IV_ID) As IV_ID, Program.Pm_Code As 项目代码, " &
                    "Product.Product_PartNo As 客户零件号, Product.Product_Chinese_Name As 名称, PS_Version.PS_Version As 版本" & Sums &
                    " From (" & String.Join(" Union All ", Parts) & ") As T Left Join Product On Product.Product_ID=T.Product_ID " &
                    "Left Join Program On Program.Program_ID=Product.Program_ID Left Join PS_Version On PS_Version.PS_ID=T.PS_ID " &
                    "Group By Product.Program_ID, T.Product_ID, T.PS_ID, Program.Pm_Code, Product.Product_PartNo, Product.Product_Chinese_Name, PS_Version.PS_Version " &
                    "Order By Program.Pm_Code, Product.Product_PartNo, T.PS_ID", SD, ED)
        ' Versions with neither stock nor movement in the month are left out.
        For i As Integer = dt.Rows.Count - 1 To 0 Step -1
            Dim Any As Boolean = False
            For Each C As String() In Q
                If CDec(DC.Isnull(dt.Rows(i)(C(0)), 0)) <> 0 Then Any = True : Exit For
            Next
            If Not Any Then dt.Rows.RemoveAt(i)
        Next
        dt.AcceptChanges()
        Return dt
    End Function
#End Region
End Class

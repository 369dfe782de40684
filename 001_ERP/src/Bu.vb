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
    Public Shared Function MakeUp_Query_Date(ByVal Field As String, ByVal Opt As DateOption, ByVal SD As Date, ByVal ED As Date) As String
        Dim S As Date = Query_Date_Start(Opt, SD)
        Dim E As Date = Query_Date_End(Opt, ED)
        Dim Str As String = ""
        If S > #1/1/1900# Then Str &= " And " & Field & ">=" & DC.Date_Y(S)
        If E < #12/31/9999# Then Str &= " And " & Field & "<" & DC.Date_Y(E)
        Return Str
    End Function
#End Region
End Class

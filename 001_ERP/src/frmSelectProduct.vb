' A product-picking dialog: a constructor builds a base query, ShowTable runs it and binds the
' result to dgv, and the user confirms a row with OK or a double-click, which stores Product_ID,
' PS_ID and the bound DataRow and sets DialogResult to OK for the caller to read. The option
' constructor dispatches on en_Bu_Select_Product_Option to one Ini_ routine, which fills S1 (the
' list shown first) and S2 (the list shown while cbMore is checked) and copies S1 into SQL. Some
' routines also set mOrderClause or hide buttons. SQL is the shared current base query: the filter
' box appends " And (...)" to its end, so a base query has to end in a condition that a further
' And can extend.
Imports DataControl
Imports ERP_SHB

Public Class frmSelectProduct
#Region "属性/变量"
    ''' <summary>
    ''' B is the business unit passed to the option constructor; its IDs are spliced into the Ini_
    ''' queries. BSPO picks the Ini_ routine, and Para holds that routine's extra arguments, read by
    ''' position, so it needs as many elements as the routine indexes (three for
    ''' Ini_SO_Warehouse_Inv_Customer_Take_Out).
    ''' </summary>
    Dim B As Bu, BSPO As en_Bu_Select_Product_Option, Para() As Long
    ''' <summary>
    ''' SQL is the base query that the filter extends and cbMore replaces; S1 and S2 are the two
    ''' base queries that cbMore_CheckedChanged swaps into SQL.
    ''' </summary>
    Dim SQL, S1, S2 As String
    ''' <summary>
    ''' Set only when a row is confirmed in btnOK_Click or dgvItem_CellDoubleClick; it stays 0
    ''' otherwise.
    ''' </summary>
    Dim mProduct_ID As Integer
    Dim mPS_ID As Integer
    ''' <summary>
    ''' Appended by ShowTable after any query that lacks " order by ". Only
    ''' Ini_SO_Warehouse_Ini_Inventory, Ini_SO_Warehouse_Possible_Product and
    ''' Ini_So_Warehouse_CF_Return_AW_Has_NotInvoicedSale set it, so elsewhere only a trailing space
    ''' is appended.
    ''' </summary>
    Dim mOrderClause As String
    Dim myDT As DataTable
    ''' <summary>
    ''' Filter-box visibility while S1 (mShow1) or S2 (mShow2) is the active query; only the
    ''' four-argument constructor changes them from True.
    ''' </summary>
    Dim mShow1 As Boolean = True
    Dim mShow2 As Boolean = True
    ''' <summary>
    ''' Kept as a field so that Format_Table can pass it again with the Item_ID column after each
    ''' reload, not only when the property is set.
    ''' </summary>
    Dim _ShowItemCol As Boolean = True
    ''' <summary>
    ''' Besides collapsing the picture panel, a False value makes dgvItem_RowEnter return before it
    ''' queries any images.
    ''' </summary>
    Dim _ShowItemPic As Boolean = True
    ''' <summary>
    ''' The whole bound row of the confirmed selection, so the caller can read any column of the
    ''' query (for example CF_ID or FiPT_ID), not just the two IDs.
    ''' </summary>
    Dim _SelectDataRow As DataRow

    ''' <summary>
    ''' Product_ID of the confirmed row; the caller reads it after the dialog returns OK.
    ''' </summary>
    Property Selected_Product_ID() As Integer
        Get
            Return mProduct_ID
        End Get
        Set(ByVal Value As Integer)
            mProduct_ID = Value
        End Set
    End Property
    ''' <summary>
    ''' PS_ID of the confirmed row, read together with Selected_Product_ID.
    ''' </summary>
    Property Selected_PS_ID() As Integer
        Get
            Return mPS_ID
        End Get
        Set(ByVal Value As Integer)
            mPS_ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes txtFilter directly. Assigning a new value raises txtFilter_TextChanged,
    ''' which at once reruns the current SQL with that filter.
    ''' </summary>
    Property Filter() As String
        Get
            Return txtFilter.Text
        End Get
        Set(ByVal value As String)
            txtFilter.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The setter passes the new value with the Item_ID column to AA.DV_Hide_Columns right away, so
    ''' the change reaches the grid already loaded.
    ''' </summary>
    Property ShowItemCol() As Boolean
        Get
            Return _ShowItemCol
        End Get
        Set(ByVal value As Boolean)
            _ShowItemCol = value
            AA.DV_Hide_Columns(dgv, "Item_ID", _ShowItemCol)
        End Set
    End Property
    ''' <summary>
    ''' Collapsing Panel2 of scProduct when False; RowEnter checks the same flag.
    ''' </summary>
    Property ShowItemPic() As Boolean
        Get
            Return _ShowItemPic
        End Get
        Set(ByVal value As Boolean)
            _ShowItemPic = value
            scProduct.Panel2Collapsed = Not value
        End Set
    End Property
    Property SelectDataRow() As DataRow
        Get
            Return _SelectDataRow
        End Get
        Set(ByVal value As DataRow)
            _SelectDataRow = value
        End Set
    End Property

#End Region
#Region "初始化"
    ''' <summary>
    ''' Designer constructor: no query is built and nothing is bound.
    ''' </summary>
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Option constructor. B, BSPO and Para are stored before the Select because each Ini_ routine
    ''' reads them; once the routine has filled S1, S2 and SQL, ShowTable loads SQL, which is S1. An
    ''' option with no Case here leaves SQL unset.
    ''' </summary>
    Public Sub New(ByVal xB As Bu, ByVal xBSPO As en_Bu_Select_Product_Option, ByVal ParamArray xPara() As Long)
        ' This call is required by the designer.
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' 在 InitializeComponent() 调用之后添加任何初始化。

        B = xB
        BSPO = xBSPO
        Para = xPara
        Select Case BSPO
            Case en_Bu_Select_Product_Option.Bu_All
                Ini_Bu_All()
            Case en_Bu_Select_Product_Option.Bu_WMRi_New_Product
                Ini_Bu_WMRi_New_Product()
            Case en_Bu_Select_Product_Option.Bu_Warehouse_Ini_Inventory
                Ini_Bu_Warehouse_Ini_Inventory()
            Case en_Bu_Select_Product_Option.Bu_Warehouse_Inv_Out
                Ini_Bu_Warehouse_Inv_Out()
            Case en_Bu_Select_Product_Option.Bu_Warehouse_Customer_Back
                Ini_Bu_Warehouse_Customer_Back()
            Case en_Bu_Select_Product_Option.Bu_Warehouse_Customer_Take
                Ini_Bu_Warehouse_Customer_Take()
            Case en_Bu_Select_Product_Option.Bu_From_Other_Program
                Ini_Bu_From_Other_Program()
            Case en_Bu_Select_Product_Option.Bu_MPI_Product_Lists
                Ini_MPI_Product_Lists()
            Case en_Bu_Select_Product_Option.Bu_WMRO_New
                Ini_WMRO_New()
            Case en_Bu_Select_Product_Option.Consign_In_Product
                Ini_Consign_In_Product()
            Case en_Bu_Select_Product_Option.Bu_WC_Can_Product
                Ini_Bu_WC_Can_Product()
            Case en_Bu_Select_Product_Option.MPI_FUD_Define
                Ini_MPI_FUD_Define()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Ini_Inventory
                Ini_SO_Warehouse_Ini_Inventory()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Inv_Customer_Take_Out
                Ini_SO_Warehouse_Inv_Customer_Take_Out()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Inv_Out
                Ini_SO_Warehouse_Inv_Out()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Inv_Return_To_Factory
                Ini_SO_Warehouse_Inv_Return_To_Factory()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Assembly_Product_BOM
                Ini_SO_Warehouse_Assembly_Product_BOM()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Assembly_Product_BOM_Item
                Ini_SO_Warehouse_Assembly_Product_BOM_Item()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Assembly_Product
                Ini_SO_Warehouse_Assembly_Product()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Desembly_Product
                Ini_SO_Warehouse_Desembly_Product()
            Case en_Bu_Select_Product_Option.SO_CF_Possible_PS_ID
                Ini_So_CF_Possible_PS_ID()
            Case en_Bu_Select_Product_Option.For_Product_Tech_Type_Status
                Ini_For_Product_Tech_Type_Status()
            Case en_Bu_Select_Product_Option.For_Product_Tech_Type_Status2
                Ini_For_Product_Tech_Type_Status2()
            Case en_Bu_Select_Product_Option.SO_Warehouse_Possible_Product
                Ini_SO_Warehouse_Possible_Product()
            Case en_Bu_Select_Product_Option.So_Warehouse_CF_Return_AW_Has_NotInvoicedSale
                Ini_So_Warehouse_CF_Return_AW_Has_NotInvoicedSale()
        End Select
        ' Runs after the dispatch so that the first display is the unfiltered S1 list of the
        ' chosen routine.
        ShowTable(SQL)
    End Sub
    ''' <summary>
    ''' Single-query constructor: the given text becomes SQL, which the filter box extends with "
    ''' And (...)", so it has to end in a Where condition.
    ''' </summary>
    Public Sub New(ByVal mSQL As String)
        ' This call is required by the designer.
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' 在 InitializeComponent() 调用之后添加任何初始化。

        SQL = mSQL
        ShowTable(mSQL)
    End Sub
    ''' <summary>
    ''' Two-query constructor: mSQL1 is shown first, and mSQL2 replaces it while cbMore is checked;
    ''' both keep the filter box visible.
    ''' </summary>
    Public Sub New(ByVal mSQL1 As String, ByVal mSQL2 As String)
        ' This call is required by the designer.
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        S1 = mSQL1
        S2 = mSQL2
        SQL = mSQL1
        ShowTable(mSQL1)
    End Sub
    ''' <summary>
    ''' ShowFilter(mShow1) runs before the first load so that a False ShowFilter1 hides the box from
    ''' the start; mShow2 is applied only when cbMore is checked.
    ''' </summary>
    Public Sub New(ByVal mSQL1 As String, ByVal mSQL2 As String, ByVal ShowFilter1 As Boolean, ByVal ShowFilter2 As Boolean)
        ' This call is required by the designer.
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        S1 = mSQL1
        S2 = mSQL2
        SQL = mSQL1
        mShow1 = ShowFilter1
        mShow2 = ShowFilter2
        ShowFilter(mShow1)
        ShowTable(mSQL1)
    End Sub
    ''' <summary>
    ''' Versions visible to B: S1 gives the current version of each product (at most 100 rows), and
    ''' S2 gives every version of each product, with the latest version worked out per product.
    ''' </summary>
    Private Sub Ini_Bu_All()
        ' BW limits Program.Bu_ID to B and its share unit. With B.ID=5 and Share_Bu_ID=0 it is "
        ' (Program.Bu_ID=5 Or Program.Bu_ID=0) ".
        Dim BW As String = " (Program.Bu_ID=" & B.ID & " Or Program.Bu_ID=" & B.Share_Bu_ID & ") "
        ' With a share unit the chain is followed one level further. For B.ID=5, share unit 3, and
        ' unit 3 sharing with 7, the condition becomes Bu_ID 5, 3 or 7.
        If B.Share_Bu_ID > 0 Then
            Dim B2 As Bu = SHB.GetBu(B.Share_Bu_ID)
            BW = " (Program.Bu_ID=" & B.ID & " Or Program.Bu_ID=" & B.Share_Bu_ID & " Or Program.Bu_ID=" & B2.Share_Bu_ID & ") "
        End If
        ' Joining on Product.Current_PS gives one row per product, so 最新版本 simply repeats that
        ' row's PS_Version. The query ends with BW so that the filter's " And" follows a complete
        ' condition.
        S1 = "Select Top 100 Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本, PS_Version.PS_Version  As 最新版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Current_PS=PS_Version.PS_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where 1=1  And " _
                & " " & BW

        ' Joined on Product_ID alone, so a product with three versions gives three rows;
        ' dbo.Get_Product_Version_Latest fills 最新版本 for each, and this list has no Item_ID column.
        S2 = "Select Top 100  Product.Product_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,dbo.Get_Product_Version_Latest(Product.Product_ID) As 最新版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where 1=1 And" _
                & " " & BW

        ' Each Ini_ routine ends this way, so the dialog opens on S1.
        SQL = S1
    End Sub
    ''' <summary>
    ''' S1 matches the version by text (Product.Product_Version=PS_Version.PS_Version) within B. S2
    ''' lists all versions of B's products plus those of products with Share=1 anywhere in the same
    ''' company.
    ''' </summary>
    Private Sub Ini_Bu_WMRi_New_Product()
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_Chinese_Name +' '+Product.Product_PartNo+' '+ Product.Product_Customer_DrawNo As 产品,PS_Version.PS_Version As 版本 " _
             & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
             & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
             & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID
        S2 = "Select Product.Product_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_Chinese_Name +' '+Product.Product_PartNo+' '+ Product.Product_Customer_DrawNo As 产品,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where ((Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID & ") " _
                & " Or (Product.Share=1 And Program.Company_ID=" & B.Company.ID & "))"
        SQL = S1
    End Sub
    ''' <summary>
    ''' S1 is current-version products of B whose program is not in the 废止del phase; S2 drops both
    ''' the phase test and the version match and lists every version.
    ''' </summary>
    Private Sub Ini_Bu_Warehouse_Ini_Inventory()
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID & " And Not Program.Program_Phrase=" & Program_Phrase.废止del
        S2 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is an account book ID. Its bu_ac row names the inventory table, and S1 keeps only
    ''' versions whose PS_ID occurs in that table.
    ''' </summary>
    Private Sub Ini_Bu_Warehouse_Inv_Out()
        Dim AB_ID As Integer = Para(0) 'Ac_Book_ID
        ' Rows(0) requires a bu_ac row for the book; with none, an exception leaves the
        ' constructor.
        Dim Inv_Table As String = DC.GetTable("select * from bu_ac where ac_book_Id=" & AB_ID, True).Rows(0)("Inv_Table")
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
        & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
        & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
        & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID _
        & " And Not Program.Program_Phrase=" & Program_Phrase.废止del _
        & " And PS_Version.PS_ID In (Select Distinct PS_ID From " & Inv_Table & ")"

        S2 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is the warehouse ID, matched against Ac_Entity in every 在外仓库帐 book of B; a version
    ''' is listed if any of those books holds it.
    ''' </summary>
    Private Sub Ini_Bu_Warehouse_Customer_Back()
        Dim Bu_Warehouse_ID As Integer = Para(0)
        Dim L As List(Of Ac_Book) = B.Get_Ac_Books_byType(Ac_Book_Type.在外仓库帐)
        ' The T = "(" test marks the first book, so only later books get a leading Or. Books A and
        ' B give "(PS_ID In (... From A ...) Or PS_ID In (... From B ...)) ". With no books, T is
        ' "(1=0) ", which matches no rows.
        Dim T As String = "("
        For I As Integer = 0 To L.Count - 1
            With L(I)
                If T = "(" Then
                    T &= "PS_Version.PS_ID In (Select Distinct PS_ID From " & .Ac_Table & " Where Ac_Entity=" & Bu_Warehouse_ID & ") "
                Else
                    T &= " Or PS_Version.PS_ID In (Select Distinct PS_ID From " & .Ac_Table & " Where Ac_Entity=" & Bu_Warehouse_ID & ") "
                End If
            End With
        Next
        If T = "(" Then T &= "1=0"
        T &= ") "
        ' T comes last, after the company and unit tests, and closes with its own parenthesis, so
        ' the filter's " And" follows it correctly.
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID _
                & " And " & T

        ' S2 removes the book test and the version match, listing every version of B's products.
        S2 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
               & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
               & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
               & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID

        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is a warehouse ID. The account table is looked up through the join of bu_ac and
    ''' bu_w_ac for B and that warehouse; only the first row found is used.
    ''' </summary>
    Private Sub Ini_Bu_Warehouse_Customer_Take()
        Dim Bu_Warehouse_ID As Integer = Para(0)
        Dim SQL1 As String = "Select Ac_Table From Bu_ac " & DataControl.DC.Join("bu_ac", "bu_w_ac", "ac_book_id") & "where bu_ac.bu_id=" & B.ID & " And bu_w_ac.warehouse_id=" & Bu_Warehouse_ID
        Dim DT1 As DataTable = DC.GetTable(SQL1, True)
        ' When no book is linked to the warehouse, S1 falls back to B's current-version products
        ' with no inventory restriction.
        If DT1.Rows.Count = 0 Then
            S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
            & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
            & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID
        Else
            Dim Inv_Table As String = DT1.Rows(0)("ac_table")
            S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                  & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version" _
                  & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                  & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID _
                  & " And PS_Version.PS_ID In (Select Distinct PS_ID From " & Inv_Table & ")"
        End If
        S2 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
                & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID" _
                & " Inner Join Program On Product.Program_ID=Program.Program_ID" _
                & " Where Program.Company_ID=" & B.Company.ID & " And Program.Bu_ID=" & B.ID
        SQL = S1
    End Sub
    ''' <summary>
    ''' Lists every version of products in B or its share unit, except those in the program passed
    ''' in Para(0). S2 is the same text, so checking cbMore changes nothing.
    ''' </summary>
    Private Sub Ini_Bu_From_Other_Program()
        Dim cProgram_ID As Integer = Para(0) '禁止选中产品所属的项目.
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Abb as 产品通称, PS_Version.PS_Version As 版本" _
        & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") _
        & "Where (Program.Bu_ID=" & B.ID & " Or Program.Bu_ID=" & B.Share_Bu_ID & ") And Program.Program_ID<>" & cProgram_ID
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Versions named in a Listp row whose list is either a 新产导入 plan of B or a 客户产品转批量 plan with
    ''' SubID equal to B.ID; a null SubID counts as 0 and so never matches a real unit.
    ''' </summary>
    Private Sub Ini_MPI_Product_Lists()
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Product_PartNo As 客户零件号, Abb as 产品通称,PS_Version.PS_Version As 版本, dbo.Get_Product_Version_Latest(Product.Product_ID) As 最新版本" _
        & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") _
        & "Where PS_Version.PS_ID In (Select PS_ID From Listp Inner Join Lists On ListP.LID=Lists.LID Where (Lists.Plan_Type_ID=" & en_Plan_Type.新产导入 & " And Lists.Bu_ID=" & B.ID & ") Or (Lists.Plan_Type_ID=" & en_Plan_Type.客户产品转批量 & " And Isnull(SubID,0)=" & B.ID & "))"
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is read as an Ac_Book_Type. The left join on ExceptPS with "ExceptPS.PS_ID Is null"
    ''' keeps only versions of B's products that have no WMRO row for B and that book type yet.
    ''' </summary>
    Private Sub Ini_WMRO_New()
        Dim AcBookType As Ac_Book_Type = Para(0)
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,PS_Version.IV_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Abb as 产品通称,PS_Version.PS_Version As 版本" _
        & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") _
        & "Left Join  (Select PS_ID From WMRO Where Bu_ID=" & B.ID & " And Ac_Book_Type_ID=" & AcBookType & ") As ExceptPS On ExceptPS.PS_ID=PS_Version.PS_ID" _
        & " Where Product.Bu_ID=" & B.ID & " And ExceptPS.PS_ID Is null "
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is a supplier ID. The inner join keeps only versions whose IV_ID that supplier has
    ''' in Supplier_Material for B's company.
    ''' </summary>
    Private Sub Ini_Consign_In_Product()
        Dim cSID As Integer = CType(Para(0), Integer)
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,PS_Version.IV_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Abb as 产品通称,PS_Version.PS_Version As 版本" _
        & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") _
        & " Inner Join (Select IV_ID From Supplier_Material Where Company_ID=" & B.Company.ID & " And Supplier_ID=" & cSID & ") As SM On SM.IV_ID=PS_Version.IV_ID" _
        & " Where Product.Bu_ID=" & B.ID
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is a work-center ID. S1 needs a P_PWC row for the product's item with that WC_ID and
    ''' PID&gt;0 and an active version. Distinct removes the repeats that several P_PWC rows would
    ''' cause.
    ''' </summary>
    Private Sub Ini_Bu_WC_Can_Product()
        Dim cWcid As Integer = Para(0)
        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,PS_Version.IV_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Abb as 产品通称,PS_Version.PS_Version As 版本" _
           & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") & DC.Join("Product", "P_PWC", "Item_ID") _
           & "Where (Product.Bu_ID=" & B.ID & " Or Product.Bu_ID=" & B.Share_Bu_ID & ") " _
           & " And P_PWC.WC_ID=" & cWcid _
           & " And PS_Version.Active = 1 " _
           & " And P_PWC.PID>0 "
        ' S2 drops the work-center and PID tests but keeps the P_PWC join, so it still lists only
        ' items with at least one P_PWC row.
        S2 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,PS_Version.IV_ID,Program_Name As 项目,Product_Chinese_Name As 产品,Abb as 产品通称,PS_Version.PS_Version As 版本" _
           & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.Join("Product", "PS_Version", "Product_ID") & DC.Join("Product", "P_PWC", "Item_ID") _
           & "Where (Product.Bu_ID=" & B.ID & " Or Product.Bu_ID=" & B.Share_Bu_ID & ") " _
           & " And PS_Version.Active = 1 "
        SQL = S1
    End Sub
    ''' <summary>
    ''' B's products that are not yet in any follow-up definition of B. The version table is
    ''' left-joined, so a product with no version still appears, with a null PS_ID.
    ''' </summary>
    Private Sub Ini_MPI_FUD_Define()
        S1 = "Select Product.Product_ID,PS_Version.PS_ID,Product.Item_ID, Abb as 产品" _
        & " From Product " & DC.Join("Product", "Program", "Program_ID") & DC.LeftJoin("Product", "PS_Version", "Product_ID") _
        & " Where Product.Bu_ID=" & B.ID _
        & " And Product.Product_ID Not In (Select Product_ID From MPI_FollowUpDefine_Product As FDP Inner Join MPI_FollowUpDefine As FD On FDP.MPI_FUD_ID=FD.MPI_FUD_ID Where FD.Bu_ID=" & B.ID & ") "
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is an AW_ID. The chain CF_AW → Cu_PM → PM_PD → Program → Product reaches the active
    ''' versions of products in programs of the facilities tied to that AW; Distinct removes rows
    ''' repeated through several paths.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Ini_Inventory()
        Dim CF_AW_ID As Integer = Para(0)
        S1 = "Select Distinct CF_AW.CF_ID, Pm_PD.Program_ID,Product.Product_ID,Product.Item_ID,PS_Version.PS_ID, Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
            & " From CF_AW  Inner Join CU_PM On CF_AW.CF_ID=Cu_PM.CF_ID " _
            & " Inner Join PM_PD On Cu_PM.Program_ID=Pm_PD.Program_ID " _
            & " Inner Join Program On Program.Program_ID=Pm_PD.Program_ID " _
            & " Inner Join Product On Pm_PD.Product_ID=Product.Product_ID " _
            & " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And PS_Version.Active=1 " _
            & " Where  CF_AW.AW_ID=" & CF_AW_ID
        ' Groups the rows by facility, then by program; ShowTable appends this after any filter
        ' condition.
        mOrderClause = " Order By CF_AW.CF_ID, Pm_PD.Program_ID "
        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Para needs three elements: the AW ID, the facility ID (CF_ID) and the account book whose
    ''' Inv_Table is read. Lots are tied to the facility through Lot.Des_ID.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Inv_Customer_Take_Out()
        Dim CF_AW_ID As Integer = Para(0)
        Dim CF_ID As Integer = Para(1)
        Dim Ac_Book_ID As Integer = Para(2)
        Dim Inv_Table As String = B.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Inv_Table
        Dim Lot_Table As String = B.Lot_Table
        ' Per PS_ID, quantities of lots sent to CF_ID are summed into GoodInv (status 合格) and
        ' NGInv (待处理 or 已报废), skipping 完全消耗 rows. Rows of 10 合格, 2 待处理 and 1 已报废 give GoodInv 10
        ' and NGInv 3.
        Dim SQL_Good As String = "Select PS_ID, Sum(Case When Inv.Status_ID=" & en_Product_Status.合格 & " Then Inv_Qty Else 0 End) As GoodInv, " _
                & " Sum(Case When Inv.Status_ID=" & en_Product_Status.待处理 & " Or Inv.Status_ID=" & en_Product_Status.已报废 & " Then Inv_Qty Else 0 End) As NGInv " _
                & " From " & Inv_Table & " As Inv " _
                & " Inner Join " & Lot_Table & " As Lot On Inv.LotID = Lot.LotID " _
                & " Where Inv.Status_ID<>" & en_Product_Status.完全消耗 & " And Lot.Des_ID=" & CF_ID _
                & " Group By Inv.PS_ID "


        ' Lists each version in the book with a lot sent to CF_ID, with its balances. Q is
        ' left-joined, so a version whose rows are all 完全消耗 still appears, with null 合格结存 and
        ' 不合格结存.
        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,Q.GoodInv As 合格结存, Q.NGInv As 不合格结存" _
            & " From " & Inv_Table & " As Inv " _
            & " Inner Join " & Lot_Table & " As Lot On Inv.LotID = Lot.LotID " _
            & " Inner Join Product On Product.Product_ID=Inv.Product_ID " _
            & " Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Left Join (" & SQL_Good & ") As Q On Inv.PS_ID=Q.PS_ID " _
            & " Where  Lot.Des_ID=" & CF_ID

        S2 = S1
        SQL = S1
        ' cbMore is hidden because S2 equals S1 here.
        cbMore.Visible = False
        btnDelete.Visible = False
    End Sub
    Private Sub Ini_SO_Warehouse_Inv_Out()
        Dim CF_AW_ID As Integer = Para(0)
        Dim Ac_Book_ID As Integer = Para(1)
        ' The inventory table comes from B's book with ID Para(1), and the lot table comes from B.
        Dim Inv_Table As String = B.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Inv_Table
        Dim Lot_Table As String = B.Lot_Table

        ' Only the versions the book holds in inventory are listed. "Where 1=1" gives the filter a
        ' clause to append " And " to.
        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本" _
            & " From " & Inv_Table & " As Inv " _
            & " Inner Join " & Lot_Table & " As Lot On Inv.LotID = Lot.LotID " _
            & " Inner Join Product On Product.Product_ID=Inv.Product_ID " _
            & " Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Where  1=1 "

        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' As in Ini_SO_Warehouse_Inv_Out, with the lot's destination facility added. The left join
    ''' keeps lots with no matching facility (客户 null), and Distinct gives one row per version and
    ''' destination.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Inv_Return_To_Factory()
        Dim CF_AW_ID As Integer = Para(0)
        Dim Ac_Book_ID As Integer = Para(1)
        Dim Inv_Table As String = B.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Inv_Table
        Dim Lot_Table As String = B.Lot_Table

        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID, Customer_Facility.CF_ID,Customer_Facility.CF_Chinese_Name As 客户,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本" _
            & " From " & Inv_Table & " As Inv " _
            & " Inner Join " & Lot_Table & " As Lot On Inv.LotID = Lot.LotID " _
            & " Inner Join Product On Product.Product_ID=Inv.Product_ID " _
            & " Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Left Join Customer_Facility On Customer_Facility.CF_ID=Lot.Des_ID " _
            & " Where 1=1 "

        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Para(0) is an AW_ID. Lists current-version products of programs linked to the AW's
    ''' facilities, leaving out versions already used as P_PS_ID in that AW's AW_Product_Bom.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Assembly_Product_BOM()
        Dim CF_AW_ID As Integer = Para(0)
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
            & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Inner Join CU_PM On Program.Program_ID=CU_Pm.Program_ID " _
            & " Inner Join CF_AW On Cu_PM.CF_ID=CF_AW.CF_ID" _
            & " Where  CF_AW.AW_ID=" & CF_AW_ID _
            & " And Not PS_version.PS_ID In (Select P_PS_ID From AW_Product_Bom Where AW_ID=" & CF_AW_ID & ") "
        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Same list as Ini_SO_Warehouse_Assembly_Product_BOM, also leaving out the version whose PS_ID
    ''' equals Para(1).
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Assembly_Product_BOM_Item()
        Dim CF_AW_ID As Integer = Para(0)
        Dim Product_ID As Integer = Para(1)
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本 " _
            & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Inner Join CU_PM On Program.Program_ID=CU_Pm.Program_ID " _
            & " Inner Join CF_AW On Cu_PM.CF_ID=CF_AW.CF_ID" _
            & " Where  CF_AW.AW_ID=" & CF_AW_ID _
            & " And Not PS_version.PS_ID In (Select P_PS_ID From AW_Product_Bom Where AW_ID=" & CF_AW_ID & ") " _
            & " And Not PS_Version.PS_ID = " & Product_ID
        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Lists the versions that are P_PS_ID in AW_Product_Bom for the AW in Para(0); Distinct keeps
    ''' one row per version when several BOM rows name it.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Assembly_Product()
        Dim CF_AW_ID As Integer = Para(0)
        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本,dbo.Get_Product_Version_Latest(Product.Product_ID) As 最新版本 " _
            & " From Product Inner Join PS_Version " _
            & " On PS_Version.Product_ID=Product.Product_ID " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Inner Join AW_Product_BOM On AW_Product_BOM.P_PS_ID=PS_Version.PS_ID " _
            & " Where  AW_Product_BOM.AW_ID=" & CF_AW_ID

        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Para(1) chooses the account book and Para(2) the destination facility. Lists versions with
    ''' lots in that book sent to that facility; unlike the other inventory lists, it has no 项目
    ''' column.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Desembly_Product()
        Dim CF_AW_ID As Integer = Para(0)
        Dim Ac_Book_ID As Integer = Para(1)
        Dim CF_ID As Integer = Para(2)
        Dim Inv_Table As String = B.Ac_Books.Get_Book_By_ID(Ac_Book_ID).Inv_Table
        Dim Lot_Table As String = B.Lot_Table

        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本" _
            & " From " & Inv_Table & " As Inv " _
            & " Inner Join " & Lot_Table & " As Lot On Inv.LotID = Lot.LotID " _
            & " Inner Join Product On Product.Product_ID=Inv.Product_ID " _
            & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
            & " Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID " _
            & " Where  Lot.Des_ID=" & CF_ID

        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Para(0) is a facility ID. Lists current-version products (matched by version text) of every
    ''' program linked to that facility in Cu_Pm.
    ''' </summary>
    Private Sub Ini_So_CF_Possible_PS_ID()
        Dim CF_ID As Integer = Para(0)
        S1 = "Select Distinct Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称, PS_Version.PS_Version As 版本 " _
        & " From Product Inner Join PS_Version " _
        & " On PS_Version.Product_ID=Product.Product_ID And Product.Product_Version=PS_Version.PS_Version " _
        & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
        & " Inner Join Cu_Pm On Program.Program_ID=Cu_Pm.Program_ID " _
        & " Where Cu_Pm.CF_ID =" & CF_ID
        S2 = S1
        SQL = S1
        btnDelete.Visible = False
    End Sub
    ''' <summary>
    ''' Current versions of products that have a Fi_Standard_Product row with a type whose Obsolete
    ''' is 0. The developing status is left-joined, so a product with no status still appears, with
    ''' a null 研发状态.
    ''' </summary>
    Private Sub Ini_For_Product_Tech_Type_Status()
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本, PS_Version.PS_Version  As 最新版本" _
        & ",Fi_Standard_Product_Type.TypeName As 研发类型, St.Fi_Standard_Product_Developing_Status As 研发状态 " _
        & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Current_PS=PS_Version.PS_ID" _
        & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
        & " Inner Join Fi_Standard_Product On Product.Product_ID=Fi_Standard_Product.Product_ID " _
        & " Inner Join Fi_Standard_product_Type On Fi_Standard_Product.Fi_Standard_Product_Type=Fi_Standard_Product_Type.FiPT_ID " _
        & " Left Join Fi_Standard_Product_Developing_Status As St On Fi_Standard_Product.Fi_Standard_Product_Developing_Status=St.FSPD_ID" _
        & " Where Program.Company_ID=" & B.Company.ID & " And (Program.Bu_ID=" & B.ID & " Or Program.Bu_ID=" & B.Share_Bu_ID & ") And Fi_Standard_Product_Type.Obsolete=0 "
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Same as Ini_For_Product_Tech_Type_Status but with an inner join on the status, so products
    ''' without a status drop out. It also returns Program_ID, FiPT_ID and FSPD_ID for the caller
    ''' through SelectDataRow.
    ''' </summary>
    Private Sub Ini_For_Product_Tech_Type_Status2()
        S1 = "Select Product.Product_ID,Product.Item_ID,PS_Version.PS_ID,Program.Program_ID,Program.Program_Name As 项目,Product_Chinese_Name As 产品,Product.Product_PartNo As 客户零件号,Product.Abb As 产品通称,PS_Version.PS_Version As 版本, PS_Version.PS_Version  As 最新版本" _
        & ",Fi_Standard_Product_Type.FiPT_ID,Fi_Standard_Product_Type.TypeName As 研发类型, St.FSPD_ID,St.Fi_Standard_Product_Developing_Status As 研发状态 " _
        & " From Product Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID And Product.Current_PS=PS_Version.PS_ID" _
        & " Inner Join Program On Product.Program_ID=Program.Program_ID " _
        & " Inner Join Fi_Standard_Product On Product.Product_ID=Fi_Standard_Product.Product_ID " _
        & " Inner Join Fi_Standard_product_Type On Fi_Standard_Product.Fi_Standard_Product_Type=Fi_Standard_Product_Type.FiPT_ID " _
        & " Inner Join Fi_Standard_Product_Developing_Status As St On Fi_Standard_Product.Fi_Standard_Product_Developing_Status=St.FSPD_ID " _
        & " Where Fi_Standard_product_Type.Obsolete=0 And Program.Company_ID=" & B.Company.ID & " And (Program.Bu_ID=" & B.ID & " Or Program.Bu_ID=" & B.Share_Bu_ID & ") " _
        & " And Fi_Standard_Product_Type.Obsolete=0 "
        S2 = S1
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is an AW_ID given to dbo.Get_Product_Program_By_AW. Each product it returns is shown
    ''' with its current, active version.
    ''' </summary>
    Private Sub Ini_SO_Warehouse_Possible_Product()
        Dim AW_ID As Integer = Para(0)
        Dim I As String = ""
        I &= "Select U.CF_ID,CF_Chinese_Name As 客户, U.Program_ID, U.CF_Pm_No, Program.Program_Name As 项目, No, U.Product_ID,PS_Version.PS_ID, "
        I &= "Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " & vbCrLf
        I &= " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  From" & vbCrLf
        I &= "dbo.Get_Product_Program_By_AW(" & AW_ID & ") As U " & vbCrLf
        I &= " Inner Join Customer_Facility On Customer_Facility.CF_ID=U.CF_ID " & vbCrLf
        I &= " Inner Join Program On U.Program_ID=Program.Program_ID " & vbCrLf
        I &= " inner join Product on U.Product_ID = Product.Product_ID" & vbCrLf
        ' There is no Where clause, so the filter's " And (...)" extends this join condition,
        ' which still limits the rows in the same way.
        I &= " Inner Join PS_Version on Product.Current_PS = PS_Version.PS_ID And PS_Version.Active =1 " & vbCrLf
        ' Orders by facility, facility program number, program and No; ShowTable appends it after
        ' the join and any filter.
        mOrderClause = " Order By U.CF_ID, U.CF_Pm_No, U.Program_ID,  U.No" & vbCrLf
        S1 = I
        S2 = I
        SQL = S1
    End Sub
    ''' <summary>
    ''' Para(0) is an AW_ID and Para(1) a facility ID. The query is one batch: the text from
    ''' DC.GetTempTable("#NPS"), a Select Into that fills #NPS, and the main Select joined to #NPS.
    ''' </summary>
    Private Sub Ini_So_Warehouse_CF_Return_AW_Has_NotInvoicedSale()
        Dim AW_ID As Integer = Para(0)
        Dim CF_ID As Integer = Para(1)
        '------------------先取得未开票的产品.
        Dim S_NP As String = "Select Distinct PS_ID From Sale_Value Where CF_ID=" & CF_ID & " And S_Invoice In (0,1) "
        Dim I As String = ""
        I = DC.GetTempTable("#NPS")
        I &= " Select PS_ID Into #NPS From (" & S_NP & ") As X;"


        '---------------------再取得产品对应的项目.
        I &= "Select U.CF_ID,CF_Chinese_Name As 客户, U.Program_ID, U.CF_Pm_No, Program.Program_Name As 项目, No, U.Product_ID,PS_Version.PS_ID, "
        I &= "Product.Abb As 产品通称, Product.Product_Chinese_Name As 名称,  " & vbCrLf
        I &= " Product.Product_PartNo As 客户零件号, PS_Version.PS_Version as 版本  From" & vbCrLf
        I &= " dbo.Get_Product_Program_By_AW(" & AW_ID & ") As U " & vbCrLf
        I &= " Inner Join Customer_Facility On Customer_Facility.CF_ID=U.CF_ID " & vbCrLf
        I &= " Inner Join Program On U.Program_ID=Program.Program_ID " & vbCrLf
        I &= " inner join Product on U.Product_ID = Product.Product_ID" & vbCrLf
        ' Unlike Ini_SO_Warehouse_Possible_Product, the join is on Product_ID, so every version of
        ' a product can appear, limited by the #NPS join that follows.
        I &= " Inner Join PS_Version on Product.Product_ID = PS_Version.Product_ID " & vbCrLf
        I &= " Inner Join #NPS As NPS On NPS.PS_ID=PS_Version.PS_ID "


        '--------------------然后取得CF_ID未开票的对应的产品.
        I &= " Where U.CF_ID= " & CF_ID
        mOrderClause = " Order By U.CF_ID, U.CF_Pm_No, U.Program_ID,  U.No" & vbCrLf
        S1 = I
        S2 = I
        SQL = S1
    End Sub
#End Region
#Region "显示列表"
    ''' <summary>
    ''' Runs a query and rebinds dgv, then reformats it and shows the row count, e.g. "产品列表 (37)"
    ''' for 37 rows.
    ''' </summary>
    Sub ShowTable(ByVal TSQL As String)
        Try
            Dim myDT As DataTable = Nothing
            Try
                ' Contains is case-sensitive, so only a lowercase " order by " keeps mOrderClause
                ' from being appended; other queries get it after any filter conditions.
                If TSQL.Contains(" order by ") Then
                    myDT = DC.GetTable(TSQL, True)
                Else
                    myDT = DC.GetTable(TSQL & " " & mOrderClause, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            dgv.DataSource = myDT
        Catch ex As Exception
        End Try
        ' Runs after each bind, because a new DataSource brings a new set of columns that need the
        ' column settings again.
        Format_Table()
        lblInfo.Text = "产品列表 (" & dgv.RowCount & ")"
    End Sub
    ''' <summary>
    ''' Loads the images of the product under the entered row. e.RowIndex is used rather than
    ''' CurrentRow, because RowEnter fires before CurrentRow moves to the new row.
    ''' </summary>
    Private Sub dgvItem_RowEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.RowEnter
        If dgv.CurrentRow Is Nothing Then Exit Sub
        If Not Me.ShowItemPic Then Exit Sub
        Try
            AA.Debug_ShowTime("1")
            Dim rowindex As Long = e.RowIndex
            If (e.RowIndex < 0) Then Exit Sub

            ' Each Ini_ query here returns a Product_ID column, which this line needs.
            Dim PID As Integer = Me.dgv.Rows(rowindex).Cells("Product_ID").Value
            Dim oData As t_Product = New t_Product(PID)
            Dim dt As DataTable = Nothing
            ' When the product has no item (f_Item_ID = 0), dt stays Nothing and uc gets Nothing
            ' instead of the previous product's images.
            If (Not oData Is Nothing) AndAlso (Not oData.f_Item_ID = 0) Then
                ' Only images with Exist=1 are read; the constant '' As DML adds an empty DML
                ' column to the table given to uc.
                dt = DC.GetTable("Select Img_ID As ID,Img_Name As Name,Img_Description As Description,[Image],'' As DML From Item_Image Where Exist=1 And Item_ID=" & oData.f_Item_ID, True)
            End If
            Me.uc.DataSource = dt
            Me.uc.Editable = False
            Me.uc.Reload()
            AA.Debug_ShowTime("2")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Also called by cbMore_CheckedChanged with Nothing arguments, which it does not use. A blank
    ''' or all-space filter reloads the plain base query.
    ''' </summary>
    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFilter.TextChanged
        If txtFilter.Text.Trim = "" Then
            ShowTable(SQL)
            Exit Sub
        End If
        Dim F As String = txtFilter.Text.Trim
        Dim F2 As String
        ' Splitting on single spaces means "bolt  12" (two spaces) gives {"bolt", "", "12"}; the
        ' empty term becomes Like '%%', which any non-null column matches.
        Dim FA() As String = F.Split(" "c)

        ' One word uses the single-term overload: "bolt" must match at least one of the eleven
        ' columns. With several words, e.g. "bolt 12", the array overload requires each word to
        ' match some column.
        If FA.Length = 1 Then
            F2 = SQL & " And " & MakeUp_Multi_Filter({"Product.Product_ID", "Product.Item_ID", "PS_Version.PS_ID", "Program.Program_Name", "Product.Product_Chinese_Name", "Product.Product_English_Name", "Product.Product_PartNo", "Product.Product_DrawNo", "Product_Customer_DrawNo", "Product.Abb", "PS_Version.PS_Version"}, F)
        Else
            F2 = SQL & " And " & MakeUp_Multi_Filter({"Product.Product_ID", "Product.Item_ID", "PS_Version.PS_ID", "Program.Program_Name", "Product.Product_Chinese_Name", "Product.Product_English_Name", "Product.Product_PartNo", "Product.Product_DrawNo", "Product_Customer_DrawNo", "Product.Abb", "PS_Version.PS_Version"}, FA)
        End If
        ShowTable(F2)
    End Sub
    ''' <summary>
    ''' ORs one Like test per column for a single term, wrapped in parentheses so the And before it
    ''' binds to the whole group. Each column is cast to nvarchar(100) so that numeric IDs match as
    ''' text; Col needs at least one element.
    ''' </summary>
    Private Function MakeUp_Multi_Filter(ByVal Col() As String, ByVal Fi As String) As String
        Dim Fi2 As String = " (Cast(" & Col(0) & " As nvarchar(100)) Like '%" & DC.Y(Fi) & "%') "
        For I As Integer = 1 To Col.Length - 1
            Fi2 &= " Or (Cast(" & Col(I) & " As nvarchar(100)) Like '%" & DC.Y(Fi) & "%') "
        Next
        Fi2 = "(" & Fi2 & ")"
        Return Fi2
    End Function
    ''' <summary>
    ''' One column tested against several terms: every term must occur in it. With terms {"a","b"}
    ''' the result is (col Like '%a%') And (col Like '%b%').
    ''' </summary>
    Private Function MakeUp_Multi_Filter(ByVal Col As String, ByVal Fi() As String) As String
        Dim Fi2 As String = " (Cast(" & Col & " As nvarchar(100)) Like '%" & DC.Y(Fi(0)) & "%') "
        For I As Integer = 1 To Fi.Length - 1
            Fi2 = Fi2 & " And " & " (Cast(" & Col & " As nvarchar(100)) Like '%" & DC.Y(Fi(I)) & "%') "
        Next

        Return Fi2
    End Function
    ''' <summary>
    ''' For each term an OR group across all columns is built, and the groups are joined with And.
    ''' Terms {"a","b"} over columns {X,Y} give ((X~a Or Y~a) And (X~b Or Y~b)); Split gives at
    ''' least one term, so Fi(0) is there.
    ''' </summary>
    Private Function MakeUp_Multi_Filter(ByVal Col() As String, ByVal Fi() As String) As String
        Dim Fi2 As String = " (Cast(" & Col(0) & " As nvarchar(100)) Like '%" & DC.Y(Fi(0)) & "%') "
        For C1 As Integer = 1 To Col.Length - 1
            Fi2 = Fi2 & " Or (Cast(" & Col(C1) & " As nvarchar(100)) Like '%" & DC.Y(Fi(0)) & "%') "
        Next
        Fi2 = "(" & Fi2 & ")"
        For I As Integer = 1 To Fi.Length - 1
            Dim Fi3 As String = " (Cast(" & Col(0) & " As nvarchar(100)) Like '%" & DC.Y(Fi(I)) & "%') "
            For C2 As Integer = 1 To Col.Length - 1
                Fi3 = Fi3 & " Or (Cast(" & Col(C2) & " As nvarchar(100)) Like '%" & DC.Y(Fi(I)) & "%') "
            Next
            Fi3 = "(" & Fi3 & ")"
            Fi2 = Fi2 & " And " & Fi3
        Next

        Fi2 = "(" & Fi2 & ")"
        Return Fi2
    End Function
    ''' <summary>
    ''' Confirms the current row and sets DialogResult, which ends the modal dialog with OK; with an
    ''' empty grid nothing happens.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If dgv.Rows.Count = 0 Then Exit Sub
        ' With no current row, the cell at column index 2 of the first row becomes current; in
        ' most of the Ini_ queries that is PS_ID.
        If dgv.CurrentRow Is Nothing Then dgv.CurrentCell = dgv.Rows(0).Cells(2)
        mProduct_ID = dgv.CurrentRow.Cells("Product_ID").Value
        mPS_ID = dgv.CurrentRow.Cells("PS_ID").Value
        ' DataBoundItem is a DataRowView of the bound table, and .Row is reached late-bound.
        SelectDataRow = dgv.CurrentRow.DataBoundItem.Row
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub dgvItem_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellDoubleClick
        ' Header cells report index -1 and are ignored.
        If e.RowIndex = -1 Or e.ColumnIndex = -1 Then Exit Sub
        ' The clicked cell becomes current first, so that CurrentRow is the double-clicked row
        ' when the IDs are read.
        dgv.CurrentCell = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex)
        mProduct_ID = dgv.CurrentRow.Cells("Product_ID").Value
        mPS_ID = dgv.CurrentRow.Cells("PS_ID").Value
        SelectDataRow = dgv.CurrentRow.DataBoundItem.Row
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmSelectItem_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub

    ''' <summary>
    ''' Called after each bind. Column names missing from the current query are included in the
    ''' lists; Item_ID follows ShowItemCol, and the rest are passed with False.
    ''' </summary>
    Private Sub Format_Table()
        AA.DV_Hide_Columns(dgv, "Product_ID,IV_ID", False)
        AA.DV_Autosize_Columns(dgv, "PS_ID,版本,Item_ID,最新版本", DataGridViewAutoSizeColumnMode.AllCellsExceptHeader)
        AA.DV_Hide_Columns(dgv, "CF_ID,Program_ID,FiPT_ID,FSPD_ID", False)
        AA.DV_Hide_Columns(dgv, "Item_ID", ShowItemCol)
        AA.DV_Mark_Version_Latest(dgv)

    End Sub

    ''' <summary>
    ''' Swaps the base query between S2 (checked) and S1 and applies that query's filter visibility.
    ''' When the box is shown, its current text is applied to the new query; when hidden, the plain
    ''' query is loaded and any text left in the box is ignored.
    ''' </summary>
    Private Sub cbMore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMore.CheckedChanged
        If cbMore.Checked Then
            SQL = S2
            ShowFilter(mShow2)
            If mShow2 Then
                txtFilter_TextChanged(Nothing, Nothing)
            Else
                ShowTable(SQL)
            End If
        Else
            SQL = S1
            ShowFilter(mShow1)
            If mShow1 Then
                txtFilter_TextChanged(Nothing, Nothing)
            Else
                ShowTable(SQL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The filter box and its label are always shown or hidden together.
    ''' </summary>
    Sub ShowFilter(ByVal Show As Boolean)
        If Show Then
            txtFilter.Visible = True
            lblFilter.Visible = True
        Else
            txtFilter.Visible = False
            lblFilter.Visible = False
        End If
    End Sub

#End Region

End Class

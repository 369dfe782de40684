Imports System.Data.SqlClient
Imports DataControl

Partial Public Class Ac_Book

    ''' <summary>
    ''' Returns the newest active book of type T for Bu as read from Bu_Ac, or Nothing when Bu has
    ''' no active book of that type.
    ''' </summary>
    Friend Shared Function LoadActiveBook(ByVal Bu As Bu, ByVal T As Ac_Book_Type) As Ac_Book

        ' Top 1 with Order By Ac_Book_ID desc picks the highest ID when more than one book of the
        ' type is flagged Active=1.
        Dim R As DataRow = DC.GetRow("Select Top 1 * From Bu_Ac Where Bu_ID=" & Bu.ID & " And Ac_Type=" & T & " And Active=1 Order By Ac_Book_ID desc ")

        If R Is Nothing Then
            Return Nothing
        Else
            Return New Ac_Book(Bu, R)
        End If

    End Function


    ''' <summary>
    ''' Finds the book just before this one: same Bu, ledger type and Inv_Table, with the largest
    ''' Ac_Book_ID below this book's ID. Returns Nothing when this is the first such book.
    ''' </summary>
    Function Get_Previous_Book() As Ac_Book
        Dim Rim As DataTable
        Rim = DC.GetTable("Select * From BU_AC Where Bu_ID=" & Bu.ID & " And Ac_Type=" & Ac_Type & " And Inv_Table='" & Inv_Table & "' And Ac_Book_ID<" & ID & " Order By Ac_Book_ID Desc", True)

        If Rim.Rows.Count > 0 Then
            Return New Ac_Book(Rim.Rows(0))
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Builds a three-row grid of daily receipts, issues and running balance for one item version.
    ''' It covers the 14 days before today, so today itself is not a column.
    ''' </summary>
    Function Get_Ac_IV_Col_By_Date_Recent_14(ByVal IV_ID As Integer) As DataTable
        Dim In_SQL As String = ""
        ' Despite its name, Today holds the first day of the window, 14 days before the current
        ' date.
        Dim Today As Date = DateAdd(DateInterval.Day, -14, Date.Today)
        ' Get_Inv_Of_SomeDay counts only entries dated strictly before its date, so InitInv is the
        ' stock at the start of the window's first day.
        Dim InitInv = Get_Inv_Of_SomeDay(IV_ID, Today)
        Dim Combine_Previous As Boolean = False
        Dim Previous As Ac_Book = Get_Previous_Book()
        ' A window that overlaps the previous book's StartDate to EndDate range can hold movements
        ' stored in that book's table, so both tables are queried.
        If Previous IsNot Nothing AndAlso DC.Date_Crossing(Today, Date.Today, Previous.StartDate, Previous.EndDate) Then
            Combine_Previous = True
        End If
        ' Groups standby movements by day (style 102 gives yyyy.mm.dd) and direction. X is the
        ' gross quantity, and X2 is the signed quantity used for the balance.
        In_SQL = "Select convert(nvarchar(10),ac_date, 102) As D,  Ac_IO, Sum(Ac_quantity) As X, Sum(Ac_IO*Ac_Quantity) As X2 from [" & Ac_Table & "] " &
            " Where Status_ID=" & Status_Code.N_StandBy & " And [" & Ac_Table & "].IV_ID=" & IV_ID & " And Ac_Date>='" & Today & "' " &
            " group by convert(nvarchar(10),ac_date, 102), ac_io "

        Dim Out_SQL As String = ""
        If Combine_Previous Then
            Out_SQL = "Select convert(nvarchar(10),ac_date, 102) As D,  Ac_IO, Sum(Ac_quantity) As X, Sum(Ac_IO*Ac_Quantity) As X2 from [" & Previous.Ac_Table & "] " &
              " Where Status_ID=" & Status_Code.N_StandBy & " And [" & Previous.Ac_Table & "].IV_ID=" & IV_ID & " And Ac_Date>='" & Today & "' " &
              " group by convert(nvarchar(10),ac_date, 102), ac_io "
            In_SQL = In_SQL & " Union All " & Out_SQL
        End If

        ' Style 102 text sorts in date order. Converting D back to datetime lets the in-memory
        ' Select and Compute below compare AcD against Date values.
        In_SQL = "Select Convert(datetime,D) As AcD, Ac_IO, X,X2 From (" & In_SQL & ") As M Order By D "

        Dim Rim As DataTable = DC.GetTable(In_SQL, True)
        Dim Rt As New DataTable
        Dim C As DataColumn

        C = New DataColumn("Des")
        C.DataType = System.Type.GetType("System.String")
        Rt.Columns.Add(C)

        Dim Rrt As DataRow
        ' One Double column per window day, named by its short date. Column 0 is Des, so day i
        ' lives in column i + 1.
        For i = 0 To 13
            Dim D As Date = DateAdd(DateInterval.Day, i, Today)
            C = New DataColumn(D.ToShortDateString)
            C.DataType = System.Type.GetType("System.Double")
            Rt.Columns.Add(C)
        Next

        Rrt = Rt.NewRow
        Rrt("Des") = "入库"
        For i As Integer = 0 To 13
            Dim D As Date = DateAdd(DateInterval.Day, i, Today)
            ' Ac_IO 1 marks receipts. The date is formatted with the current culture on both the
            ' column names and this filter, so the two must stay in step.
            Dim T = Rim.Select("AcD='" & D & "' And Ac_io=1")
            If T.Length <> 0 Then
                Rrt(i + 1) = T(0)("X")
            End If
        Next
        Rt.Rows.Add(Rrt)

        Rrt = Rt.NewRow
        Rrt("Des") = "出库"
        For i As Integer = 0 To 13
            Dim D As Date = DateAdd(DateInterval.Day, i, Today)
            Dim T = Rim.Select("AcD='" & D & "' And Ac_io=-1")
            If T.Length <> 0 Then
                Rrt(i + 1) = T(0)("X")
            End If
        Next
        Rt.Rows.Add(Rrt)

        Rrt = Rt.NewRow
        ' The label carries the opening stock so the starting figure of the running balance is
        ' visible.
        Rrt("Des") = "结存(" & InitInv & ")"
        For i As Integer = 0 To 13
            Dim D As Date = DateAdd(DateInterval.Day, i, Today)
            ' Sums the signed change of every row up to and including day D, so each cell is a
            ' cumulative balance. Isnull turns an empty sum into 0. For example, InitInv 100 with
            ' a receipt of 20 and an issue of 5 on day 0 gives 115. A quiet day 1 stays 115.
            Dim Change As Double = DC.Isnull(Rim.Compute("Sum(X2)", "Acd<='" & D & "'"), 0)
            Rrt(i + 1) = (InitInv + Change)
        Next
        Rt.Rows.Add(Rrt)

        Return Rt

    End Function

    ''' <summary>
    ''' Binds the 14-day table to a grid, blanks the Des header and applies number formatting to
    ''' each date column.
    ''' </summary>
    Sub Get_Ac_IV_Col_By_Date_Recent_14(ByVal IV_ID As Integer, ByVal dgv As DataGridView)
        ' Recomputes the same window start so the column names match the ones the function
        ' generated.
        Dim Today As Date = DateAdd(DateInterval.Day, -14, Date.Today)
        ' Clearing the source first drops the previous binding before the new table's columns are
        ' generated.
        dgv.DataSource = Nothing
        dgv.DataSource = Get_Ac_IV_Col_By_Date_Recent_14(IV_ID)
        dgv.Columns("des").HeaderText = ""
        For i As Integer = 0 To 13
            Dim D As Date = DateAdd(DateInterval.Day, i, Today)
            ' Only columns that actually exist are formatted. This guards against a name mismatch,
            ' for example if the date rolls over between the two computations.
            If dgv.Columns.Contains(D.ToShortDateString) Then
                AA.DV_Format_Columns(dgv, D.ToShortDateString, "###,###,###,###,###,##0.####")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns a stock list for one Bu and ledger type, filtered by FilterControl.Text. Each ledger
    ''' type builds its own SQL batch, and OverDays is used only for 成品帐.
    ''' </summary>
    Shared Function Get_Inv(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal FilterControl As Control, ByVal OverDays As Integer) As DataTable
        Dim Filter As String = FilterControl.Text
        Dim Sql_Str As String = ""
        Dim Rt As DataTable
        Select Case BT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Dim GBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                If GBook Is Nothing Then
                    ' With no active book, a placeholder query returning a single '无' row is used
                    ' instead of stock data.
                    Sql_Str = "Select Distinct '无' From Ac_IO"
                Else
                    Dim TableName As String = GBook.Inv_Table
                    Dim Today As Date = DC.Get_Db_Today
                    iBu.Get_Ac_Books_byType(BT, DateAdd(DateInterval.Day, -30, Today), Today)
                    ' #ZeroI collects items that appeared in recent book tables but no longer
                    ' appear in the active inventory table. These are listed below with no
                    ' quantity.
                    Dim ZeroI_SQL As String = " if object_id('tempdb..#ZeroI') is not null "
                    ZeroI_SQL = ZeroI_SQL & " drop table #ZeroI ; "
                    ZeroI_SQL = ZeroI_SQL & " Create Table #ZeroI ([Item_ID] [bigint] NULL);"
                    Dim Nam As List(Of String) = iBu.Get_Ac_Book_Names(BT)

                    ' Takes the last two names only. With five names this reads indices 3 and 4.
                    ' With one name it reads only index 0, because Math.Max stops a negative
                    ' start.
                    For i As Integer = Math.Max(0, Nam.Count - 2) To Nam.Count - 1
                        Dim Ac_Name As String = Nam(i)
                        ' The Not In check keeps #ZeroI distinct when both tables hold the same
                        ' item.
                        ZeroI_SQL = ZeroI_SQL & " Insert Into #ZeroI Select Distinct Item_ID From [" & Ac_Name & "] Where Not Item_ID In (Select Item_ID From #ZeroI); "
                    Next
                    ' Items still present in the inventory table are removed, because the first
                    ' half of the union already lists them.
                    ZeroI_SQL = ZeroI_SQL & " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From [" & TableName & "]);"

                    Dim InvItem_SQL As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                    InvItem_SQL = InvItem_SQL & "Select Distinct Item_ID, IV_ID Into #InvItem From " & TableName & "; "

                    ' Only N_StandBy rows count toward 数量. Any other status on an item leaves its
                    ' quantity smaller or null.
                    Dim InvGood_SQL As String = " if object_id('tempdb..#InvGood') is not null drop table #InvGood " & vbCrLf
                    InvGood_SQL = InvGood_SQL & "Select [" & TableName & "].Item_ID,[" & TableName & "].IV_ID, Sum(Inv_Qty) As Inv Into #InvGood" &
                        " From [" & TableName & "] " & DC.Join(TableName, "Item", "Item_ID") & " Where 1=1 And Status_ID=" & Status_Code.N_StandBy & " Group By [" & TableName & "].Item_ID,[" & TableName & "].IV_ID; " & vbCrLf

                    Sql_Str = ZeroI_SQL & vbCrLf & InvItem_SQL & vbCrLf & InvGood_SQL & vbCrLf
                    ' Lists every item and version pair found in the inventory table with its
                    ' current version alongside. Rows without a WMRO entry sort last, as No 99999.
                    Sql_Str = Sql_Str & "Select Isnull(WMRO.No,99999) As No, Item.Item_ID, X.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V1.Item_Version As 版本, V2.Item_Version As 最新版本, " &
                         " #InvGood.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode " &
                         " From #InvItem As X " &
                          " Inner Join Item_Version As V1 On X.IV_ID=V1.IV_ID " &
                         " Inner Join Item ON Item.Item_ID=X.Item_ID " &
                         " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " &
                         " Left Join #InvGood On X.IV_ID=#InvGood.IV_ID " &
                         " Left Join WMRO On X.Item_ID=WMRO.Item_ID And WMRO.Bu_ID=" & iBu.ID & " And Ac_Book_Type_ID=" & BT &
                         " Where 1=1  And " & t_Item.SQL_Item_Filter(Filter, False)
                    Sql_Str = Sql_Str & " Union All " & vbCrLf
                    ' Appends the #ZeroI items with a null quantity and the current version shown
                    ' as both 版本 and 最新版本. The same item filter applies to both halves.
                    Sql_Str = Sql_Str & "Select Distinct 99999 As No, Item.Item_ID, " & "Item.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V2.Item_Version As 版本, V2.Item_Version As 最新版本, " &
                         " Null As 数量, Item.Item_Unit As 单位,Item.KisCode " &
                         " From #ZeroI " & DC.Join("#ZeroI", "Item", "Item_ID") &
                         " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " &
                         " Where 1=1  And " & t_Item.SQL_Item_Filter(Filter, False)
                End If
            Case Ac_Book_Type.成品帐
                Dim PBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)

                If PBook Is Nothing Then
                    Sql_Str = "Select Distinct '无' From Ac_IO"
                Else
                    Dim ActiveProTable As String = PBook.Inv_Table

                    ' #OverInv sums standby stock per PS_ID whose lot date is more than OverDays
                    ' days before the server date.
                    Dim OverInv_SQL As String = " if object_id('tempdb..#OverInv') is Not Null drop table #OverInv " & vbCrLf
                    OverInv_SQL = OverInv_SQL & "Select V.PS_ID, Sum(Inv_Qty) As OverInv " &
                        " Into #OverInv " &
                        " From " & ActiveProTable & " As V " &
                        " Inner Join Lot On V.LotID=Lot.LotID " &
                        " Where DateDiff(day,LotDate,GetDate())>" & OverDays & " And V.Status_id=" & Status_Code.N_StandBy &
                        " Group By V.PS_ID "

                    ' Per PS_ID, stock is split into three parts. 数量 is N_StandBy, 备品备件 is KuCun,
                    ' and 冻结库存 is every other status. Each part is null when that status has no
                    ' rows.
                    Sql_Str = Sql_Str & "Select Isnull(WMRO.No,99999) As No," & Ac_Pro_Field("VP") & ", Phrase.Phrase_Name As 项目阶段, " &
                        " GInv.GoodInv As 数量, #OverInv.OverInv As 过期库存, KInv.BakInv As 备品备件, BInv.BadInv As 冻结库存, Item.Item_Unit As 单位,Item.KisCode" &
                        " From (Select Distinct PS_ID,Product_ID,Item_ID,IV_ID From " & ActiveProTable & ") As VP " &
                        " Left Join " &
                        " (Select PS_ID, Sum(Inv_Qty) As GoodInv From " & ActiveProTable & " Where Status_ID=" & Status_Code.N_StandBy &
                        " Group By PS_ID) As GInv On VP.PS_ID=GInv.PS_ID " &
                        " Left Join " &
                        " (Select PS_ID, Sum(Inv_Qty) As BakInv From " & ActiveProTable & " Where Status_ID=" & Status_Code.KuCun &
                        " Group By PS_ID) As KInv On VP.PS_ID=KInv.PS_ID " &
                        " Left Join " &
                        " (Select PS_ID, Sum(Inv_Qty) As BadInv From " & ActiveProTable & " Where Status_ID<>" & Status_Code.N_StandBy & " And Status_ID<>" & Status_Code.KuCun &
                        " Group By PS_ID) As BInv On VP.PS_ID=BInv.PS_ID " &
                        " Left Join #OverInv On VP.PS_ID=#OverInv.PS_ID" &
                        " Inner Join Item ON Item.Item_ID=VP.Item_ID" &
                        " Inner Join Product On VP.Product_ID=Product.Product_ID" &
                        " Inner Join PS_Version On PS_Version.PS_ID=VP.PS_ID " &
                        " Left Join Phrase On Product.Phrase_ID=Phrase.Phrase_ID" &
                        " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & iBu.ID & " And WMRO.Ac_Book_Type_ID=" & BT &
                        " Where 1=1 And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "VP.PS_ID,VP.Product_ID,VP.Item_ID", "", Filter)
                    ' The second half lists active-book PS rows whose item has no row in the
                    ' inventory table, with quantity 0.
                    Dim ActiveProTableAc As String = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐).Ac_Table
                    Sql_Str = Sql_Str & " Union All "
                    Sql_Str = Sql_Str & " Select Distinct 99999 As No, " & Ac_Pro_Field(ActiveProTableAc) & ", Phrase.Phrase_Name As 项目阶段, 0 As 数量,Null As 过期库存, Null As 备品备件, Null As 冻结库存, Item.Item_Unit As 单位,Item.KisCode" &
                         " From " & ActiveProTableAc &
                         " Inner Join Item ON Item.Item_ID=" & ActiveProTableAc & ".Item_ID " &
                         " Inner Join Product On " & ActiveProTableAc & ".Product_ID=Product.Product_ID " &
                         " Inner Join PS_Version On PS_Version.PS_ID=" & ActiveProTableAc & ".PS_ID " &
                         " Left Join Phrase On Product.Phrase_ID=Phrase.Phrase_ID " &
                         " Where 1=1 And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", ActiveProTableAc & ".PS_ID," & ActiveProTableAc & ".Product_ID,Item.Item_ID", Filter) &
                         " And Item.Item_ID Not In (Select Item_ID From " & ActiveProTable & ")"
                    ' The temp-table batch must run before the select that joins #OverInv.
                    ' Ordering by No puts WMRO-numbered rows first and 99999 rows last.
                    Sql_Str = OverInv_SQL & "Select * From (" & Sql_Str & ") As XXX Order By No "
                End If
            Case Ac_Book_Type.在途货物帐
                ' Gathers undelivered movements, where Account_Delivery.Done is 0, from every 成品帐
                ' book.
                Dim Ps_Book As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                Dim DelivAc As String = ""
                For i As Integer = 0 To Ps_Book.Count - 1
                    Dim Book As Ac_Book = Ps_Book(i)
                    Dim Inner_SQL As String = "Select Item_ID,IV_ID,PS_ID,Product_ID, Ac_Quantity From " & Book.Ac_Table & DC.Join(Book.Ac_Table, "Account_Delivery", "Delivery_ID") & " And Account_Delivery.Done=0 "
                    If DelivAc = "" Then
                        DelivAc = Inner_SQL
                    Else
                        DelivAc = Inner_SQL & " Union All " & DelivAc
                    End If
                    ' Sql_Str is rebuilt on each pass. After the last pass it wraps the union of
                    ' all books. With no books the loop never runs, and the placeholder below is
                    ' used.
                    Sql_Str = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode " &
                    "From (Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Ac_Quantity) As Inv From (" & DelivAc & ") As C Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " &
                    "Inner Join Item ON Item.Item_ID=X.Item_ID " &
                    "Inner Join Product On X.Product_ID=Product.Product_ID " &
                    "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " &
                    " Where 1=1 And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", Filter)
                Next
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Dim BookTable As DataTable = DC.GetTable("Select Distinct Warehouse.WareHouse_ID,Warehouse.Warehouse_Name,Bu_Ac.Inv_Table " &
                      "From Bu_Ac " & DC.Join("Bu_Ac", "Bu_W_Ac", "Ac_Book_ID") & DC.Join("Bu_W_Ac", "Warehouse", "Warehouse_ID") &
                      " Where Bu_Ac.Ac_Type=" & BT & " And bu_Ac.Bu_ID=" & iBu.ID, True)
                For i As Integer = 0 To BookTable.Rows.Count - 1
                    ' One select per warehouse row, tagged with the warehouse name, whose single
                    ' quotes are doubled to keep the literal valid. All statuses are summed here.
                    Dim In_Str As String = "Select '" & Convert.ToString(BookTable.Rows(i)("Warehouse_Name")).Replace("'", "''") & "'As 仓库, " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode " &
                    "From (Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Inv_Qty) As Inv From " & BookTable.Rows(i)("Inv_Table") & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " &
                    "Inner Join Item ON Item.Item_ID=X.Item_ID " &
                    "Inner Join Product On X.Product_ID=Product.Product_ID " &
                    "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " &
                    " Where 1=1 And " & DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", Filter)
                    If Sql_Str = "" Then
                        Sql_Str = In_Str
                    Else
                        Sql_Str = Sql_Str & " Union All " & In_Str
                    End If
                Next
        End Select
        ' This covers branches that produced no SQL, such as a ledger type with no case or no
        ' warehouse rows.
        If Sql_Str = "" Then
            Sql_Str = "Select Distinct '无' From Ac_IO"
        End If
        Rt = DC.GetTable(Sql_Str, True)
        ' Only 成品帐 results with an active book are passed on for adjustment of the 数量 and 冻结库存
        ' columns.
        If BT = Ac_Book_Type.成品帐 Then
            Dim ProBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
            If ProBook IsNot Nothing Then
                ProBook.Adjust_Pro_Inv_By_Bad_Pallet(iBu, Rt, "数量", "冻结库存")
            End If
        End If
        Return Rt
    End Function

End Class

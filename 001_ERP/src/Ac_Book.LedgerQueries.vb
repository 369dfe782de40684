' Builds SQL text for ledger queries and runs it through GetTable, returning DataTables. Instance
' methods switch on the book's Ac_Type and compose one statement from the book's field, from-table
' and filter helpers plus Bu.MakeUp_Query_Date, using Status_ID to pick which LotStatus rows
' appear. Shared methods take a Bu and a book type, turn the date option into start and end dates
' first, then either query the active book or join one SELECT per matching book with Union All.
' The sale-office lookup chains several queries, each turning the previous result into ID lists
' for the next.
Imports DataControl
Imports DataControl.DC

Partial Public Class Ac_Book

#Region "零部件帐查询"

    ''' <summary>
    ''' Returns ledger rows only for items listed in Bu_Half for this book's Bu, and only with
    ''' Status_ID equal to LotStatus.正常使用. The query is built only for Ac_Book_Type.零部件帐 with Wujin
    ''' False.
    ''' </summary>
    Public Function Get_Ac_Half_For_Warehouse(Filter As String, D As DateOption, Optional Precise As Boolean = False) As DataTable
        Select Case Me.Ac_Type
            Case Ac_Book_Type.零部件帐
                If Wujin = False Then
                    Dim SQL As String
                    ' With no filter text and DateOption.不限 there is no restriction at all, so the
                    ' result is capped at the 1000 newest entries by Ac_ID instead of reading the
                    ' whole ledger.
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        SQL = "Select Top 1000 " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() &
                        " Inner Join Bu_Half On Bu_Half.Item_ID= " & Ac_Table & ".Item_ID And Bu_Half.Bu_ID=" & Bu.ID _
                        & " Where Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID desc"
                    Else
                        ' The filter and date clauses are appended after "Where 1=1", so each
                        ' helper can contribute its own leading " And " without the code tracking
                        ' whether it is first.
                        SQL = "Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() &
                        " Inner Join Bu_Half On Bu_Half.Item_ID= " & Ac_Table & ".Item_ID And Bu_Half.Bu_ID=" & Bu.ID _
                        & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                            & " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_ID Desc"
                    End If
                    Return DC.GetTable(SQL, True)
                End If
            Case Else

        End Select
    End Function
#End Region

#Region "早于出现入在库存帐的出口帐"
    ''' <summary>
    ''' Lists outgoing 在外仓库帐 entries posted in an earlier calendar month than the lot's LotDate,
    ''' oldest first.
    ''' </summary>
    Public Function Get_Ac_Good_Out_Early_Than_In_ByMonth(Filter As String, D As DateOption,
               Optional Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.在外仓库帐
                ' Ac_IO*Ac_Quantity<0 keeps only rows whose signed quantity is negative.
                ' Datediff(Month, ...) counts month boundaries crossed, so an entry on the last
                ' day of one month against a LotDate on the first day of the next gives 1 and is
                ' included.
                Return DC.GetTable("Select " & Ac_Pro_SO_Field() & Ac_Pro_SO_From_Table() &
                "Where 1=1  And " & Ac_Pro_SO_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                & " And Status_ID=" & LotStatus.正常使用 & " And " & Ac_Table & ".Ac_IO*Ac_Quantity<0 " & _
                " And Datediff(Month,Ac_Date,LotDate)>=1 " & _
                " Order By Ac_ID Asc ", True)

            Case Ac_Book_Type.零部件帐


            Case Ac_Book_Type.成品帐


            Case Ac_Book_Type.在途货物帐


            Case Ac_Book_Type.成品寄存客户帐


            Case Ac_Book_Type.内部成品帐


        End Select
    End Function

#End Region

#Region "在库表处理-计算实际库存"
    ''' <summary>
    ''' Fetches the part-ledger rows that carry the given income-send record's ID in DIIS_ID.
    ''' </summary>
    Public Function Get_Box_Send_In(Send As t_DS_Item_Income_Send) As DataTable
        Return DC.GetTable("Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() &
        "Where 1=1 " & " And DIIS_ID=" & Send.IDValue, True)
    End Function

    ''' <summary>
    ''' Turns the issue IDs into an IN-list with SQL_Get_List_For_In and returns every part-ledger
    ''' row whose MPIWC_ISS is in that list.
    ''' </summary>
    Public Function Get_Box_Iss(IssList As List(Of Long)) As DataTable
        Dim IDS As String = DC.SQL_Get_List_For_In(IssList)

        Return DC.GetTable("Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() &
        "Where 1=1 " & " And MPIWC_ISS In " & IDS, True)
    End Function

#End Region

#Region "处理两个存储区域在同一个帐Ac_ID,合并两个区域"
    ''' <summary>
    ''' Collapses rows that share one Ac_ID into a single row whose 区域 column lists both storage
    ''' areas, editing dtPro in place.
    ''' </summary>
    Private Sub Deal_Pro_Ac_Two_Storage_Area(dtPro As DataTable)
        ' Select with a sort on Ac_ID returns a separate array, so rows with equal Ac_ID end up
        ' adjacent. Because the array does not change when rows are removed from the table, the
        ' loop's indexes stay valid.
        Dim drPro() As DataRow = dtPro.Select("", "Ac_ID")
        Dim lstR2Remove As New List(Of DataRow)
        For i = 0 To drPro.Length - 2
            Dim drThis As DataRow = drPro(i)
            Dim drNext As DataRow = drPro(i + 1)
            Dim AcIDLast As Long = drThis("Ac_ID")
            Dim AcIDNext As Long = drNext("Ac_ID")
            ' Example: two rows with Ac_ID 7 and areas "A" and "B" leave one row with 区域 "A,B". 区域
            ' must not be DBNull, because assigning DBNull to a String throws.
            If AcIDLast = AcIDNext Then
                Dim STThis As String = drThis("区域")
                Dim STNext As String = drNext("区域")
                drThis("区域") = STThis & "," & STNext
                lstR2Remove.Add(drNext)
            End If
        Next
        ' Rows are removed only after the scan, so the comparison pass never sees a half-edited
        ' table.
        If lstR2Remove.Count > 0 Then
            For i = 0 To lstR2Remove.Count - 1
                dtPro.Rows.Remove(lstR2Remove(i))
            Next
        End If
    End Sub
#End Region

#Region "不合格产品帐查询"
    ''' <summary>
    ''' Returns the rows whose status is not normal use. Finished-goods books also exclude 含税抄本;
    ''' part and internal books exclude 备品备件 instead.
    ''' </summary>
    Public Function Get_Ac_NG(Filter As String, D As DateOption,
       Optional Precise As Boolean = False) As DataTable
        Select Case Ac_Type

            Case Ac_Book_Type.成品帐, Ac_Book_Type.成品寄存客户帐
                Return DC.GetTable("Select " & Ac_Pro_Field_With_SA() & Ac_Pro_From_Table_With_SA() & "Where 1=1  And " & Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                & " And Status_ID <> " & LotStatus.正常使用 & " And Status_ID <> " & LotStatus.含税抄本, True)


            Case Ac_Book_Type.在外仓库帐
                ' 在外仓库帐 uses the AcNG_ field and table helpers together with the ordinary
                ' Ac_Pro_Filter and sorts newest first.
                Return DC.GetTable("Select " & AcNG_Pro_SO_Field() & AcNG_Pro_SO_From_Table() &
                "Where 1=1  And " & Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                & " And Status_ID<>" & LotStatus.正常使用 & " And Status_ID <> " & LotStatus.含税抄本 & " Order By Ac_ID Desc ", True)


            Case Ac_Book_Type.在途货物帐


            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐

                If Wujin = False Then
                    Return DC.GetTable("Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() &
                    "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                    & " And Status_ID <> " & LotStatus.正常使用 & " And Status_ID <> " & LotStatus.备品备件, True)
                End If
        End Select
    End Function
#End Region

#Region "含税抄本"
    ''' <summary>
    ''' Returns only the 含税抄本 status rows, which Get_Ac_NG excludes for finished-goods and
    ''' outside-warehouse books.
    ''' </summary>
    Public Function Get_Ac_Bak(Filter As String, D As DateOption,
       Optional Precise As Boolean = False) As DataTable
        Select Case Ac_Type

            Case Ac_Book_Type.零部件帐


            Case Ac_Book_Type.成品帐, Ac_Book_Type.成品寄存客户帐
                Return DC.GetTable("Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where 1=1  And " & Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                & " And Status_ID = " & LotStatus.含税抄本, True)


            Case Ac_Book_Type.在外仓库帐
                Return DC.GetTable("Select " & AcNG_Pro_SO_Field() & AcNG_Pro_SO_From_Table() &
                "Where 1=1  And " & Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D) _
                & " And Status_ID=" & LotStatus.含税抄本 & " Order By Ac_ID Desc ", True)
        End Select
    End Function
#End Region

#Region "小物品账"
    ''' <summary>
    ''' Shared query over every book of type BT that covers the requested period, not only the
    ''' current one. SD and ED default to the same placeholder date, and Bu.Query_Date_Start and
    ''' Bu.Query_Date_End turn them and D into the SDA..EDA range.
    ''' </summary>
    Public Shared Function Get_Ac(iBu As Bu, BT As Ac_Book_Type, Filter As String, D As DateOption,
        Optional Precise As Boolean = False, Optional SD As Date = #2000-1-1#, Optional ED As Date = #2000-1-1#) As DataTable
        Dim SQL As String = ""

        Dim SDA As Date = Bu.Query_Date_Start(D, SD)
        Dim EDA As Date = Bu.Query_Date_End(D, ED)

        Select Case BT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                ' With no filter and no date limit, only the active book is read, capped at 1000
                ' rows. Otherwise each book found for SDA..EDA contributes one SELECT.
                If Filter.Trim = "" And D = DateOption.不限 Then
                    SQL = "Select Top 1000 " & Book.Ac_Part_Field_Public() & Book.Ac_Part_From_Table_Public() & "Where 1=1 " & " And " & Book.Ac_Part_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA)
                Else

                    Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, SDA, EDA)
                    Dim strSQLBook As String
                    For i = 0 To lstBook.Count - 1
                        Book = lstBook(i)
                        strSQLBook = "Select " & Book.Ac_Part_Field_Public() & Book.Ac_Part_From_Table_Public() & "Where 1=1 " & " And " & Book.Ac_Part_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA)
                        If SQL = "" Then
                            SQL = strSQLBook
                        Else
                            ' Union All keeps duplicates and needs the same column shape from
                            ' every branch, so all books must return the same Ac_Part_Field_Public
                            ' list.
                            SQL = SQL & " Union All " & strSQLBook
                        End If
                    Next
                End If

            Case Ac_Book_Type.成品帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If Filter.Trim = "" And D = DateOption.不限 Then
                    SQL = "Select Top 1000 " & Book.Ac_Pro_Field() & Book.Ac_Pro_From_Table() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA) & " "
                Else
                    Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SDA, EDA)
                    Dim strSQLBook As String
                    For i = 0 To lstBook.Count - 1
                        Book = lstBook(i)
                        strSQLBook = "Select " & Book.Ac_Pro_Field() & Book.Ac_Pro_From_Table() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA)
                        If SQL = "" Then
                            SQL = strSQLBook
                        Else
                            SQL = SQL & " Union All " & strSQLBook
                        End If
                    Next
                End If
            Case Ac_Book_Type.在途货物帐
                ' 在途货物帐 yields a single placeholder column with the value '无' rather than ledger
                ' rows.
                SQL = "Select Distinct '无' From Account_Delivery"

            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ' These types take every book of the type with no date range. The date clause is
                ' built from D alone, without SDA and EDA.
                Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT)
                Dim strSQLBook As String
                For i = 0 To lstBook.Count - 1
                    Dim Book As Ac_Book = lstBook(i)
                    strSQLBook = "Select " & Book.Ac_Pro_SO_Field_With_AccountTable() & Book.Ac_Pro_SO_From_Table() & "Where 1=1  And " & Book.Ac_Pro_SO_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D)
                    If SQL = "" Then
                        SQL = strSQLBook
                    Else
                        SQL = SQL & " Union All " & strSQLBook
                    End If
                Next
        End Select
        ' SQL stays empty when the book list is empty or the type has no branch, and then the
        ' caller gets Nothing rather than an empty table.
        If SQL = "" Then
            Return Nothing
        Else
            Return GetTable(SQL, True)
        End If

    End Function

    ''' <summary>
    ''' Variant of Get_Ac that uses the _FA field and table helpers. For part books it also puts the
    ''' lot first-in cost and supplier invoice SQL ahead of the union.
    ''' </summary>
    Public Shared Function Get_Ac_FA(iBu As Bu, BT As Ac_Book_Type, Filter As String, D As DateOption,
        Optional Precise As Boolean = False, Optional SD As Date = #2000-1-1#, Optional ED As Date = #2000-1-1#) As DataTable
        Dim SQL As String = ""

        Dim SDA As Date = Bu.Query_Date_Start(D, SD)
        Dim EDA As Date = Bu.Query_Date_End(D, ED)

        Select Case BT
            Case Ac_Book_Type.零部件帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                ' First-in cost is looked up from one year before SDA, so lots received in the
                ' year before the period are still covered. Both helper calls return SQL text that
                ' is prepended to the same batch.
                Dim FirstInCost As String = Get_Lot_First_In(iBu, BT, DateAdd(DateInterval.Year, -1, SDA), EDA, "#LotSource2")
                Dim SInvoiceSQL As String = Get_Ac_Supplier_Invoice(iBu, BT, SDA, EDA, "#SupplierInvoice")

                Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, SDA, EDA)
                ' When no part book covers the period, the result is an empty one-column table
                ' instead of Nothing, and the prepended helper SQL is never run.
                If lstBook.Count = 0 Then Return GetTable("Select Top 0 0 ", True)
                SQL = SQL & FirstInCost & SInvoiceSQL
                Dim strSQLBook As String
                For i = 0 To lstBook.Count - 1
                    Book = lstBook(i)
                    strSQLBook = "Select " & Book.Ac_Part_Field_FA() & Book.Ac_Part_FA_From_Table() & "Where 1=1 " & " And " & Book.Ac_Part_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA)
                    If i = 0 Then
                        SQL = SQL & strSQLBook
                    Else
                        SQL = SQL & " Union All " & strSQLBook
                    End If
                Next
                ' Order By after the last Union All branch sorts the combined rows of all books by
                ' date and then by Ac_ID.
                SQL = SQL & "  Order By Ac_Date, Ac_ID "


            Case Ac_Book_Type.成品帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If Filter.Trim = "" And D = DateOption.不限 Then
                    SQL = "Select Top 1000 " & Book.Ac_Pro_Field_FA() & Book.Ac_Pro_FA_From_Table() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA) & " "
                Else
                    Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SDA, EDA)
                    Dim strSQLBook As String
                    For i = 0 To lstBook.Count - 1
                        Book = lstBook(i)
                        strSQLBook = "Select " & Book.Ac_Pro_Field_FA() & Book.Ac_Pro_FA_From_Table() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA)
                        If SQL = "" Then
                            SQL = strSQLBook
                        Else
                            SQL = SQL & " Union All " & strSQLBook
                        End If
                    Next
                End If
            Case Ac_Book_Type.在途货物帐
                SQL = "Select Distinct '无' From Account_Delivery"

            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT)
                Dim strSQLBook As String
                For i = 0 To lstBook.Count - 1
                    Dim Book As Ac_Book = lstBook(i)
                    strSQLBook = "Select " & Book.Ac_Pro_Field_FA() & Book.Ac_Pro_FA_From_Table() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D)
                    If SQL = "" Then
                        SQL = strSQLBook
                    Else
                        SQL = SQL & " Union All " & strSQLBook
                    End If
                Next
        End Select
        If SQL = "" Then
            Return Nothing
        Else
            Return GetTable(SQL, True)
        End If
    End Function

#End Region

#Region "成品帐车间值层显示"
    ''' <summary>
    ''' Returns only inbound finished-goods rows (Ac_IO=1), with the Manu_SV field and table
    ''' helpers, either from the active book capped at 1000 or unioned across the books in range.
    ''' </summary>
    Public Shared Function Get_Ac_Pro_Manu_Value(iBu As Bu, Filter As String, D As DateOption,
        Optional Precise As Boolean = False, Optional SD As Date = #2000-1-1#, Optional ED As Date = #2000-1-1#) As DataTable
        Dim SQL As String = ""

        Dim SDA As Date = Bu.Query_Date_Start(D, SD)
        Dim EDA As Date = Bu.Query_Date_End(D, ED)


        Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)

        If Filter.Trim = "" And D = DateOption.不限 Then
            SQL = "Select Top 1000 " & Book.Ac_Pro_Field_Manu_SV() & Book.Ac_Pro_From_Table_Manu_SV() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA) _
                & "  And " & Book.Ac_Table & ".Ac_IO=1 "
        Else
            Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SDA, EDA)
            Dim strSQLBook As String
            For i = 0 To lstBook.Count - 1
                Book = lstBook(i)
                strSQLBook = "Select " & Book.Ac_Pro_Field_Manu_SV() & Book.Ac_Pro_From_Table_Manu_SV() & " Where 1=1  And " & Book.Ac_Pro_Filter(Filter, Precise) & Bu.MakeUp_Query_Date("Ac_Date", D, SDA, EDA) _
                    & " And " & Book.Ac_Table & ".Ac_IO=1 "
                If SQL = "" Then
                    SQL = strSQLBook
                Else
                    SQL = SQL & " Union All " & strSQLBook
                End If
            Next
        End If

        If SQL = "" Then
            Return Nothing
        Else
            Return GetTable(SQL, True)
        End If

    End Function

    ''' <summary>
    ''' Lists the out records for one lot across the finished-goods books that fall in the two years
    ''' starting at SD. The condition Ac_IO*Ac_Quantity&lt;=0 also keeps entries whose signed
    ''' quantity is zero.
    ''' </summary>
    Public Shared Function Get_Ac_Pro_Lot_OutRecord(iBu As Bu, LotID As Long, SD As Date) As DataTable
        Dim ED As Date = DateAdd(DateInterval.Year, 2, SD)
        Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SD, ED)
        Dim SQL As String = ""
        For i = 0 To lstBook.Count - 1
            Dim Book As Ac_Book = lstBook(i)
            Dim strSQL As String = "Select " & Book.Ac_Pro_Field() & " " & Book.Ac_Pro_From_Table() &
            " Where " & Book.Ac_Table & ".LotID=" & LotID & "
                And " & Book.Ac_Table & ".Ac_IO*" & Book.Ac_Table & ".Ac_Quantity<=0 "
            If i = 0 Then
                SQL = strSQL
            Else
                SQL = SQL & " Union All " & strSQL
            End If
        Next
        Return GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Follows a lot from the finished-goods books to the books of the receiving entities. Item1 of
    ''' the tuple holds those books' ledger rows and Item2 their linked Sale_Value rows. Nothing is
    ''' returned as soon as any stage finds no books or rows.
    ''' </summary>
    Public Shared Function Get_Ac_Pro_Lot_OutRecord_To_SaleOffice(iBu As Bu, PS_ID As Long,
        LotID As Long, SD As Date) As Tuple(Of DataTable, DataTable)
        Dim ED As Date = DateAdd(DateInterval.Year, 2, SD)
        Dim lstBook As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SD, ED)
        If lstBook Is Nothing OrElse lstBook.Count = 0 Then Return Nothing
        Dim SQL As String = ""
        Dim Book As Ac_Book

        For i = 0 To lstBook.Count - 1
            Book = lstBook(i)
            ' Collects the distinct entity and delivery pairs for outgoing entries of the lot
            ' under the two listed Ac_Title_ID values, ignoring rows without a positive
            ' Delivery_ID. NoLock reads without taking shared locks.
            Dim strSQL As String = "Select Distinct Ac_Entity, Delivery_ID From " & Book.Ac_Table & _
            " With (NoLock)  Where " & Book.Ac_Table & ".LotID=" & LotID & "
                And " & Book.Ac_Table & ".Ac_IO*" & Book.Ac_Table & ".Ac_Quantity<=0  And Ac_Title_ID in (" &
                657 & "," & 658 & ") 
                And Delivery_ID>0 "
            If i = 0 Then
                SQL = strSQL
            Else
                SQL = SQL & " Union All " & strSQL
            End If
        Next

        Dim dtLotInfo As DataTable = GetTable(SQL, True)
        If dtLotInfo.Rows.Count = 0 Then Return Nothing

        ' The two columns are flattened separately, so the later queries match any entity with any
        ' delivery in the lists and not the exact pairs.
        Dim lstEntityBu As List(Of Long) = Column_To_ListOfLong(dtLotInfo, "Ac_Entity")
        Dim LstDeliveryID As List(Of Long) = Column_To_ListOfLong(dtLotInfo, "Delivery_ID")

        ' The Ac_Entity values are matched against CF_AW.cf_ID, and Bu_W_Ac links each matching
        ' warehouse to its Bu_Ac book row.
        Dim dtW_AC As DataTable = GetTable("Select Bu_Ac.* FROM Bu_W_Ac 
        Inner  Join  Bu_Ac on Bu_ac.Ac_Book_ID= Bu_W_Ac.Ac_Book_ID
        inner join Warehouse on Bu_W_Ac.Warehouse_ID= warehouse.Warehouse_id 
        Inner  Join CF_AW On CF_Aw.AW_ID=Warehouse.AW_ID
        where cf_aw.cf_ID In 
        " & SQL_Get_List_For_In(lstEntityBu), True)

        If dtW_AC Is Nothing OrElse dtW_AC.Rows.Count = 0 Then Return Nothing
        Dim lstLotID As New List(Of Long)
        ' In each such book, looks for the LotIDs of product PS_ID on the collected deliveries.
        ' The first book's result creates the list and later books append to it.
        For j = 0 To dtW_AC.Rows.Count - 1
            Dim Book2 As New Ac_Book(dtW_AC.Rows(j))
            Dim dtLot As DataTable = GetTable("Select Distinct LotID From " & Book2.Ac_Table & " With (NoLock) 
            Where PS_ID=" & PS_ID & " And Delivery_ID In " & SQL_Get_List_For_In(LstDeliveryID), True)
            If j = 0 Then
                lstLotID = Column_To_ListOfLong(dtLot, "LotID")
            Else
                Column_To_ListOfLong_Append(lstLotID, dtLot, "LotID")
            End If
        Next
        Dim SQL_Ac As String = ""
        Dim SQL_SV As String = ""

        For i = 0 To dtW_AC.Rows.Count - 1
            Dim Book2 As New Ac_Book(dtW_AC.Rows(i))

            ' Reads the ledger rows of every found lot from each entity book with the SO field
            ' helpers and unions them across books.
            Dim strSQL_Ac As String = "Select " & Book2.Ac_Pro_SO_Field() & Book2.Ac_Pro_SO_From_Table() & " Where " & Book2.Ac_Table & ".LotID In " & SQL_Get_List_For_In(lstLotID)

            If i = 0 Then
                SQL_Ac = strSQL_Ac
            Else
                SQL_Ac = SQL_Ac & " Union All " & strSQL_Ac
            End If

            ' Sale_Value rows are reached through each ledger row's SV_ID for the same set of
            ' lots.
            Dim strSQL_SV As String = "Select Sale_Value.* From Sale_Value With (NoLock)
                Inner Join " & Book2.Ac_Table & " As Ac With (NoLock) On Ac.SV_ID=Sale_Value.SV_ID 
                 Where Ac.LotID In " & SQL_Get_List_For_In(lstLotID)

            If i = 0 Then
                SQL_SV = strSQL_SV
            Else
                SQL_SV = strSQL_SV & " Union All " & SQL_SV
            End If
        Next
        Dim dtAc As DataTable = GetTable(SQL_Ac, True)
        Dim dtSV As DataTable = GetTable(SQL_SV, True)
        Return New Tuple(Of DataTable, DataTable)(dtAc, dtSV)
    End Function

#End Region

End Class

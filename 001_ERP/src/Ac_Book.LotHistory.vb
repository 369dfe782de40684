' Looks up ledger history by lot and by item across every ledger book that `Get_Ac_Books_byType`
' returns for a date range. Each function builds one SELECT per book and joins them with Union All
' (or Union). It then either runs the batch through `DC.GetTable` or returns the script text for a
' caller to run. The four script builders start with `DC.GetTempTable`, then add a Select Into and
' an index. `Get_Ac_FA_Item_RecentIn` and `Get_Ac_FA_Item_LotID` put the #LotSource2 and
' #SupplierInvoice scripts ahead of their union, so those temp tables are created in the same
' batch before the union's select runs. `Get_Ac_Pro_Lot_OutRecord_To_OtherBu` runs in two stages:
' it first finds the Bu a lot left for, then queries that Bu's own books.
Imports DataControl

Partial Public Class Ac_Book
    ''' <summary>
    ''' Returns Nothing if either Bu has no 成品帐 books in the window, or if no outgoing title-660
    ''' record exists for the lot. Otherwise Item1 holds the target Bu's ledger rows for PS_ID and
    ''' Item2 holds its Sale_Value rows.
    ''' </summary>
    Public Shared Function Get_Ac_Pro_Lot_OutRecord_To_OtherBu(ByVal iBu As Bu, ByVal PS_ID As Long, ByVal LotID As Long, ByVal SD As Date) As Tuple(Of DataTable, DataTable)
        ' The window only selects which books are searched. For example, SD 2023-03-01 gives ED
        ' 2025-03-01.
        Dim ED As Date = DateAdd(DateInterval.Year, 2, SD)
        Dim aAcs As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SD, ED)
        If aAcs Is Nothing OrElse aAcs.Count = 0 Then Return Nothing
        Dim sSQL As String = ""
        For m = 0 To aAcs.Count - 1
            Dim ac = aAcs(m)

            ' Keeps outgoing rows, where Ac_IO*Ac_Quantity<=0 (Ac_IO -1 with quantity 5 gives -5;
            ' a zero quantity also passes). Joining Ac_Entity to Bu.ID_Customer turns each row
            ' into the Bu that received the lot.
            Dim SQL2 = "Select Bu.Bu_ID, Ac_Entity From " & ac.Ac_Table & " With (NoLock) " &
                " Inner Join Bu On Ac_Entity=ID_Customer " &
                " Where " & ac.Ac_Table & ".LotID=" & LotID & "
                And " & ac.Ac_Table & ".Ac_IO*" & ac.Ac_Table & ".Ac_Quantity<=0 " &
                " And Ac_Title_ID in (660) 
                 "
            ' The first book starts the statement and later books are appended after Union All, so
            ' every branch must return the same columns.
            If m = 0 Then
                sSQL = SQL2
            Else
                sSQL &= " Union All " & SQL2
            End If
        Next
        Dim aRCs As DataTable = DC.GetTable(sSQL, True)
        If aRCs.Rows.Count = 0 Then Return Nothing
        ' Only the first returned row is read. The union has no Order By, so if several Bus match,
        ' the chosen one follows the server's row order.
        Dim Bu_ID As Integer = CType(aRCs.Rows(0)("Bu_ID"), Integer)
        ' The second stage runs against the receiving Bu, using that Bu's own 成品帐 books for the
        ' same SD–ED window.
        Dim iBu2 = ERP_RALDATEC.RALDATECGroup.GetBu(Bu_ID)
        Dim aAcs2 As List(Of ERP.Ac_Book) = iBu2.Get_Ac_Books_byType(Ac_Book_Type.成品帐, SD, ED)
        If aAcs2 Is Nothing OrElse aAcs2.Count = 0 Then Return Nothing
        Dim SQL_Pro As String = ""
        Dim SQL_SV As String = ""
        For m = 0 To aAcs2.Count - 1
            Dim ac = aAcs2(m)
            ' The row filter narrows from the two-year book window to the calendar year of SD
            ' only, and keeps titles 657 and 658 for the given PS_ID.
            Dim sSQL1 = "Select " & ac.Ac_Pro_Field() & ac.Ac_Pro_From_Table() &
                " Where " & ac.Ac_Table & ".PS_ID=" & PS_ID & " And " & ac.Ac_Table & ".Ac_Title_ID In (657,658) " &
                " And datepart(yyyy,Ac_Date)=" & SD.Year
            If m = 0 Then
                SQL_Pro = sSQL1
            Else
                SQL_Pro = SQL_Pro & " Union All " & sSQL1
            End If
            ' The inner join to the book table on SV_ID keeps only sale values booked in that
            ' ledger. A Sale_Value row matched by several ledger rows comes back once per match.
            Dim sSQL2 = "Select Sale_Value.* From Sale_Value With (NoLock)
                Inner Join " & ac.Ac_Table & " As Ac With  (NoLock) On Ac.SV_ID=Sale_Value.SV_ID 
                 Where datepart(yyyy,S_Date)=" & SD.Year & " And Sale_Value.PS_ID=" & PS_ID & " And Sale_Value.Bu_ID=" & Bu_ID
            If m = 0 Then
                SQL_SV = sSQL2
            Else
                ' This branch is prepended rather than appended, so later books appear first in
                ' the text. Union All returns rows in no fixed order either way.
                SQL_SV = sSQL2 & " Union All " & SQL_SV
            End If
        Next
        ' The two queries run separately. Either result can be an empty table while the tuple
        ' itself is still returned.
        Dim aPro As DataTable = DC.GetTable(SQL_Pro, True)
        Dim aSV As DataTable = DC.GetTable(SQL_SV, True)
        Return New Tuple(Of DataTable, DataTable)(aPro, aSV)
    End Function

    ''' <summary>
    ''' Returns script text, not data, or "" when no books exist. The script must run on the
    ''' caller's connection, because the #-prefixed temp tables it creates exist only for that
    ''' session. TempTableName ends up with the title and entity of each lot's earliest inbound
    ''' entry.
    ''' </summary>
    Public Shared Function Get_Lot_First_In(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal SOD As Date, ByVal EOD As Date, ByVal TempTableName As String) As String
        Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, SOD, EOD)
        Dim sSQLa As String = ""
        If aAcs Is Nothing OrElse aAcs.Count = 0 Then Return ""
        sSQLa = DC.GetTempTable("#AcLotMinD")

        Dim sSQL As String
        Dim sSQL_Lot As String = ""
        For m = 0 To aAcs.Count - 1
            Dim ac As Ac_Book = aAcs(m)
            ' The SQL has no date filter; SOD and EOD only choose the books. Rank() gives Rk=1 to
            ' every inbound row on a lot's earliest date, and Min(Ac_ID) reduces these to one row.
            ' Example: lot 7 in on 5 Jan (Ac_ID 40 and 42) and on 9 Jan (Ac_ID 50) gives (7, 5
            ' Jan, 40).
            sSQL = "Select LotID, Ac_Date As MinD, Min(Ac_ID) As MinAc_ID From (Select LotID, Ac_Date, Ac_ID, Rank() Over (Partition By LotID Order By Ac_Date) As Rk
            From " & ac.Ac_Table & " 
            Where Ac_IO*Ac_Quantity>0) As B Where Rk=1 
            Group By LotID, Ac_Date "
            If m = 0 Then
                sSQL_Lot = sSQL
            Else
                sSQL_Lot = sSQL_Lot & " Union All " & sSQL
            End If
        Next
        ' Ranks again across books and keeps the earliest date, with the lowest Ac_ID on ties.
        ' Example: book A gives (7, 5 Jan, 40) and book B gives (7, 3 Jan, 12), so #AcLotMinD
        ' keeps (7, 3 Jan, 12).
        sSQLa &= " Select LotID, MinD, Min(MinAc_ID) As MinAc_ID
        Into #AcLotMinD From (Select *, Rank() Over (Partition By LotID Order By MinD) As Rk From (" & sSQL_Lot & ") As U) As XAc Where Rk=1 Group By LotID, MinD; "

        sSQL_Lot = ""
        For m = 0 To aAcs.Count - 1
            Dim ac As Ac_Book = aAcs(m)
            ' Joins back on LotID, date and Ac_ID to get the title and entity of that first entry.
            ' The direction condition is repeated so that only inbound rows match.
            sSQL = "Select Distinct M.LotID, Ac.Ac_Title_ID, Ac_Title.Ac_Title, Ac.Ac_Entity, Ac_Entity_Name From " & aAcs(m).Ac_Table & " As Ac 
            Inner Join #AcLotMinD As M On M.LotID=Ac.LotID And M.MinD=Ac.Ac_Date And M.MinAc_ID=Ac.Ac_ID
            Inner Join Ac_Title On Ac_Title.Ac_Title_ID=Ac.Ac_Title_ID 
            Where Ac.Ac_IO*Ac_Quantity>0 "
            If m = 0 Then
                sSQL_Lot = sSQL
            Else
                sSQL_Lot = sSQL_Lot & " Union All " & sSQL
            End If
        Next
        ' The LotID index exists for the later joins that match rows to this table by lot.
        sSQLa &= DC.GetTempTable(TempTableName)
        sSQLa &= " Select * Into " & TempTableName & " From (" & sSQL_Lot & ") As Acs; " & vbCrLf
        sSQLa &= " CREATE NONCLUSTERED INDEX IX_LotID ON " & TempTableName & " (LotID); " & vbCrLf
        Get_Lot_First_In = sSQLa
    End Function

    ''' <summary>
    ''' Collects an item's ledger rows from the 180 days up to Ac_Date. For example, 2024-06-30
    ''' gives a start date of 2024-01-02. For 零部件帐, the lot script looks back a further year (from
    ''' 2023-01-02 in that example), and the supplier invoice script covers the 180-day window.
    ''' </summary>
    Public Shared Function Get_Ac_FA_Item_RecentIn(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal Ac_Date As Date) As DataTable
        Dim sSQL = ""
        Dim tSOD As Date = DateAdd(DateInterval.Day, -180, Ac_Date)
        Dim tEOD As Date = Ac_Date
        Dim Ac As Ac_Book
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Ac = iBu.Ac_Books.Get_Active_Book(BT)
                Dim SQL_Lot_First_In As String = Get_Lot_First_In_Item(iBu, BT, Item_ID, DateAdd(DateInterval.Year, -1, tSOD), tEOD, "#LotSource2")
                Dim SQL_SupplierInvoice As String = Get_Ac_Supplier_Invoice_Item(iBu, BT, Item_ID, tSOD, tEOD, "#SupplierInvoice")
                Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, tSOD, tEOD)
                ' When there are no books, returns a zero-row, one-column table instead of
                ' Nothing. The temp-table scripts built above are then never run.
                If aAcs.Count = 0 Then Return DC.GetTable("Select Top 0 0 ", True)
                sSQL &= SQL_Lot_First_In
                sSQL &= SQL_SupplierInvoice

                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    Ac = aAcs(m)
                    ' Keeps only inbound rows (Ac_IO*Ac_Quantity>0). `MakeUp_Query_Date` appends
                    ' the Ac_Date condition for tSOD–tEOD to each branch.
                    SQL = "Select " & Ac.Ac_Part_Field_FA &
                        Ac.Ac_Part_FA_From_Table &
                        "Where 1=1 " &
                        " And " &
                        Ac.Ac_Table & ".Item_ID=" & Item_ID & " And " &
                        Ac.Ac_Table & ".Ac_IO*Ac_Quantity>0 " &
                        Bu.MakeUp_Query_Date("Ac_Date", DateOption.自定义, tSOD, tEOD)
                    If m = 0 Then
                        sSQL &= SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
                ' This Order By follows the last branch, so it sorts the whole union: newest
                ' first, with Ac_ID breaking ties.
                sSQL &= "  Order By Ac_Date Desc, Ac_ID "
            Case Ac_Book_Type.成品帐
                Dim Ac2 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                Dim aAcs As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, tSOD, tEOD)
                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    Ac2 = aAcs(m)
                    ' This branch adds no direction filter, no temp-table scripts and no Order By.
                    ' It detects the first branch by checking whether sSQL is still empty.
                    SQL = "Select " & Ac2.Ac_Pro_Field_FA() & Ac2.Ac_Pro_FA_From_Table() & " Where 1=1 " &
                        " And " & Ac2.Ac_Table & ".Item_ID=" & Item_ID &
                        Bu.MakeUp_Query_Date("Ac_Date", DateOption.自定义, tSOD, tEOD)
                    If sSQL = "" Then
                        sSQL = SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
        End Select

        ' Returns Nothing for a book type outside the two cases, or when the 成品帐 branch found no
        ' books.
        If sSQL = "" Then Return Nothing

        Get_Ac_FA_Item_RecentIn = DC.GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Returns every ledger row of the item in one lot, in either direction, from the lot's
    ''' f_LotDate to today. Returns Nothing if `IDExistAndFill` cannot load the lot or if no books
    ''' fall in that span.
    ''' </summary>
    Public Shared Function Get_Ac_FA_Item_LotID(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal LotID As Long) As DataTable
        Dim sSQL = ""
        Dim aLot As New t_Lot
        If aLot.IDExistAndFill(LotID) = False Then Return Nothing
        Dim tSOD As Date = aLot.f_LotDate
        Dim tEOD As Date = Today
        Dim aAcs As List(Of Ac_Book) =
            iBu.Get_Ac_Books_byType(BT, tSOD, tEOD)
        If aAcs.Count = 0 Then Return Nothing
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Dim ac As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                ' The lot script starts one year before the lot date, so first-in entries dated
                ' before the lot's own date can still be found.
                Dim SQL_Lot_First_In As String = Get_Lot_First_In_Item(iBu, BT, Item_ID, DateAdd(DateInterval.Year, -1, tSOD), tEOD, "#LotSource2")
                Dim SQL_SupplierInvoice As String = Get_Ac_Supplier_Invoice_Item(iBu, BT, Item_ID, tSOD, tEOD, "#SupplierInvoice")
                sSQL &= SQL_Lot_First_In
                sSQL &= SQL_SupplierInvoice

                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    ac = aAcs(m)
                    SQL = "Select " & ac.Ac_Part_Field_FA &
                        ac.Ac_Part_FA_From_Table &
                        "Where 1=1 " &
                        " And " &
                        ac.Ac_Table & ".Item_ID=" & Item_ID & " And " &
                        ac.Ac_Table & ".LotID=" & LotID
                    If m = 0 Then
                        sSQL &= SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
                sSQL &= "  Order By Ac_Date Desc, Ac_ID "
            Case Ac_Book_Type.成品帐
                Dim ac2 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    ac2 = aAcs(m)
                    SQL = "Select " & ac2.Ac_Pro_Field_FA() & ac2.Ac_Pro_FA_From_Table() & " Where 1=1 " &
                        " And " & ac2.Ac_Table & ".Item_ID=" & Item_ID &
                        " And " & ac2.Ac_Table & ".LotID=" & LotID
                    If sSQL = "" Then
                        sSQL = SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
        End Select
        If sSQL = "" Then Return Nothing

        Get_Ac_FA_Item_LotID = DC.GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Works like `Get_Lot_First_In` but is restricted to Item_ID, and takes only Min(Ac_Date) per
    ''' lot with no Ac_ID tie-break. The join at the end therefore returns every inbound title and
    ''' entity on that earliest date. Example: lot 7 received from two entities on 5 Jan yields two
    ''' rows for lot 7.
    ''' </summary>
    Public Shared Function Get_Lot_First_In_Item(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal SOD As Date, ByVal EOD As Date, ByVal TempTableName As String) As String
        Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, SOD, EOD)
        Dim sSQLa As String = ""
        If aAcs Is Nothing OrElse aAcs.Count = 0 Then Return ""
        sSQLa = DC.GetTempTable("#AcLotMinD")

        Dim sSQL As String
        Dim sSQL_Lot As String = ""
        For m = 0 To aAcs.Count - 1
            Dim ac As Ac_Book = aAcs(m)
            sSQL = "Select Distinct LotID, Min(Ac_Date) As MinD From " & ac.Ac_Table & " 
            Where Ac_IO*Ac_Quantity>0 And Item_ID=" & Item_ID & " 
            Group By LotID "
            If m = 0 Then
                sSQL_Lot = sSQL
            Else
                sSQL_Lot = sSQL_Lot & " Union All " & sSQL
            End If
        Next
        ' Reduces the per-book minimum dates to one earliest date per lot across all books.
        sSQLa &= " Select LotID, Min(MinD) As MinD Into #AcLotMinD From (" & sSQL_Lot & ") As XAc Group By LotID; "

        sSQL_Lot = ""
        For m = 0 To aAcs.Count - 1
            Dim ac As Ac_Book = aAcs(m)
            sSQL = "Select Distinct M.LotID, Ac.Ac_Title_ID, Ac_Title.Ac_Title, Ac.Ac_Entity, Ac_Entity_Name From " & aAcs(m).Ac_Table & " As Ac 
            Inner Join #AcLotMinD As M On M.LotID=Ac.LotID And M.MinD=Ac.Ac_Date
            Inner Join Ac_Title On Ac_Title.Ac_Title_ID=Ac.Ac_Title_ID 
            Where Ac.Ac_IO*Ac_Quantity>0 And Item_ID=" & Item_ID
            If m = 0 Then
                sSQL_Lot = sSQL
            Else
                sSQL_Lot = sSQL_Lot & " Union All " & sSQL
            End If
        Next
        sSQLa &= DC.GetTempTable(TempTableName)
        sSQLa &= " Select * Into " & TempTableName & " From (" & sSQL_Lot & ") As Acs; " & vbCrLf
        sSQLa &= " CREATE NONCLUSTERED INDEX IX_LotID ON " & TempTableName & " (LotID); " & vbCrLf
        Get_Lot_First_In_Item = sSQLa
    End Function

    ''' <summary>
    ''' Returns the distinct title and entity pairs that supplied the item in the 90 days up to
    ''' Ac_Date, leaving out the listed title IDs. Only 零部件帐 builds a query. For 成品帐, sSQL stays
    ''' empty and Nothing is returned.
    ''' </summary>
    Public Shared Function Get_Ac_FA_Item_RecentIn_Source(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal Ac_Date As Date) As DataTable
        Dim sSQL = ""
        Dim tSOD As Date = DateAdd(DateInterval.Day, -90, Ac_Date)
        Dim tEOD As Date = Ac_Date
        Dim Ac As Ac_Book
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Ac = iBu.Ac_Books.Get_Active_Book(BT)
                Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, tSOD, tEOD)
                If aAcs.Count = 0 Then Return DC.GetTable("Select Top 0 0 ", True)

                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    Ac = aAcs(m)

                    ' Distinct applies within each book only. Union All can therefore repeat the
                    ' same pair when it appears in several books.
                    SQL = "Select Distinct Ac_Title_ID, Ac_Entity, Ac_Entity_Name From " & Ac.Ac_Table & " " &
                        "Where 1=1 " &
                        " And Item_ID=" & Item_ID & " And " & Ac.Ac_Table & ".Ac_IO*Ac_Quantity>0 " &
                        " And Not Ac_Title_ID IN (9,15,29,49,10,12,14,27,30,31,77,82,83,22) "
                    SQL &= Bu.MakeUp_Query_Date("Ac_Date", DateOption.自定义, tSOD, tEOD)
                    If m = 0 Then
                        sSQL &= SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
            Case Ac_Book_Type.成品帐
                Dim Ac2 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, tSOD, tEOD)

        End Select

        If sSQL = "" Then Return Nothing

        Get_Ac_FA_Item_RecentIn_Source = DC.GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Sums inbound quantity per title and entity over the 90 days and lists the largest sources
    ''' first. As in `Get_Ac_FA_Item_RecentIn_Source`, only 零部件帐 produces a query.
    ''' </summary>
    Public Shared Function Get_Ac_FA_Item_RecentIn_Source_Main(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal Ac_Date As Date) As DataTable
        Dim sSQL = ""
        Dim tSOD As Date = DateAdd(DateInterval.Day, -90, Ac_Date)
        Dim tEOD As Date = Ac_Date
        Dim Ac As Ac_Book
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Ac = iBu.Ac_Books.Get_Active_Book(BT)
                Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, tSOD, tEOD)
                If aAcs.Count = 0 Then Return DC.GetTable("Select Top 0 0 ", True)

                Dim SQL As String
                For m = 0 To aAcs.Count - 1
                    Ac = aAcs(m)

                    SQL = "Select Ac_Title_ID, Ac_Entity, Ac_Entity_Name, Sum(Ac_IO*Ac_Quantity) As InQty From " & Ac.Ac_Table & " " &
                        "Where 1=1 " &
                        " And Item_ID=" & Item_ID & " And " & Ac.Ac_Table & ".Ac_IO*Ac_Quantity>0 " &
                        " And Not Ac_Title_ID IN (9,15,29,49,10,12,14,27,30,31,77,82,83,22) "
                    SQL &= Bu.MakeUp_Query_Date("Ac_Date", DateOption.自定义, tSOD, tEOD) & " Group By Ac_Title_ID, Ac_Entity, Ac_Entity_Name "
                    If m = 0 Then
                        sSQL &= SQL
                    Else
                        sSQL &= " Union All " & SQL
                    End If
                Next
                ' With one book, its grouped query can be ordered by the aggregate directly. With
                ' several books, the union is wrapped in an outer grouping so that per-book sums
                ' merge. Example: entity X with 30 in book A and 20 in book B gives a single row
                ' of 50.
                If aAcs.Count = 1 Then
                    sSQL &= " Order By Sum(Ac_IO*Ac_Quantity) Desc "
                Else
                    sSQL = "Select Ac_Title_ID, Ac_Entity, Ac_Entity_Name, Sum(InQty) As InQty
                    From (" & sSQL & ") As MU Group By Ac_Title_ID, Ac_Entity, Ac_Entity_Name 
                    Order By Sum(InQty) Desc "
                End If
            Case Ac_Book_Type.成品帐
                Dim Ac2 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                Dim aAcs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, tSOD, tEOD)

        End Select

        If sSQL = "" Then Return Nothing

        Get_Ac_FA_Item_RecentIn_Source_Main = DC.GetTable(sSQL, True)
    End Function

    ''' <summary>
    ''' Returns script text that fills TempTableName with the Bu's Purchase_Value rows for SOD–EOD;
    ''' Between includes both end dates. Invoice status and registration date come from the database
    ''' functions `Get_Invoice_Status` and `Get_Invoice_RecDate`.
    ''' </summary>
    Public Shared Function Get_Ac_Supplier_Invoice(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal SOD As Date, ByVal EOD As Date, ByVal TempTableName As String) As String
        Dim SQL As String = DC.GetTempTable(TempTableName)
        ' The amounts are signed by Ac_IO. For example, Ac_IO -1 with P_Value 100 gives 含税金额 -100,
        ' so reversals offset receipts when summed.
        SQL &= "Select PV_ID, Ac_Book_ID As PV_Ac_Book_ID, Ac_ID As PV_Ac_ID, P_Date, 
             P_PriceNoTax As 不含税单价, Ac_IO*P_ValueNoTax As 不含税金额, Ac_IO*P_Value As 含税金额,dbo.Get_Invoice_Status(PV_ID,P_Invoice) As 发票,
            dbo.Get_Invoice_RecDate(PV_ID) As 发票登记日期
            Into " & TempTableName & " 
            From Purchase_Value 
            Where P_Date 
            Between " & DC.Date_Y(SOD) & " And " & DC.Date_Y(EOD) & "
            And Bu_ID=" & iBu.ID
        SQL &= " CREATE NONCLUSTERED INDEX IX_Ac_ID ON " & TempTableName & " (PV_Ac_Book_ID); " & vbCrLf
        Get_Ac_Supplier_Invoice = SQL
    End Function

    ''' <summary>
    ''' Same script as `Get_Ac_Supplier_Invoice`, with Item_ID added to the filter.
    ''' </summary>
    Public Shared Function Get_Ac_Supplier_Invoice_Item(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Long, ByVal SOD As Date, ByVal EOD As Date, ByVal TempTableName As String) As String
        Dim SQL As String = DC.GetTempTable(TempTableName)
        SQL &= "Select PV_ID, Ac_Book_ID As PV_Ac_Book_ID, Ac_ID As PV_Ac_ID, P_Date, 
             P_PriceNoTax As 不含税单价, Ac_IO*P_ValueNoTax As 不含税金额, Ac_IO*P_Value As 含税金额,dbo.Get_Invoice_Status(PV_ID,P_Invoice) As 发票,dbo.Get_Invoice_RecDate(PV_ID) As 发票登记日期 
            Into " & TempTableName & " 
            From Purchase_Value 
            Where P_Date 
            Between " & DC.Date_Y(SOD) & " And " & DC.Date_Y(EOD) & "
            And Bu_ID=" & iBu.ID & " And Item_ID=" & Item_ID
        SQL &= " CREATE NONCLUSTERED INDEX IX_Ac_ID ON " & TempTableName & " (PV_Ac_Book_ID); " & vbCrLf
        Get_Ac_Supplier_Invoice_Item = SQL
    End Function

    ''' <summary>
    ''' Lists the inbound rows of lots that, within one book and the date range, were received under
    ''' more than one title, ignoring titles 9 and 82. With no books, returns a zero-row, one-column
    ''' table.
    ''' </summary>
    Public Shared Function Get_Ac_Lot_With_Many_Entry(ByVal iBu As Bu, ByVal BT As Ac_Book_Type,
                                            ByVal SOD As Date, ByVal EOD As Date) As DataTable
        Dim Ac As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
        Dim aAcs As List(Of Ac_Book) =
            iBu.Get_Ac_Books_byType(BT, SOD, EOD)
        If aAcs.Count = 0 Then Return DC.GetTable("Select Top 0 0 ", True)
        Dim sSQL As String
        Dim sSQL_Lot As String = ""
        For m = 0 To aAcs.Count - 1
            Ac = aAcs(m)
            ' Example: a lot received under titles 3 and 5 qualifies, while a lot with three
            ' title-3 entries does not. Titles are counted per book, so a lot whose single title
            ' differs between two books is not found.
            Dim SQL_a = " Select LotID From " & Ac.Ac_Table & " As Ac 
            Where Ac_Date Between " & DC.Date_Y(SOD) & " And " & DC.Date_Y(EOD) & "
                And Not Ac_Title_ID=9 
                And Not Ac_Title_ID=82 
                And Ac_IO*Ac_Quantity>0 Group By LotID Having Count(Distinct Ac_Title_ID)>1 "
            sSQL = "Select Ac_ID, Ac_Date As 日期, Item_ID, dbo.Get_Item(Item_ID) As 物料,
            Ac_Title.Ac_Title As 科目, Ac.LotID, AcLotNo As 批次, 
            Ac_Entity_Name As 发生方, Ac_Quantity As 数量 FROM " & Ac.Ac_Table & " As Ac 
                Inner Join (" & SQL_a & ") As LA On LA.LotID=Ac.LotID 
                Inner Join Ac_Title On Ac_Title.Ac_Title_ID=Ac.Ac_Title_ID
                Where Ac_Date Between " & DC.Date_Y(SOD) & " And " & DC.Date_Y(EOD) & "
                And Ac.Ac_IO*Ac_Quantity>0 
                And Not Ac.Ac_Title_ID=9 
                And Not Ac.Ac_Title_ID=82 "
            If m = 0 Then
                sSQL_Lot = sSQL
            Else
                ' Uses Union rather than Union All, so identical rows coming from different books
                ' are returned once.
                sSQL_Lot &= " Union " & sSQL
            End If
        Next
        Get_Ac_Lot_With_Many_Entry = DC.GetTable(sSQL_Lot, True)
    End Function


End Class

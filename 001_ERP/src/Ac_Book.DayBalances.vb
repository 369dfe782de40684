' Builds SQL over the ledger tables of the Ac_Book list returned by Bu.Get_Ac_Books_byType for
' this book's Ac_Type, and turns their entries into stock figures. A balance is the sum of
' Ac_IO*Ac_Quantity, with Ac_IO as the sign (1 in, -1 out). The queries join each entry to Lot,
' and the read queries keep only lots with LotStatus.正常使用. The per-item balance method also fills
' each month's closing figure in the monthly report. The recalculation routines rewrite the stored
' Ac_Left running balance of this book's own table, seeding each group from the totals in the
' other books of the same type.
Imports DataControl

Partial Public Class Ac_Book

    ''' <summary>
    ''' 以最低层级（月份）计分页数据
    ''' </summary>
    Public Function Get_Ac_Before_Date_Sum_By_Month_Limit_Item(ByVal SD As Date, ByVal ED As Date, ByVal Item_ID As Long) As DataTable
        ' Returns one row per month from SD's month onward, with inward and outward totals for
        ' Item_ID by category plus a closing balance. It only does this for a book of type
        ' Ac_Book_Type.零部件帐; for any other type the function ends without a Return and so yields
        ' Nothing.
        Dim SQL As String
        Dim Mx As Integer
        If Ac_Type = Ac_Book_Type.零部件帐 Then
            ' Mx counts month boundaries crossed, so SD in January and ED in April give 3, and
            ' January to March are reported. Entries in ED's own month are loaded but have no
            ' month row to join to. SD and ED in the same month give 0 and Nothing.
            Mx = DateDiff(DateInterval.Month, SD, ED)
            If Mx <= 0 Then Return Nothing

            ' The book list is fetched for SD..ED, and each book's table is copied into the temp
            ' table below, so all books are merged before any grouping.
            Dim AcBooks As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Type, SD, ED)

            ' Dropping #AcItemX first lets the batch run again on a connection where the temp
            ' table still exists.
            SQL = "if object_id('tempdb..#AcItemX') is not Null drop table #AcItemX "
            SQL &= "Create Table #AcItemX (Ac_Date datetime, Ac_IO int, Ac_Title_ID int, Ac_Quantity Decimal(19,4)) " & vbCrLf
            For I As Integer = 0 To AcBooks.Count - 1
                Dim tb As String = AcBooks(I).Ac_Table
                ' Only entries for Item_ID, dated within SD..ED inclusive and on lots with
                ' LotStatus.正常使用, are copied. SD and ED are written into the SQL as date text.
                SQL = SQL & "Insert Into #AcItemX (Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity) Select Ac_Date,Ac_IO,Ac_Title_ID,Ac_Quantity From [" & tb & "] " & DC.Join(tb, "Lot", "LotID") & " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And [" & tb & "].Item_ID=" & Item_ID & " And Ac_Date>='" & SD & "' And Ac_Date<='" & ED & "'" & vbCrLf
            Next

            ' QIn and QOut sum raw quantities split by Ac_IO, so both are non-negative totals of
            ' inward and outward movement per year and month.
            Dim QIn As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_Quantity) As Q From #AcItemX Where Ac_IO=1 Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QOut As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_Quantity) As Q From #AcItemX Where Ac_IO=-1 Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "

            ' The inward category queries sum Ac_IO*Ac_Quantity, so an entry with Ac_IO=-1 lowers
            ' its month. The condition after Where is the text returned by the matching Ac_Title
            ' method.
            Dim QPur As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Purchase("") & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QHalf As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Half_Part_In() & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QSelf As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Self_Made("") & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QOtherIn As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Other_In() & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "

            ' The outward category queries negate the product so that issues show as positive
            ' numbers: an entry with Ac_IO=-1 and quantity 4 adds 4 to 生产出库.
            Dim QManu As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(-Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Manufacture_Out() & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QExperi As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(-Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Experiment_Out() & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "
            Dim QOtherOut As String = "Select DatePart(yyyy,Ac_Date) As Year, Datepart(month,Ac_Date) As Month, Sum(-Ac_IO*Ac_Quantity) As Q From #AcItemX Where " & Ac_Title.Get_Title_Other_Out() & " Group By DatePart(yyyy,Ac_Date), Datepart(month,Ac_Date) "

            Dim SQLMySelf As String = ""
            For I As Integer = 1 To Mx
                If I = 1 Then
                    SQLMySelf = "Select " & SD.Year & " As Year, " & SD.Month & " As Month " & vbCrLf
                Else
                    Dim D As Date = DateAdd(DateInterval.Month, I - 1, SD)
                    SQLMySelf = SQLMySelf & " Union All Select " & D.Year & " As Year, " & D.Month & " As Month " & vbCrLf
                End If
            Next

            ' The month list is the left side of every join, so a month with no entries still
            ' appears, with NULL in the category columns. 月末结存 starts as 0.0 and is filled in
            ' after the query. The temp table setup and this Select go out together as one string.
            SQL = SQL & " Select MS.Year, MS.Month, SPur.Q As 采购入库, SHalf.Q As 半成品入库,SSelf.Q As 自制入库,SOtherIn.Q As 其它入库,SIn.Q As 入库," _
                              & " SManu.Q As 生产出库, SExperi.Q As 部门领料, SOtherOut.Q as 其它出库, Sout.Q As 出库, 0.0 As 月末结存 " _
                              & " From " _
                              & " (" & SQLMySelf & ") As MS " _
                              & " Left Join (" & QIn & ") As SIn On MS.Year=SIn.Year And MS.Month=SIn.Month " _
                              & " Left Join (" & QOut & ") As SOut On MS.Year=SOut.Year And MS.Month=SOut.Month " _
                              & " Left Join (" & QPur & ") As SPur On MS.Year=SPur.Year And MS.Month=SPur.Month " _
                              & " Left Join (" & QHalf & ") As SHalf On MS.Year=SHalf.Year And MS.Month=SHalf.Month " _
                              & " Left Join (" & QSelf & ") As SSelf On MS.Year=SSelf.Year And MS.Month=SSelf.Month " _
                              & " Left Join (" & QOtherIn & ") As SOtherIn On MS.Year=SOtherIn.Year And MS.Month=SOtherIn.Month " _
                              & " Left Join (" & QManu & ") As SManu On MS.Year=SManu.Year And MS.Month=SManu.Month " _
                              & " Left Join (" & QExperi & ") As SExperi On MS.Year=SExperi.Year And MS.Month=SExperi.Month " _
                              & " Left Join (" & QOtherOut & ") As SOtherOut On MS.Year=SOtherOut.Year And MS.Month=SOtherOut.Month " _
                              & " Order By Ms.Year, Ms.Month "
            Dim tbX As DataTable
            tbX = DC.GetTable(SQL, True)
            For I As Integer = 0 To tbX.Rows.Count - 1
                ' A month's closing balance is the stock before the first day of the next month:
                ' for month 3 the date is the first of month 4, so every entry up to the end of
                ' month 3 counts. Get_Inv_Of_SomeDay_Item has no lower date limit, so this is a
                ' total from the earliest entry, not just from SD.
                Dim D As Date = New Date(tbX.Rows(I)("Year"), tbX.Rows(I)("Month"), 1)
                D = DateAdd(DateInterval.Month, 1, D)
                tbX.Rows(I)("月末结存") = Me.Get_Inv_Of_SomeDay_Item(Item_ID, D)
            Next
            Return tbX
        End If
    End Function

    Public Function Get_Ac_After_Date(ByVal D As Date, ByVal Filter As String, Optional ByVal Precise As Boolean = False) As DataTable
    End Function

    ''' <summary>
    ''' Returns the stock of one IV_ID as the signed sum of entries dated strictly before D across
    ''' this Ac_Type's books, on lots with LotStatus.正常使用. Entries at or after D's time are
    ''' excluded.
    ''' </summary>
    Public Function Get_Inv_Of_SomeDay(ByVal IV_ID As Integer, ByVal D As Date) As Double
        Dim DX As Date = D
        Dim SQL As String
        SQL = "Select Sum(Ac_IO*Ac_Quantity) As Invx From " & vbCrLf
        Dim AcBooks As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Me.Ac_Type)
        Dim SQLX As String = ""
        ' Each book contributes one Select. Union All keeps identical rows from different tables,
        ' so all of them are summed.
        For I As Integer = 0 To AcBooks.Count - 1
            Dim tb As String = AcBooks(I).Ac_Table
            If SQLX = "" Then
                SQLX = "Select Ac_IO, Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where [" & tb & "].IV_ID=" & IV_ID & " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            Else
                SQLX = SQLX & " Union All Select Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where [" & tb & "].IV_ID=" & IV_ID & " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            End If
        Next
        SQL = SQL & "(" & SQLX & ") As Data"
        ' Sum over no matching rows is NULL in SQL, which is why 0 is supplied as the fallback.
        Return DC.Isnull(DC.GetRow(SQL, Nothing)("Invx"), 0)
    End Function

    ''' <summary>
    ''' Same calculation as the IV_ID overload, but filtered on Item_ID. The monthly report calls it
    ''' with the first day of the following month to get a month-end figure.
    ''' </summary>
    Public Function Get_Inv_Of_SomeDay_Item(ByVal Item_ID As Integer, ByVal D As Date) As Double
        Dim DX As Date = D
        Dim SQL As String
        SQL = "Select Sum(Ac_IO*Ac_Quantity) As Invx From " & vbCrLf
        Dim AcBooks As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Me.Ac_Type)
        Dim SQLX As String = ""
        For I As Integer = 0 To AcBooks.Count - 1
            Dim tb As String = AcBooks(I).Ac_Table
            If SQLX = "" Then
                SQLX = "Select Ac_IO, Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where [" & tb & "].Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            Else
                SQLX = SQLX & " Union All Select Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where [" & tb & "].Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            End If
        Next
        SQL = SQL & "(" & SQLX & ") As Data"
        Return DC.Isnull(DC.GetRow(SQL, Nothing)("Invx"), 0)
    End Function

    Public Function Get_Inv_Of_SomeDay(ByVal D As Date) As DataTable
        ' Adding one day while keeping the strict less-than makes the result include all of day D,
        ' unlike the single-item versions, which stop before D.
        Dim DX As Date = DateAdd(DateInterval.Day, 1, D)
        Dim SQL As String
        ' The inner query sums signed quantities per Item_ID over the union of all books.
        SQL = "Select Acx.Item_ID, Sum(Ac_IO*Ac_Quantity) As Invx From " & vbCrLf
        Dim AcBooks As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Me.Ac_Type)
        Dim SQLX As String = ""
        For I As Integer = 0 To AcBooks.Count - 1
            Dim tb As String = AcBooks(I).Ac_Table
            If SQLX = "" Then
                SQLX = "Select Item_ID, Ac_IO, Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            Else
                SQLX = SQLX & " Union All Select Item_ID,Ac_IO,Ac_Quantity From [" & tb & "] Inner Join Lot On Lot.LotID=[" & tb & "].LotID Where Lot.LotStatus_ID=" & LotStatus.正常使用 & " And Ac_Date < '" & DX & "'" & vbCrLf
            End If
        Next
        SQL = SQL & "(" & SQLX & ") As Acx Group By Item_ID " & vbCrLf
        ' The grouped sums are left joined onto Item, so every item appears, and items with no
        ' entries show 0 in 当时库存 through Isnull.
        SQL = " Select Item.Item_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格, " _
                & " Isnull(Sx.InvX,0) As 当时库存 " _
                & " From Item " _
                & " Left Join (" & SQL & ") As Sx on Sx.Item_ID=Item.Item_ID " _
                & " Order By Item.Item_ID" & vbCrLf
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Dispatches on Ac_Type. A book of any other type is left unchanged.
    ''' </summary>
    Public Sub Re_Calculate_Left()
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐
                Call Re_Calculate_Left_Part()
            Case Ac_Book_Type.成品帐
                Call Re_Calculate_Left_Product()
        End Select
    End Sub

    ''' <summary>
    ''' Rewrites Ac_Left in this book's table as a running balance per PS_ID and LotStatus_ID,
    ''' ordered by Ac_Date then Ac_ID.
    ''' </summary>
    Private Sub Re_Calculate_Left_Product()
        Dim Acx As DataTable
        Dim Books As List(Of String) = New List(Of String)
        ' Books holds the tables of the other books with the same Ac_Type. The mID <> ID test
        ' keeps this book's own table out, because its rows are accumulated one by one below.
        For I As Integer = 0 To Bu.Ac_Books.Count - 1
            If Bu.Ac_Books(I).Ac_Type = Ac_Type And Bu.Ac_Books(I).mID <> ID Then
                Books.Add(Bu.Ac_Books(I).Ac_Table)
            End If
        Next
        ' All rows are loaded once, with Ac_Quantity aliased as Q. Rows whose LotID has no match
        ' in Lot are dropped by the inner join and are never updated.
        Acx = DC.GetTable("Select Ac_ID,Ac_Date,PS_ID,Ac_IO,Ac_Quantity As Q,Ac_Left,LotStatus_ID From  " & Ac_Table & " Inner Join Lot On " & Ac_Table & ".LotID=Lot.LotID Order By Ac_Date, Ac_ID", True)

        Dim C0 As DataTable
        C0 = DC.GetTable("Select Distinct PS_ID From " & Ac_Table, True)
        For I As Integer = 0 To C0.Rows.Count - 1
            Dim PS_ID As Integer = C0.Rows(I).Item("PS_ID")

            Dim C2 As DataTable
            C2 = DC.GetTable("Select Distinct LotStatus_ID From " & Ac_Table & " Inner Join Lot On " & Ac_Table & ".LotID=Lot.LotID Where PS_ID=" & PS_ID, True)
            For II As Integer = 0 To C2.Rows.Count - 1
                Dim LotStatusID As Integer = C2.Rows(II).Item("LotStatus_ID")

                Dim C3() As DataRow
                ' DataTable.Select with the sort argument returns the group's rows in Ac_Date,
                ' Ac_ID order, which is the order the running balance follows.
                C3 = Acx.Select("PS_ID=" & PS_ID & " And LotStatus_ID=" & LotStatusID, "Ac_Date,Ac_ID")
                For III As Integer = 0 To C3.Length - 1
                    ' The first row of a group is seeded with the full signed total for the same
                    ' PS_ID and lot status in every other book, with no date limit, plus its own
                    ' signed quantity.
                    If III = 0 Then
                        Dim X As Decimal
                        Dim SQLx As String = "Select Isnull(Sum(Ac_IO*Ac_Quantity),0) As L From "
                        ' With no other books the seed is just the row's own movement. One other
                        ' book needs a single subquery; more books are combined with Union All.
                        If Books.Count = 0 Then
                            X = C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        ElseIf Books.Count = 1 Then
                            SQLx = SQLx & "(Select Ac_IO,Ac_Quantity From " & Books(0) & " Inner Join Lot On Lot.LotID=" & Books(0) & ".LotID Where PS_ID=" & PS_ID & " And Lot.LotStatus_ID=" & LotStatusID & ") As X "
                            X = DC.GetRow(SQLx, Nothing)("L") + C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        Else
                            SQLx = SQLx & " ( "
                            Dim SQLx2 As String
                            For IV As Integer = 0 To Books.Count - 1
                                SQLx2 = " Select Ac_IO,Ac_Quantity From " & Books(IV) & " Inner Join Lot On Lot.LotID=" & Books(IV) & ".LotID Where PS_ID=" & PS_ID & " And Lot.LotStatus_ID=" & LotStatusID
                                If IV = 0 Then
                                    SQLx = SQLx & SQLx2
                                Else
                                    SQLx = SQLx & " Union All " & SQLx2
                                End If
                            Next
                            SQLx = SQLx & " ) As X "
                            X = DC.GetRow(SQLx, Nothing)("L") + C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        End If
                        ' A NULL Ac_Left is read as -1 for the comparison. Only rows whose stored
                        ' value differs from X get an Update.
                        If DC.Isnull(C3(III).Item("Ac_Left"), -1) <> X Then
                            DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Left=" & X & " Where Ac_ID=" & C3(III).Item("Ac_ID"))
                            ' The in-memory row is updated too, because the next row's balance is
                            ' read from it. Without this, the chain would continue from the stale
                            ' stored value.
                            C3(III).Item("Ac_Left") = X
                        End If
                    Else
                        ' Each later row adds its signed quantity to the previous row's balance.
                        ' For example, a seed of 10, then Ac_IO=1 with Q=5, gives 15; then
                        ' Ac_IO=-1 with Q=3 gives 12.
                        Dim X As Decimal = DC.Isnull(C3(III - 1).Item("Ac_Left"), 0) + C3(III).Item("Ac_IO") * C3(III).Item("Q")
                        If DC.Isnull(C3(III).Item("Ac_Left"), -1) <> X Then
                            DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Left=" & X & " Where Ac_ID=" & C3(III).Item("Ac_ID"))
                            C3(III).Item("Ac_Left") = X
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same running-balance rewrite as Re_Calculate_Left_Product, but grouped by Item_ID instead of
    ''' PS_ID. A change to one routine usually needs the same change in the other.
    ''' </summary>
    Private Sub Re_Calculate_Left_Part()
        Dim Acx As DataTable
        Dim Books As List(Of String) = New List(Of String)
        For I As Integer = 0 To Bu.Ac_Books.Count - 1
            If Bu.Ac_Books(I).Ac_Type = Ac_Type And Bu.Ac_Books(I).mID <> ID Then
                Books.Add(Bu.Ac_Books(I).Ac_Table)
            End If
        Next
        Acx = DC.GetTable("Select Ac_ID,Ac_Date,Item_ID,Ac_IO,Ac_Quantity As Q,Ac_Left,LotStatus_ID From  " & Ac_Table & " Inner Join Lot On " & Ac_Table & ".LotID=Lot.LotID Order By Ac_Date, Ac_ID", True)

        Dim C0 As DataTable
        ' Keys come from Distinct Item_ID without the Lot join, while the rows come from the
        ' joined Acx. A key whose rows all lack a Lot therefore gets an empty C3, and nothing is
        ' written.
        C0 = DC.GetTable("Select Distinct Item_ID From " & Ac_Table, True)
        For I As Integer = 0 To C0.Rows.Count - 1
            Dim Item_ID As Integer = C0.Rows(I).Item("Item_ID")

            Dim C2 As DataTable
            C2 = DC.GetTable("Select Distinct LotStatus_ID From " & Ac_Table & " Inner Join Lot On " & Ac_Table & ".LotID=Lot.LotID Where Item_ID=" & Item_ID, True)
            For II As Integer = 0 To C2.Rows.Count - 1
                Dim LotStatusID As Integer = C2.Rows(II).Item("LotStatus_ID")

                Dim C3() As DataRow
                C3 = Acx.Select("Item_ID=" & Item_ID & " And LotStatus_ID=" & LotStatusID, "Ac_Date,Ac_ID")
                For III As Integer = 0 To C3.Length - 1
                    ' The seed works as in the product version: the other books' total for this
                    ' Item_ID and lot status, plus this row's movement.
                    If III = 0 Then
                        Dim X As Decimal
                        Dim SQLx As String = "Select Isnull(Sum(Ac_IO*Ac_Quantity),0) As L From "
                        If Books.Count = 0 Then
                            X = C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        ElseIf Books.Count = 1 Then
                            SQLx = SQLx & "(Select Ac_IO,Ac_Quantity From " & Books(0) & " Inner Join Lot On Lot.LotID=" & Books(0) & ".LotID Where Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & LotStatusID & ") As X "
                            X = DC.GetRow(SQLx, Nothing)("L") + C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        Else
                            SQLx = SQLx & " ( "
                            Dim SQLx2 As String
                            For IV As Integer = 0 To Books.Count - 1
                                SQLx2 = " Select Ac_IO,Ac_Quantity From " & Books(IV) & " Inner Join Lot On Lot.LotID=" & Books(IV) & ".LotID Where Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & LotStatusID
                                If IV = 0 Then
                                    SQLx = SQLx & SQLx2
                                Else
                                    SQLx = SQLx & " Union All " & SQLx2
                                End If
                            Next
                            SQLx = SQLx & " ) As X "
                            X = DC.GetRow(SQLx, Nothing)("L") + C3(III).Item("Q") * C3(III).Item("Ac_IO")
                        End If
                        If DC.Isnull(C3(III).Item("Ac_Left"), -1) <> X Then
                            DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Left=" & X & " Where Ac_ID=" & C3(III).Item("Ac_ID"))
                            C3(III).Item("Ac_Left") = X
                        End If
                    Else
                        ' The running balance continues from the previous row's Ac_Left, which was
                        ' just refreshed in memory when it changed.
                        Dim X As Decimal = DC.Isnull(C3(III - 1).Item("Ac_Left"), 0) + C3(III).Item("Ac_IO") * C3(III).Item("Q")
                        If DC.Isnull(C3(III).Item("Ac_Left"), -1) <> X Then
                            DC.ExecuteNonQuery("Update " & Ac_Table & " Set Ac_Left=" & X & " Where Ac_ID=" & C3(III).Item("Ac_ID"))
                            C3(III).Item("Ac_Left") = X
                        End If
                    End If
                Next
            Next
        Next
    End Sub

End Class

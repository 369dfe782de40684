' Recomputes the running balance column Ac_Left in ledger tables and looks up warehouse books by
' CF_ID. Re_Calculate_Left_Item and Re_Calculate_Left_PS split one book's rows by lot status. They
' seed each status chain's first row from sums in other books' tables, then build every later row
' from the row before it. Re_Calculate_Left_PS_All_Books merges the tables of every book of one
' type into a single ordered sequence. Update_SO_Ac_Left keeps per-Des_ID running totals in
' dictionaries and sends all changes as one batch, and Update_SO_Ac_Left_All runs it for each
' PS_ID in the table.
Imports DataControl
Partial Public Class Ac_Book

    ''' <summary>
    ''' 重新计算指定商品的A_Left,只处理在哪之后的记录，以后的不处理
    ''' </summary>
    ''' <param name="Item_ID"></param>
    ''' <remarks></remarks>
    Public Sub Re_Calculate_Left_Item(ByVal Item_ID As Integer)
        ' Joins Lot to get each row's LotStatus_ID and aliases Ac_Quantity as Q. The Ac_Date,
        ' Ac_ID order is the order the balance is accumulated in.
        Dim dtLeft As DataTable = DC.GetTable("Select Ac_ID,Ac_Date,Item_ID,Ac_IO,Ac_Quantity As Q,Ac_Left,LotStatus_ID From  " & Me.Ac_Table & " Inner Join Lot On " & Me.Ac_Table & ".LotID=Lot.LotID Where " & Me.Ac_Table & ".Item_ID=" & Item_ID & " Order By Ac_Date, Ac_ID ", True)

        ' Collects the tables of other books of the same Ac_Type whose StartDate is strictly
        ' earlier than this book's. Their totals form the opening balance for this book.
        Dim _BeforeTables As New List(Of String)
        For i = 0 To Me.Bu.Ac_Books.Count - 1
            If Me.Bu.Ac_Books(i).Ac_Type = Me.Ac_Type And Me.Bu.Ac_Books(i).mID <> Me.ID And Me.StartDate > Me.Bu.Ac_Books(i).StartDate Then
                _BeforeTables.Add(Me.Bu.Ac_Books(i).Ac_Table)
            End If
        Next
        ' Each distinct lot status gets its own independent running balance.
        Dim dtStatus As DataTable = DC.GetTable("Select Distinct LotStatus_ID From " & Me.Ac_Table & " Inner Join Lot On " & Me.Ac_Table & ".LotID=Lot.LotID Where Item_ID=" & Item_ID, True)
        For s = 0 To dtStatus.Rows.Count - 1
            Dim StatusID As Integer = dtStatus.Rows(s)("LotStatus_ID")
            ' Picks the rows of one status in date-then-ID order. The previous element of this
            ' array is what the next row's balance is built from.
            Dim _drs() As DataRow = dtLeft.Select("Item_ID=" & Item_ID & " And LotStatus_ID=" & StatusID, "Ac_Date,Ac_ID")
            For k = 0 To _drs.Length - 1
                ' The first row of a status has no predecessor in this table, so its balance is
                ' the earlier books' total plus its own Ac_IO*Q.
                If k = 0 Then
                    Dim NewLeft As Decimal
                    ' ISNULL around the SUM makes the opening total 0 when the earlier tables hold
                    ' no matching rows.
                    Dim _SQL As String = "Select Isnull(Sum(Ac_IO*Ac_Quantity),0) As L From "
                    ' Without earlier books the chain starts from zero. For example, Q=5 and
                    ' Ac_IO=1 give a first balance of 5.
                    If _BeforeTables.Count = 0 Then
                        NewLeft = _drs(k)("Q") * _drs(k)("Ac_IO")
                    ElseIf _BeforeTables.Count = 1 Then
                        _SQL = _SQL & "(Select Ac_IO,Ac_Quantity From " & _BeforeTables(0) & " Inner Join Lot On Lot.LotID=" & _BeforeTables(0) & ".LotID Where Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & StatusID & ") As X "
                        NewLeft = DC.GetRow(_SQL, Nothing)("L") + _drs(k)("Q") * _drs(k)("Ac_IO")
                    Else
                        ' Two or more earlier tables are combined with UNION ALL so duplicate rows
                        ' across tables are all counted. For example, totals of 30 and 12 plus a
                        ' first row of Q=5, Ac_IO=-1 give 37.
                        _SQL = _SQL & " ( "
                        For i = 0 To _BeforeTables.Count - 1
                            Dim T As String = " Select Ac_IO,Ac_Quantity From " & _BeforeTables(i) & " Inner Join Lot On Lot.LotID=" & _BeforeTables(i) & ".LotID Where Item_ID=" & Item_ID & " And Lot.LotStatus_ID=" & StatusID
                            If i = 0 Then
                                _SQL = _SQL & T
                            Else
                                _SQL = _SQL & " Union All " & T
                            End If
                        Next
                        _SQL = _SQL & " ) As X "
                        NewLeft = DC.GetRow(_SQL, Nothing)("L") + _drs(k)("Q") * _drs(k)("Ac_IO")
                    End If
                    ' The database is written only when the computed value differs from the stored
                    ' one. The in-memory row is updated as well because the next iteration reads
                    ' its predecessor from the array, not from the database.
                    If DC.Isnull(_drs(k)("Ac_Left"), -1) <> NewLeft Then
                        DC.ExecuteNonQuery("Update " & Me.Ac_Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & _drs(k)("Ac_ID"))
                        _drs(k)("Ac_Left") = NewLeft
                    End If
                Else
                    ' Later rows chain from the previous row's balance. For example, a previous
                    ' balance of 37 and a row with Ac_IO=1, Q=10 give 47.
                    Dim NewLeft As Decimal = DC.Isnull(_drs(k - 1)("Ac_Left"), 0) + _drs(k)("Ac_IO") * _drs(k)("Q")
                    If DC.Isnull(_drs(k)("Ac_Left"), -1) <> NewLeft Then
                        DC.ExecuteNonQuery("Update " & Me.Ac_Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & _drs(k)("Ac_ID"))
                        _drs(k)("Ac_Left") = NewLeft
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 重新计算指定商品的A_Left,只处理在哪之后的记录，以后的不处理
    ''' </summary>
    ''' <param name="PS_ID"></param>
    ''' <remarks></remarks>
    Public Sub Re_Calculate_Left_PS(ByVal PS_ID As Integer)
        ' Same procedure as the Item version but keyed on PS_ID.
        Dim dtLeft As DataTable = DC.GetTable("Select Ac_ID,Ac_Date,PS_ID,Ac_IO,Ac_Quantity As Q,Ac_Left,LotStatus_ID From  " & Me.Ac_Table & " Inner Join Lot On " & Me.Ac_Table & ".LotID=Lot.LotID Where PS_ID=" & PS_ID & " Order By Ac_Date, Ac_ID", True)

        ' Unlike the Item version, there is no StartDate test here. Every other book of the same
        ' Ac_Type counts toward the opening balance, whether it starts earlier or later.
        Dim _BeforeTables As New List(Of String)
        For i = 0 To Me.Bu.Ac_Books.Count - 1
            If Me.Bu.Ac_Books(i).Ac_Type = Me.Ac_Type And Me.Bu.Ac_Books(i).mID <> Me.ID Then
                _BeforeTables.Add(Me.Bu.Ac_Books(i).Ac_Table)
            End If
        Next
        Dim dtStatus As DataTable = DC.GetTable("Select Distinct LotStatus_ID From " & Me.Ac_Table & " Inner Join Lot On " & Me.Ac_Table & ".LotID=Lot.LotID Where PS_ID=" & PS_ID, True)

        For s = 0 To dtStatus.Rows.Count - 1
            Dim StatusID As Integer = dtStatus.Rows(s)("LotStatus_ID")
            ' One balance chain per lot status, in Ac_Date then Ac_ID order.
            Dim _drs() As DataRow = dtLeft.Select("PS_ID=" & PS_ID & " And LotStatus_ID=" & StatusID, "Ac_Date,Ac_ID")
            For k = 0 To _drs.Length - 1
                ' The opening balance is built exactly as in Re_Calculate_Left_Item, only filtered
                ' on PS_ID.
                If k = 0 Then
                    Dim NewLeft As Decimal
                    Dim _SQL As String = "Select Isnull(Sum(Ac_IO*Ac_Quantity),0) As L From "
                    If _BeforeTables.Count = 0 Then
                        NewLeft = _drs(k)("Q") * _drs(k)("Ac_IO")
                    ElseIf _BeforeTables.Count = 1 Then
                        _SQL = _SQL & "(Select Ac_IO,Ac_Quantity From " & _BeforeTables(0) & " Inner Join Lot On Lot.LotID=" & _BeforeTables(0) & ".LotID Where PS_ID=" & PS_ID & " And Lot.LotStatus_ID=" & StatusID & ") As X "
                        NewLeft = DC.GetRow(_SQL, Nothing)("L") + _drs(k)("Q") * _drs(k)("Ac_IO")
                    Else
                        _SQL = _SQL & " ( "
                        For i = 0 To _BeforeTables.Count - 1
                            Dim T As String = " Select Ac_IO,Ac_Quantity From " & _BeforeTables(i) & " Inner Join Lot On Lot.LotID=" & _BeforeTables(i) & ".LotID Where PS_ID=" & PS_ID & " And Lot.LotStatus_ID=" & StatusID
                            If i = 0 Then
                                _SQL = _SQL & T
                            Else
                                _SQL = _SQL & " Union All " & T
                            End If
                        Next
                        _SQL = _SQL & " ) As X "
                        NewLeft = DC.GetRow(_SQL, Nothing)("L") + _drs(k)("Q") * _drs(k)("Ac_IO")
                    End If
                    ' The in-memory write keeps the chain consistent for the following row.
                    If DC.Isnull(_drs(k)("Ac_Left"), -1) <> NewLeft Then
                        DC.ExecuteNonQuery("Update " & Me.Ac_Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & _drs(k)("Ac_ID"))
                        _drs(k)("Ac_Left") = NewLeft
                    End If
                Else
                    ' Each later row adds its own Ac_IO*Q to the predecessor's Ac_Left.
                    Dim NewLeft As Decimal = DC.Isnull(_drs(k - 1)("Ac_Left"), 0) + _drs(k)("Ac_IO") * _drs(k)("Q")
                    If DC.Isnull(_drs(k)("Ac_Left"), -1) <> NewLeft Then
                        DC.ExecuteNonQuery("Update " & Me.Ac_Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & _drs(k)("Ac_ID"))
                        _drs(k)("Ac_Left") = NewLeft
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Treats all books of type 成品帐 as one continuous ledger for a PS_ID. It rewrites Ac_Left
    ''' across their separate tables in a single chronological pass.
    ''' </summary>
    Public Sub Re_Calculate_Left_PS_All_Books(ByVal PS_ID As Integer)
        Dim PS_String As String = ""
        Dim SQMB_Books As List(Of Ac_Book) = Me.Bu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
        Dim _SQL As String = ""
        For i = 0 To SQMB_Books.Count - 1
            Dim Table As String = SQMB_Books(i).Ac_Table
            ' Each subquery tags its rows with the source table name as a literal. This lets the
            ' update step write back to the table the row came from.
            _SQL = "Select '" & Table & "' As Ac_Table, Ac_ID, Ac_Date, PS_ID, Ac_IO, Ac_Quantity As Q,Ac_Left, LotStatus_ID From  " & Table & " Inner Join Lot On " & Table & ".LotID=Lot.LotID Where PS_ID=" & PS_ID & " " & vbCrLf
            If i = 0 Then
                PS_String = _SQL
            Else
                PS_String = PS_String & " Union All " & _SQL
            End If
        Next
        ' Rows from all tables are interleaved by date, then by Ac_ID.
        Dim dt As DataTable = DC.GetTable("Select * From (" & PS_String & ") As Tables Order By Ac_Date Asc, Ac_ID Asc ", True)
        Dim Good_Status As Integer = LotStatus.正常使用
        ' Rows with status 正常使用 form one chain starting at zero, without per-book opening sums.
        Dim drs() As DataRow = dt.Select("PS_ID=" & PS_ID & " And LotStatus_ID=" & Good_Status, "Ac_Date Asc, Ac_ID Asc")
        Dim OldLeft As Decimal = 0
        For k = 0 To drs.Length - 1
            ' OldLeft carries the balance across rows regardless of which table they came from.
            ' For example, +8 then -3 give 8 and then 5.
            Dim NewLeft As Decimal = OldLeft + drs(k)("Ac_IO") * drs(k)("Q")
            If DC.Isnull(drs(k)("Ac_Left"), 0) <> NewLeft Then
                ' Writes target the row's own book table, taken from the tagged column.
                Dim Table As String = drs(k)("Ac_Table")
                DC.ExecuteNonQuery("Update " & Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & drs(k)("Ac_ID"))
                drs(k)("Ac_Left") = NewLeft
            End If
            OldLeft = NewLeft
        Next

        ' All other statuses share a single combined chain rather than one per status. Within the
        ' same date, higher Ac_IO values are ordered first.
        drs = dt.Select("PS_ID=" & PS_ID & " And LotStatus_ID<>" & Good_Status, "Ac_Date Asc, Ac_IO Desc, Ac_ID Asc")
        ' The second chain restarts from zero and is independent of the 正常使用 total.
        OldLeft = 0
        For k = 0 To drs.Length - 1
            Dim NewLeft As Decimal = OldLeft + drs(k)("Ac_IO") * drs(k)("Q")
            If DC.Isnull(drs(k)("Ac_Left"), 0) <> NewLeft Then
                Dim Table As String = drs(k)("Ac_Table")
                DC.ExecuteNonQuery("Update " & Table & " Set Ac_Left=" & NewLeft & " Where Ac_ID=" & drs(k)("Ac_ID"))
                drs(k)("Ac_Left") = NewLeft
            End If
            OldLeft = NewLeft
        Next
    End Sub

    ''' <summary>
    ''' Joins CF_AW through AWarehouse and Bu_W_Ac to Bu_Ac to find books of Ac_Type 4 in the given
    ''' Bu_ID. Only the first match is built into an Ac_Book; otherwise Nothing is returned.
    ''' </summary>
    Public Shared Function Get_Aw_AcBook_By_CF_ID(ByVal Bu_ID As Integer, ByVal CF_ID As Integer) As Ac_Book
        Dim SQL As String = ""
        SQL = SQL & "Select * from CF_AW inner join AWarehouse on CF_AW.AW_ID = AWarehouse.AW_ID " & vbCrLf
        SQL = SQL & "inner join Bu_W_Ac on Bu_W_Ac.Warehouse_ID = AWarehouse.Warehouse_ID " & vbCrLf
        SQL = SQL & "inner join Bu_Ac on Bu_Ac.Ac_Book_ID = Bu_W_Ac.Ac_Book_ID " & vbCrLf
        SQL = SQL & "where CF_ID=" & CF_ID & " And Ac_Type = 4 and Bu_Ac.Bu_ID=" & Bu_ID & vbCrLf
        Dim dt As DataTable = DC.GetTable(SQL, True)
        If dt.Rows.Count = 0 Then
            Return Nothing
        Else
            Return New Ac_Book(dt.Rows(0))
        End If
    End Function

    ''' <summary>
    ''' Same join as Get_Aw_AcBook_By_CF_ID, but it builds an Ac_Book for every matching row.
    ''' </summary>
    Public Shared Function Get_Aw_AcBooks_By_CF_ID(ByVal Bu_ID As Integer, ByVal CF_ID As Integer) As List(Of Ac_Book)
        Dim SQL As String = ""
        SQL = SQL & "Select * from CF_AW inner join AWarehouse on CF_AW.AW_ID = AWarehouse.AW_ID " & vbCrLf
        SQL = SQL & "inner join Bu_W_Ac on Bu_W_Ac.Warehouse_ID = AWarehouse.Warehouse_ID " & vbCrLf
        SQL = SQL & "inner join Bu_Ac on Bu_Ac.Ac_Book_ID = Bu_W_Ac.Ac_Book_ID " & vbCrLf
        SQL = SQL & "where CF_ID=" & CF_ID & " And Ac_Type = 4 and Bu_Ac.Bu_ID=" & Bu_ID & vbCrLf
        Dim dt As DataTable = DC.GetTable(SQL, True)
        Dim items As New List(Of Ac_Book)
        ' No match yields Nothing rather than an empty list, so callers must check for Nothing
        ' before iterating.
        If dt.Rows.Count = 0 Then
            Return Nothing
        Else
            For i = 0 To dt.Rows.Count - 1
                Dim m As New Ac_Book(dt.Rows(i))
                items.Add(m)
            Next
            Return items
        End If
    End Function


    ''' <summary>
    ''' 修正符合条件的销售单的Ac_Left,在Ac_Book对象中调用
    ''' </summary>
    ''' <param name="PS_ID"></param>
    Public Sub Update_SO_Ac_Left(ByVal PS_ID As Long)
        ' Lots are read from the table named by Bu.Lot_Table rather than a fixed Lot table.
        Dim LotTable As String = Me.Bu.Lot_Table

        ' DQ is the row's Ac_IO*Ac_Quantity. Rows come in date-then-ID order so the running sums
        ' accumulate chronologically.
        Dim _SQL As String = "Select AcX.Ac_ID, LotX.Des_ID, AcX.Ac_IO*AcX.Ac_Quantity As DQ, LotX.LotStatus_ID,AcX.Ac_Left From " & Me.Ac_Table & " As AcX  Inner Join " & LotTable & " As LotX On AcX.LotID=LotX.LotID Where AcX.PS_ID=" & PS_ID & " Order By AcX.Ac_Date Asc, Ac_ID Asc"
        Dim dt As DataTable = DC.GetTable(_SQL, True)
        Dim CMD As String = ""

        ' Four separate running totals are kept, each keyed by Des_ID. A row only adds to the
        ' total for its own status group and Des_ID.
        Dim dicNormal As New Dictionary(Of Integer, Decimal)
        Dim dicInstead As New Dictionary(Of Integer, Decimal)
        Dim dicChance As New Dictionary(Of Integer, Decimal)
        Dim dicBack As New Dictionary(Of Integer, Decimal)

        For i = 0 To dt.Rows.Count - 1
            Dim r As DataRow = dt.Rows(i)
            Dim Ac_ID As Integer = r("Ac_ID")
            Dim Des_ID As Integer = r("Des_ID")
            Dim LotStatus As LotStatus = r("LotStatus_ID")
            Dim DQ As Decimal = r("DQ")
            Dim Ac_Left As Decimal = DC.Isnull(r("Ac_Left"), -1)

            ' 正常使用 rows accumulate in dicNormal. For example, two rows for Des_ID 7 with DQ 10 and
            ' -4 get Ac_Left 10 and 6.
            If LotStatus = LotStatus.正常使用 Then
                Dim PD As Decimal = 0
                If dicNormal.ContainsKey(Des_ID) Then
                    PD = dicNormal(Des_ID)
                End If
                Dim NewPD As Decimal = PD + DQ
                ' Stored values within 0.01 of the computed total are left unchanged, so decimal
                ' rounding does not trigger writes.
                If Math.Abs(Ac_Left - NewPD) > (0.01) Then
                    CMD = CMD & "; Update " & Me.Ac_Table & " Set Ac_Left=" & NewPD & " Where Ac_ID=" & Ac_ID
                End If
                ' The dictionary is updated after every row even when no write is queued, so later
                ' rows for the same Des_ID build on it.
                If dicNormal.ContainsKey(Des_ID) Then
                    dicNormal(Des_ID) = NewPD
                Else
                    dicNormal.Add(Des_ID, NewPD)
                End If
            ElseIf LotStatus = LotStatus.备品备件 Then

                Dim PD As Decimal = 0
                If dicInstead.ContainsKey(Des_ID) Then
                    PD = dicInstead(Des_ID)
                End If
                Dim NewPD As Decimal = PD + DQ
                If Math.Abs(Ac_Left - NewPD) > (0.01) Then
                    CMD = CMD & "; Update " & Me.Ac_Table & " Set Ac_Left=" & NewPD & " Where Ac_ID=" & Ac_ID
                End If
                If dicInstead.ContainsKey(Des_ID) Then
                    dicInstead(Des_ID) = NewPD
                Else
                    dicInstead.Add(Des_ID, NewPD)
                End If
            ElseIf LotStatus <> LotStatus.三包退货 Then
                Dim PD As Decimal = 0
                If dicChance.ContainsKey(Des_ID) Then
                    PD = dicChance(Des_ID)
                End If
                Dim NewPD As Decimal = PD + DQ
                If Math.Abs(Ac_Left - NewPD) > (0.01) Then
                    CMD = CMD & "; Update " & Me.Ac_Table & " Set Ac_Left=" & NewPD & " Where Ac_ID=" & Ac_ID
                End If
                If dicChance.ContainsKey(Des_ID) Then
                    dicChance(Des_ID) = NewPD
                Else
                    dicChance.Add(Des_ID, NewPD)
                End If

            Else
                Dim PD As Decimal = 0
                If dicBack.ContainsKey(Des_ID) Then
                    PD = dicBack(Des_ID)
                End If
                Dim NewPD As Decimal = PD + DQ
                If Math.Abs(Ac_Left - NewPD) > (0.01) Then
                    CMD = CMD & "; Update " & Me.Ac_Table & " Set Ac_Left=" & NewPD & " Where Ac_ID=" & Ac_ID
                End If
                If dicBack.ContainsKey(Des_ID) Then
                    dicBack(Des_ID) = NewPD
                Else
                    dicBack.Add(Des_ID, NewPD)
                End If
            End If
        Next
        ' All queued updates go to the database in one call, and nothing is sent when every row
        ' already matches.
        If CMD <> "" Then
            DC.ExecuteNonQuery(CMD)
        End If
    End Sub
    ''' <summary>
    ''' 对所有的符合条件的销售单进行修正
    ''' </summary>
    ''' <remarks>在Ac_Book对象内调用</remarks>
    Public Sub Update_SO_Ac_Left_All()
        ' Each distinct PS_ID in this book's table is recomputed independently, with one read and
        ' at most one batched write per PS_ID.
        Dim dt As DataTable = DC.GetTable("Select Distinct PS_ID From " & Me.Ac_Table & "", True)
        For i = 0 To dt.Rows.Count - 1
            Dim PS_ID As Long = dt.Rows(i)("PS_ID")
            Me.Update_SO_Ac_Left(PS_ID)
        Next
    End Sub
End Class

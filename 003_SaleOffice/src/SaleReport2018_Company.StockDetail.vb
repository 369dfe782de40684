' Builds per-period detail tables of stock movements for one entity (CF_ID) and one PS_ID, with
' one public function per kind of movement. Each function first picks a list of Ac_Book objects:
' either the period's 代销出库 books from iBu.Get_Ac_Books_byType, or the entity's own books from
' Ac_Book.Get_Aw_AcBooks_By_CF_ID. It then writes one Select per book, filtered by the
' Get_SD()/Get_ED() period, entity, PS_ID and a fixed set of Ac_Title_ID values, and joins the
' Selects with Union All into one statement passed to DC.GetTable. The optional SettleScope adds
' an Exists or Not Exists on ZenleVo_CP(CF_ID, PS_ID), and when no book is found a function
' returns Nothing rather than an empty table.
Imports System.Data.SqlClient
Imports ERP
Imports C1.Win.C1FlexGrid
Imports DataControl

Partial Public Class SaleReport2018_Company
    '''<summary>计算本期本地代销发出。查封账得到代销出库账。</summary>
    Public Function GetDetail_LocalOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        ' The books come from the 代销出库 type for the Get_SD()..Get_ED() period, not from the
        ' entity, so every book of that type is scanned and the entity is narrowed only by the
        ' Ac_Entity filter below.
        Dim LocalOutBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.代销出库, Get_SD(), Get_ED())
        ' With no book there is no Select to union, so Nothing is returned instead of running an
        ' empty statement. Callers must test for Nothing before reading rows.
        If LocalOutBooks.Count = 0 Then Return Nothing
        Dim LocalSql As String = ""
        For i As Integer = 0 To LocalOutBooks.Count - 1
            Dim aBook As Ac_Book = LocalOutBooks(i)
            ' The text from Get_CF_CC(CF_ID) is placed directly before the literal '成品库' column,
            ' so it must be empty or end with a comma for the Select to stay valid. Every branch
            ' of the union gets the same fragment, which keeps the column counts equal.
            Dim strCols As String = " Select " & Get_CF_CC(CF_ID) & "'成品库' As 帐, Ac.Ac_Date As 日期, Ac_Title.Ac_Title As 科目, Ac.Ac_Quantity As 数量, Convert(nvarchar(500),Ac.Ac_Remark) As 备注 "

            ' The period is half-open, with >= on the start and < on the end. An entry dated
            ' exactly Get_ED() is left out, and one dated Get_SD() is kept.
            Dim strSql As String _
            = strCols & " From " & aBook.Ac_Table & " As Ac " & DC.Join("Ac", "Ac_Title", "Ac_Title_ID") _
            & " Where Ac.Ac_Title_ID In (658,657) " _
            & " And Ac.Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac.Ac_Date<" & DC.Date_Y(Get_ED()) _
            & " And Ac.Ac_Entity=" & CF_ID & " And Ac.PS_ID=" & PS_ID
            ' The default scope adds no filter. 未完全结算 keeps rows only when the ZenleVo_CP
            ' subquery returns a row, and 结算 only when it returns none. The two scopes therefore
            ' split the default result between them.
            If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            ' The first book's Select starts the statement and each later one is appended after "
            ' Union All ". For example, three books give S1 Union All S2 Union All S3. All
            ' branches are built by the same code, so their column lists line up.
            If i = 0 Then
                LocalSql = strSql
            Else
                LocalSql &= " Union All " & strSql
            End If
        Next
        ' The whole union is sent in one call with True as the second argument, and the table it
        ' returns is handed to the caller unchanged.
        Return DC.GetTable(LocalSql, True)
    End Function

    ''' <summary>从封帐单中取零售的入库单。</summary>
    Public Function GetDetail_GoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        Dim ReturnSQL As String = ""
        ' These books are looked up by iBu.ID together with CF_ID, so only the entity's own books
        ' are scanned. The method returns Nothing when the lookup gives no list or an empty one.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim ReturnAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            ' Only date and quantity are selected, with no book label, no Get_CF_CC fragment and
            ' no sign change. A row with Ac_Quantity 5 therefore shows 5 whatever its Ac_IO is.
            ReturnSQL = "Select Ac_Date As 日期,"
            ReturnSQL &= " Ac_Quantity As 数量 "
            ReturnSQL &= "  From [" & aBook.Ac_Table & "] "
            ReturnSQL &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            ReturnSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            ' Only titles 801 and 804 are taken. Rows under any other title in these books are
            ' ignored by this method.
            ReturnSQL &= " And Ac_Title_ID In (801,804) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then ReturnSQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then ReturnSQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                ReturnAll = ReturnSQL
            Else
                ' Union All keeps every row, so two entries on the same day with the same
                ' quantity both count, whether they come from one book or two.
                ReturnAll &= " Union All " & vbNewLine & ReturnSQL
            End If
        Next
        Return DC.GetTable(ReturnAll, True)
    End Function

    ''' <summary>
    ''' Reads the same entity books as GetDetail_GoodIn, but for titles 800 and 809, and it adds a
    ''' book label, the title name and the remark. Its quantity is signed by Ac_IO.
    ''' </summary>
    Public Function GetDetail_OtherIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        Dim ReturnSQL As String = ""
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim ReturnAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            ' The book name is a column, so each row shows the book it comes from.
            ReturnSQL = "Select '" & DC.Y(aBook.Name) & "' As 账本, Ac_Date As 日期,"
            ' The quantity is multiplied by Ac_IO, so the sign follows that column: Ac_IO 1 with
            ' Ac_Quantity 4 gives 4, and Ac_IO -1 gives -4. dbo.Get_Title is called per row on
            ' Ac_Title_ID in place of a join.
            ReturnSQL &= " dbo.Get_Title(Ac_Title_ID) As 科目, Ac_IO*Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            ReturnSQL &= "  From [" & aBook.Ac_Table & "] "
            ReturnSQL &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            ReturnSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            ReturnSQL &= " And Ac_Title_ID In (800,809) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then ReturnSQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then ReturnSQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                ReturnAll = ReturnSQL
            Else
                ReturnAll &= " Union All " & vbNewLine & ReturnSQL
            End If
        Next
        Return DC.GetTable(ReturnAll, True)
    End Function

    ''' <summary>仓库退仓。不区分成品、辅料。遇到有的出库账是辅料的。要通过切片表调整。</summary>
    Public Function GetDetail_CF_ReturnToCompany(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        ' Reads the same period 代销出库 books as GetDetail_LocalOut, so both methods scan the same
        ' tables and differ only in title, columns and sign.
        Dim ReturnBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.代销出库, Get_SD(), Get_ED())
        If ReturnBooks.Count = 0 Then Return Nothing
        Dim ReturnSQL As String = ""
        For i As Integer = 0 To ReturnBooks.Count - 1
            Dim aBook As Ac_Book = ReturnBooks(i)
            Dim strCols As String = "Select " & Get_CF_CC(CF_ID)
            ' The quantity is negated after applying Ac_IO. For example, Ac_IO 1 with Ac_Quantity
            ' 6 gives -6, and Ac_IO -1 gives 6, which is the opposite sign to GetDetail_OtherIn.
            strCols &= "Ac_Date As 日期,(-Ac_IO*Ac_Quantity) As 数量, " _
                     & "Convert(nvarchar(500),Ac_Remark) As 备注 "
            ' No other table is joined, so the unqualified column names in the Where clause can
            ' only resolve to the book table aliased as Ac.
            Dim strSql As String _
            = strCols _
            & "From " & aBook.Ac_Table & " As Ac " _
            & " Where Ac_Title_ID In (606) " _
            & " And Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date<" & DC.Date_Y(Get_ED()) _
            & " And Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID
            If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                ReturnSQL = strSql
            Else
                ReturnSQL &= " Union All " & strSql
            End If
        Next
        Return DC.GetTable(ReturnSQL, True)
    End Function

    ''' <summary>饰品退仓。不区分成品、辅料。遇到有的出库账是辅料的。要通过切片表调整。</summary>
    Public Function GetDetail_AW_ReturnToCompany(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        ' The SQL is built exactly as in GetDetail_CF_ReturnToCompany, over the same books,
        ' columns and sign. The only difference is the title filter, 616 instead of 606.
        Dim ReturnBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.代销出库, Get_SD(), Get_ED())
        If ReturnBooks.Count = 0 Then Return Nothing
        Dim ReturnSQL As String = ""
        For i As Integer = 0 To ReturnBooks.Count - 1
            Dim aBook As Ac_Book = ReturnBooks(i)
            Dim strCols As String = "Select " & Get_CF_CC(CF_ID)
            strCols &= "Ac_Date As 日期,(-Ac_IO*Ac_Quantity) As 数量, " _
                     & "Convert(nvarchar(500),Ac_Remark) As 备注 "
            Dim strSql As String _
            = strCols _
            & "From " & aBook.Ac_Table & " As Ac " _
            & " Where Ac_Title_ID In (616) " _
            & " And Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date<" & DC.Date_Y(Get_ED()) _
            & " And Ac_Entity=" & CF_ID & " And PS_ID=" & PS_ID
            If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                ReturnSQL = strSql
            Else
                ReturnSQL &= " Union All " & strSql
            End If
        Next
        Return DC.GetTable(ReturnSQL, True)
    End Function

    ''' <summary>仓库退回饰品商.用出库表。原因：代销的商品不同，有的可退货饰品商，有的不退。</summary>
    Public Function GetDetail_CF_ReturnToAW(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable

        ' Reads the entity's own books rather than the period 代销出库 books, and keeps only title
        ' 820.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim ReturnSQL As String = ""
        Dim ReturnAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            ' The label column is named 帐本 here but 账本 in GetDetail_OtherIn and GetDetail_BackOut.
            ' Code that reads the tables by column name has to use the spelling of the method it
            ' called.
            ReturnSQL = "Select '" & DC.Y(aBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
            ReturnSQL &= " -Ac_IO*Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            ReturnSQL &= "  From [" & aBook.Ac_Table & "] "
            ReturnSQL &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            ReturnSQL &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            ReturnSQL &= " And Ac_Title_ID In (820) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then ReturnSQL &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then ReturnSQL &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                ReturnAll = ReturnSQL
            Else
                ReturnAll &= " Union All " & vbNewLine & ReturnSQL
            End If
        Next
        Return DC.GetTable(ReturnAll, True)

    End Function

    ''' <summary>加工厂销售完结算的成品货由代销出库自动转为成品销售。
    ''' 先找出完全结算的货物，再得发货出库。因为结算完成至少发货A，如果不能完全结算？</summary>
    Public Function GetDetail_NotGoodIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        Dim strSql As String = ""
        ' For the same arguments this builds the same SQL text as GetDetail_CF_ReturnToAW: same
        ' books, same title 820, same columns and same negated quantity. The two results are
        ' therefore identical until one of them is changed.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim strALL As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            strSql = "Select '" & DC.Y(aBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
            strSql &= " -Ac_IO*Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            strSql &= "  From [" & aBook.Ac_Table & "] "
            strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            strSql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            strSql &= " And Ac_Title_ID In (820) "
            '不能完全结算的出库 需要减
            If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                strALL = strSql
            Else
                strALL &= " Union All " & vbNewLine & strSql
            End If
        Next
        Return DC.GetTable(strALL, True)
    End Function

    ''' <summary>
    ''' Two paths. When Is_AW_CF is true, it reads the entity's own books by titles 802, 805 and 821
    ''' and joins them with Union All. Otherwise it reads the period's consignment-out books by titles
    ''' 658 and 657, as GetDetail_LocalOut does, and joins them with Union All too. The first path adds
    ''' 帐本 and 生产基地 columns, so callers cannot count on one column layout.
    ''' </summary>
    Public Function GetDetail_GoodOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable

        Dim SaleOutSql As String = ""
        Dim strSql As String = ""

        ' Each branch returns on its own, so nothing after the If runs. A change to the shared
        ' filters has to be made in both branches.
        If Is_AW_CF(CF_ID) Then
            Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
            If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
            For i As Integer = 0 To aBooks.Count - 1
                Dim aBook As Ac_Book = aBooks(i)
                ' This path adds Sub_Entity_Name as 生产基地 and AcLotNo as 批次. Its rows have two more
                ' leading columns than the other branch.
                strSql = "Select '" & DC.Y(aBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
                strSql &= "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量,Convert(nvarchar(500),Ac_Remark) As 备注 "
                strSql &= "  From [" & aBook.Ac_Table & "] As Ac "
                ' After the join, unqualified names such as Ac_Date, PS_ID and AcLotNo resolve
                ' only while Ac_Title has no column of the same name. If it had one, SQL Server
                ' would reject the statement as ambiguous.
                strSql &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
                strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
                strSql &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
                strSql &= " And Ac.Ac_Title_ID In (802,805,821) "
                If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If i = 0 Then
                    SaleOutSql = strSql
                Else
                    SaleOutSql &= " Union All " & vbNewLine & strSql
                End If
            Next
            Return DC.GetTable(SaleOutSql, True)
        Else
            ' Same books and titles as GetDetail_LocalOut, but here the quantity is
            ' -Ac_IO*Ac_Quantity where that method shows Ac_Quantity unchanged. The same entry can
            ' appear with different signs in the two tables.
            Dim aBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.代销出库, Get_SD(), Get_ED())
            If aBooks.Count = 0 Then Return Nothing
            For i As Integer = 0 To aBooks.Count - 1
                Dim aBook As Ac_Book = aBooks(i)
                strSql = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
                strSql &= "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量,Convert(nvarchar(500),Ac_Remark) As 备注 "
                strSql &= "  From [" & aBook.Ac_Table & "] As Ac "
                strSql &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
                strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
                strSql &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
                strSql &= " And Ac.Ac_Title_ID In (658,657) "
                If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If i = 0 Then
                    SaleOutSql = strSql
                Else
                    ' The earlier fragment and " Union All " each end or begin with a space, so no
                    ' line break is needed between branches.
                    SaleOutSql &= " Union All " & strSql
                End If
            Next
            Return DC.GetTable(SaleOutSql, True)
        End If
    End Function

    ''' <summary> 计算本期成品退货。先查封账得到的退仓出库账。
    ''' 注意包含本地出库在内。编制说明需要。</summary>
    Public Function GetDetail_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        Dim SaleOutBackSql As String = ""
        Dim strSql As String = ""
        ' Reads the entity's own books for title 811 only, and shows Ac_Quantity without any sign
        ' change.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            ' The 账本 label shows the book each row comes from.
            strSql = "Select '" & DC.Y(aBook.Name) & "' As 账本," & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
            strSql &= " Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            strSql &= "  From [" & aBook.Ac_Table & "] "
            ' The From clause has no alias, so the join and the Ac_Entity and Ac_Title_ID filters
            ' are qualified with the book table name itself rather than with Ac.
            strSql &= DC.Join(aBook.Ac_Table, "Ac_Title", "Ac_Title_ID")
            strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            strSql &= " And " & aBook.Ac_Table & ".Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            strSql &= " And " & aBook.Ac_Table & ".Ac_Title_ID In (811) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                SaleOutBackSql = strSql
            Else
                SaleOutBackSql &= vbNewLine & " Union All " & vbNewLine & strSql
            End If
        Next
        Return DC.GetTable(SaleOutBackSql, True)
    End Function

    ''' <summary>
    ''' Like GetDetail_GoodOut, but the Is_AW_CF path also reads title 811 and leaves out the 批次 and
    ''' 备注 columns. Union All keeps equal entries of one day apart, so each one counts.
    ''' </summary>
    Public Function GetDetail_GoodOut_BackOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        ' The starting " " is always overwritten: the method returns early on an empty list, so
        ' the loop runs at least once and i = 0 assigns the first Select.
        Dim SaleOutBackSql As String = " "
        Dim strSql As String
        If Is_AW_CF(CF_ID) Then
            Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
            If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
            For i As Integer = 0 To aBooks.Count - 1
                Dim aBook As Ac_Book = aBooks(i)
                ' This branch selects only book, Get_CF_CC fragment, 生产基地, date, title and
                ' quantity. Its column layout differs from the non-AW branch below, which has 批次
                ' and 备注 but no 帐本 or 生产基地.
                strSql = "Select '" & DC.Y(aBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Sub_Entity_Name As 生产基地,Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
                strSql &= " -Ac.Ac_IO*Ac_Quantity As 数量 "
                strSql &= "  From [" & aBook.Ac_Table & "] As Ac "
                strSql &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
                strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
                strSql &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
                '入账是负
                strSql &= " And Ac.Ac_Title_ID In (802,805,811,821) "
                ' The settle filter is appended after the title list, inside each branch, so every
                ' book in the union is narrowed the same way.
                If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If i = 0 Then
                    SaleOutBackSql = strSql
                Else
                    SaleOutBackSql &= " Union All " & vbNewLine & strSql
                End If
            Next
            Return DC.GetTable(SaleOutBackSql, True)
        Else
            ' The non-AW branch builds exactly the same SQL as the non-AW branch of
            ' GetDetail_GoodOut. Title 811 is added only on the Is_AW_CF path.
            Dim aBooks As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.代销出库, Get_SD(), Get_ED())
            If aBooks.Count = 0 Then Return Nothing
            For i As Integer = 0 To aBooks.Count - 1
                Dim aBook As Ac_Book = aBooks(i)
                strSql = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac_Title.Ac_Title As 科目,"
                strSql &= "AcLotNo As 批次, -Ac.Ac_IO*Ac_Quantity As 数量,Convert(nvarchar(500),Ac_Remark) As 备注 "
                strSql &= "  From [" & aBook.Ac_Table & "] As Ac "
                strSql &= DC.Join("Ac", "Ac_Title", "Ac_Title_ID")
                strSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
                strSql &= " And Ac.Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
                strSql &= " And Ac.Ac_Title_ID In (658,657) "
                If SC = t_Sale_Report.SettleScope.未完全结算 Then strSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If SC = t_Sale_Report.SettleScope.结算 Then strSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
                If i = 0 Then
                    SaleOutBackSql = strSql
                Else
                    SaleOutBackSql &= " Union All " & strSql
                End If
            Next
            Return DC.GetTable(SaleOutBackSql, True)

        End If
    End Function

    ''' <summary>计算本期零售出库。</summary>
    Public Function GetDetail_RetailOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        '考虑客户
        Dim RetailSql As String = ""
        ' Looks up the entity's own books, then matches the entity through the lot rather than
        ' through Ac_Entity.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim RetailAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            ' The book name and the retail customer's name are both columns, so each row shows
            ' its book and the customer it was sold to.
            RetailSql = "Select '" & DC.Y(aBook.Name) & "' As 帐本," & Get_CF_CC(CF_ID) & "Ac_Date As 日期,Ac.Ac_Entity_Name As 零售客户,"
            RetailSql &= " Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            RetailSql &= "  From [" & aBook.Ac_Table & "] As Ac "
            ' Each entry is joined to its lot in iBu.Lot_Table on LotID. Because this is an inner
            ' join, an entry whose LotID has no lot row is dropped.
            RetailSql &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            RetailSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            ' The entity test is on the lot's Des_ID, not on the entry's Ac_Entity, so Ac_Entity
            ' is free to hold the retail customer, whose name is shown as 零售客户. PS_ID is
            ' unqualified and must exist in only one of the two tables.
            RetailSql &= " And L.Des_ID = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            RetailSql &= " And Ac_Title_ID In (810) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then RetailSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then RetailSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                RetailAll = RetailSql
            Else
                RetailAll &= " Union All " & vbNewLine & RetailSql
            End If
        Next
        Return DC.GetTable(RetailAll, True)
    End Function

    ''' <summary>计算本期成品批发(不良)出库。</summary>
    Public Function GetDetail_NGOut(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        Dim NGSql As String = ""
        ' Same book lookup as GetDetail_RetailOut, for title 830, with Ac_Quantity shown
        ' unchanged.
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim NGAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            NGSql = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
            NGSql &= " Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            NGSql &= "  From [" & aBook.Ac_Table & "] "
            NGSql &= DC.Join(aBook.Ac_Table, iBu.Lot_Table, "LotID")
            NGSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            ' Des_ID is read unqualified here, while GetDetail_RetailOut reads the same column
            ' from the lot table as L.Des_ID. The entity is matched through the lot, not through
            ' Ac_Entity.
            NGSql &= " And Des_ID=" & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            NGSql &= " And Ac_Title_ID In (830) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then NGSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then NGSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                NGAll = NGSql
            Else
                NGAll &= " Union All " & vbNewLine & NGSql
            End If
        Next
        Return DC.GetTable(NGAll, True)
    End Function

    ''' <summary>计算本期仓库退货(不良)入库。</summary>
    Public Function GetDetail_WarrantIn(ByVal CF_ID As Integer, ByVal PS_ID As Integer, Optional ByVal SC As t_Sale_Report.SettleScope = t_Sale_Report.SettleScope.结算都考虑) As DataTable
        ' Unlike GetDetail_NGOut, this method matches the entity on Ac_Entity with no lot join,
        ' keeps title 817 only, and shows Ac_Quantity without a sign change.
        Dim NGSql As String = ""
        Dim aBooks As List(Of Ac_Book) = Ac_Book.Get_Aw_AcBooks_By_CF_ID(iBu.ID, CF_ID)
        If aBooks Is Nothing OrElse aBooks.Count = 0 Then Return Nothing
        Dim NGAll As String = ""
        For i As Integer = 0 To aBooks.Count - 1
            Dim aBook As Ac_Book = aBooks(i)
            NGSql = "Select " & Get_CF_CC(CF_ID) & "Ac_Date As 日期,"
            NGSql &= " Ac_Quantity As 数量, Convert(nvarchar(500),Ac_Remark) As 备注 "
            NGSql &= "  From [" & aBook.Ac_Table & "] "
            NGSql &= " Where Ac_Date>=" & DC.Date_Y(Get_SD()) & " And Ac_Date< " & DC.Date_Y(Get_ED()) & ""
            NGSql &= " And Ac_Entity = " & CF_ID & " And PS_ID=" & PS_ID & vbNewLine
            NGSql &= " And Ac_Title_ID In (817) "
            If SC = t_Sale_Report.SettleScope.未完全结算 Then NGSql &= " And Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If SC = t_Sale_Report.SettleScope.结算 Then NGSql &= " And Not Exists (" & ZenleVo_CP(CF_ID, PS_ID) & ")"
            If i = 0 Then
                NGAll = NGSql
            Else
                NGAll &= " Union All " & vbNewLine & NGSql
            End If
        Next
        ' As in the other methods, the result reflects only the books found for iBu.ID and CF_ID.
        ' An entity with no books yields Nothing, not an empty table.
        Return DC.GetTable(NGAll, True)
    End Function

End Class

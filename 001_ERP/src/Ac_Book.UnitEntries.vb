Imports DataControl

Partial Public Class Ac_Book

    ''' <summary>
    ''' Builds and runs a listing of one book kind of business unit iBu, ordered by the caller's
    ''' OrderBy text. With no filter text and a date option of 不限 or -1, only the active book from
    ''' Get_Active_Book is read, capped at 1000 rows. Otherwise each book from Get_Ac_Books_byType
    ''' is read and the parts are joined with Union All. OrderBy is appended after a single space,
    ''' so it must carry its own Order By keyword or be empty. Kinds not listed in the Select Case
    ''' leave SQL empty and give Nothing.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Filter As String, ByVal D As DateOption, ByVal OrderBy As String) As DataTable
        Dim SQL As String = ""
        Select Case BT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                ' The active book is used only by the capped branch, which reads its members at
                ' once, so that branch needs an active book of BT. The other branch replaces Book
                ' from the list before using it.
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
                ''Part Account
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    ' Capped path: one select from one book, with OrderBy placed inside it.
                    SQL = "Select Top 1000 " & Book.Ac_Part_Field() &
                                           Book.Ac_Part_From_Table() &
                                           "Where 1=1 " & _
                                           " And " & Book.Ac_Part_Filter(Filter, False) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                Else
                    Dim M As String
                    ' Each book adds one select with the same filter and date clause. All of them
                    ' come from the same Ac_Part_Field builder, which keeps the column lists
                    ' alike, as Union All needs.
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        M = "Select " & Book.Ac_Part_Field() & Book.Ac_Part_From_Table() & "Where 1=1 " & _
                                          " And " & Book.Ac_Part_Filter(Filter, False) & _
                                          Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        ' The first part starts the text and each later part is joined with Union
                        ' All, which keeps duplicate rows. Books X and Y give "select X Union All
                        ' select Y".
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                End If
                ' Wrapping the combined text in a derived table lets one ORDER BY sort the rows of
                ' all books together. SQL Server needs the alias TempTable for a derived table.
                SQL = "Select * From (" & SQL & ") As TempTable " & OrderBy
            ' Same two paths as the parts case, built with the Ac_Pro_* builders. Here only the
            ' multi-book path is wrapped; the capped path is a single select that already ends
            ' with OrderBy.
            Case Ac_Book_Type.成品帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                ''Product Account
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    SQL = "Select Top 1000 " & Book.Ac_Pro_Field() &
                                           Book.Ac_Pro_From_Table() &
                                           " Where 1=1 " & _
                                           " And " & Book.Ac_Pro_Filter(Filter, False) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                Else
                    Dim M As String
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        M = "Select " & Book.Ac_Pro_Field() &
                        Book.Ac_Pro_From_Table() &
                        " Where 1=1 " & _
                        " And " & Book.Ac_Pro_Filter(Filter, False) & _
                        Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                    SQL = "Select * From (" & SQL & ") As TempTable " & OrderBy
                End If
            Case Ac_Book_Type.在途货物帐
                ' Fixed query with one constant column that ignores Filter, D and OrderBy.
                ' Distinct gives one row when Account_Delivery has rows and none when it is empty.
                SQL = "Select Distinct '无' From Account_Delivery"
            ' These kinds always read every book from Get_Ac_Books_byType, with no 1000-row cap
            ' and no active-book lookup.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ''Sell Account
                Dim Book As Ac_Book
                Dim M As String
                Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT)
                For i As Integer = 0 To BMulti.Count - 1
                    Book = BMulti.Item(i)
                    M = "Select " & Book.Ac_Pro_Field() &
                        Book.Ac_Pro_From_Table() &
                        " Where 1=1 " & _
                        " And " & Book.Ac_Pro_Filter(Filter, False) & _
                        Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                    If SQL = "" Then
                        SQL = M
                    Else
                        SQL &= " Union All " & M
                    End If
                Next
                ' When the unit has no book of this kind, SQL stays empty here and the function
                ' returns Nothing instead of running a query.
                If SQL <> "" Then SQL = "Select * From (" & SQL & ") As TempTable " & OrderBy
        End Select

        If SQL = "" Then
            Return Nothing
        Else
            Return DC.GetTable(SQL, True)
        End If
    End Function
    ''' <summary>
    ''' Lists the entries of every book of business unit B in one table. Each part adds the unit
    ''' name and book name as literal columns, so rows from different books stay apart. With
    ''' Precise, the trimmed filter is split at spaces and the words go to
    ''' DC.SQL_MakeUp_Multi_Filter_Precise over four item columns. Otherwise the whole text goes to
    ''' DC.SQL_MakeUp_Multi_Filter. Returns Nothing when the unit has no Bu_Ac rows.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal B As Bu, ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False) As DataTable
        ' The join with Bu supplies Bu_Name for the literal unit column. CInt(B.ID) writes the
        ' unit ID into the text as a plain number.
        Dim AcBook As DataTable = DC.GetTable("Select * From Bu_AC inner join Bu on Bu_Ac.Bu_ID=Bu.Bu_ID where Bu_Ac.Bu_ID=" & CInt(B.ID), True)

        Dim Table As String = ""

        Dim All As String = ""
        Dim Part As String

        ' 0 is also what an unassigned DateOption variable holds, so such a caller gets 本年.
        If D = 0 Then D = DateOption.本年

        For k As Integer = 0 To AcBook.Rows.Count - 1
            Dim Ac_ID As Integer = AcBook.Rows(k).Item("Ac_Book_ID")
            Table = AcBook.Rows.Item(k).Item("Ac_Table")
            Dim B_Name As String = AcBook.Rows.Item(k).Item("Bu_Name")
            ' The book object comes from ERP_SHB.SHB.GetAc_Book by ID, and its Ac_Table names the
            ' table the select reads. The Bu_Ac row supplies only the display names.
            Dim A As Ac_Book = ERP_SHB.SHB.GetAc_Book(Ac_ID)
            Dim Name As String = AcBook.Rows.Item(k).Item("Name")

            ' Ac_IO decides which quantity column is filled. For Ac_IO=1 and Ac_Quantity=5, the 入库
            ' column gets 5 and 出库 gets Null; for -1 it is the reverse. Any other Ac_IO leaves
            ' both Null, while the label column still shows 入库 because its Case tests only -1.
            ' Ac_Title_ID and IV_ID are taken explicitly from the book table.
            Dim Field As String = " Ac_ID,Ac_Date As 日期,Ac_IO,(Case When Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
            A.Ac_Table & ".Ac_Title_ID,dbo.Get_Title(" & A.Ac_Table & ".Ac_Title_ID) As 科目,Item.Item_ID," & _
                            A.Ac_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item.Item_DrawNo As 图号," & _
                            "(Case when Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Unit As 单位,LotID,Ac_Entity,Ac_Entity_Name As 发生方, Ac_RecordNo As 单据号,Ac_Remark As 备注 "
            ' Single quotes in the unit and book names are doubled before the names go into string
            ' literals. A name A'B becomes 'A''B' and does not end the literal early.
            Part = "Select '" & Replace(B_Name, "'", "''") & "' As 车间, '" & Replace(Name, "'", "''") & "' As 帐," & Field & " From " & A.Ac_Table & "  Inner Join Item On Item.Item_ID=" & A.Ac_Table & ".Item_ID  " & _
                            "Where 1=1 " & Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)

            If Precise = True Then
                ' Split on a single space: "a b" gives two words, and two spaces in a row give an
                ' empty word between them.
                Part = Part & " And " & DC.SQL_MakeUp_Multi_Filter_Precise(New String() {"Item.Item_ID", "Item.Item", "Item.Item_Name", "Item.Item_Spec2"}, Filter.Trim.Split(" "c))
            Else
                Part = Part & " And " & DC.SQL_MakeUp_Multi_Filter("Item.Item,Item.Item_Name,Item.Item_Spec2", "Item.Item_ID", "", Filter.Trim)
            End If

            ' Same joining rule as the other overloads. All parts share one field list, so the
            ' Union All columns line up.
            If All = "" Then
                All = Part
            Else
                All = All & " Union All " & Part
            End If
        Next
        If All = "" Then Return Nothing
        Return DC.GetTable(All, True)
    End Function
    ''' <summary>
    ''' Company-wide form: books of types 1, 2 and 5 of every unit of company C. It uses the same
    ''' columns and literal unit and book names as the Bu overload, so the two results have the same
    ''' shape. Filtering goes through t_Item.SQL_Item_Filter, which receives Precise directly.
    ''' Returns Nothing when the company has no such books.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal C As Company, ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False) As DataTable
        ' In Ac_Book_Type, 1, 2 and 5 are the values of 零部件帐, 成品帐 and 成品寄存客户帐. The join with Bu
        ' supplies each row's unit name.
        Dim AcBook As DataTable = DC.GetTable("Select * From Bu_AC inner join Bu on Bu_Ac.Bu_ID=Bu.Bu_ID  where Ac_Type in (1,2,5) and Bu_Ac.Company_ID=" & C.ID, True)

        Dim Table As String = ""

        Dim All As String = ""
        Dim Part As String

        If D = 0 Then D = DateOption.本年

        For k As Integer = 0 To AcBook.Rows.Count - 1
            Dim Ac_ID As Integer = AcBook.Rows(k).Item("Ac_Book_ID")
            Table = AcBook.Rows.Item(k).Item("Ac_Table")
            Dim B_Name As String = AcBook.Rows.Item(k).Item("Bu_Name")
            Dim A As Ac_Book = ERP_SHB.SHB.GetAc_Book(Ac_ID)
            Dim Name As String = AcBook.Rows.Item(k).Item("Name")

            Dim Field As String = " Ac_ID,Ac_Date As 日期,Ac_IO,(Case When Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
            A.Ac_Table & ".Ac_Title_ID,dbo.Get_Title(" & A.Ac_Table & ".Ac_Title_ID) As 科目,Item.Item_ID," & _
                            A.Ac_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,Item.Item_DrawNo As 图号," & _
                            "(Case when Ac_IO=1 Then Ac_Quantity Else Null end) As 入库,(Case when Ac_IO=-1 Then Ac_Quantity Else Null end) As 出库,Ac_Unit As 单位,LotID,Ac_Entity,Ac_Entity_Name As 发生方, Ac_RecordNo As 单据号,Ac_Remark As 备注 "
            Part = "Select '" & Replace(B_Name, "'", "''") & "' As 车间, '" & Replace(Name, "'", "''") & "' As 帐," & Field & " From " & A.Ac_Table & "  Inner Join Item On Item.Item_ID=" & A.Ac_Table & ".Item_ID  " & _
                            "Where 1=1 " & Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)

            ' The item filter is added after the date clause, so each book's select carries both.
            Part = Part & " And " & t_Item.SQL_Item_Filter(Filter, Precise)
            If All = "" Then
                All = Part
            Else
                All = All & " Union All " & Part
            End If
        Next
        If All = "" Then Return Nothing
        Return DC.GetTable(All, True)
    End Function

    ''' <summary>
    ''' Entries for one ID in unit iBu, with no text filter or ordering. For 零部件帐 the ID is matched
    ''' against IV_ID; for 成品帐 and the two sale kinds it is matched against PS_ID. For the first two
    ''' kinds, an unrestricted date option reads the books from Get_Ac_Books_byType_Active and a
    ''' limited one reads those from Get_Ac_Books_byType. 在途货物帐 gets the fixed query, and unlisted
    ''' kinds give Nothing.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal ID As Int64, ByVal D As DateOption) As DataTable
        Dim SQL As String = ""
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                ' This condition only chooses which book list is read; the date clause is still
                ' built from D for every book.
                If D = DateOption.不限 Or D = -1 Then
                    ''''All the Time
                    Dim M As String
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType_Active(Ac_Book_Type.零部件帐)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        ' ID is an Int64 and goes into the text as digits. The date clause follows
                        ' the number with no separator added here, as it follows every filter in
                        ' this file.
                        M = "Select " & Book.Ac_Part_Field() & Book.Ac_Part_From_Table() & "Where 1=1 And " & Book.Ac_Table & ".IV_ID=" & ID & _
                                          Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                Else
                    Dim M As String
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.零部件帐)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        M = "Select " & Book.Ac_Part_Field() & Book.Ac_Part_From_Table() & "Where 1=1 And " & Book.Ac_Table & ".IV_ID=" & ID & _
                                          Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                End If
                ' The parts case returns here. The other cases fall through to the common empty
                ' check at the end.
                Return DC.GetTable(SQL, True)

            Case Ac_Book_Type.成品帐
                Dim Book As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If D = DateOption.不限 Or D = -1 Then
                    Dim M As String
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType_Active(Ac_Book_Type.成品帐)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        M = "Select " & Book.Ac_Pro_Field() &
                        Book.Ac_Pro_From_Table() &
                        " Where 1=1 " & _
                        "And " & Book.Ac_Table & ".PS_ID=" & ID & _
                        Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                Else
                    Dim M As String
                    Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                    For i As Integer = 0 To BMulti.Count - 1
                        Book = BMulti.Item(i)
                        M = "Select " & Book.Ac_Pro_Field() &
                        Book.Ac_Pro_From_Table() &
                        " Where 1=1 " & _
                        "And " & Book.Ac_Table & ".PS_ID=" & ID & _
                        Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                        If SQL = "" Then
                            SQL = M
                        Else
                            SQL &= " Union All " & M
                        End If
                    Next
                End If

            Case Ac_Book_Type.在途货物帐
                SQL = "Select Distinct '无' From Account_Delivery"
            ' The sale kinds read every book from Get_Ac_Books_byType whatever D is.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ''Sell Account
                Dim B As Ac_Book
                Dim M As String
                Dim BMulti As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT)
                For i As Integer = 0 To BMulti.Count - 1
                    B = BMulti.Item(i)
                    M = "Select " & B.Ac_Pro_Field() &
                        B.Ac_Pro_From_Table() &
                        " Where 1=1 " & _
                        "And " & B.Ac_Table & ".PS_ID=" & ID & _
                        Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                    If SQL = "" Then
                        SQL = M
                    Else
                        SQL &= " Union All " & M
                    End If
                Next
        End Select

        If SQL = "" Then
            Return Nothing
        Else
            Return DC.GetTable(SQL, True)
        End If
    End Function


    ''' <summary>
    ''' Entries of the one book B, chosen by B's own Ac_Type rather than a type argument. Precise is
    ''' handed to the book's filter builders. The 1000-row cap follows the same rule as the
    ''' multi-book overload, and no ordering is applied. Kinds outside the listed cases leave SQL
    ''' empty.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False) As DataTable
        Dim SQL As String = ""
        Select Case B.Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    SQL = "Select Top 1000 " & B.Ac_Part_Field() &
                                           B.Ac_Part_From_Table() &
                                           "Where 1=1 " & _
                                           " And " & B.Ac_Part_Filter(Filter, Precise) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                Else
                    SQL = "Select " & B.Ac_Part_Field() &
                                      B.Ac_Part_From_Table() &
                                      "Where 1=1 " & _
                                      " And " & B.Ac_Part_Filter(Filter, Precise) & _
                                      Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                End If
                ' The parts case returns at once. The others reach the shared GetTable call at the
                ' end.
                Return DC.GetTable(SQL, True)

            Case Ac_Book_Type.成品帐
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    SQL = "Select Top 1000 " & B.Ac_Pro_Field() &
                                           B.Ac_Pro_From_Table() &
                                           " Where 1=1 " & _
                                           " And " & B.Ac_Pro_Filter(Filter, Precise) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                Else
                    SQL = "Select " & B.Ac_Pro_Field() &
                                      B.Ac_Pro_From_Table() &
                                      " Where 1=1 " & _
                                      " And " & B.Ac_Pro_Filter(Filter, Precise) & _
                                      Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
                End If

            Case Ac_Book_Type.在途货物帐
                SQL = "Select Distinct '无' From Account_Delivery "

            ' The two sale kinds use the Ac_Pro_SO_* builders here, unlike the OrderBy overload
            ' below, which uses Ac_Pro_*.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ''Sell Account
                SQL = "Select " & B.Ac_Pro_SO_Field() &
                    B.Ac_Pro_SO_From_Table() &
                    " Where 1=1 " & _
                    " And " & B.Ac_Pro_SO_Filter(Filter, Precise) & _
                    Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#)
        End Select
        Return DC.GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Single-book form with Precise fixed at False. Because there is only one select, OrderBy is
    ''' appended to it directly and no derived-table wrapper is needed. The sale kinds use the plain
    ''' Ac_Pro_* builders.
    ''' </summary>
    Public Shared Function Get_Ac(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal Filter As String, ByVal D As DateOption, ByVal OrderBy As String) As DataTable
        Dim SQL As String = ""
        Select Case B.Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                ''Part Account
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    SQL = "Select Top 1000 " & B.Ac_Part_Field() &
                                           B.Ac_Part_From_Table() &
                                           "Where 1=1 " & _
                                           " And " & B.Ac_Part_Filter(Filter, False) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                Else
                    SQL = "Select " & B.Ac_Part_Field() &
                                      B.Ac_Part_From_Table() &
                                      "Where 1=1 " & _
                                      " And " & B.Ac_Part_Filter(Filter, False) & _
                                      Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                End If
                ' Like the Precise overload, the parts case returns here and the rest fall
                ' through.
                Return DC.GetTable(SQL, True)

            Case Ac_Book_Type.成品帐
                ''Product Account
                If Filter.Trim = "" And (D = DateOption.不限 Or D = -1) Then
                    SQL = "Select Top 1000 " & B.Ac_Pro_Field() &
                                           B.Ac_Pro_From_Table() &
                                           " Where 1=1 " & _
                                           " And " & B.Ac_Pro_Filter(Filter, False) & _
                                           Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                Else
                    SQL = "Select " & B.Ac_Pro_Field() &
                                      B.Ac_Pro_From_Table() &
                                      " Where 1=1 " & _
                                      " And " & B.Ac_Pro_Filter(Filter, False) & _
                                      Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
                End If

            Case Ac_Book_Type.在途货物帐
                SQL = "Select Distinct '无' From Account_Delivery "

            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ''Sell Account
                SQL = "Select " & B.Ac_Pro_Field() &
                    B.Ac_Pro_From_Table() &
                    " Where 1=1 " & _
                    " And " & B.Ac_Pro_Filter(Filter, False) & _
                    Bu.MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " " & OrderBy
        End Select
        Return DC.GetTable(SQL, True)
    End Function

    ''' <summary>
    ''' Priced monthly listing for unit B. All Bu_Ac rows of the unit are loaded, but only books
    ''' whose Ac_Type is 零部件帐 add a select. Each select joins item, sheet and purchase-price data.
    ''' The selects are combined and sorted by date, then Ac_ID. Returns Nothing when the unit has
    ''' no such book.
    ''' </summary>
    Public Shared Function Get_Ac_Part_Month_With_Price(ByVal B As Bu, ByVal Year As Integer, ByVal Month As Integer) As DataTable
        Dim AcBook As DataTable = DC.GetTable("Select * From Bu_AC inner join Bu on Bu_Ac.Bu_ID=Bu.Bu_ID where Bu_Ac.Bu_ID=" & CInt(B.ID), True)

        Dim Table As String = ""
        Dim All As String = ""
        Dim Part As String
        For k As Integer = 0 To AcBook.Rows.Count - 1
            Dim Ac_ID As Integer = AcBook.Rows(k).Item("Ac_Book_ID")
            Table = AcBook.Rows.Item(k).Item("Ac_Table")
            Dim B_Name As String = AcBook.Rows.Item(k).Item("Bu_Name")
            Dim A As Ac_Book = ERP_SHB.SHB.GetAc_Book(Ac_ID)
            Dim Name As String = AcBook.Rows.Item(k).Item("Name")

            ' The Select Case has a single case, so books of any other kind add nothing.
            Select Case A.Ac_Type
                Case Ac_Book_Type.零部件帐
                    ' The inner joins keep only entries whose SID has an Account_Sheet row and
                    ' whose LotID has a Purchase_Value row. A LotID with two price rows yields the
                    ' entry twice. Amount is Ac_Quantity times P_Price whatever Ac_IO is: 4 × 2.5
                    ' gives 10. An OutItem_ID of Null or 0 comes out as Null. Month=3 keeps the
                    ' entries of March of Year.
                    Part = "Select " & A.Ac_Table & ".Ac_ID, " & A.Ac_Table & ".Ac_Date As 日期," & A.Ac_Table & ".Ac_IO,(Case When " & A.Ac_Table & ".Ac_IO=-1 Then '出库' Else '入库' End) as [出/入库]," & _
                           A.Ac_Table & ".Ac_Title_ID,dbo.Get_Title(" & A.Ac_Table & ".Ac_Title_ID) As 科目,Item.Item_ID," & _
                            A.Ac_Table & ".IV_ID,Item.Item As 物料编码,Item.Item_Name As 名称,Item.Item_Spec2 As 规格,DBO.Get_Item_Version(" & A.Ac_Table & ".IV_ID) As 版本,Item.Item_DrawNo As 图号,Item.Item_Material As 材料,Item.Item_Net_Weight As 单件净重,Item.Item_Package_Weight As 单件毛重,dbo.Item_Get_Type(Item.Item_ID) As 物料类型," & _
                            "(Case when " & A.Ac_Table & ".Ac_IO=1 Then " & A.Ac_Table & ".Ac_Quantity Else Null end) As 入库,(Case when " & _
                            A.Ac_Table & ".Ac_IO=-1 Then " & A.Ac_Table & ".Ac_Quantity Else Null end) As 出库,Purchase_Value.P_Price As 单价, " & A.Ac_Table & ".Ac_Quantity*Purchase_Value.P_Price As 金额,Ac_Left As 结存,Ac_Unit As 单位," & A.Ac_Table & ".LotID,dbo.Get_LotNO(" & A.Ac_Table & ".LOTID) As 批次,Ac_Entity,Ac_Entity_Name As 发生方,dbo.Get_LotStatus(" & A.Ac_Table & ".LotID) As 状态, Ac_RecordNo As 单据号, dbo.Get_IV(Account_Sheet.OutIV_ID) As 产成品," & _
                            " (Case When Account_Sheet.OutItem_ID is null Then Null When Account_Sheet.OutItem_ID =0 Then Null Else Account_Sheet.OutItem_ID End) As OutItem_ID," & _
                            "dbo.Get_Warehouse_Person(" & A.Ac_Table & ".SID) As 仓管员,Ac_Remark As 备注," & A.Ac_Table & ".SID  " & _
                            " From " & A.Ac_Table & "  Inner Join Item On Item.Item_ID=" & A.Ac_Table & ".Item_ID  " & _
                            "Inner Join Account_Sheet On Account_Sheet.SID=" & A.Ac_Table & ".SID  " & _
                            "Inner Join Purchase_Value on Purchase_Value.LotID=" & A.Ac_Table & ".LotID  " & _
                            "Where datepart(yyyy,Ac_Date)=" & Year & " And datepart(month,Ac_Date)=" & Month

                    If All = "" Then
                        All = Part
                    Else
                        ' vbCrLf only breaks the text into lines; SQL reads it as whitespace.
                        All &= " Union All " & vbCrLf & Part
                    End If
            End Select
        Next
        If All = "" Then Return Nothing
        ' The outer ORDER BY sorts the rows of all books together. Ac_ID breaks ties between
        ' entries on the same date, and MM is the alias SQL Server needs for the derived table.
        All = " Select * From (" & All & ") As MM Order By 日期,AC_ID"
        Return DC.GetTable(All, True)
    End Function

End Class

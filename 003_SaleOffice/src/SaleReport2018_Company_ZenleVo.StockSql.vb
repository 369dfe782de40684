' Builds SQL text for a company stock and sales report and narrows each quantity to customer and
' product-version pairs whose program carries the ZenleVo flag, using ZenleVo_CP as the shared
' filter. Most builders run one grouped select per account book, chain them with Union All, sum
' again by pair, then inner join or Exists against ZenleVo_CP. SQL_OnWay_V2 and V3 first run
' lookup queries through DC.GetTable to learn which account tables to read. V3 returns a
' multi-statement batch whose temp tables must be created in the same session before its final
' select reads them. All builders depend on state held elsewhere in the class: iBu, Get_SD,
' Get_ED, Ye and SR_Company.
Imports DataControl
Partial Public Class SaleReport2018_Company_ZenleVo

    ''' <summary>
    ''' Returns each distinct (CF_ID, PS_ID) pair that belongs to a program with ZenleVo = 1. A NULL
    ''' flag counts as unflagged. Distinct matters because callers inner join on this set, and a
    ''' repeated pair would multiply their rows.
    ''' </summary>
    Private Function ZenleVo_CP() As String
        Dim S As String
        S = "Select Distinct Cu_PM.CF_ID, PS_Version.PS_ID" _
            & " From Program " _
            & " Inner Join Product On Program.Program_ID=Product.Program_ID " _
            & " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " _
            & " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " _
            & " Where Isnull(Program.ZenleVo,0)=1 "
        Return S
    End Function
    ''' <summary>
    ''' Same query as the parameterless overload, with equality filters on both keys added. Because
    ''' of Distinct it yields at most one row, so callers can use it as a yes-or-no test for one
    ''' pair. The integers are concatenated straight into the text.
    ''' </summary>
    Private Function ZenleVo_CP(CF_ID As Integer, PS_ID As Integer) As String
        Dim S As String
        S = "Select Distinct Cu_PM.CF_ID, PS_Version.PS_ID" _
            & " From Program " _
            & " Inner Join Product On Program.Program_ID=Product.Program_ID " _
            & " Inner Join PS_Version On PS_Version.Product_ID=Product.Product_ID " _
            & " Inner Join Cu_PM on Cu_PM.Program_ID=Program.Program_ID " _
            & " Where Isnull(Program.ZenleVo,0)=1 " _
            & " And Cu_PM.CF_ID=" & CF_ID & " And PS_Version.PS_ID=" & PS_ID
        Return S
    End Function

    ''' <summary>
    ''' Wraps the base company query and keeps only rows whose CF_ID and PS_ID appear in ZenleVo_CP.
    ''' Exists tests for presence without joining, so it never multiplies rows. The inner query must
    ''' expose columns named CF_ID and PS_ID.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim nSQL As String
        nSQL = SR_Company.SQL_Inv_Lm
        Dim Main_SQL As String
        Main_SQL = "Select * From (" & nSQL & ") As S" _
            & " Where  Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Returns per CF_ID, PS_ID and Product_ID the quantity still on its way plus what arrives
    ''' after the report month, minus what leaves after it. It runs two lookup queries right away to
    ''' find account tables. The returned text is a single select with no temp tables and no ZenleVo
    ''' filter.
    ''' </summary>
    Private Function SQL_OnWay_V2(ByVal Y As Integer, ByVal M As Integer) As String

        Dim nAcB As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Internal_Warehouse)
        Dim nSQL_VNow As String = ""

        ' Finds the distinct account tables holding sheet lines of this business unit's open
        ' deliveries, where a NULL Done counts as open. Each row names one table for the union
        ' built below.
        Dim nDTb As DataTable
        '// Vận Chuyển từ Miền Bắc vào Kho Miền Nam 
        nDTb = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                    & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                    & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                    & " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        ' With no open deliveries the else branch leaves VNow as an empty, typed result, so the
        ' final full outer join still has its columns.
        If nDTb.Rows.Count > 0 Then
            Dim SUB_Main_SQL As String = ""
            For i As Integer = 0 To nDTb.Rows.Count - 1
                Dim nTable As String = nDTb.Rows(i)("Ac_Table")
                Dim nSQL1 As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                            & " From Account_Delivery As AD " _
                            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                            & " Inner Join " & nTable & " As Ac On Ac.SID=ADS.SID " _
                            & " Where Isnull(AD.Done,0)=0 " _
                            & " And ADS.Ac_Title_ID In (657,658) " _
                            & " And AD.Bu_ID=" & iBu.ID _
                            & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                ' The first table's select starts the text and each later one is appended with
                ' Union All. Union All keeps duplicate rows, which the outer Sum must add rather
                ' than collapse.
                If i = 0 Then
                    SUB_Main_SQL = nSQL1
                Else
                    SUB_Main_SQL = SUB_Main_SQL & vbCrLf & " Union All " & vbCrLf & nSQL1
                End If
            Next
            ' A second grouping is needed only when several books were unioned, because one book's
            ' select is already grouped by pair and product.
            If nDTb.Rows.Count > 1 Then
                SUB_Main_SQL = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SUB_Main_SQL & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If

            '// Vào Kho
            Dim nSQL_In As String = ""
            ' Receipts into internal-warehouse books that are linked to open deliveries of this
            ' unit. Books whose Ac_Table is empty are skipped, and Ac_Entity is renamed CF_ID so
            ' both sides share a key.
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)
                If Books.Ac_Table <> "" Then
                    Dim nSQL1 As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty" _
                          & " From " & Books.Ac_Table & " As AC " _
                          & " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " _
                          & " Where Isnull(AD.Done,0)=0 " _
                          & " And AD.Bu_ID=" & iBu.ID _
                          & " Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If nSQL_In = "" Then
                        nSQL_In = nSQL1
                    Else
                        nSQL_In = nSQL_In & " Union All " & nSQL1
                    End If
                End If
            Next

            ' OnWayQty is quantity sent out minus quantity received; for example 10 out and 4 in
            ' gives 6, and a pair found only among receipts gives 0 - 4 = -4. The join key is
            ' CF_ID and PS_ID; each output column takes the Delivery_Out value when present,
            ' otherwise the SOIn value.
            nSQL_VNow = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " _
                & "  Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " _
                & " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                & " From (" & SUB_Main_SQL & ") As Delivery_Out " _
                & " Full Outer Join (Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & nSQL_In & ") As BooksIn Group By CF_ID, PS_ID, Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "

        Else
            ' Top 0 returns no rows but fixes the column names that the later joins refer to.
            nSQL_VNow = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty "
        End If

        ' //// After 1 Month
        Dim nDate As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        '// Output
        Dim nDTb_AD As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                    & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                    & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                    & " Where AD.Delivery_Date>='" & nDate & "' " _
                    & " And ADS.Ac_Title_ID In (657,658) " _
                    & " And AD.Bu_ID=" & iBu.ID, True)

        ' nDate, computed just above, is the first day of the month after Y/M; for M = 12 DateAdd
        ' rolls into January of Y + 1. Later movements count from that day inclusive, through the
        ' >= filters.
        Dim SUB_Next_SQL_OutPut As String = ""
        ' Deliveries dated on or after nDate with title 657 or 658, whether or not they are done.
        ' The same union-then-regroup pattern as above produces one row per pair and product.
        If nDTb_AD.Rows.Count > 0 Then
            For i As Integer = 0 To nDTb_AD.Rows.Count - 1
                Dim nTable As String = nDTb_AD.Rows(i)("Ac_Table")
                Dim nSQL1 As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                            & " From Account_Delivery As AD " _
                            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                            & " Inner Join " & nTable & " As Ac On Ac.SID=ADS.SID " _
                            & " Where AD.Delivery_Date>='" & nDate & "' " _
                            & " And ADS.Ac_Title_ID In (657,658) " _
                            & " And AD.Bu_ID=" & iBu.ID _
                            & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If i = 0 Then
                    SUB_Next_SQL_OutPut = nSQL1
                Else
                    SUB_Next_SQL_OutPut = SUB_Next_SQL_OutPut & vbCrLf _
                        & " Union All " & vbCrLf & nSQL1
                End If
            Next
            If nDTb_AD.Rows.Count > 1 Then
                SUB_Next_SQL_OutPut = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SUB_Next_SQL_OutPut & ") As Books" _
                    & " Group By CF_ID, PS_ID , Product_ID"
            End If
        Else
            ' Empty typed fallback so the left join below still binds to SO.Delivery_Qty.
            SUB_Next_SQL_OutPut = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        '// After In (Nhập vào kho TK cũng bao gồm VC Nội)
        Dim SUB_Next_SQL_INPut As String = ""
        ' Receipts with title 801 that carry a positive Delivery_ID and are dated on or after
        ' nDate, one select per internal-warehouse book, combined with Union All.
        For i As Integer = 0 To nAcB.Count - 1
            Dim Books As ERP.Ac_Book = nAcB(i)
            If Books.Ac_Table <> "" Then
                Dim nSql_AII As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty" _
                      & " From " & Books.Ac_Table & " As AC " _
                      & " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0" _
                      & " And AC.Ac_Date>='" & nDate & "' " _
                      & " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If SUB_Next_SQL_INPut = "" Then
                    SUB_Next_SQL_INPut = nSql_AII
                Else
                    SUB_Next_SQL_INPut = SUB_Next_SQL_INPut & " Union All " & nSql_AII
                End If
            End If
        Next

        Dim Main_SQL As String
        ' Qty = OnWayQty + later receipts - later deliveries; for example 6 + 3 - 2 = 7. SO is
        ' left joined on the coalesced key, so pairs with no later delivery keep their value and
        ' subtract Isnull(…, 0) = 0.
        Main_SQL = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID," _
            & " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty" _
            & " From (" & nSQL_VNow & ") As VNow " _
            & " Full Outer Join (Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & SUB_Next_SQL_INPut & ") As AllAfterIn Group By CF_ID, PS_ID, Product_ID) As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " _
            & " Left Join (" & SUB_Next_SQL_OutPut & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "

        Return Main_SQL
    End Function

    ''' <summary>
    ''' Computes the same quantity as SQL_OnWay_V2 but materializes the on-way part and the later
    ''' receipts into temp tables and limits the result to ZenleVo pairs. The caller must execute
    ''' the whole returned batch as one command.
    ''' </summary>
    Private Function SQL_OnWay_V3(ByVal Y As Integer, ByVal M As Integer) As String

        Dim nAcB As List(Of ERP.Ac_Book) = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Internal_Warehouse)
        Dim nSQL_VNow As String = ""

        Dim nDTb As DataTable
        '// Vận Chuyển từ Miền Bắc vào Kho Miền Nam 
        nDTb = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                    & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                    & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                    & " Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        If nDTb.Rows.Count > 0 Then
            Dim SUB_Main_SQL As String = ""
            For i As Integer = 0 To nDTb.Rows.Count - 1
                Dim nTable As String = nDTb.Rows(i)("Ac_Table")
                Dim nSQL1 As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                            & " From Account_Delivery As AD " _
                            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                            & " Inner Join " & nTable & " As Ac On Ac.SID=ADS.SID " _
                            & " Where Isnull(AD.Done,0)=0 " _
                            & " And ADS.Ac_Title_ID In (657,658) " _
                            & " And AD.Bu_ID=" & iBu.ID _
                            & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If i = 0 Then
                    SUB_Main_SQL = nSQL1
                Else
                    SUB_Main_SQL = SUB_Main_SQL & vbCrLf & " Union All " & vbCrLf & nSQL1
                End If
            Next
            If nDTb.Rows.Count > 1 Then
                SUB_Main_SQL = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SUB_Main_SQL & ") As Books Group By CF_ID, PS_ID,Product_ID "
            End If

            '// Vào Kho
            Dim nSQL_In As String = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)
                If Books.Ac_Table <> "" Then
                    Dim nSQL1 As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty" _
                          & " From " & Books.Ac_Table & " As AC " _
                          & " Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID " _
                          & " Where Isnull(AD.Done,0)=0 " _
                          & " And AD.Bu_ID=" & iBu.ID _
                          & " Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If nSQL_In = "" Then
                        nSQL_In = nSQL1
                    Else
                        nSQL_In = nSQL_In & " Union All " & nSQL1
                    End If
                End If
            Next

            nSQL_VNow = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " _
                & "  Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " _
                & " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty " _
                & " Into #NowX " _
                & " From (" & SUB_Main_SQL & ") As Delivery_Out " _
                & " Full Outer Join (Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & nSQL_In & ") As BooksIn Group By CF_ID, PS_ID, Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "

        Else
            ' The empty case still selects Into #NowX, so the table exists for the final select
            ' even when no delivery is open.
            nSQL_VNow = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty Into #NowX "
        End If

        ' //// After 1 Month
        Dim nDate As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        '// Output
        Dim nDTb_AD As DataTable = DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table From Account_Delivery As AD " _
                    & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                    & " Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID " _
                    & " Where AD.Delivery_Date>='" & nDate & "' " _
                    & " And ADS.Ac_Title_ID In (657,658) " _
                    & " And AD.Bu_ID=" & iBu.ID, True)

        Dim SUB_Next_SQL_OutPut As String = ""
        If nDTb_AD.Rows.Count > 0 Then
            For i As Integer = 0 To nDTb_AD.Rows.Count - 1
                Dim nTable As String = nDTb_AD.Rows(i)("Ac_Table")
                Dim nSQL1 As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty" _
                            & " From Account_Delivery As AD " _
                            & " Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID " _
                            & " Inner Join " & nTable & " As Ac On Ac.SID=ADS.SID " _
                            & " Where AD.Delivery_Date>='" & nDate & "' " _
                            & " And ADS.Ac_Title_ID In (657,658) " _
                            & " And AD.Bu_ID=" & iBu.ID _
                            & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "
                If i = 0 Then
                    SUB_Next_SQL_OutPut = nSQL1
                Else
                    SUB_Next_SQL_OutPut = SUB_Next_SQL_OutPut & vbCrLf _
                        & " Union All " & vbCrLf & nSQL1
                End If
            Next
            If nDTb_AD.Rows.Count > 1 Then
                SUB_Next_SQL_OutPut = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SUB_Next_SQL_OutPut & ") As Books" _
                    & " Group By CF_ID, PS_ID , Product_ID"
            End If
        Else
            SUB_Next_SQL_OutPut = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        '// After In (Nhập vào kho TK cũng bao gồm VC Nội)
        Dim SUB_Next_SQL_INPut As String = ""
        For i As Integer = 0 To nAcB.Count - 1
            Dim Books As ERP.Ac_Book = nAcB(i)
            If Books.Ac_Table <> "" Then
                Dim nSql_AII As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty" _
                      & " From " & Books.Ac_Table & " As AC " _
                      & " Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0" _
                      & " And AC.Ac_Date>='" & nDate & "' " _
                      & " Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If SUB_Next_SQL_INPut = "" Then
                    SUB_Next_SQL_INPut = nSql_AII
                Else
                    SUB_Next_SQL_INPut = SUB_Next_SQL_INPut & " Union All " & nSql_AII
                End If
            End If
        Next


        Dim nSQL_Output_In As String = ""
        ' The text returned by DC.GetTempTable for the same name is placed ahead of the Select
        ' Into that creates #OW_AfterIn.
        nSQL_Output_In = DataControl.DC.GetTempTable("#OW_AfterIn")
        nSQL_Output_In = nSQL_Output_In & " Select CF_ID,PS_ID,Product_ID,Sum(In_Qty) As In_Qty Into #OW_AfterIn From (" & SUB_Next_SQL_INPut & ") As AllAfterIn Group By CF_ID,PS_ID,Product_ID; "

        Dim Main_SQL As String
        Dim Sub_SQL As String
        ' Dropping #NowX first lets the batch run again in a session that still holds the table;
        ' Select Into fails if the target already exists.
        Sub_SQL = "if Object_ID('tempdb..#NowX') is not null drop table #NowX; " & vbCrLf
        ' Order matters: drop, create #NowX, create #OW_AfterIn, then the final select, which
        ' reads both tables.
        Sub_SQL = Sub_SQL & nSQL_VNow & ";" & vbCrLf
        Sub_SQL = Sub_SQL & nSQL_Output_In

        ' The inner join on ZenleVo_CP limits the result to flagged pairs. It uses the same Isnull
        ' key as the full outer join, so rows that exist only on one side are still matched.
        Main_SQL = Sub_SQL _
            & "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID," _
            & " Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty" _
            & " From " _
            & " #NowX As VNow " _
            & " Full Outer Join #OW_AfterIn As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID " _
            & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=Isnull(VNow.CF_ID,AI.CF_ID) And R.PS_ID= Isnull(VNow.PS_ID,AI.PS_ID) " _
            & " Left Join (" & SUB_Next_SQL_OutPut & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "

        Return Main_SQL
    End Function

    ''' <summary>
    ''' Same ZenleVo filter as SQL_Inv_Lm, applied to the company inventory query.
    ''' </summary>
    Private Function SQL_Inv() As String
        Dim nSQL As String
        nSQL = SR_Company.SQL_Inv
        Dim Main_SQL As String
        Main_SQL = "Select * From (" & nSQL & ") As S" _
            & " Where  Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Sums title 657 and 658 quantities per Ac_Entity and PS_ID from Get_SD up to but not
    ''' including Get_ED, for each transfer book valid in the period. The outer select regroups the
    ''' union and inner joins ZenleVo_CP; since that set is distinct, each row matches at most once.
    ''' With no books an empty typed query is returned.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim SubSQL As String
            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " _
                    & " And Ac_Date>='" & Me.Get_SD & "'" _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID "

                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=XX.CF_ID And R.PS_ID=XX.PS_ID" _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            ' The built query is returned here, so Main_SQL is used only by the no-book branch.
            Return SubSQL
        End If
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Accumulates from January 1 of Ye up to Get_ED over titles 657, 658, 606 and 616, signed by
    ''' Ac_IO. A line with Ac_IO = -1 and quantity 5 adds 5, one with Ac_IO = 1 and quantity 2
    ''' subtracts 2, giving 3.
    ''' </summary>
    Private Function SQL_Local_Out_Accu() As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Ac_SD As New Date(Me.Ye, 1, 1)
            Dim SubSQL As String

            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, -Sum(Ac_IO*Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 658 & "," & 657 _
                    & "," & 606 & "," & 616 & ") " _
                    & " And Ac_Date>=" & DC.Date_Y(Ac_SD) _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID "

                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=XX.CF_ID And R.PS_ID=XX.PS_ID" _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            Return SubSQL
        End If
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Like SQL_Local_Out_Accu, but with a second upper bound from Get_AW_CF_Date(CF_ID). Both
    ''' bounds apply, so the effective end is the earlier of the two dates. CF_ID sets only that
    ''' date; rows for every Ac_Entity are returned.
    ''' </summary>
    Private Function SQL_Local_Out_Accu_Before_AW_Start(ByVal CF_ID As Integer) As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Ac_SD As New Date(Me.Ye, 1, 1)
            Dim Ac_ED_AW As Date = Get_AW_CF_Date(CF_ID)
            Dim SubSQL As String

            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 658 & "," & 657 _
                    & "," & 606 & "," & 616 & ") " _
                    & " And Ac_Date>=" & DC.Date_Y(Ac_SD) _
                    & " And Ac_Date<" & DC.Date_Y(Ac_ED_AW) _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID "
                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=XX.CF_ID And R.PS_ID=XX.PS_ID" _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            Return SubSQL
        End If
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Period total for title 606 alone, with the same Ac_IO sign rule as the accumulated queries
    ''' and the same ZenleVo join.
    ''' </summary>
    Private Function SQL_Local_CF_Return() As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim SubSQL As String
            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 606 & ") " _
                    & " And Ac_Date>='" & Me.Get_SD & "'" _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID "

                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=XX.CF_ID And R.PS_ID=XX.PS_ID" _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            Return SubSQL
        End If
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Title 606 from January 1 of Ye up to the earlier of the CF_ID's AW date and Get_ED. Having
    ''' restricts the grouped rows to that CF_ID, so the result holds only its PS_ID totals.
    ''' </summary>
    Private Function SQL_Local_CF_Return_Accu(ByVal CF_ID As Integer) As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Ac_SD As Date = New Date(Me.Ye, 1, 1)
            Dim Ac_ED_AW As Date = Get_AW_CF_Date(CF_ID)

            Dim SubSQL As String
            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 606 & ") " _
                    & " And Ac_Date>=" & DC.Date_Y(Ac_SD) _
                    & " And Ac_Date< " & DC.Date_Y(Ac_ED_AW) _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID " _
                    & " Having Ac_Entity=" & CF_ID

                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(XX.Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.CF_ID=XX.CF_ID And R.PS_ID=XX.PS_ID " _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            Return SubSQL
        End If
        Return Main_SQL
    End Function

    ''' <summary>
    ''' Period total for title 616 with the Ac_IO sign rule. The join lists PS_ID before CF_ID,
    ''' which matches the same pairs as the other builders.
    ''' </summary>
    Private Function SQL_Local_AW_Return() As String
        Dim Main_SQL As String
        Dim nAcB As List(Of ERP.Ac_Book)
        nAcB = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Pay_Tranfer, Me.Get_SD, Me.Get_ED)
        If nAcB.Count = 0 Then
            Main_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim SubSQL As String
            SubSQL = ""
            For i As Integer = 0 To nAcB.Count - 1
                Dim Books As ERP.Ac_Book = nAcB(i)

                Dim nSql1 As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty" _
                    & " From " & Books.Ac_Table & " As Ac " _
                    & " Where Ac_Title_ID In (" & 616 & ") " _
                    & " And Ac_Date>='" & Me.Get_SD & "'" _
                    & " And Ac_Date<" & DC.Date_Y(Me.Get_ED) _
                    & " Group By Ac_Entity, PS_ID "

                If i = 0 Then
                    SubSQL = nSql1
                Else
                    SubSQL = SubSQL & " Union All " & nSql1
                End If

            Next
            If nAcB.Count > 0 Then
                SubSQL = "Select XX.CF_ID, XX.PS_ID, Sum(Qty) As Qty From (" & SubSQL & ") As XX " _
                    & " Inner Join (" & ZenleVo_CP() & ") As R On R.PS_ID=XX.PS_ID And R.CF_ID=XX.CF_ID" _
                    & " Group By XX.CF_ID, XX.PS_ID "
            End If
            Return SubSQL
        End If
        Return Main_SQL
    End Function

End Class

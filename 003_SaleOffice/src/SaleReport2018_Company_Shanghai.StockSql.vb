' Builds the SQL text behind a company stock and sales report, and every query ends with a Not
' Exists filter that drops CF_ID/PS_ID pairs returned by ZenleVo_CP(). All builders read the
' class's iBu unit, and most also read Ye and the Get_SD()/Get_ED() window. The two on-way
' builders take what is in transit on undone deliveries (delivered minus received) and wind it
' back to the end of month M using movements dated from the next month on. The local-out and
' return builders sum rows of each SO-type book by title IDs and dates, union the books, then
' regroup. SQL_OnWay_V3 and SQL_In_Out return multi-statement batches whose final Select reads #
' temp tables created earlier in the same text.
Partial Public Class SaleReport2018_Company_Shanghai

    ''' <summary>
    ''' This is the shared query, minus every row whose CF_ID/PS_ID pair is in the ZenleVo_CP() list.
    ''' The same Not Exists filter closes each query in this class.
    ''' </summary>
    Private Function SQL_Inv_Lm() As String
        Dim SQL As String = SR_Company.SQL_Inv_Lm()
        ' Rows of S with a null CF_ID or PS_ID can never equal an R row, so they are always kept;
        ' R must expose CF_ID and PS_ID columns.
        Return "Select * From (" & SQL & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
    End Function

    ' In_Own: 注意： 再入库这时算在途，不算入库
    Private Function SQL_OnWay_V2(Y As Integer, M As Integer) As String
        '【2016-11-23】发货单没有完全对款， 这时候出现瑞安没有库存，去安达带走一半货物等对款后带走另一半，再出一个发货单，就导致 进销存里，每个月对账数字错乱。 12月份盘点发现库存不对。 
        '    发货单过到账上的货，只要没有走 CF运送代写的 C++ 的销售单转单据的过程  
        Dim BBs As List(Of ERP.Ac_Book)
        ' The Out-type books are scanned twice below for receipts: once for those tied to undone
        ' deliveries, and once for those dated after month M.
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Out)
        '还没有转单据的发货出库
        Dim SQL_Delivery_Out As String = ""
        ' Lists each distinct book table that holds sheet lines of this unit's undone deliveries
        ' (Done null or 0); every table gets its own branch in the union built next.
        Dim DT_Out_Books As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " &
                                                                "From Account_Delivery As AD  " &
                                                                "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                                                "Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID  " &
                                                                "Where Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)
        ' With no undone delivery nothing is in transit, so the Else branch returns an empty set
        ' with the same four columns, keeping the outer joins at the end valid.
        If DT_Out_Books.Rows.Count > 0 Then
            Dim SQL_Delivery_Out_Each As String = ""
            Dim Ac_Table As String
            For MXX = 0 To DT_Out_Books.Rows.Count - 1
                Ac_Table = DT_Out_Books.Rows(MXX)("Ac_Table")

                ' Titles 657 and 658 are the delivered lines; quantities are keyed by the sheet's
                ' CF_ID and the book row's PS_ID and Product_ID.
                Dim Vx As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty " &
                                    "From Account_Delivery As AD  " &
                                    "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                    "Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID  " &
                                    "Where Isnull(AD.Done,0)=0  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID & " Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "

                If MXX = 0 Then
                    SQL_Delivery_Out_Each = Vx
                Else
                    SQL_Delivery_Out_Each &= vbCrLf & " Union All " & vbCrLf & Vx
                End If

            Next
            ' The same key can come from two books, so when there is more than one branch the
            ' union is summed again; a single branch is already grouped.
            If DT_Out_Books.Rows.Count > 1 Then SQL_Delivery_Out_Each = "Select CF_ID, PS_ID,Product_ID, Sum(Delivery_Qty) As Delivery_Qty From (" & SQL_Delivery_Out_Each & ") As Books Group By CF_ID, PS_ID,Product_ID "

            '发货单的SO的入库
            Dim In_Sis As String = ""
            ' Receipts in every Out book that point at an undone delivery of this unit, with
            ' Ac_Entity used as CF_ID; a book with an empty Ac_Table adds no branch.
            For MX = 0 To BBs.Count - 1
                Dim T_Book As ERP.Ac_Book
                T_Book = BBs(MX)

                If Not T_Book.Ac_Table = "" Then
                    Dim Vx As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,Ac.Product_ID, Sum(Ac_Quantity) As In_Qty " &
                                        "From " & T_Book.Ac_Table & " As AC  " &
                                        "Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID  " &
                                        "Where Isnull(AD.Done,0)=0  And AD.Bu_ID=" & iBu.ID & " " &
                                        "Group By Ac.Ac_Entity, Ac.PS_ID,Ac.Product_ID "
                    If In_Sis = "" Then
                        In_Sis = Vx
                    Else
                        In_Sis &= " Union All " & Vx
                    End If
                End If
            Next
            ' A Top 0 set with matching column names stands in when no book has a table, so the
            ' join below still compiles.
            If In_Sis = "" Then In_Sis = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "
            ' On-way quantity is delivered minus received per key, and the Full Outer Join keeps
            ' keys found on only one side: 10 delivered with 4 received gives 6, while 3 received
            ' with no delivery gives -3. The join matches on CF_ID and PS_ID.
            SQL_OnWay_V2 = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID,  " &
                            " Isnull(Delivery_Out.Product_ID,SOIn.Product_ID) As Product_ID, " &
                            " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty  " &
                            "From (" & SQL_Delivery_Out_Each & ") As Delivery_Out  " &
                            "Full Outer Join (Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & In_Sis & ") As BooksIn Group By CF_ID, PS_ID, Product_ID) As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "
        Else
            SQL_OnWay_V2 = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As OnWayQty "
        End If


        ' DMY1 is the first day of the month after Y/M; M = 12 rolls into January of Y+1 through
        ' DateAdd, so every filter below counts movements from the next month onward.
        Dim DMY1 As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        ' Second lookup, reusing DT_Out_Books: books that hold 657/658 lines of this unit's
        ' deliveries dated on or after DMY1, whatever their Done flag.
        DT_Out_Books = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " &
                                               "From Account_Delivery As AD  " &
                                               "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                               "Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID  " &
                                               "Where AD.Delivery_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID, True)
        SQL_Delivery_Out = ""
        If DT_Out_Books.Rows.Count > 0 Then
            Dim Ac_Table As String
            For MXX = 0 To DT_Out_Books.Rows.Count - 1
                Ac_Table = DT_Out_Books.Rows(MXX)("Ac_Table")
                Dim Vx As String = "Select ADS.CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As Delivery_Qty " &
                                    "From Account_Delivery As AD  " &
                                    "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                    "Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID  " &
                                    "Where AD.Delivery_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID & " " &
                                    "Group By ADS.CF_ID, Ac.PS_ID, Ac.Product_ID "

                If MXX = 0 Then
                    SQL_Delivery_Out = Vx
                Else
                    SQL_Delivery_Out &= vbCrLf & " Union All " & vbCrLf & Vx
                End If

            Next

            ' The union is regrouped only when several books contributed.
            If DT_Out_Books.Rows.Count > 1 Then
                SQL_Delivery_Out = "Select CF_ID, PS_ID, Product_ID, Sum(Delivery_Qty) As Delivery_Qty " &
                                    "From (" & SQL_Delivery_Out & ") As Books " &
                                    "Group By CF_ID, PS_ID , Product_ID"
            End If

        Else
            ' An empty set with the Delivery_Qty column keeps the Left Join below valid.
            SQL_Delivery_Out = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As Delivery_Qty "
        End If

        '发货单的SO的入库
        Dim SQL_In_Sis As String = ""
        For MX = 0 To BBs.Count - 1
            Dim T_Book As ERP.Ac_Book
            T_Book = BBs(MX)

            If Not T_Book.Ac_Table = "" Then
                ' Title 801 rows that carry a delivery link and are dated on or after DMY1. The
                ' only limits are title, delivery link and date, because no Account_Delivery row
                ' is read here.
                Dim Vx As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Ac.Product_ID, Sum(Ac_Quantity) As In_Qty " &
                                    "From " & T_Book.Ac_Table & " As AC  " &
                                    "Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  " &
                                    "Group By Ac.Ac_Entity, Ac.PS_ID, Ac.Product_ID "
                If SQL_In_Sis = "" Then
                    SQL_In_Sis = Vx
                Else
                    SQL_In_Sis &= " Union All " & Vx
                End If
            End If
        Next
        If SQL_In_Sis = "" Then SQL_In_Sis = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Product_ID, 0 As In_Qty "

        ' This must run after SQL_OnWay_V2 already holds the on-way query, which it embeds as
        ' VNow. Qty = on-way now + later receipts - later deliveries: 6 on the way, 4 received and
        ' 5 delivered since DMY1 gives 6+4-5 = 5. SO is left-joined on the merged keys, so a key
        ' found only in later deliveries adds no row.
        SQL_OnWay_V2 = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, " &
                        "Isnull(VNow.Product_ID,AI.Product_ID) As Product_ID, " &
                        "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " &
                        "From (" & SQL_OnWay_V2 & ") As VNow  " &
                        "Full Outer Join (Select CF_ID, PS_ID, Product_ID, Sum(In_Qty) As In_Qty From (" & SQL_In_Sis & ") As AllAfterIn Group By CF_ID, PS_ID, Product_ID) As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID  " &
                        "Left Join (" & SQL_Delivery_Out & ") As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "

    End Function

    '临时表：按CF和PS聚合，不按Lot
    Private Function SQL_OnWay_V3(Y As Integer, M As Integer) As String
        '【2016-11-23】发货单没有完全对款， 这时候出现瑞安没有库存，去安达带走一半货物等对款后带走另一半，再出一个发货单，就导致 进销存里，每个月对账数字错乱。 12月份盘点发现库存不对。 
        '    发货单过到账上的货，只要没有走 CF运送代写的 C++ 的销售单转单据的过程  
        Dim SQL_Table As String = ""
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Out)


        '还没有转单据的发货出库
        Dim SQL_NowX As String = ""
        Dim SQL_Delivery_Out As String = ""
        Dim SQL_Delivery_Out_Each As String = ""
        Dim In_Sis_In_Not_Out As String = ""
        ' Same lookup as in SQL_OnWay_V2, but limited to book tables whose Bu_Ac.Ac_Type is 2.
        Dim DT_Out_Books As DataTable = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " &
                                                                "From Account_Delivery As AD  " &
                                                                "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                                                "Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID  " &
                                                                "Where Bu_Ac.Ac_Type=2 And Isnull(AD.Done,0)=0 And AD.Bu_ID=" & iBu.ID, True)

        ' SQL_Table collects the GetTempTable text for each # table this batch creates. It leads
        ' the final script, so it runs before every Select Into no matter in what order the pieces
        ' are built.
        SQL_Table = SQL_Table & DataControl.DC.GetTempTable("#DNot_Out")
        If DT_Out_Books.Rows.Count > 0 Then
            SQL_Delivery_Out_Each = ""
            Dim Ac_Table As String
            For MXX = 0 To DT_Out_Books.Rows.Count - 1
                Ac_Table = DT_Out_Books.Rows(MXX)("Ac_Table")
                ' V3 keys only by CF_ID and PS_ID; Product_ID is dropped from every stage.
                Dim Vx As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty " &
                                    "From Account_Delivery As AD  " &
                                    "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                    "Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID  " &
                                    "Where Isnull(AD.Done,0)=0  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID & " " &
                                    "Group By ADS.CF_ID, Ac.PS_ID "

                If MXX = 0 Then
                    SQL_Delivery_Out_Each = Vx
                Else
                    SQL_Delivery_Out_Each &= vbCrLf & " Union All " & vbCrLf & Vx
                End If

            Next

            ' This test always holds inside the branch, so even a single book's query is wrapped
            ' into the Select Into that creates #DNot_Out.
            If DT_Out_Books.Rows.Count > 0 Then
                SQL_Delivery_Out_Each = "Select CF_ID, PS_ID, Sum(Delivery_Qty) As Delivery_Qty Into #DNot_Out " &
                                        "From (" & SQL_Delivery_Out_Each & ") As Books Group By CF_ID, PS_ID "
            End If

            '发货单的SO的入库
            SQL_Table = SQL_Table & DataControl.DC.GetTempTable("#DNot_In")
            In_Sis_In_Not_Out = ""
            For MX = 0 To BBs.Count - 1
                Dim T_Book As ERP.Ac_Book
                T_Book = BBs(MX)

                ' Books without a table add no branch; when none has one, the Top 0 line below
                ' gives #DNot_In its columns.
                If Not T_Book.Ac_Table = "" Then
                    Dim Vx As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As In_Qty " &
                                        "From " & T_Book.Ac_Table & " As AC  " &
                                        "Inner Join Account_Delivery As AD On Ac.Delivery_ID=AD.Delivery_ID  " &
                                        "Where Isnull(AD.Done,0)=0  And AD.Bu_ID=" & iBu.ID & " " &
                                        "Group By Ac.Ac_Entity, Ac.PS_ID "
                    If In_Sis_In_Not_Out = "" Then
                        In_Sis_In_Not_Out = Vx
                    Else
                        In_Sis_In_Not_Out &= " Union All " & Vx
                    End If
                End If
            Next
            If In_Sis_In_Not_Out = "" Then In_Sis_In_Not_Out = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty "

            ' Always wrapped into #DNot_In, so the Full Outer Join in SQL_NowX can rely on it
            ' being there.
            In_Sis_In_Not_Out = "Select CF_ID, PS_ID, Sum(In_Qty) As In_Qty Into #DNot_In " &
                                "From (" & In_Sis_In_Not_Out & ") As Books Group By CF_ID, PS_ID "


            '发货单的 Incoming  On Way
            SQL_NowX = "Select Isnull(Delivery_Out.CF_ID,SOIn.CF_ID) As CF_ID, Isnull(Delivery_Out.PS_ID,SOIn.PS_ID) As PS_ID, " &
                            " Isnull(Delivery_Out.Delivery_Qty,0) - Isnull(SoIn.In_Qty,0) As OnWayQty  " &
                            "Into #NowX  " &
                            "From #DNot_Out As Delivery_Out  " &
                            "Full Outer Join #DNot_In As SOIn On Delivery_Out.CF_ID=SOIn.CF_ID And Delivery_Out.PS_ID=SOIn.PS_ID "

        Else
            ' Without undone deliveries, the #DNot_Out and #DNot_In statements stay empty strings
            ' and are never run. #NowX is still created with no rows, so the final join has its
            ' source.
            SQL_NowX = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As OnWayQty Into #NowX "
        End If


        Dim DMY1 As Date = DateAdd(DateInterval.Month, 1, New Date(Y, M, 1))

        ' Same after-month delivery lookup as in SQL_OnWay_V2, keyed without Product_ID.
        DT_Out_Books = DataControl.DC.GetTable("Select Distinct ADS.Ac_Book_ID, Bu_Ac.Ac_Table " &
                                               "From Account_Delivery As AD  " &
                                               "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                               "Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=ADS.Ac_Book_ID  " &
                                               "Where AD.Delivery_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID, True)
        SQL_Table = SQL_Table & DataControl.DC.GetTempTable("#AfterOut")
        SQL_Delivery_Out = ""
        If DT_Out_Books.Rows.Count > 0 Then
            Dim Ac_Table As String
            For MXX = 0 To DT_Out_Books.Rows.Count - 1
                Ac_Table = DT_Out_Books.Rows(MXX)("Ac_Table")
                Dim Vx As String = "Select ADS.CF_ID, Ac.PS_ID, Sum(Ac_Quantity) As Delivery_Qty " &
                                    "From Account_Delivery As AD  " &
                                    "Inner Join Account_Delivery_Sheet As ADS On AD.Delivery_ID=ADS.Delivery_ID  " &
                                    "Inner Join " & Ac_Table & " As Ac On Ac.SID=ADS.SID  " &
                                    "Where AD.Delivery_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  And ADS.Ac_Title_ID In (657,658)  And AD.Bu_ID=" & iBu.ID & " " &
                                    "Group By ADS.CF_ID, Ac.PS_ID "

                If MXX = 0 Then
                    SQL_Delivery_Out = Vx
                Else
                    SQL_Delivery_Out &= vbCrLf & " Union All " & vbCrLf & Vx
                End If

            Next

            ' Only several books need the extra regroup; one branch is already grouped by CF_ID
            ' and PS_ID.
            If DT_Out_Books.Rows.Count > 1 Then
                SQL_Delivery_Out = "Select CF_ID, PS_ID, " &
                                    " Sum(Delivery_Qty) As Delivery_Qty " &
                                    "From (" & SQL_Delivery_Out & ") As Books " &
                                    "Group By CF_ID, PS_ID "
            End If

        Else
            SQL_Delivery_Out = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Delivery_Qty "
        End If

        ' Wrapped in every case, including the empty Top 0 one, so #AfterOut always exists; the
        ' trailing semicolon separates it from the next statement.
        SQL_Delivery_Out = "Select * Into #AfterOut From (" & SQL_Delivery_Out & ") As AO; "

        '发货单的SO的入库
        SQL_Table = SQL_Table & DataControl.DC.GetTempTable("#AfterIn")

        Dim SQL_In_Sis As String = ""
        For MX = 0 To BBs.Count - 1
            Dim T_Book As ERP.Ac_Book
            T_Book = BBs(MX)

            If Not T_Book.Ac_Table = "" Then
                Dim Vx As String = "Select Ac.Ac_Entity As CF_ID, Ac.PS_ID,  Sum(Ac_Quantity) As In_Qty " &
                                    "From " & T_Book.Ac_Table & " As AC  " &
                                    "Where Ac.Ac_Title_ID=801 And Isnull(Delivery_ID,0) > 0 And AC.Ac_Date>='" & DataControl.DC.Date_To_SQL_String(DMY1) & "'  " &
                                    "Group By Ac.Ac_Entity, Ac.PS_ID "
                If SQL_In_Sis = "" Then
                    SQL_In_Sis = Vx
                Else
                    SQL_In_Sis &= " Union All " & Vx
                End If
            End If
        Next
        ' An empty Top 0 set keeps the grouping into #AfterIn valid when no book has a table.
        If SQL_In_Sis = "" Then SQL_In_Sis = "Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As In_Qty "

        SQL_In_Sis = "Select CF_ID,PS_ID,Sum(In_Qty) As In_Qty Into #AfterIn From (" & SQL_In_Sis & ") AS AI Group By CF_ID,PS_ID; "

        ' #NowX's GetTempTable text is appended to SQL_Table last, yet it still runs before
        ' SQL_NowX creates the table, because SQL_Table leads the batch.
        SQL_Table &= DataControl.DC.GetTempTable("#NowX")
        ' This is the same wind-back formula as in SQL_OnWay_V2, now read from the temp tables.
        SQL_OnWay_V3 = "Select Isnull(VNow.CF_ID,AI.CF_ID) As CF_ID, " &
                        "Isnull(VNow.PS_ID,AI.PS_ID) As PS_ID, " &
                        "Isnull(VNow.OnWayQty,0)+ Isnull(AI.In_Qty,0) - Isnull(SO.Delivery_Qty,0) As Qty " &
                        "From  #NowX As VNow  " &
                        "Full Outer Join #AfterIn As AI On VNow.CF_ID=AI.CF_ID And VNow.PS_ID=AI.PS_ID  " &
                        "Left Join #AfterOut As SO On Isnull(VNow.CF_ID,AI.CF_ID)=SO.CF_ID And Isnull(VNow.PS_ID,AI.PS_ID)=SO.PS_ID "


        ' Batch order is: temp-table text, #DNot_Out, #DNot_In, #NowX, #AfterOut, #AfterIn, then
        ' the final Select, which drops keys whose Qty is 0 as well as the ZenleVo_CP pairs. Each
        ' creating statement must come before any statement that reads its table.
        SQL_OnWay_V3 = SQL_Table & vbCrLf & SQL_Delivery_Out_Each & vbCrLf & In_Sis_In_Not_Out & vbCrLf & SQL_NowX & vbCrLf & SQL_Delivery_Out & vbCrLf & SQL_In_Sis & vbCrLf &
                        "Select * From (" & SQL_OnWay_V3 & ") As S Where  Not Qty=0  And Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "


    End Function

    Private Function SQL_Inv() As String
        Dim SQL As String = SR_Company.SQL_Inv()
        ' Same exclusion as SQL_Inv_Lm, applied to SR_Company.SQL_Inv().
        Return "Select * From (" & SQL & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
    End Function


    ''' <summary>
    ''' Per Ac_Entity (as CF_ID) and PS_ID, sums Ac_Quantity of titles 657 and 658 in SO-type books
    ''' from Get_SD() up to but not including Get_ED(). The quantity is taken unsigned.
    ''' </summary>
    Private Function SQL_Local_Out() As String
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        ' With no SO book in the window, an empty set with CF_ID, PS_ID and Qty is returned,
        ' without the exclusion filter.
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                ' Get_SD() is placed between quotes as it stands, while Get_ED() goes through
                ' DataControl.DC.Date_Y.
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 658 & "," & 657 & ") " &
                                    " And Ac_Date>='" & Get_SD() & "' And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID "
                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next
            ' Keys repeated across books are summed again only when more than one book
            ' contributed.
            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function

    ''' <summary>
    ''' Year-to-date version: counts from January 1 of Ye up to Get_ED() over titles 657, 658, 606
    ''' and 616, with the sign of Ac_IO flipped. A row with Ac_IO -1 and quantity 5 adds 5, and one
    ''' with Ac_IO 1 and quantity 2 takes 2 away. The list of books still comes from the
    ''' Get_SD()–Get_ED() window.
    ''' </summary>
    Private Function SQL_Local_Out_Accu() As String
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Start_Day As Date = New Date(Ye, 1, 1)
            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, -Sum(Ac_IO*Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " &
                                    " And Ac_Date>=" & DataControl.DC.Date_Y(Start_Day) & " And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID "
                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next
            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function
    ''' <summary>
    ''' Like SQL_Local_Out_Accu, but rows must also fall before the date Get_AW_CF_Date gives for
    ''' CF_ID; with two upper bounds the earlier one decides. CF_ID only sets that cutoff date, so
    ''' rows for every entity come back.
    ''' </summary>
    Private Function SQL_Local_Out_Accu_Before_AW_Start(ByVal CF_ID As Integer) As String
        Dim BBs As List(Of ERP.Ac_Book)

        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else

            Dim Start_Day As Date = New Date(Ye, 1, 1)

            Dim AW_Start_Day As Date = Get_AW_CF_Date(CF_ID)

            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                ' Negating inside the Sum gives the same total as SQL_Local_Out_Accu's -Sum.
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 658 & "," & 657 & "," & 606 & "," & 616 & ") " &
                                    " And Ac_Date>=" & DataControl.DC.Date_Y(Start_Day) & " And Ac_Date<" & DataControl.DC.Date_Y(AW_Start_Day) & " And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID "

                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next

            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function


    '出所：VB运输调拨
    Private Function SQL_Local_CF_Return() As String
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 606 & ") " &
                                    " And Ac_Date>='" & Get_SD() & "' And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID "
                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next
            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function

    ''' <summary>
    ''' Year-to-date title 606 for a single entity: from January 1 of Ye up to the earlier of
    ''' Get_AW_CF_Date(CF_ID) and Get_ED(). The Having clause on each branch keeps only Ac_Entity =
    ''' CF_ID.
    ''' </summary>
    Private Function SQL_Local_CF_Return_Accu(ByVal CF_ID As Integer) As String
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Start_Day As Date = New Date(Ye, 1, 1)
            Dim AW_Start_Day As Date = Get_AW_CF_Date(CF_ID)
            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                ' Every branch is already limited to CF_ID, so the regroup below only merges the
                ' same PS_ID across books.
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 606 & ") " &
                                    " And Ac_Date>=" & DataControl.DC.Date_Y(Start_Day) & " And Ac_Date< " & DataControl.DC.Date_Y(AW_Start_Day) & " And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID  Having Ac_Entity=" & CF_ID
                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next
            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function
    '出所：VB 代写送货
    Private Function SQL_Local_AW_Return() As String
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.SO, Get_SD(), Get_ED())
        Dim T_SQL As String
        If BBs.Count = 0 Then
            T_SQL = " Select Top 0 0 As CF_ID, 0 As PS_ID, 0 As Qty "
        Else
            Dim Sis As String = ""
            For MXX = 0 To BBs.Count - 1
                Dim BX As ERP.Ac_Book
                BX = BBs(MXX)
                Dim Vx As String = "Select Ac_Entity As CF_ID, PS_ID, Sum(-Ac_IO*Ac_Quantity) As Qty From " & BX.Ac_Table & " As Ac " &
                                    " Where Ac_Title_ID In (" & 616 & ") " &
                                    " And Ac_Date>='" & Get_SD() & "' And Ac_Date<" & DataControl.DC.Date_Y(Get_ED()) & " Group By Ac_Entity, PS_ID "
                If MXX = 0 Then
                    Sis = Vx
                Else
                    Sis &= " Union All " & Vx
                End If
            Next
            If BBs.Count > 1 Then Sis = "Select CF_ID, PS_ID, Sum(Qty) As Qty From (" & Sis & ") As XX Group By CF_ID, PS_ID "
            T_SQL = "Select * From (" & Sis & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        End If
        Return T_SQL
    End Function

    '各分厂 生产出货  采购进货 的发货 和 撤货
    Private Function SQL_In_Out()
        Dim BBs As List(Of ERP.Ac_Book)
        BBs = iBu.Get_Ac_Books_byType(ERP.Ac_Book_Type.Out)
        Dim SQL_Tit As String = ""
        Dim SQL_SO_IO As String = DataControl.DC.GetTempTable("#SO_IO")
        Dim XY As New Date(Ye, 1, 1)

        For MNX = 0 To BBs.Count - 1
            Dim BX As ERP.Ac_Book
            BX = BBs(MNX)
            Dim SQL As String = "Select L.Des_ID As CF_ID, PS_ID,Ac.Product_ID,"
            ' Columns built on Ac_IO*Ac_Quantity keep the ledger sign, and those on -Ac_IO flip
            ' it: for ManuOut, a row with Ac_IO -1 and quantity 3 adds 3. BackOut, RetailOut and
            ' OtherOut take Ac_Quantity unsigned.
            SQL &= " Sum(Case When Ac_Title_ID In (800,809) Then Ac_IO*Ac_Quantity Else 0 End) As OtherIn, "
            SQL &= " Sum(Case When Ac_Title_ID In (801,804) Then Ac_IO*Ac_Quantity Else 0 End) As SetIn, "
            SQL &= " Sum(Case When Ac_Title_ID In (807,808,840,841,842,843) Then -Ac_IO*Ac_Quantity Else 0 End) As ManuOut, "
            SQL &= " Sum(Case When Ac_Title_ID In (820) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGIn, "
            SQL &= " Sum(Case When Ac_Title_ID In (802,805,821) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As SetOut, "
            SQL &= " Sum(Case When Ac_Title_ID In (811) Then Ac_Quantity Else 0 End) As BackOut, "
            SQL &= " Sum(Case When Ac_Title_ID In (810) Then Ac_Quantity Else 0 End) As RetailOut, "
            SQL &= " Sum(Case When Ac_Title_ID In (830) Then -Ac.Ac_IO*Ac_Quantity Else 0 End) As NGOut, "
            SQL &= " Sum(Case When Ac_Title_ID In (817) Then Ac.Ac_IO*Ac_Quantity Else 0 End) As WarrantIn, "
            SQL &= " Sum(Case When Ac_Title_ID In (825) Then Ac_Quantity Else 0 End) As OtherOut "

            ' The book table name is bracketed here, and Des_ID comes from the unit's lot table
            ' joined on LotID, so rows with no matching lot are dropped.
            SQL &= "  From [" & BX.Ac_Table & "] As Ac "
            SQL &= " Inner Join " & iBu.Lot_Table & " As L on Ac.LotID=L.LotID "
            SQL &= " Where Ac.Ac_Date>='" & Get_SD() & "' And Ac.Ac_Date< " & DataControl.DC.Date_Y(Get_ED()) & ""
            SQL &= " Group By L.Des_ID, Ac.PS_ID,Ac.Product_ID " & vbCrLf

            ' The first book starts the text, and each later one is appended with Union All.
            If MNX = 0 Then
                SQL_Tit = SQL & vbCrLf
            Else
                SQL_Tit &= " Union All " & vbCrLf & SQL
            End If
        Next
        Dim C1 As String
        ' All book rows land in #SO_IO as they are, and the Select below sums each key across
        ' books.
        C1 = " Select * Into #SO_IO From (" & SQL_Tit & ") As UX; "

        SQL_Tit = "Select CF_ID,PS_ID,Product_ID," & vbCrLf &
            "            Sum(OtherIn) As OtherIn,Sum(SetIn) As SetIn,Sum(ManuOut) As ManuOut,Sum(NGIn) As NGIn," & vbCrLf &
            "            Sum(SetOut) As SetOut,Sum(BackOut) As BackOut,Sum(RetailOut) As RetailOut, Sum(NGOut) As NGOut," & vbCrLf &
            "            Sum(WarrantIn) As WarrantIn, Sum(OtherOut) As OtherOut " & vbCrLf &
            "            From #SO_IO As UX Group By CF_ID,PS_ID,Product_ID "
        Dim C2 As String = "Select * From (" & SQL_Tit & ") As S Where  Not Exists (Select * From (" & ZenleVo_CP() & ") As R Where S.CF_ID=R.CF_ID And S.PS_ID=R.PS_ID) "
        ' The returned batch is the GetTempTable text for #SO_IO, then the Select Into, then the
        ' filtered Select, and it must run in that order.
        SQL_In_Out = SQL_SO_IO & C1 & C2
    End Function

End Class

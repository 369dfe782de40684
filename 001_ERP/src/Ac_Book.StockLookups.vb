Imports DataControl.DC
Partial Public Class Ac_Book

    ''' <summary>
    ''' Builds the stock query for book type BT in this Bu, appending ItemWhere raw to every final
    ''' WHERE. ItemWhere must therefore be a valid condition over columns such as Item.Item_ID. For
    ''' 零部件帐 the query also adds 30-day inbound and outbound totals and a days-of-cover estimate.
    ''' The product cases join Product and PS_Version, and the warehouse types union one block per
    ''' warehouse. When BT matches no case, SQL stays empty and that string is passed to GetTable.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal ItemWhere As String) As DataTable
        Dim SQL As String = ""
        Select Case BT
            Case Ac_Book_Type.零部件帐
                ' Only the active book of the type supplies the inventory table. The 30-day
                ' movement figures below instead read every 零部件帐 book of the Bu.
                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                If ActiveBook Is Nothing Then
                    ' Without an active book the result is a placeholder query. Distinct collapses
                    ' it to at most one row holding the literal '无', or zero rows if Ac_IO is
                    ' empty.
                    SQL = "Select Distinct '无' From Ac_IO"
                Else

                    Dim Inv_Table As String = ActiveBook.Inv_Table
                    Dim Short_Field As String = Ac_Item_Field("X")
                    ' InvSQL sums Inv_Qty per Item_ID and IV_ID over rows with Status_ID 101,
                    ' joins Item and applies ItemWhere. It is used below only as a subquery, so
                    ' that movements count only for IV_IDs present in its result.
                    Dim InvSQL As String = "Select " & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                        & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & " Where Status_ID=" & 101 _
                        & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                        & "Inner Join Item ON Item.Item_ID=X.Item_ID  Where 1=1 And " & ItemWhere
                    Dim Today As Date = Get_Db_Today()
                    ' Every 零部件帐 book of the Bu is scanned, so movements recorded in older books
                    ' still count if they are dated within the window.
                    Dim Bs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.零部件帐)
                    Dim BSQL As String, Union_BSQL As String = ""
                    ' Each book adds one SELECT, the first without a prefix and the rest after
                    ' Union All. Union All keeps identical rows from different books, so each one
                    ' is summed.
                    For i As Integer = 0 To Bs.Count - 1
                        BSQL = "Select InvX.IV_ID, Ac_IO*Ac_Quantity As In_Q_30 "
                        BSQL += " From " & Bs(i).Ac_Table & ""
                        BSQL += " Inner Join (" & InvSQL & ") As InvX On " & Bs(i).Ac_Table & ".IV_ID=InvX.IV_ID "
                        BSQL += " Where "
                        ' Ac_IO*Ac_Quantity is the signed movement, and only positive values count
                        ' as inbound. Datediff in days below 30 keeps today and the previous 29
                        ' days, e.g. a movement 29 days old counts but one 30 days old does not.
                        BSQL += " Ac_IO*Ac_Quantity>0 And Datediff(d,Ac_Date,Getdate())<30 "
                        If i = 0 Then
                            Union_BSQL = BSQL
                        Else
                            Union_BSQL &= " Union All " & vbCrLf & BSQL
                        End If
                    Next
                    Dim In_BSQL_Sum As String
                    ' Sums the inbound rows of all books per IV_ID, giving one In_Q_30 per IV_ID
                    ' for the left join below.
                    In_BSQL_Sum = "Select Sum(In_Q_30) As In_Q_30, IV_ID From (" & Union_BSQL & ") As SumIn" _
                    & " Group By IV_ID "
                    Dim Out_BSQL As String, Union_Out_BSQL As String = ""
                    For i As Integer = 0 To Bs.Count - 1
                        ' Negating the signed movement turns outbound rows positive, so the days
                        ' estimate below divides by a positive total. For example, Ac_IO -1 with
                        ' Ac_Quantity 5 gives Out_Q_30 5.
                        Out_BSQL = "Select InvX.IV_ID, -Ac_IO*Ac_Quantity As Out_Q_30 "
                        Out_BSQL += " From " & Bs(i).Ac_Table & ""
                        Out_BSQL += " Inner Join (" & InvSQL & ") As InvX On " & Bs(i).Ac_Table & ".IV_ID=InvX.IV_ID "
                        Out_BSQL += " Where "
                        Out_BSQL += " Ac_IO*Ac_Quantity<0 And Datediff(d,Ac_Date,Getdate())<30 "
                        If i = 0 Then
                            Union_Out_BSQL = Out_BSQL
                        Else
                            Union_Out_BSQL &= " Union All " & vbCrLf & Out_BSQL
                        End If
                    Next
                    Dim Out_BSQL_Sum As String
                    ' Groups the outbound rows per IV_ID in the same way.
                    Out_BSQL_Sum = "Select Sum(Out_Q_30) As Out_Q_30, IV_ID From (" & Union_Out_BSQL & ") As SumOut" _
                    & " Group By IV_ID "

                    ' Repeats the stock subquery and left-joins both totals, so items with no
                    ' movement in the window keep their row with null 30-day columns. 大概可用天数 is
                    ' stock over average daily outbound: Inv 120 with Out_Q_30 60 gives 120*30/60
                    ' = 60. Null or zero outbound yields Null rather than a division by zero.
                    SQL = "Select " & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位,BIn.In_Q_30 As 近30日入库数, BOut.Out_Q_30 As 近30日出库数,Case When Isnull(BOut.Out_Q_30,0)=0 Then Null Else Convert(Bigint,X.Inv * 30/BOut.Out_Q_30) End As 大概可用天数 From " _
                             & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & " Where Status_ID= " & 101 _
                    & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                    & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                    & " Left Join (" & In_BSQL_Sum & ") As BIn On X.IV_ID=BIn.IV_ID " _
                    & " Left Join (" & Out_BSQL_Sum & ") As BOut On X.IV_ID=BOut.IV_ID " _
                    & " Where 1=1 And " & ItemWhere

                End If

            Case Ac_Book_Type.成品帐
                Dim Inv_Table As String

                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If ActiveBook Is Nothing Then
                    SQL = "Select Distinct '无' From Ac_IO"
                Else

                    ' 成品帐 stock is grouped by Product_ID and PS_ID as well as Item_ID and IV_ID.
                    ' The inner joins to Product and PS_Version drop rows without matching product
                    ' or version rows.
                    Dim Short_Field As String = Ac_Pro_Field("X")
                    Inv_Table = ActiveBook.Inv_Table
                    Dim InvSQL As String = "Select " & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                              & "(Select Product_ID,PS_ID," & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & " Where Status_ID=" & 101 _
                              & "  Group By Product_ID,PS_ID," & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                    & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                              & " Where 1=1 And " & ItemWhere
                    SQL = InvSQL
                End If

            Case Ac_Book_Type.在途货物帐
                ' 在途货物帐 has no inventory table here. It is derived from movements in every 成品帐
                ' book of the Bu whose delivery in Account_Delivery has Done=0.
                Dim Bs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                Dim InSQL As String = ""
                For n As Integer = 0 To Bs.Count - 1
                    Dim B As Ac_Book = Bs(n)
                    Dim Sub_SQL As String = "Select Item_ID,IV_ID,PS_ID,Product_ID, Ac_Quantity From " & B.Ac_Table _
                    & Join(B.Ac_Table, "Account_Delivery", "Delivery_ID") & " And Account_Delivery.Done=0 "
                    If InSQL = "" Then
                        InSQL = Sub_SQL
                    Else
                        ' Each new book's SELECT goes before those already collected; the order
                        ' does not matter because the rows are only summed.
                        InSQL = Sub_SQL & " Union All " & InSQL
                    End If
                    Dim Short_Field As String = Ac_Pro_Field("X")
                    ' SQL is rebuilt on every pass from the growing InSQL, so the value left after
                    ' the last pass covers all books. With no 成品帐 books SQL stays empty.
                    Dim InvSQL As String = "Select " & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                              & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Ac_Quantity) As Inv From (" & InSQL & ") As C" _
                              & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                       & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                              & " Where 1=1 And " & ItemWhere
                    SQL = InvSQL
                Next


            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐


                ' Reads every warehouse linked through Bu_W_Ac to a book of type BT in this Bu,
                ' together with that book's Inv_Table. Distinct drops repeated warehouse and table
                ' pairs.
                Dim rowCustWs As DataTable = GetTable("Select Distinct Warehouse.WareHouse_ID,Warehouse.Warehouse_Name,Bu_Ac.Inv_Table" _
                                                     & " From Bu_Ac " _
                    & Join("Bu_Ac", "Bu_W_Ac", "Ac_Book_ID") _
                    & Join("Bu_W_Ac", "Warehouse", "Warehouse_ID") _
                      & " Where Bu_Ac.Ac_Type=" & BT & " And bu_Ac.Bu_ID=" & iBu.ID, True)
                For n As Integer = 0 To rowCustWs.Rows.Count - 1
                    Dim Short_Field As String = Ac_Pro_Field("X")
                    ' Each warehouse contributes one block tagged with its name as a literal, with
                    ' single quotes doubled so the name stays one SQL string. Unlike the
                    ' active-book cases, no Status_ID filter applies to these Inv_Table rows.
                    Dim Sub_SQL As String = "Select '" & Replace(rowCustWs.Rows(n)("Warehouse_Name").ToString(), "'", "''") & "'As 仓库, " & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                            & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Inv_Qty) As Inv From " & rowCustWs.Rows(n)("Inv_Table") _
                            & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                            & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                             & "Inner Join Product On X.Product_ID=Product.Product_ID " _
                                        & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                            & " Where 1=1 And " & ItemWhere
                    ' Blocks are joined with Union All, so rows from all matching warehouses come
                    ' back together. When no warehouse matches, SQL stays empty.
                    If SQL = "" Then
                        SQL = Sub_SQL
                    Else
                        SQL &= " Union All " & Sub_SQL
                    End If

                Next
        End Select


        Return GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Lists stock across every inventory table linked to this Bu in Bu_Ac, one block per table,
    ''' tagged with the Bu name as 车间. Each block holds stock with Status_ID 101. It adds
    ''' zero-quantity rows for items that appear in the latest ledger of that table but have no row
    ''' at all in the inventory table.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal ItemWhere As String) As DataTable '现有库存， 本车间，账本最新一年库存
        Dim rowInvx As DataTable = GetTable("Select Distinct Inv_Table,Bu_Ac.Bu_ID,Bu_Name From Bu_Ac Inner Join Bu On Bu.Bu_ID=Bu_Ac.Bu_ID" _
                                             & " where Bu_Ac.Bu_ID=" & iBu.ID, True)

        Dim SQL As String = ""
        For n As Integer = 0 To rowInvx.Rows.Count - 1
            Dim BuID As Integer = rowInvx.Rows(n)("Bu_ID")
            Dim Bu_Name As String = rowInvx.Rows(n)("Bu_Name")
            Dim Inv_Table As String = rowInvx.Rows(n)("Inv_Table")
            ' Among the books sharing this Inv_Table, the one with the highest Ac_Book_ID supplies
            ' the ledger table. The table name is quoted by doubling single quotes.
            Dim Acc_Table As String = GetRow("Select Ac_Table From Bu_Ac Where Inv_Table ='" & Replace(Inv_Table, "'", "''") & "' Order By Ac_Book_ID Desc", Nothing).Item("Ac_Table")

            Dim Short_Field As String = Ac_Item_Field("X")
            Dim Acc_Short_Field As String = Ac_Item_Field(Acc_Table)
            Dim InvSQL As String = "Select '" & Replace(Bu_Name, "'", "''") & "' As 车间," & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & " Where Status_ID=" & 101 _
                & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                & "Inner Join Item ON Item.Item_ID=X.Item_ID  Where 1=1 And " & ItemWhere

            ' Distinct is needed because one item may have many ledger rows. Not In checks the
            ' whole Inv_Table regardless of Status_ID, so an item whose rows all have another
            ' status appears in neither part.
            Dim Acc_SQL As String = InvSQL & " Union All " _
                & "Select Distinct '" & Replace(Bu_Name, "'", "''") & "' As 车间," & Acc_Short_Field & ", 0 As 数量,Item.Item_Unit As 单位 " _
                & " From " & Acc_Table & Join(Acc_Table, "Item", "Item_ID") _
                & " Where 1=1 And " & ItemWhere & " And Item.Item_ID Not In (Select Item_ID From " & Inv_Table & ")"


            ' The first block starts SQL and later blocks follow Union All. With no Bu_Ac rows SQL
            ' stays empty.
            If n = 0 Then
                SQL = Acc_SQL
            Else
                SQL = SQL & " Union All " & Acc_SQL
            End If
        Next

        Return GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Builds the same union as the Bu overload, but Bu_Ac is filtered by Company_ID. It therefore
    ''' spans every Bu of the company, each row tagged with its Bu name.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal C As Company, ByVal ItemWhere As String) As DataTable


        Dim rowInvx As DataTable = GetTable("Select Distinct Inv_Table,Bu_Ac.Bu_ID,Bu_Name From Bu_Ac Inner Join Bu On Bu.Bu_ID=Bu_Ac.Bu_ID" _
                                             & " where Bu_Ac.Company_ID=" & C.ID, True)

        Dim SQL As String = ""
        For n As Integer = 0 To rowInvx.Rows.Count - 1
            Dim BuID As Integer = rowInvx.Rows(n)("Bu_ID")
            Dim Bu_Name As String = rowInvx.Rows(n)("Bu_Name")
            Dim Inv_Table As String = rowInvx.Rows(n)("Inv_Table")
            Dim Acc_Table As String = GetRow("Select Ac_Table From Bu_Ac Where Inv_Table ='" & Replace(Inv_Table, "'", "''") & "' Order By Ac_Book_ID Desc", Nothing).Item("Ac_Table")

            Dim Short_Field As String = Ac_Item_Field("X")
            Dim Acc_Short_Field As String = Ac_Item_Field(Acc_Table)
            Dim InvSQL As String = "Select '" & Replace(Bu_Name, "'", "''") & "' As 车间," & Short_Field & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & " Where Status_ID=" & 101 _
                & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                & "Inner Join Item ON Item.Item_ID=X.Item_ID  Where 1=1 And " & ItemWhere

            Dim Acc_SQL As String = InvSQL & " Union All " _
                & "Select Distinct '" & Replace(Bu_Name, "'", "''") & "' As 车间," & Acc_Short_Field & ", 0 As 数量,Item.Item_Unit As 单位 " _
                & " From " & Acc_Table & Join(Acc_Table, "Item", "Item_ID") _
                & " Where 1=1 And " & ItemWhere & " And Item.Item_ID Not In (Select Item_ID From " & Inv_Table & ")"


            If n = 0 Then
                SQL = Acc_SQL
            Else
                SQL = SQL & " Union All " & Acc_SQL
            End If
        Next

        Return GetTable(SQL, True)
    End Function

    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_ID As Integer) As DataTable '现有库存， 本车间，账本最新一年库存
        ' Wraps a single ID as an equality fragment, e.g. 42 becomes " Item.Item_ID = 42".
        Dim ItemWhere As String = " Item.Item_ID = " & Item_ID
        Return Get_Inv(iBu, BT, ItemWhere)

    End Function
    ''' <summary>
    ''' Uses the same equality fragment, sent to the Bu-wide overload.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal Item_ID As Integer) As DataTable '现有库存， 本车间，账本最新一年库存
        Dim ItemWhere As String = " Item.Item_ID = " & Item_ID
        Return Get_Inv(iBu, ItemWhere)

    End Function
    ''' <summary>
    ''' Uses the same equality fragment, sent to the company-wide overload.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal C As Company, ByVal Item_ID As Integer) As DataTable '现有库存， 本车间，账本最新一年库存
        Dim ItemWhere As String = " Item.Item_ID = " & Item_ID
        Return Get_Inv(C, ItemWhere)

    End Function
    ''' <summary>
    ''' Returns Nothing for a null or empty list before any SQL is built. Otherwise the IDs form an
    ''' In list, e.g. 3, 5 and 8 give " Item.Item_ID In (3,5,8) ". Elements are concatenated as
    ''' text, so each must render as a valid SQL value.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal Item_IDs As ArrayList) As DataTable '现有库存， 本车间，账本最新一年库存
        If Item_IDs Is Nothing Then Return Nothing
        If Item_IDs.Count = 0 Then Return Nothing

        Dim ItemWhere As String
        ItemWhere = " Item.Item_ID In (" & Item_IDs(0)
        For i As Integer = 1 To Item_IDs.Count - 1
            ItemWhere &= "," & Item_IDs(i)
        Next
        ItemWhere &= ") "
        Return Get_Inv(iBu, BT, ItemWhere)

    End Function
    ''' <summary>
    ''' Builds the same In list and sends it to the Bu-wide overload; a null or empty list returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal Item_IDs As ArrayList) As DataTable '现有库存， 本车间，账本最新一年库存
        If Item_IDs Is Nothing Then Return Nothing
        If Item_IDs.Count = 0 Then Return Nothing

        Dim ItemWhere As String
        ItemWhere = " Item.Item_ID In (" & Item_IDs(0)
        For i As Integer = 1 To Item_IDs.Count - 1
            ItemWhere &= "," & Item_IDs(i)
        Next
        ItemWhere &= ") "
        Return Get_Inv(iBu, ItemWhere)

    End Function
    ''' <summary>
    ''' Builds the same In list and sends it to the company-wide overload; a null or empty list
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal C As Company, ByVal Item_IDs As ArrayList) As DataTable '现有库存， 本车间，账本最新一年库存
        If Item_IDs Is Nothing Then Return Nothing
        If Item_IDs.Count = 0 Then Return Nothing

        Dim ItemWhere As String
        ItemWhere = " Item.Item_ID In (" & Item_IDs(0)
        For i As Integer = 1 To Item_IDs.Count - 1
            ItemWhere &= "," & Item_IDs(i)
        Next
        ItemWhere &= ") "
        Return Get_Inv(C, ItemWhere)

    End Function

    ''' <summary>
    ''' Takes the filter text from the control and passes it through a filter builder rather than
    ''' appending it raw. B chooses the case through B.Ac_Type and supplies the inventory table only
    ''' for the warehouse types. The other cases read the Bu's active book of that type. Every case
    ''' except 在途货物帐 also returns Item.KisCode.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal FilterControl As Windows.Forms.Control) As DataTable '现有库存， 本车间，账本最新一年库存
        Dim ItemWhere As String = FilterControl.Text
        Dim SQL As String = ""
        Select Case B.Ac_Type
            Case Ac_Book_Type.零部件帐
                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                If ActiveBook Is Nothing Then
                    SQL = "Select Distinct '无' From Ac_IO"
                Else
                    Dim Inv_Table As String = ActiveBook.Inv_Table
                    Dim Ac_Table As String = ActiveBook.Ac_Table

                    ' Stock here needs both Inv_Table.Status_ID 101 and LotStatus_ID 101. The Lot
                    ' condition is appended right after the Lot join fragment.
                    SQL = "Select " & Ac_Item_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                              & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(" & Inv_Table & ".Inv_Qty) As Inv From " & Inv_Table _
                                    & Join(Inv_Table, "Lot", "LotID") _
                                     & " And Lot.LotStatus_ID=" & 101 _
                             & " Where " & Inv_Table & ".Status_ID=" & 101 _
                              & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                              & " Where 1=1 And " & t_Item.SQL_Item_Filter(ItemWhere, False)
                    ' Adds zero-quantity rows for items in the active ledger that have no
                    ' Inv_Table row, using the same item filter.
                    SQL &= " Union All "
                    SQL = SQL & "Select Distinct " & Ac_Item_Field(Ac_Table) & ", 0 As 数量,Item.Item_Unit As 单位,Item.KisCode " _
                                & " From " & Ac_Table & Join(Ac_Table, "Item", "Item_ID") _
                                & " Where 1=1 And " & t_Item.SQL_Item_Filter(ItemWhere, False) & " And Item.Item_ID Not In (Select Item_ID From " & Inv_Table & ")"
                End If


            Case Ac_Book_Type.成品帐
                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If ActiveBook Is Nothing Then
                    SQL = "Select Distinct '无' From Ac_IO"
                Else
                    Dim Inv_Table As String = ActiveBook.Inv_Table
                    ' This 成品帐 stock filters only on LotStatus_ID 101, with no Inv_Table.Status_ID
                    ' condition. SQL_MakeUp_Multi_Filter receives the product text columns, the X
                    ' ID columns and the filter text.
                    SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                              & "(Select " & Inv_Table & ".Product_ID," & Inv_Table & ".PS_ID," & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(" & Inv_Table & ".Inv_Qty) As Inv From " & Inv_Table _
                      & Join(Inv_Table, "Lot", "LotID") _
                       & " And Lot.LotStatus_ID=" & 101 _
                              & " Group By " & Inv_Table & ".Product_ID," & Inv_Table & ".PS_ID," & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                       & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                               & " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", ItemWhere)

                End If

            Case Ac_Book_Type.在途货物帐
                Dim Bs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                Dim InSQL As String = ""
                For n As Integer = 0 To Bs.Count - 1
                    Dim P_B As Ac_Book = Bs(n)

                    Dim Sub_SQL As String = "Select Item_ID,IV_ID,PS_ID,Product_ID, Ac_Quantity From " & P_B.Ac_Table _
                    & Join(P_B.Ac_Table, "Account_Delivery", "Delivery_ID") & " And Account_Delivery.Done=0 "
                    If InSQL = "" Then
                        InSQL = Sub_SQL
                    Else
                        InSQL = Sub_SQL & " Union All " & InSQL
                    End If
                    ' SQL is rebuilt each pass from the accumulated InSQL, so the final pass
                    ' covers every 成品帐 book.
                    SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位 From " _
                              & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Ac_Quantity) As Inv From (" & InSQL & ") As C" _
                              & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                       & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                               & " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", ItemWhere)

                Next

            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐

                ' Uses B.Inv_Table directly, so the caller's book, not an active book, defines
                ' this stock. No status filter is applied.
                SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                          & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Inv_Qty) As Inv From " & B.Inv_Table _
                          & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                          & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                   & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                           & " Where 1=1 And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb", "X.PS_ID,X.Product_ID,X.Item_ID", ItemWhere)
        End Select


        Return GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Produces the same per-type queries as the control overload, but ItemWhere is appended raw
    ''' and the 零部件帐 case adds no zero-quantity ledger rows.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal ItemWhere As String) As DataTable '现有库存， 本车间，账本最新一年库存
        Dim SQL As String = ""
        Select Case B.Ac_Type
            Case Ac_Book_Type.零部件帐
                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                If ActiveBook Is Nothing Then
                    SQL = "Select Distinct '无' From Ac_IO"
                Else
                    Dim Inv_Table As String = ActiveBook.Inv_Table
                    ' Only the Lot status condition filters this stock; Inv_Table.Status_ID is not
                    ' checked in this overload.
                    SQL = "Select " & Ac_Item_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                              & "(Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(" & Inv_Table & ".Inv_Qty) As Inv From " & Inv_Table _
                                    & Join(Inv_Table, "Lot", "LotID") _
                                     & " And Lot.LotStatus_ID=" & 101 _
                              & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                              & " Where 1=1 And " & ItemWhere
                End If


            Case Ac_Book_Type.成品帐
                Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If ActiveBook Is Nothing Then
                    SQL = "Select Distinct '无' From Ac_IO"
                Else
                    Dim Inv_Table As String = ActiveBook.Inv_Table
                    SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                              & "(Select " & Inv_Table & ".Product_ID," & Inv_Table & ".PS_ID," & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(" & Inv_Table & ".Inv_Qty) As Inv From " & Inv_Table _
                      & Join(Inv_Table, "Lot", "LotID") _
                       & " And Lot.LotStatus_ID=" & 101 _
                              & " Group By " & Inv_Table & ".Product_ID," & Inv_Table & ".PS_ID," & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                       & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                               & " Where 1=1 And " & ItemWhere
                End If


            Case Ac_Book_Type.在途货物帐
                Dim Bs As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                Dim InSQL As String = ""
                For n As Integer = 0 To Bs.Count - 1
                    Dim P_B As Ac_Book = Bs(n)

                    Dim Sub_SQL As String = "Select Item_ID,IV_ID,PS_ID,Product_ID, Ac_Quantity From " & P_B.Ac_Table _
                   & Join(P_B.Ac_Table, "Account_Delivery", "Delivery_ID") & " And Account_Delivery.Done=0 "
                    If InSQL = "" Then
                        InSQL = Sub_SQL
                    Else
                        InSQL = Sub_SQL & " Union All " & InSQL
                    End If
                    ' As in the other overloads, the value left after the last pass covers all
                    ' books; with none, SQL stays empty.
                    SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                              & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Ac_Quantity) As Inv From (" & InSQL & ") As C" _
                              & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                              & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                       & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                               & " Where 1=1 And  " & ItemWhere
                Next

            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                ' The caller's book table is read directly, with no status filter.
                SQL = "Select " & Ac_Pro_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位,Item.KisCode From " _
                          & "(Select Product_ID,PS_ID,Item_ID, IV_ID, Sum(Inv_Qty) As Inv From " & B.Inv_Table _
                          & " Group By Product_ID,PS_ID,Item_ID,IV_ID) As X " _
                          & "Inner Join Item ON Item.Item_ID=X.Item_ID Inner Join Product On X.Product_ID=Product.Product_ID " _
                                   & "Inner Join PS_Version On PS_Version.PS_ID=X.PS_ID " _
                           & " Where 1=1 And " & ItemWhere
        End Select


        Return GetTable(SQL, True)
    End Function
    ''' <summary>
    ''' Wraps one ID as " Item.Item_ID = n" for the book overload.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal Item_ID As Integer) As DataTable
        Dim ItemWhere As String = " Item.Item_ID = " & Item_ID
        Return Get_Inv(iBu, B, ItemWhere)
    End Function
    ''' <summary>
    ''' A null or empty list returns Nothing; otherwise the IDs are joined into an In list as in the
    ''' other list overloads.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal B As Ac_Book, ByVal Item_IDs As ArrayList) As DataTable '现有库存， 本车间，账本最新一年库存
        If Item_IDs Is Nothing Then Return Nothing
        If Item_IDs.Count = 0 Then Return Nothing

        Dim ItemWhere As String
        ItemWhere = " Item.Item_ID In (" & Item_IDs(0)
        For i As Integer = 1 To Item_IDs.Count - 1
            ItemWhere &= "," & Item_IDs(i)
        Next
        ItemWhere &= ") "
        Return Get_Inv(iBu, B, ItemWhere)

    End Function

    ''' <summary>
    ''' Lists the rows Dbo.GS_Get_Bom returns for the product's current version, with stock from the
    ''' active 零部件帐 book and stock older than OverDays. The two statements run as one batch in a
    ''' single GetTable call, so the #OverInv table created by the first is visible to the second.
    ''' Reordering them would break the join.
    ''' </summary>
    Public Shared Function Get_Inv_By_Product_Bom(ByVal iBu As Bu, ByVal Product As Product, ByVal OverDays As Integer) As DataTable
        Dim SQL As String = ""
        Dim ActiveBook As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
        If ActiveBook Is Nothing Then
            SQL = "Select Distinct '无' From Ac_IO"
            ' Returns the placeholder table early, so no BOM query is built.
            Return GetTable(SQL, True)
        End If
        Dim Inv_Table As String = ActiveBook.Inv_Table
        ' Dropping any existing #OverInv first lets Select Into run again on a connection where an
        ' earlier call left the table.
        SQL &= " if object_id('tempdb..#OverInv') is Not Null drop table #OverInv " & vbCrLf
        ' Aged stock counts only lots strictly older than OverDays days with Status_ID 101. With
        ' OverDays 90, a lot dated 100 days ago counts; one exactly 90 days old does not.
        SQL &= "Select V.IV_ID, Sum(Inv_Qty) As OverInv " _
                & " Into #OverInv " _
                & " From " & Inv_Table & " As V " _
                & " Inner Join Lot On V.LotID=Lot.LotID " _
                & " Where DateDiff(day,LotDate,GetDate())>" & OverDays & " And V.Status_id=" & 101 _
                & " Group By V.IV_ID "

        ' BOM rows drive the result, and the left joins keep rows with no stock, leaving 数量 and
        ' 过期库存 null. #OverInv joins on X.IV_ID, so aged stock shows only where a current stock row
        ' exists. Current stock filters by Lot status only, and rows are ordered by BOM.PIV_ID.
        SQL &= "Select " & Ac_Item_Field("Item_Version   ") & ", X.Inv As 数量,#OverInv.OverInv As 过期库存, Item.Item_Unit As 单位,Item.KisCode" _
            & " From " _
       & " Dbo.GS_Get_Bom(" & Product.CurrentVersion.IV_ID & ",0) As BOM " _
       & " Inner Join Item_Version On Bom.CIV_ID=Item_Version.IV_ID " _
        & " Inner Join Item ON Item.Item_ID=Item_Version.Item_ID " _
             & " Left Join " _
                  & " (Select " & Inv_Table & ".Item_ID, " & Inv_Table & ".IV_ID, Sum(" & Inv_Table & ".Inv_Qty) As Inv" _
                  & " From " & Inv_Table & Join(Inv_Table, "Lot", "LotID") _
                                     & " And Lot.LotStatus_ID=" & 101 _
                   & " Group By " & Inv_Table & ".Item_ID," & Inv_Table & ".IV_ID) As X On Bom.CIV_ID=X.IV_ID " _
             & " Left Join #OverInv On #OverInv.IV_ID=X.IV_ID " _
       & " Where 1=1" _
       & " Order By BOM.PIV_ID "
        Return GetTable(SQL, True)
    End Function
End Class

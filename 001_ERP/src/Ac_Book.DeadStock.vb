Imports DataControl.DC
Partial Public Class Ac_Book

#Region "查找呆滞"
    ''' <summary>
    ''' Builds one multi-statement SQL batch of temp tables and runs it once, returning stock that
    ''' was still positive at ByDate but had no qualifying outbound movement in the last Days days.
    ''' Parts are keyed by Item_ID and finished goods by Product_ID plus Item_ID. Any other book
    ''' type returns Nothing without querying.
    ''' </summary>
    Public Shared Function Get_Inv_Of_LongTimeNoUse_ByEndDate(iBu As ERP.Bu, BT As ERP.Ac_Book_Type, ByDate As Date, Days As Long) As System.Data.DataTable
        Dim Str As String = ""
        ' Today is taken from the database server, not the client clock, and is the upper bound
        ' for choosing which ledger books to scan.
        Dim TodayDate0 As Date = Get_Db_Now_ByLocal.Date '服务器时间
        ' An outbound movement on or after HDDate makes an item count as recently used. With Days
        ' = 90, HDDate is 90 days before ByDate.
        Dim HDDate As Date = DateAdd(DateInterval.Day, 0 - Days, ByDate) '确定指定查找的呆滞的界限时间（甲）
        ' The window for last in/out dates reaches eight times Days back. With Days = 90 that is
        ' 720 days before ByDate. Books older than this are not scanned, so an item whose only
        ' movements are older gets null dates.
        Dim HDBeginDate As Date = DateAdd(DateInterval.Day, (0 - Days) * 8, ByDate) '确定库存起始时间
        ' Only the first inventory table returned for this book type is used as the source of
        ' current on-hand quantity.
        Dim InvTable As String = iBu.Get_Inv_Table_ByType(BT)(0)

        Select Case BT
            Case Ac_Book_Type.零部件帐
                ' Books from ByDate to today are needed because stock at ByDate is rebuilt by
                ' subtracting every movement booked after it.
                Dim Ac_Books As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, ByDate, TodayDate0)
                '1.计算截止ByDate，至今的记账的库存差额
                Dim SumStr As String = ""
                For L As Integer = 0 To Ac_Books.Count - 1
                    Dim SS As String = ""
                    ' Ac_Quantity*Ac_IO gives a signed quantity, so summing yields the net change.
                    ' For example, +50 received and -20 issued gives DQ = 30. Only the two stock
                    ' statuses are counted, and the date test is strictly after ByDate, so
                    ' movements on ByDate stay part of the ByDate balance.
                    SS = "Select Item_ID, Sum(Ac_Quantity*Ac_IO) As DQ From " & Ac_Books(L).Ac_Table & " Where (Status_ID=" & CInt(LotStatus.正常使用) & " Or Status_ID=" & CInt(LotStatus.成品备货) & ") " & vbCrLf &
                "                And Ac_Date>" & Date_Y(ByDate) & " Group By Item_ID "
                    ' Fragments are joined with Union All so that rows from different books are
                    ' not merged as duplicates before they are summed. Each book list must hold at
                    ' least one book for the subquery to be non-empty.
                    If L = 0 Then
                        SumStr = SS
                    Else
                        SumStr &= vbCrLf & " Union All " & vbCrLf & SS
                    End If
                Next

                ' Each temp table is created in the batch before the later statements that read
                ' it, so the order of these appends matters.
                Str &= GetTempTable("#AfterByDateDQ")
                Dim AfterByDate As String = "Select Item_ID, Sum(DQ) As DQ Into #AfterByDateDQ From (" & SumStr & ") As UAC Group By Item_ID; " & vbCrLf
                Str &= AfterByDate

                Str &= GetTempTable("#InvNow")
                ' Current on-hand per item, limited to the same two statuses used for the movement
                ' sum so that the two sides stay comparable.
                Dim InvNow As String = "Select Item_ID, Sum(Inv_Qty) As InvQty Into #InvNow From " & InvTable & " Where  (Status_ID=" & CInt(LotStatus.正常使用) & " Or Status_ID=" & CInt(LotStatus.成品备货) & ") " & " Group By Item_ID; "
                Str &= InvNow


                Str &= GetTempTable("#InvThen")
                ' Stock at ByDate is current stock minus net movement since then. For example, 100
                ' now with DQ 30 gives 70. The Union of IDs keeps items found on only one side,
                ' and Isnull treats the missing side as 0. Zero or negative results are dropped.
                Str &= " Select UI.Item_ID, Isnull(N.InvQty,0) - Isnull(D.DQ,0) As InvThen 
        Into #InvThen
        From (Select Item_ID From #AfterByDateDQ Union Select Item_ID From #InvNow) As UI 
        Left Join #AfterByDateDQ As D On UI.Item_ID=D.Item_ID
        Left Join #InvNow As N On N.Item_ID=UI.Item_ID
        Where Isnull(N.InvQty,0) - Isnull(D.DQ,0)> 0 ; "


                '2. 计算期末已经记账的物料的最后入库/出库时间 
                '2.1 每个物料的最后出库时间（1,4,13,2,8,11） -1703:转仓成品只能到制令，因此不能作为库存出库的依据"
                Dim Ac_Books0 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, HDBeginDate, TodayDate0)
                Dim MDX As String = ""
                For L = 0 To Ac_Books0.Count - 1
                    Dim Ac_B As Ac_Book = Ac_Books0(L)
                    ' For each book up to ByDate, this takes the latest date of any outbound-type
                    ' title and the earliest date of any inbound-type title. Case-When returns
                    ' null for other titles, so Max and Min ignore them.
                    Dim SS As String = "Select Item_ID, Max(Case When Ac_Title_ID In (" & CInt(Para_IDs.材料领用) & "," & CInt(Para_IDs.材料其他出库) & "," & CInt(Para_IDs.材料其他出库_记帐) & "," & CInt(Para_IDs.材料换货出库) & "," & CInt(Para_IDs.材料其它出库_直接送货) & "," & CInt(Para_IDs.材料换货出库_直接送货) & "," & CInt(Para_IDs.一般材收) & "," & CInt(Para_IDs.加工运输返回) & "," & CInt(Para_IDs.进料退回) & "," & CInt(Para_IDs.补偿贸易收回) & "," & CInt(Para_IDs.补偿贸易收回_记帐) & "," & CInt(Para_IDs.材料生产领用计件) & "," & CInt(Para_IDs.材料生产领用计件__记帐) & "," & CInt(Para_IDs.制令生产领料) & ") Then Ac_Date Else Null End) As MaxOutDate, Min(Case When Ac_Title_ID In (" & CInt(Para_IDs.采购收货) & "," & CInt(Para_IDs.挂帐采购) & "," & CInt(Para_IDs.加工件入库) & "," & CInt(Para_IDs.进料非加工物料入库) & "," & CInt(Para_IDs.材料非定置仓返回) & "," & CInt(Para_IDs.材料产品车间作业完成入库) & "," & CInt(Para_IDs.汇入仓库入库) & "," & CInt(Para_IDs.其他入库至非定制仓) & "," & CInt(Para_IDs.其他入库) & "," & CInt(Para_IDs.加工件车间作业入库) & "," & CInt(Para_IDs.盘盈) & ") Then Ac_Date Else Null End) As MInInDate  " &
                    " From [" & Ac_B.Ac_Table & "] As T " & vbCrLf &
                    "                    Where Ac_Date<=" & Date_Y(ByDate) & " " & vbCrLf &
                    "                    Group By Item_ID "
                    If L = 0 Then
                        MDX = SS
                    Else
                        MDX &= " Union All " & SS
                    End If
                Next

                Str &= GetTempTable("#MaxIODate")
                ' Merges the per-book rows: the latest outbound date across all books and the
                ' earliest inbound date across all books per item.
                Dim MaxIODate As String = "Select Item_ID, Max(MaxOutDate) As MaxOutDate, Min(MinInDate) As MinInDate Into #MaxIODate 
                From (" & MDX & ") As MDX Group By Item_ID ; "
                Str &= MaxIODate


                '2.2 每个物料的距离 最后出库/入库时间 <HDDate 的物料，说明已经最后出库时间已经超期，这些物料应该全部包括之内；

                '3.获取所有最新的已经记帐的包含的物料的最后两个月出库/入库的记录
                Dim Ac_Books1 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, HDBeginDate, TodayDate0)
                Dim UI0 As String = ""
                For L = 0 To Ac_Books1.Count - 1
                    Dim Ac_B1 As Ac_Book = Ac_Books1(L)
                    ' Finds items with an outbound-type title on or after HDDate. There is no
                    ' upper date bound, so issues after ByDate also mark an item as recently used.
                    Dim SS As String = "Select Distinct Item_ID From [" & Ac_B1.Ac_Table & "] As T " &
                    " Where  Ac_Date>='" & Date_To_Short_String(HDDate) & "'  And Ac_Title_ID In (" & CInt(Para_IDs.材料领用) & "," & CInt(Para_IDs.材料其他出库) & "," & CInt(Para_IDs.材料其他出库_记帐) & "," & CInt(Para_IDs.材料换货出库) & "," & CInt(Para_IDs.材料其它出库_直接送货) & "," & CInt(Para_IDs.材料换货出库_直接送货) & "," & CInt(Para_IDs.加工运输返回) & "," & CInt(Para_IDs.一般材收) & "," & CInt(Para_IDs.进料退回) & "," & CInt(Para_IDs.补偿贸易收回) & "," & CInt(Para_IDs.补偿贸易收回_记帐) & "," & CInt(Para_IDs.材料生产领用计件) & "," & CInt(Para_IDs.材料生产领用计件__记帐) & "," & CInt(Para_IDs.制令生产领料) & ") "
                    If L = 0 Then
                        UI0 = SS
                    Else
                        ' Plain Union is used here because only distinct IDs matter, not counts.
                        UI0 &= " Union " & SS
                    End If
                Next
                Str &= GetTempTable("#RecentUsedItems")
                Str &= "Select Distinct Item_ID Into #RecentUsedItems From (" & UI0 & ") As RS; "

                '4. 使用TAGS中的时间进行汇总呆滞时长
                '选择所有的物料剔除最近有过出入库的物料,同时剔除最后出入库的时间大于HDBegin物料
                InvTable = iBu.Get_Inv_Table_ByType(BT)(0)

                ' Keeps items with positive stock at ByDate that have no recent outbound movement
                ' and whose earliest inbound date is before HDDate or unknown. 呆滞天数 is the number
                ' of days from the last outbound date to ByDate. For example, a last issue 200
                ' days before ByDate gives 200. It is null when no outbound date was found in the
                ' window.
                Str &= "Select Item.Item_ID, Item.Item_Name as 名称, Item.Item As 物料编码, Item.Item_Spec2 as 规格,
                V.InvThen As 当时库存, MD.MaxOutDate As 最后出库日期, Datediff(day, MD.MaxOutDate," & Date_Y(ByDate) & ") As 呆滞天数
                From #InvThen As V
                Inner Join Item On Item.Item_ID=V.Item_ID
                Left Join #MaxIODate As MD On MD.Item_ID=Item.Item_ID
                Where Not V.Item_ID In (Select Item_ID From #RecentUsedItems) 
                And (MD.MinInDate Is null Or MD.MinInDate<" & Date_Y(HDDate) & ")"
            ' The same four steps as the parts case, but every grouping and join uses both
            ' Product_ID and Item_ID, with finished-goods title IDs in place of material ones.
            Case Ac_Book_Type.成品帐
                Dim Ac_Books As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, ByDate, TodayDate0)
                '1.计算截止ByDate，至今的记账的库存差额
                Dim SumStr As String = ""
                For L As Integer = 0 To Ac_Books.Count - 1
                    Dim SS As String = ""
                    SS = "Select Product_ID, Item_ID, Sum(Ac_Quantity*Ac_IO) As DQ From " & Ac_Books(L).Ac_Table & " Where (Status_ID=" & CInt(LotStatus.正常使用) & " Or Status_ID=" & CInt(LotStatus.成品备货) & ") " & vbCrLf &
                "                And Ac_Date>" & Date_Y(ByDate) & " Group By Product_ID, Item_ID "
                    If L = 0 Then
                        SumStr = SS
                    Else
                        SumStr &= vbCrLf & " Union All " & vbCrLf & SS
                    End If
                Next

                Str &= GetTempTable("#AfterByDateDQ")
                Dim AfterByDate As String = "Select Product_ID, Item_ID, Sum(DQ) As DQ Into #AfterByDateDQ From (" & SumStr & ") As UAC Group By Product_ID, Item_ID; " & vbCrLf
                Str &= AfterByDate

                Str &= GetTempTable("#InvNow")
                Dim InvNow As String = "Select Product_ID, Item_ID, Sum(Inv_Qty) As InvQty Into #InvNow From " & InvTable & " Where  (Status_ID=" & CInt(LotStatus.正常使用) & " Or Status_ID=" & CInt(LotStatus.成品备货) & ") " & " Group By Product_ID, Item_ID; "
                Str &= InvNow

                Str &= GetTempTable("#InvThen")
                ' Both keys are joined, so the same Product_ID with different Item_IDs is rolled
                ' back separately.
                Str &= " Select UI.Product_ID, UI.Item_ID, Isnull(N.InvQty,0) - Isnull(D.DQ,0) As InvThen 
        Into #InvThen
        From (Select Product_ID, Item_ID From #AfterByDateDQ Union Select Product_ID, Item_ID From #InvNow) As UI 
        Left Join #AfterByDateDQ As D On UI.Item_ID=D.Item_ID And  UI.Product_ID=D.Product_ID
        Left Join #InvNow As N On N.Item_ID=UI.Item_ID And N.Product_ID=UI.Product_ID
        Where Isnull(N.InvQty,0) - Isnull(D.DQ,0)> 0 ; "

                '2. 计算期末已经记账的物料的最后入库/出库时间 
                '2.1 每个物料的最后出库时间（1,4,13,2,8,11） -1703:转仓成品只能到制令，因此不能作为库存出库的依据"
                '2.2 每个物料的距离 最后出库/入库时间 <HDDate 的物料，说明已经最后出库时间已经超期，这些物料应该全部包括之内；
                Dim Ac_Books0 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, HDBeginDate, TodayDate0)
                Dim MDX As String = ""
                For L = 0 To Ac_Books0.Count - 1
                    Dim Ac_B As Ac_Book = Ac_Books0(L)
                    ' Outbound titles here are sales and other finished-goods shipments. Inbound
                    ' titles are production, outsourced and return receipts.
                    Dim SS As String = "Select Product_ID, Item_ID, Max(Case When Ac_Title_ID In (" & CInt(Para_IDs.成品出库_销售) & "," & CInt(Para_IDs.成品出库_补偿贸易) & "," & CInt(Para_IDs.成品其它出库_记帐) & "," & CInt(Para_IDs.成品换货出库) & "," & CInt(Para_IDs.成品出库_特殊) & ") Then Ac_Date Else Null End) As MaxOutDate, Min(Case When Ac_Title_ID In (" & CInt(Para_IDs.制令完工收货) & "," & CInt(Para_IDs.制令超量完工收货) & "," & CInt(Para_IDs.补偿贸易退回) & "," & CInt(Para_IDs.成品出货返回) & "," & CInt(Para_IDs.委外完工收货) & "," & CInt(Para_IDs.成品其它入库_记帐) & ") Then Ac_Date Else Null End) As MinInDate  " &
                    " From [" & Ac_B.Ac_Table & "] As T " & vbCrLf &
                    "                    Where Ac_Date<=" & Date_Y(ByDate) & " " & vbCrLf &
                    "                    Group By Product_ID, Item_ID "
                    If L = 0 Then
                        MDX = SS
                    Else
                        MDX &= " Union All " & SS
                    End If
                Next

                Str &= GetTempTable("#MaxIODate")
                Dim MaxIODate As String = "Select Product_ID,Item_ID, Max(MaxOutDate) As MaxOutDate, Min(MinInDate) As MinInDate Into #MaxIODate 
                From (" & MDX & ") As MDX Group By Product_ID,Item_ID ; "
                Str &= MaxIODate

                '3.获取所有最新的已经记帐的包含的物料的最后两个月出库/入库的记录
                Dim Ac_Books1 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, HDDate, TodayDate0)
                Dim UI0 As String = ""
                For L = 0 To Ac_Books1.Count - 1
                    Dim Ac_B1 As Ac_Book = Ac_Books1(L)
                    ' Only Product_ID is collected, so a recent shipment excludes the product for
                    ' every Item_ID it has.
                    Dim SS As String = "Select Distinct Product_ID From [" & Ac_B1.Ac_Table & "] As T " &
                    " Where  Ac_Date>='" & Date_To_Short_String(HDDate) & "'  And Ac_Title_ID In (" & CInt(Para_IDs.成品出库_销售) & "," & CInt(Para_IDs.成品出库_补偿贸易) & "," & CInt(Para_IDs.成品其它出库_记帐) & "," & CInt(Para_IDs.成品换货出库) & "," & CInt(Para_IDs.成品出库_特殊) & ") "
                    If L = 0 Then
                        UI0 = SS
                    Else
                        UI0 &= " Union " & SS
                    End If
                Next
                Str &= GetTempTable("#RecentUsedItems")
                Str &= "Select Distinct Product_ID Into #RecentUsedItems From (" & UI0 & ") As RS; "

                '4. 使用TAGS中的时间进行汇总呆滞时长
                '选择所有的物料剔除最近有过出入库的物料,同时剔除最后出入库的时间大于HDBegin物料
                InvTable = iBu.Get_Inv_Table_ByType(BT)(0)

                Str &= "Select Product.Product_ID,V.Item_ID, Product.Abb as 产品通称, Product.Product_PartNo As 客户零件号,
                V.InvThen As 当时库存, MD.MaxOutDate As 最后出库日期, Datediff(day, MD.MaxOutDate," & Date_Y(ByDate) & ") As 呆滞天数
                From #InvThen As V
                Inner Join Product On V.Product_ID=Product.Product_ID
                Left Join #MaxIODate As MD On MD.Product_ID=V.Product_ID And MD.Item_ID=V.Item_ID
                Where Not V.Product_ID In (Select Product_ID From #RecentUsedItems) 
                And (MD.MinInDate Is null Or MD.MinInDate<" & Date_Y(HDDate) & ")"
            Case Else
                ' Any other book type skips the query entirely.
                Return Nothing
        End Select
        ' The whole batch runs in a single call, so the # temp tables created earlier are visible
        ' to the final Select.
        Return GetTable(Str, True)
    End Function
#End Region

#Region "查询帐本记账记录"
    ''' <summary>
    ''' Widens the range to whole days and returns this book's records with Ac_Date inclusive
    ''' between the two ends, filtered by the text filter. Book types other than the three listed
    ''' return Nothing.
    ''' </summary>
    Public Function Get_Ac_Before_Date(SD0 As Date, ED0 As Date, Filter As String, Optional Precise As Boolean = False) As System.Data.DataTable
        Dim SD As Date = New Date(SD0.Year, SD0.Month, SD0.Day, 0, 0, 0)
        ' Any time on ED0 becomes 23:59:59 that day, so records booked late on the end date are
        ' included.
        Dim ED As Date = New Date(ED0.Year, ED0.Month, ED0.Day, 23, 59, 59)
        Dim L0 As String = Date_To_SQL_String(SD)
        Dim L1 As String = Date_To_SQL_String(ED)
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Dim Str As String
                If Not Precise Then
                    Str = "Select " & Ac_Part_Field() & Ac_Part_From_Table() & "Where " & " Ac_Date>=" & "'" & L0 & "' " & " And Ac_Date<=" & "'" & L1 & "' " & " And " & Ac_Part_Filter(Filter, False)
                Else
                    Str = "Select " & Ac_Part_Field() & Ac_Part_From_Table() & "Where " & " Ac_Date>=" & "'" & L0 & "' " & " And Ac_Date<=" & "'" & L1 & "' " & " And " & Ac_Part_Filter(Filter, False)
                End If
                Return GetTable(Str, True)
            Case Ac_Book_Type.成品帐
                Dim Str As String
                If Not Precise Then
                    Str = "Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where " & " Ac_Date>=" & "'" & L0 & "' " & " And Ac_Date<=" & "'" & L1 & "' " & " And " & Ac_Pro_Filter(Filter, False)
                Else
                    Str = "Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where " & " Ac_Date>=" & "'" & L0 & "' " & " And Ac_Date<=" & "'" & L1 & "' " & " And " & Ac_Pro_Filter(Filter, False)
                End If
                Return GetTable(Str, True)
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Dispatches by book type to the part or product sum routine, passing the caller's original
    ''' dates. Other types return Nothing.
    ''' </summary>
    Public Function Get_Ac_Before_Date_Sum(SD0 As Date, ED0 As Date, Filter As String, Optional Precise As Boolean = False) As System.Data.DataTable
        Dim SD As Date = New Date(SD0.Year, SD0.Month, SD0.Day, 0, 0, 0)
        Dim ED As Date = New Date(ED0.Year, ED0.Month, ED0.Day, 23, 59, 59)
        Dim L0 As String = Date_To_SQL_String(SD)
        Dim L1 As String = Date_To_SQL_String(ED)
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                Return Get_Ac_Before_Date_Sum_Part(SD0, ED0, Filter, Precise)
            Case Ac_Book_Type.成品帐
                Return Get_Ac_Before_Date_Sum_Pro(SD0, ED0, Filter, Precise)
        End Select
        Return Nothing
    End Function

#End Region


End Class

Imports DataControl

Partial Public Class Ac_Book

#Region "Query Inventory"

    ''' <summary>
    ''' Returns one page of stock rows for the current book by building one SQL batch per book type
    ''' and running it through GetTable. The part books and the product book also list items or
    ''' PS_IDs with no current stock, as zero rows. The external-store books return an unpaged
    ''' breakdown per facility. PageNi is a row offset, not a page number: PageNi 40 with
    ''' NumberInPage 20 returns rows 41 to 60 in No order. Book types with no branch, including
    ''' 在途货物帐, return Nothing.
    ''' </summary>
    Function DB_Get_Inv_Good(Filter As String, OverDays As Integer, PageNi As Integer, NumberInPage As Integer) As DataTable
        ' tb holds Inv_Table, and the SQL below splices in both spellings for the same stock
        ' table.
        Dim tb = Inv_Table
        Dim acType = Ac_Type
        Select Case acType
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                ' #III collects Item_IDs that appear in the book tables read below but have no row
                ' in the current stock table; the second half of the Union turns them into
                ' zero-stock rows. The existence check first drops any copy left on the same
                ' connection by an earlier call, because a # table lives for the whole session.
                Dim sqlCreateTempTable As String = " if object_id('tempdb..#III') is not null "
                sqlCreateTempTable = sqlCreateTempTable & " drop table #III ; "
                sqlCreateTempTable = sqlCreateTempTable & " Create Table #III ([Item_ID] [bigint] NULL );"
                ' The order of this list decides which book tables the window below reads.
                Dim Ac_Book_Names As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                ' Only the last three names are read. With 5 names i runs from 2 to 4, and with 2
                ' names from 0 to 1. With no names the body never runs, #III stays empty and no
                ' zero rows are added.
                For i = Math.Max(0, Ac_Book_Names.Count - 3) To Ac_Book_Names.Count - 1
                    ' The Not In guard keeps each Item_ID once in #III when several books share
                    ' it. The name is bracketed because it is spliced in as a table identifier.
                    sqlCreateTempTable = sqlCreateTempTable & " Insert Into #III Select Distinct Item_ID From [" & Ac_Book_Names(i) & "] Where Not Item_ID In (Select Item_ID From #III); "
                Next
                ' Removing IDs still present in the stock table keeps the two halves of the Union
                ' disjoint, so an item never shows both a real row and a zero row.
                sqlCreateTempTable = sqlCreateTempTable & " Delete From #III Where Item_ID In (Select Distinct Item_ID From [" & Inv_Table & "]);"

                ' #InvItem is the driving set: every distinct Item_ID in the stock table, whatever
                ' its status. An item whose rows all have a status other than 101 still appears,
                ' with NULL 库存 from the left join.
                Dim SqlCreateInvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                SqlCreateInvItem = SqlCreateInvItem & "Select Distinct Item_ID Into #InvItem From " & tb & "; "


                Dim InvPart As String
                ' Gives each item a shelf life in days, falling back to OverDays when
                ' Quality_Guarantee_Days is NULL, zero or negative. With OverDays 180, an item
                ' with NULL gets 180 and one with 90 keeps 90. This text is inlined as a derived
                ' table in both the expired and the nearly-expired subqueries.
                Dim SqlQuality As String = "Select Item_ID, Case When Isnull(Quality_Guarantee_Days,0)<=0 Then " & OverDays & " Else Quality_Guarantee_Days End As Quality_Days From Item "

                ' The Wujin layout skips #InvItem and paging. Its first half inner-joins the
                ' status 101 totals, so only items with status 101 stock appear, and every
                ' matching row is returned regardless of PageNi and NumberInPage.
                If Wujin Then
                    ' Expired and nearly-expired stock compare lot age in days with Quality_Days;
                    ' take Quality_Days 90. Age 70 leaves 20, inside 0 to 30, so it counts as
                    ' nearly expired. Age 90 leaves 0, which is still nearly expired and not
                    ' expired, since 90 > 90 fails. Age 95 counts as expired only. The zero-row
                    ' half applies the item filter in its join condition rather than in a Where.
                    InvPart = sqlCreateTempTable & " Select I.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格,Item_Unit As 单位, Item.Quality_Guarantee_Days As 质保天数, " &
                       " Inv As 库存,NearlyOverInv As 接近过期库存, OverInv As 过期库存, Inv_Value As 库存金额  From " &
                       " (Select a.item_id, Sum(a.Inv_Qty)As Inv,sum(a.Inv_Value) As Inv_Value From " & tb & " As A " &
                       " Where status_id=101 Group By a.Item_ID) As I " &
                       " Left Join " &
                       " (Select A.item_id, Sum(A.Inv_Qty) As OverInv From " & tb & " As A " &
                       " Inner Join Lot On A.LotID=Lot.LotID " &
                       " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                       " Where DateDiff(day,LotDate,GetDate())>OverDaysTable.Quality_Days And A.Status_id=101 Group By A.Item_ID) As I_Over" &
                       " On I.Item_ID=I_Over.Item_ID " &
                       " Left Join " &
                       " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv From " & tb & " As A " &
                       " Inner Join Lot On A.LotID=Lot.LotID " &
                       " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                       " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=101 Group By A.Item_ID) As I_NearlyOver" &
                       " On I.Item_ID=I_NearlyOver.Item_ID " &
                       " Inner Join Item On Item.Item_ID=I.Item_ID " &
                       " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) &
                       " Union " & vbCrLf &
                       " Select Item.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格 ,Item_Unit As 单位, Item.Quality_Guarantee_Days As 质保天数," &
                       " 0 As 库存,0 As 接近过期库存,0 As 过期库存, 0 As Inv_Value  From " &
                       " Item " &
                       " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                       " And " & t_Item.SQL_Item_Filter(Filter, False)
                Else

                    ' Each left-joined subquery is grouped by Item_ID, so it adds at most one row
                    ' per item and the joins never multiply rows. No orders the output: stock rows
                    ' take WMRO.No or 99999, and zero rows take WMRO.No+99999 or 199998. A zero
                    ' row with WMRO.No 5 therefore sorts at 100004, after a stock row with no WMRO
                    ' entry. A Union takes its column names from the first Select, so the second
                    ' half needs only the same column count and order. Union also removes exact
                    ' duplicate rows.
                    Dim InvGood As String = "Select Isnull(WMRO.No,99999) As No, VI.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格, Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数,Inv As 库存, OverThreeMonthsInv As 超三个月库存, NearlyOverInv As 接近过期库存, OverInv As 过期库存, BadInv As 不合格数, BackInv As 备品数,SafeInv.Safe_Abso_Max As 最高安全库存,SafeInv.Safe_Abso_Min As 最低安全库存  From #InvItem As VI " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.Item_id, Sum(A.Inv_Qty) As Inv From " & tb & " As A " &
                                   " Where status_id=101" &
                                   " Group By A.Item_ID) As GoodInv On VI.Item_ID = GoodInv.Item_ID " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.Item_id, Sum(A.Inv_Qty) As OverThreeMonthsInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Where status_id=101" &
                                   " And Lot.LotDate<=DateAdd(month,-3,GetDate()) " &
                                   " Group By A.Item_ID) As OverThreeMonthsInv On VI.Item_ID = OverThreeMonthsInv.Item_ID " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As OverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where DateDiff(day,LotDate,GetDate()) > OverDaysTable.Quality_Days And A.Status_id=101 Group By A.Item_ID) As I_Over" &
                                   " On VI.Item_ID=I_Over.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=101 Group By A.Item_ID) As I_NearlyOver" &
                                   " On VI.Item_ID=I_NearlyOver.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BadInv From " & tb & " As A " &
                                   " Where A.Status_id <> 101" &
                                   " And A.Status_id <> 106" &
                                   " Group By A.Item_ID) As BadInv" &
                                   " On VI.Item_ID=BadInv.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BackInv From " & tb & " As A " &
                                   " Where A.Status_id=106" &
                                   " Group By A.Item_ID) As BackInv On VI.Item_ID=BackInv.Item_ID " &
                                   " Inner Join Item On Item.Item_ID=VI.Item_ID " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Left Join SafeInv On VI.Item_ID=SafeInv.Item_ID And SafeInv.Cal_Type=1 And SafeInv.Deleted=0 And SafeInv.Deleted_Time Is Null " &
                                   " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) &
                                   " Union " & vbCrLf &
                                   " Select (Case When WMRO.No Is null Then 99999+99999 Else WMRO.No+99999 End) As No, Item.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数," &
                                   " 0 As 库存, Null As 超三个月库存,Null As 接近过期库存, NULL As 过期库存,NULL As 不合格数,NULL As 备品数,SafeInv.Safe_Abso_Max 最高安全库存,SafeInv.Safe_Abso_Min 最低安全库存  From " &
                                   " Item " &
                                   " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Left Join SafeInv On Item.Item_ID=SafeInv.Item_ID And SafeInv.Cal_Type=1 And SafeInv.Deleted=0 And SafeInv.Deleted_Time Is Null " &
                                   " Where  " & t_Item.SQL_Item_Filter(Filter, False)

                    ' The wrapper drops No from the output but still orders by it, because
                    ' Offset/Fetch requires an Order By. Paging covers the combined stock and zero
                    ' rows.
                    InvGood = "Select Item_ID,物料编码,名称,规格, 单位,质保天数,库存,最高安全库存,最低安全库存,超三个月库存,接近过期库存,过期库存,不合格数,备品数 From (" & InvGood & ") As XXX Order By No" &
                                " Offset " & PageNi & " Rows Fetch Next " & NumberInPage & " Rows Only "

                    ' The temp-table scripts come first in the same batch so that #III and
                    ' #InvItem exist when the final Select reads them.
                    InvPart = sqlCreateTempTable & SqlCreateInvItem & InvGood
                End If

                '搜索数据
                Dim InvTable As DataTable = GetTable(InvPart, True)

                ' These two lookups run only for the non-Wujin layout and only on the rows of the
                ' fetched page. Each receives the table and the name of its key column.
                If Not Wujin Then
                    Query_Part_Inv_Ex_St_Info(Bu, InvTable, "Item_ID")

                    Query_Part_Good_Inv_Add_Item_Version(Bu, InvTable, "Item_ID")
                End If

                ' Runs for both layouts, on whatever rows GetTable returned.
                Query_Part_Good_Inv_Add_Three_Months_In_Warehouse(Bu, InvTable, "Item_ID")

                Return InvTable
            Case Ac_Book_Type.成品帐
                ' #InvPS plays the role of #InvItem for products: it holds every distinct PS_ID in
                ' the stock table, regardless of status.
                Dim SqlCreateProTable As String = "If Object_ID('tempdb..#InvPS') is not null drop table #InvPS; " & vbCrLf
                SqlCreateProTable = SqlCreateProTable & "Select Distinct PS_ID Into #InvPS From " & tb & "; "

                Dim sqlCreateTempTable As String = " if object_id('tempdb..#ZeroI') is not null "
                sqlCreateTempTable = sqlCreateTempTable & " drop table #ZeroI ; "
                sqlCreateTempTable = sqlCreateTempTable & " Create Table #ZeroI ([PS_ID] [bigint] NULL );"
                Dim Ac_Book_Names As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                ' Unlike the part books, this loop reads every book name, not only the last three.
                ' An empty list leaves #ZeroI empty.
                For i = 0 To Ac_Book_Names.Count - 1
                    sqlCreateTempTable = sqlCreateTempTable & " Insert Into #ZeroI Select Distinct PS_ID From [" & Ac_Book_Names(i) & "] Where Not PS_ID In (Select PS_ID From #ZeroI); "
                Next
                ' Same disjointness step as for #III: PS_IDs still in stock are removed so that
                ' none gets both a stock row and a zero row.
                sqlCreateTempTable = sqlCreateTempTable & " Delete From #ZeroI Where PS_ID In (Select Distinct PS_ID From [" & Inv_Table & "]);"


                ' Expired stock here compares lot age with OverDays alone, with no per-product
                ' shelf life. With OverDays 180, a lot 181 days old counts and one 180 days old
                ' does not. The zero-row half takes only the PS_Version whose PS_Version equals
                ' Product.Product_Version. Union All keeps rows without a duplicate check, and the
                ' #ZeroI delete already keeps the halves apart. The same No scheme as the part
                ' branch puts zero rows after stock rows.
                Dim InvGood As String = "Select Isnull(WMRO.No,99999) As No, PS_Version.PS_ID, Product.Item_ID,Product.abb As 产品通称, Product.Product_Chinese_name As 名称, " &
                                      " Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本, PS_Version.Active As 在产, dbo.Get_Product_Version_Latest(PS_Version.Product_ID) As 最新版本," &
                                      "dbo.Get_Product_Sale_CF(PS_Version.Product_ID) As 销售客户,Inv As 库存, OverThreeMonthsInv As 超三个月库存, OverInv As 过期库存,BadInv As 冻结库存, BackInv As 备品数  From #InvPS As IP " & vbCrLf &
                                      " Left Join (Select PS_ID, Sum(Inv_Qty) As Inv From " & Inv_Table & "  Where Status_ID=101 Group By PS_ID) As GoodInv On IP.PS_ID=GoodInv.PS_ID " & vbCrLf &
                                      " Left Join (Select PS_ID, Sum(Inv_Qty) As OverThreeMonthsInv From " & Inv_Table & " " &
                                      " Inner Join Lot On " & Inv_Table & ".LotID=Lot.LotID" &
                                      " And Lot.LotDate<=DateAdd(month,-3,GetDate()) " &
                                      " Where Status_ID=101 Group By PS_ID) As OverThreeMonthsInv On IP.PS_ID=OverThreeMonthsInv.PS_ID " & vbCrLf &
                                      " Left Join " &
                                       " (Select A.PS_id, Sum(A.Inv_Qty) As OverInv From " & tb & " As A " &
                                       " Inner Join Lot On A.LotID=Lot.LotID " &
                                       " Where Status_ID=101 And DateDiff(day,LotDate,GetDate())>" & OverDays & " Group By A.PS_ID) As I_Over" &
                                       " On IP.PS_ID = I_Over.PS_ID " & vbCrLf &
                                      " Left Join (Select PS_ID, Sum(Inv_Qty) As BadInv From " & Inv_Table & "  Where Status_ID<>101 And Status_ID <>106 Group By PS_ID) As BadInv On IP.PS_ID=BadInv.PS_ID " & vbCrLf &
                                      " Left Join (Select PS_ID, Sum(Inv_Qty) As BackInv From " & Inv_Table & "  Where Status_ID = 106 Group By PS_ID) As BackInv On IP.PS_ID=BackInv.PS_ID " & vbCrLf &
                                      "Inner Join PS_Version On PS_Version.PS_ID=IP.PS_ID " &
                                      "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID " &
                                      " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=2" &
                                      " Where " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name,dbo.Get_Product_Sale_CF(PS_Version.Product_ID)", "PS_Version.PS_ID,Product.Item_ID", Filter) &
                                      " Union All " &
                                      "Select (Case When WMRO.No is null Then 99999+99999 Else WMRO.No+99999 End) As No, PS_Version.PS_ID,Product.Item_ID," &
                                      " Product.abb As 产品通称, Product.Product_Chinese_name As 名称, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,PS_Version.Active As 在产, dbo.Get_Product_Version_Latest(PS_Version.Product_ID) As 最新版本," &
                                      "dbo.Get_Product_Sale_CF(PS_Version.Product_ID) As 销售客户,0 As 库存,Null As 超三个月库存, Null As 过期库存, Null As 冻结库存, Null As 备品数 From Product" &
                                      " Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID " &
                                      " And Product.Product_Version = PS_Version.PS_Version " &
                                      " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=2" &
                                      " Where PS_Version.PS_ID In (Select PS_ID From #ZeroI) " &
                                      " And " & SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name,dbo.Get_Product_Sale_CF(PS_Version.Product_ID)", "PS_Version.PS_ID,Product.Item_ID", Filter)

                ' Applies the same row-offset paging as the part branch, ordering by No without
                ' returning it.
                InvGood = "Select PS_ID, Item_ID,产品通称,名称,客户零件编号,版本,在产,最新版本,销售客户,库存,超三个月库存,过期库存,冻结库存,备品数 From (" & InvGood & ") As XXX Order By NO " &
                          " Offset " & PageNi & " Rows Fetch Next " & NumberInPage & " Rows Only "

                Dim InvPro As String = sqlCreateTempTable & SqlCreateProTable & InvGood
                Dim InvTable As DataTable = GetTable(InvPro, True)

                ' The follow-up steps run on the fetched page in this order. The stock adjustment
                ' is handed the names of the two columns it works on, 库存 and 冻结库存, so those
                ' aliases above must keep these names.
                Query_Pro_Inv_Ex_St_Info(Bu, InvTable, "PS_ID")

                Adjust_Pro_Inv_By_Bad_Pallet(Bu, InvTable, "库存", "冻结库存")

                ' Product rows carry Product.Item_ID, so the same Item_ID-keyed lookup used for
                ' the part books can run here.
                Query_Part_Good_Inv_Add_Three_Months_In_Warehouse(Bu, InvTable, "Item_ID")



                Return InvTable

            ' These two books return every matching row, with no paging and no zero rows, and
            ' OverDays is not used.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Dim sqlStr As String
                Dim lt = Bu.Lot_Table
                ' Sum over Case turns lot statuses into columns, one sum per LotStatus_ID, grouped
                ' by PS_ID and the lot's Des_ID. Des_ID is renamed CF_ID and inner-joined to
                ' Customer_Facility, so rows whose Des_ID matches no facility are left out.
                ' Statuses other than the five listed add nothing to any column. The lot table
                ' comes from Bu.Lot_Table rather than the plain Lot table used elsewhere.
                sqlStr = "Select CF.CF_ID, CF.CF_Chinese_Name As 客户工厂, PS_Version.Product_ID, PS_Version.PS_ID, Product.Item_ID,Product.abb As 产品通称, Product.Product_Chinese_name As 名称," &
               " Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,GoodInvQty As 配套库存,BakInvQty As 备品库存, InvQty102 As 暂停使用, InvQty107 As 零公里退货, InvQty108 As 三包退货 From " &
           "(Select Des_ID As CF_ID, PS_ID,  Sum(Case When Lot.LotStatus_ID=101 Then Inv_Qty Else 0 End) As GoodInvQty, " &
                       " Sum(Case When Lot.LotStatus_ID=106 Then Inv_Qty Else 0 End) As BakInvQty, " &
                       " Sum(Case When Lot.LotStatus_ID=102 Then Inv_Qty Else 0 End) As InvQty102, " &
                       " Sum(Case When Lot.LotStatus_ID=107 Then Inv_Qty Else 0 End) As InvQty107, " &
                       " Sum(Case When Lot.LotStatus_ID=108 Then Inv_Qty Else 0 End) As InvQty108 " &
                       " From " & Inv_Table & " As Inv " &
                       " Inner Join " & lt & " As Lot On Lot.LotID=Inv.LotID " &
                       " Group By PS_ID,Lot.Des_ID) As Inv Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID " &
                    "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID " &
           " Inner Join Customer_Facility As CF On CF.CF_ID=Inv.CF_ID " &
           " Where " & SQL_MakeUp_Multi_Filter("CF.CF_Chinese_Name,Product.Product_PartNo,Product.Abb,Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name", "Product.Product_ID,PS_Version.PS_ID,Product.Item_ID", Filter)
                Return GetTable(sqlStr, True)


            ' No statement follows, so this book type ends the function with its default value,
            ' Nothing.
            Case Ac_Book_Type.在途货物帐

        End Select
    End Function

    ''' <summary>
    ''' Unpaged variant of the part query, limited to Item_Type_ID 4 in both halves of the Union and
    ''' returning the nine columns picked by the wrapper below. Only 零部件帐 has a branch. Any other
    ''' book type, and the Wujin layout, return Nothing.
    ''' </summary>
    Function DB_Get_Inv_Package_Material_Good(Filter As String, OverDays As Integer) As DataTable
        Dim tb = Inv_Table
        Dim acType = Ac_Type
        Select Case acType
            Case Ac_Book_Type.零部件帐
                Dim sqlCreateTempTable As String = " if object_id('tempdb..#III') is not null "
                sqlCreateTempTable = sqlCreateTempTable & " drop table #III ; "
                sqlCreateTempTable = sqlCreateTempTable & " Create Table #III ([Item_ID] [bigint] NULL );"
                Dim Ac_Book_Names As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                ' Uses the same window of the last three books as DB_Get_Inv_Good: with 4 names, i
                ' runs from 1 to 3.
                For i = Math.Max(0, Ac_Book_Names.Count - 3) To Ac_Book_Names.Count - 1
                    sqlCreateTempTable = sqlCreateTempTable & " Insert Into #III Select Distinct Item_ID From [" & Ac_Book_Names(i) & "] Where Not Item_ID In (Select Item_ID From #III); "
                Next
                ' IDs with current stock are removed so that each item gets either a stock row or
                ' a zero row, not both.
                sqlCreateTempTable = sqlCreateTempTable & " Delete From #III Where Item_ID In (Select Distinct Item_ID From [" & Inv_Table & "]);"

                Dim SqlCreateInvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                SqlCreateInvItem = SqlCreateInvItem & "Select Distinct Item_ID Into #InvItem From " & tb & "; "


                ' Same fallback as DB_Get_Inv_Good: a missing or non-positive
                ' Quality_Guarantee_Days becomes OverDays.
                Dim SqlQuality As String = "Select Item_ID, Case When Isnull(Quality_Guarantee_Days,0)<=0 Then " & OverDays &
                    " Else Quality_Guarantee_Days End As Quality_Days From Item "

                ' Starts empty so that the Wujin layout, which builds no query here, can be
                ' detected below.
                Dim InvPart As String = ""
                If Not Wujin Then


                    ' The BadInv and BackInv joins are grouped per item and add no rows; only the
                    ' columns in this Select list reach the wrapper. The Item_Type_ID 4 condition
                    ' appears in both halves, so zero rows follow the same item restriction as
                    ' stock rows.
                    Dim InvGood As String = "Select Isnull(WMRO.No,99999) As No, VI.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格, Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数,Inv As 库存, NearlyOverInv As 接近过期库存, OverInv As 过期库存   From #InvItem As VI " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.Item_id, Sum(A.Inv_Qty) As Inv From " & tb & " As A " &
                                   " Where status_id=101" &
                                   " Group By A.Item_ID) As GoodInv On VI.Item_ID = GoodInv.Item_ID " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As OverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where DateDiff(day,LotDate,GetDate()) > OverDaysTable.Quality_Days And A.Status_id=101 Group By A.Item_ID) As I_Over" &
                                   " On VI.Item_ID=I_Over.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=101 Group By A.Item_ID) As I_NearlyOver" &
                                   " On VI.Item_ID=I_NearlyOver.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BadInv From " & tb & " As A " &
                                   " Where A.Status_id <> 101" &
                                   " And A.Status_id <> 106" &
                                   " Group By A.Item_ID) As BadInv" &
                                   " On VI.Item_ID=BadInv.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BackInv From " & tb & " As A " &
                                   " Where A.Status_id=106" &
                                   " Group By A.Item_ID) As BackInv On VI.Item_ID=BackInv.Item_ID " &
                                   " Inner Join Item On Item.Item_ID=VI.Item_ID " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) & " And Item.Item_Type_ID=4" &
                                   " Union " & vbCrLf &
                                   " Select (Case When WMRO.No Is null Then 99999+99999 Else WMRO.No+99999 End) As No, Item.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数," &
                                   " 0 As 库存,Null As 接近过期库存, NULL As 过期库存   From " &
                                   " Item " &
                                   " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Where  " & t_Item.SQL_Item_Filter(Filter, False) & " And Item.Item_Type_ID=4"

                    ' No paging here: the whole ordered set is returned, with stock rows before
                    ' zero rows under the No scheme.
                    InvGood = "Select Item_ID,物料编码,名称,规格, 单位,质保天数,库存,接近过期库存,过期库存 From (" & InvGood & ") As XXX Order By No"

                    InvPart = sqlCreateTempTable & SqlCreateInvItem & InvGood

                End If

                '搜索数据
                Dim InvTable As DataTable = Nothing
                ' GetTable runs only when a query was built; otherwise the function returns
                ' Nothing.
                If InvPart <> "" Then
                    InvTable = GetTable(InvPart, True)
                End If
                Return InvTable
        End Select
    End Function

    ''' <summary>
    ''' Same shape as DB_Get_Inv_Package_Material_Good, but with no Item_Type_ID test. Instead, each
    ''' half inner-joins Bu_Half for Bu.ID, so only items with a Bu_Half row for that ID are listed,
    ''' whether as stock rows or as zero rows.
    ''' </summary>
    Function DB_Get_Inv_Half_Good(Filter As String, OverDays As Integer) As DataTable
        Dim tb = Inv_Table
        Dim acType = Ac_Type
        Select Case acType
            Case Ac_Book_Type.零部件帐
                Dim sqlCreateTempTable As String = " if object_id('tempdb..#III') is not null "
                sqlCreateTempTable = sqlCreateTempTable & " drop table #III ; "
                sqlCreateTempTable = sqlCreateTempTable & " Create Table #III ([Item_ID] [bigint] NULL );"
                Dim Ac_Book_Names As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                ' Uses the same window of the last three books as the other part queries.
                For i = Math.Max(0, Ac_Book_Names.Count - 3) To Ac_Book_Names.Count - 1
                    sqlCreateTempTable = sqlCreateTempTable & " Insert Into #III Select Distinct Item_ID From [" & Ac_Book_Names(i) & "] Where Not Item_ID In (Select Item_ID From #III); "
                Next
                sqlCreateTempTable = sqlCreateTempTable & " Delete From #III Where Item_ID In (Select Distinct Item_ID From [" & Inv_Table & "]);"

                Dim SqlCreateInvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                SqlCreateInvItem = SqlCreateInvItem & "Select Distinct Item_ID Into #InvItem From " & tb & "; "


                ' Same fallback to OverDays for a missing or non-positive Quality_Guarantee_Days.
                Dim SqlQuality As String = "Select Item_ID, Case When Isnull(Quality_Guarantee_Days,0)<=0 Then " & OverDays &
                    " Else Quality_Guarantee_Days End As Quality_Days From Item "

                Dim InvPart As String = ""
                If Not Wujin Then


                    ' The Bu_Half join sits before the left joins but, being an inner join, still
                    ' removes every item without a matching Bu_Half row. Because the Union removes
                    ' exact duplicates, a second matching Bu_Half row does not list the item
                    ' twice.
                    Dim InvGood As String = "Select Isnull(WMRO.No,99999) As No, VI.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格, Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数,Inv As 库存, NearlyOverInv As 接近过期库存, OverInv As 过期库存   From #InvItem As VI " & vbCrLf &
                                   " Inner Join Bu_Half On Bu_Half.Item_ID=Vi.Item_ID And Bu_Half.Bu_ID=" & Bu.ID & " " &
                                   " Left Join " &
                                   " (Select A.Item_id, Sum(A.Inv_Qty) As Inv From " & tb & " As A " &
                                   " Where status_id=101" &
                                   " Group By A.Item_ID) As GoodInv On VI.Item_ID = GoodInv.Item_ID " & vbCrLf &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As OverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where DateDiff(day,LotDate,GetDate()) > OverDaysTable.Quality_Days And A.Status_id=101 Group By A.Item_ID) As I_Over" &
                                   " On VI.Item_ID=I_Over.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv From " & tb & " As A " &
                                   " Inner Join Lot On A.LotID=Lot.LotID " &
                                   " Inner Join (" & SqlQuality & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                                   " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=101 Group By A.Item_ID) As I_NearlyOver" &
                                   " On VI.Item_ID=I_NearlyOver.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BadInv From " & tb & " As A " &
                                   " Where A.Status_id <> 101" &
                                   " And A.Status_id <> 106" &
                                   " Group By A.Item_ID) As BadInv" &
                                   " On VI.Item_ID=BadInv.Item_ID " &
                                   " Left Join " &
                                   " (Select A.item_id, Sum(A.Inv_Qty) As BackInv From " & tb & " As A " &
                                   " Where A.Status_id=106" &
                                   " Group By A.Item_ID) As BackInv On VI.Item_ID=BackInv.Item_ID " &
                                   " Inner Join Item On Item.Item_ID=VI.Item_ID " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) &
                                   " Union " & vbCrLf &
                                   " Select (Case When WMRO.No Is null Then 99999+99999 Else WMRO.No+99999 End) As No, Item.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位,Item.Quality_Guarantee_Days As 质保天数," &
                                   " 0 As 库存,Null As 接近过期库存, NULL As 过期库存   From " &
                                   " Item " &
                                   " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                                   " Inner Join Bu_Half On Bu_Half.Item_ID=#III.Item_ID And Bu_Half.Bu_ID=" & Bu.ID & " " &
                                   " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID & " And WMRO.Ac_Book_Type_ID=1" &
                                   " Where  " & t_Item.SQL_Item_Filter(Filter, False)

                    ' Unpaged; the whole set is returned in No order.
                    InvGood = "Select Item_ID,物料编码,名称,规格, 单位,质保天数,库存,接近过期库存,过期库存 From (" & InvGood & ") As XXX Order By No"

                    InvPart = sqlCreateTempTable & SqlCreateInvItem & InvGood

                End If

                '搜索数据
                Dim InvTable As DataTable = Nothing
                ' The function returns Nothing when the Wujin layout leaves InvPart empty.
                If InvPart <> "" Then
                    InvTable = GetTable(InvPart, True)
                End If
                Return InvTable

        End Select
    End Function


#End Region


End Class

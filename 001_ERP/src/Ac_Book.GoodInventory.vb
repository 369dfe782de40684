' Builds and runs the SQL that produces the inventory overview grid for the current account book,
' and returns it as a DataTable. The shape of the query depends on Ac_Type. Part-style books list
' items, the 成品帐 book lists product versions, and the consignment and line-side books return
' simpler per-customer or per-storage totals. The two larger branches share one pattern: they run
' a temp-table prelude, then a main query whose first half covers keys with rows in Inv_Table and
' whose second half adds zero-stock keys seen in earlier books. Afterwards, Bu-based helper
' routines enrich the table with extra columns.
Imports System.Text.RegularExpressions

Partial Public Class Ac_Book

#Region "实物账 Good Inventory"
    ''' <summary>
    ''' Filter is passed to the shared filter builders for the item and product branches. OverDays
    ''' is the expiry threshold in days: for items it is the fallback quality period, and for
    ''' products it is applied directly. Any Ac_Type not matched below returns Nothing.
    ''' </summary>
    Public Function DB_Get_Inv_Good(Filter As String, OverDays As Integer) As DataTable
        Dim InvTable As String = Inv_Table
        Select Case Ac_Type
            ' Item-keyed books share one query builder; the Wujin flag then chooses between two
            ' column layouts.
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                ' #III collects items that appeared in recent account book tables but have no row
                ' in the current inventory table. The Union below lists these items with zero
                ' stock.
                Dim Sql_III As String = " if object_id('tempdb..#III') is not null "
                Sql_III &= " drop table #III ; "
                Sql_III &= " Create Table #III ([Item_ID] [bigint] NULL );"

                Dim AcBookNames As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                ' Only the last three book names are scanned. With 5 names the loop covers indices
                ' 2, 3 and 4; with 2 names it covers 0 and 1; with none, Count-1 is -1, the loop
                ' body never runs and #III stays empty.
                For i As Integer = Math.Max(0, AcBookNames.Count - 3) To AcBookNames.Count - 1
                    ' The Not In check against #III keeps each Item_ID once, even when it occurs
                    ' in several book tables.
                    Sql_III &= " Insert Into #III Select Distinct Item_ID From [" & AcBookNames(i) & "] Where Not Item_ID In (Select Item_ID From #III); "
                Next
                ' Items that still have any inventory row, in any status, are removed, so #III and
                ' #InvItem never share an Item_ID.
                Sql_III &= " Delete From #III Where Item_ID In (Select Distinct Item_ID From [" & Inv_Table & "]);"

                ' #InvItem holds every item present in the inventory table in any status. It
                ' drives the left joins of the non-Wujin query, so items holding only bad or spare
                ' stock still get a row.
                Dim SQL_InvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
                SQL_InvItem &= "Select Distinct Item_ID Into #InvItem From " & InvTable & "; "

                ' Per-item quality period in days. A null or non-positive Quality_Guarantee_Days
                ' falls back to OverDays, so with OverDays = 180 an item set to 0 gets 180, while
                ' an item set to 365 keeps 365.
                Dim SQL_ItemQualityDays As String = "Select Item_ID, Case When Isnull(Quality_Guarantee_Days,0)<=0 Then " & OverDays & " Else Quality_Guarantee_Days End As Quality_Days From Item With (NoLock) "

                Dim Sql As String
                ' This layout starts from good-status totals and inner-joins them, so an item
                ' whose rows are all non-good does not appear. Its zero-stock half is joined with
                ' Union, which also removes identical rows. The prelude here is only Sql_III.
                If Wujin = True Then
                    Sql = Sql_III & " Select I.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格,Item_Unit As 单位, " &
                          "Item.Quality_Guarantee_Days As 质保天数, " &
                          " Inv As 库存,NearlyOverInv As 接近过期库存, OverInv As 过期库存, Inv_Value As 库存金额,Item.KisCode " &
                          " From " &
                          " (Select a.item_id, " &
                                    "Sum(a.Inv_Qty)As Inv," &
                                    "sum(a.Inv_Value) As Inv_Value " &
                              $"From {InvTable} As A " &
                              " Where status_id=" & LotStatus_ID.在库良品 &
                              " Group By a.Item_ID) As I " &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As OverInv" &
                              $" From {InvTable} As A " &
                              " Inner Join Lot On A.LotID=Lot.LotID " &
                              " Inner Join (" & SQL_ItemQualityDays & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                              " Where DateDiff(day,LotDate,GetDate())>OverDaysTable.Quality_Days And A.Status_id=" & LotStatus_ID.在库良品 &
                              " Group By A.Item_ID) As I_Over On I.Item_ID=I_Over.Item_ID " &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv" &
                              $" From {InvTable} As A " &
                              " Inner Join Lot On A.LotID=Lot.LotID " &
                              " Inner Join (" & SQL_ItemQualityDays & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                              " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=" & LotStatus_ID.在库良品 &
                              " Group By A.Item_ID) As I_NearlyOver On I.Item_ID=I_NearlyOver.Item_ID " &
                          " Inner Join Item On Item.Item_ID=I.Item_ID " &
                          " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False) &
                          " Union " & vbCrLf &
                          " Select Item.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格 ,Item_Unit As 单位," &
                          " Item.Quality_Guarantee_Days As 质保天数," &
                          " 0 As 库存,0 As 接近过期库存,0 As 过期库存, 0 As Inv_Value, Item.KisCode " &
                          " From " &
                          " Item " &
                          " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                          " And " & t_Item.SQL_Item_Filter(Filter, False)
                Else
                    ' The non-Wujin layout carries a sort key No, taken from WMRO for this Bu and
                    ' the 零部件帐 type, plus bad, spare and safety-stock columns. Items with no WMRO
                    ' row get 99999, which places them after numbered items.
                    Dim Sql_NonWu As String
                    Sql_NonWu = "Select Isnull(WMRO.No,99999) As No, VI.Item_ID,Item As 物料编码,Item_Name As 名称,Item_Spec2 As 规格, Item_Unit As 单位," &
                          "Item.Quality_Guarantee_Days As 质保天数," &
                          "Inv As 库存, OverThreeMonthsInv As 超三个月库存, NearlyOverInv As 接近过期库存, OverInv As 过期库存, BadInv As 不合格数, BackInv As 备品数," &
                          "SafeInv.Safe_Abso_Max As 最高安全库存,SafeInv.Safe_Abso_Min As 最低安全库存,Item.KisCode " &
                          " From #InvItem As VI " & vbCrLf &
                          " Left Join " &
                          $" (Select A.Item_id, Sum(A.Inv_Qty) As Inv From {InvTable} As A " &
                          $" Where status_id=" & LotStatus_ID.在库良品 &
                          " Group By A.Item_ID) As GoodInv On VI.Item_ID = GoodInv.Item_ID " & vbCrLf &
                          " Left Join " &
                          $" (Select A.Item_id, Sum(A.Inv_Qty) As OverThreeMonthsInv From {InvTable} As A " &
                          $" Inner Join Lot On A.LotID=Lot.LotID " &
                          $" Where status_id=" & LotStatus_ID.在库良品 & " And Lot.LotDate<=DateAdd(month,-3,GetDate()) " &
                          " Group By A.Item_ID) As OverThreeMonthsInv On VI.Item_ID = OverThreeMonthsInv.Item_ID " & vbCrLf &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As OverInv" &
                              $" From {InvTable} As A " &
                              " Inner Join Lot With (NoLock) On A.LotID=Lot.LotID " &
                              " Inner Join (" & SQL_ItemQualityDays & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                              " Where DateDiff(day,LotDate,GetDate()) > OverDaysTable.Quality_Days And A.Status_id=" & LotStatus_ID.在库良品 &
                              " Group By A.Item_ID) As I_Over On VI.Item_ID=I_Over.Item_ID " &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As NearlyOverInv" &
                              $" From {InvTable} As A " &
                              " Inner Join Lot With (NoLock) On A.LotID=Lot.LotID " &
                              " Inner Join (" & SQL_ItemQualityDays & ") As OverDaysTable On A.Item_ID=OverDaysTable.Item_ID " &
                              " Where OverDaysTable.Quality_Days - DateDiff(day,LotDate,GetDate()) Between 0 And 30 And A.Status_id=" & LotStatus_ID.在库良品 &
                              " Group By A.Item_ID) As I_NearlyOver On VI.Item_ID=I_NearlyOver.Item_ID " &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As BadInv" &
                              $" From {InvTable} As A " &
                              " Where A.Status_id <> " & LotStatus_ID.在库良品 & " And A.Status_id <> " & LotStatus_ID.零公里或退货合格品 &
                              " Group By A.Item_ID) As BadInv On VI.Item_ID=BadInv.Item_ID " &
                          " Left Join " &
                          " (Select A.item_id, Sum(A.Inv_Qty) As BackInv" &
                              $" From {InvTable} As A " &
                              " Where A.Status_id=" & LotStatus_ID.零公里或退货合格品 &
                              " Group By A.Item_ID) As BackInv On VI.Item_ID=BackInv.Item_ID " &
                          " Inner Join Item On Item.Item_ID=VI.Item_ID " &
                          " Left Join WMRO On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID &
                          " And WMRO.Ac_Book_Type_ID=" & Ac_Book_Type.零部件帐 &
                          " Left Join SafeInv On VI.Item_ID=SafeInv.Item_ID And SafeInv.Cal_Type=" & SafeInv_Cal_Type.当前时间 &
                          " And SafeInv.Deleted=0 And SafeInv.Deleted_Time Is Null " &
                          " Where 1=1 And " & t_Item.SQL_Item_Filter(Filter, False)
                    ' Zero-stock rows get No shifted by 99999: WMRO.No 5 becomes 100004, and a
                    ' missing number becomes 199998. They therefore sort after stocked rows when
                    ' WMRO numbers are not negative. The per-status quantity columns are NULL
                    ' here, apart from 库存, which is 0.
                    Sql_NonWu &= " Union " & vbCrLf &
                          " Select (Case When WMRO.No Is null Then 99999+99999 Else WMRO.No+99999 End) As No, Item.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位," &
                          "Item.Quality_Guarantee_Days As 质保天数," &
                          " 0 As 库存, Null As 超三个月库存,Null As 接近过期库存, NULL As 过期库存,NULL As 不合格数,NULL As 备品数," &
                          "SafeInv.Safe_Abso_Max 最高安全库存,SafeInv.Safe_Abso_Min 最低安全库存,Item.KisCode " &
                          " From " &
                          " Item " &
                          " With (NoLock) " &
                          " Inner Join #III On Item.Item_ID=#III.Item_ID " &
                          " Left Join WMRO " &
                          " With (NoLock) On WMRO.Item_ID = Item.Item_ID And WMRO.Bu_ID=" & Bu.ID &
                          " And WMRO.Ac_Book_Type_ID=" & Ac_Book_Type.零部件帐 &
                          " Left Join SafeInv On Item.Item_ID=SafeInv.Item_ID And SafeInv.Cal_Type=" & SafeInv_Cal_Type.当前时间 &
                          " And SafeInv.Deleted=0 And SafeInv.Deleted_Time Is Null " &
                          " Where  " & t_Item.SQL_Item_Filter(Filter, False)
                    ' The wrapper sorts the union by No and then drops No from the output. It also
                    ' reorders the columns so that the safety-stock limits follow 库存.
                    Sql_NonWu = "Select Item_ID,物料编码,名称,规格, 单位,质保天数,库存,最高安全库存,最低安全库存,超三个月库存,接近过期库存,过期库存,不合格数,备品数,KisCode From (" & Sql_NonWu & ") As XXX Order By No"
                    ' Order matters: #III must exist and be filled, and #InvItem must be created,
                    ' before the main query reads them. All three parts go into one batch so the
                    ' temp tables are visible to the query.
                    Sql = Sql_III & SQL_InvItem & Sql_NonWu
                End If
                ' The over-expiry rule for items is age in days > Quality_Days, and the
                ' near-expiry rule is Quality_Days minus age between 0 and 30. With Quality_Days
                ' 180, a lot 160 days old has 20 days left and counts as near; at exactly 180 days
                ' it is near but not over; at 181 days it is over only.
                Dim DT As DataTable = DataControl.DC.GetTable(Sql, True)
                ' The extra info and item version columns are added only for the non-Wujin layout.
                ' Both layouts then receive the three-month warehouse data keyed on Item_ID.
                If Not Wujin Then
                    Query_Part_Inv_Ex_St_Info(Bu, DT, "Item_ID")
                    Query_Part_Good_Inv_Add_Item_Version(Bu, DT, "Item_ID")
                End If
                Query_Part_Good_Inv_Add_Three_Months_In_Warehouse(Bu, DT, "Item_ID")
                Return DT

            ' Products are listed per PS_ID, so each product version gets its own row.
            Case Ac_Book_Type.成品帐
                Dim Sql_ZeroI As String = " if object_id('tempdb..#ZeroI') is not null "
                Sql_ZeroI &= " drop table #ZeroI ; "
                Sql_ZeroI &= " Create Table #ZeroI ([PS_ID] [bigint] NULL );"

                ' Unlike the item branch, every book name is scanned here, not just the last
                ' three.
                Dim AcBookNames As List(Of String) = Bu.Get_Ac_Book_Names(Ac_Type)
                For AcBookName As Integer = 0 To AcBookNames.Count - 1
                    Sql_ZeroI &= " Insert Into #ZeroI Select Distinct PS_ID From [" & AcBookNames(AcBookName) & _
                    "] Where Not PS_ID In (Select PS_ID From #ZeroI); "
                Next
                ' PS_IDs with any row in the current inventory table are removed, so #ZeroI holds
                ' only versions that currently have no stock record.
                Sql_ZeroI &= " Delete From #ZeroI Where PS_ID In (Select Distinct PS_ID From [" & Inv_Table & "]);"
                '--------------------------------------------Zero Inv-----------------------------------------------------------------
                Dim SQL_InvPS As String = "If Object_ID('tempdb..#InvPS') is not null drop table #InvPS; " & vbCrLf
                ' #InvPS is every PS_ID in the inventory table, whatever its status. The left
                ' joins below hang the per-status sums from it.
                SQL_InvPS &= "Select Distinct PS_ID Into #InvPS From " & InvTable & "; "

                ' Product expiry uses OverDays directly against lot age, with no per-item quality
                ' period, and there is no near-expiry column. Quantities in statuses other than
                ' 在库良品 and 零公里或退货合格品 are summed as 冻结库存.
                Dim Sql_PS_Inv As String =
                "Select Isnull(WMRO.No,99999) As No, PS_Version.PS_ID,PS_Version.Product_ID,Product.Item_ID,Item.Item as 物料编码,Product.RALDATEC_PartNo as SHB零件号, " &
                "Product.abb As 产品通称, Product.Product_Chinese_name As 名称,  Product.Product_PartNo as 客户零件编号," &
                "PS_Version.PS_Version As 版本, PS_Version.Active As 在产, dbo.Get_Product_Version_Latest(PS_Version.Product_ID) As 最新版本," &
                "dbo.Get_Product_Sale_CF(PS_Version.Product_ID) As 销售客户,Inv As 库存, OverThreeMonthsInv As 超三个月库存, OverInv As 过期库存," &
                "BadInv As 冻结库存, BackInv As 备品数,StandardName.ST_Name  as 标准名称,Item.KisCode  " &
                " From #InvPS As IP " & vbCrLf &
                " Left Join " &
                "(Select PS_ID, Sum(Inv_Qty) As Inv From " & InvTable & " " &
                " Where Status_ID=" & LotStatus_ID.在库良品 &
                " Group By PS_ID) As GoodInv On IP.PS_ID=GoodInv.PS_ID " & vbCrLf &
                " Left Join " &
                "(Select PS_ID, Sum(Inv_Qty) As OverThreeMonthsInv From " & InvTable & " " &
                " Inner Join Lot On " & InvTable & ".LotID=Lot.LotID And Lot.LotDate<=DateAdd(month,-3,GetDate()) " &
                " Where Status_ID=" & LotStatus_ID.在库良品 &
                " Group By PS_ID) As OverThreeMonthsInv On IP.PS_ID=OverThreeMonthsInv.PS_ID " & vbCrLf &
                " Left Join " &
                " (Select A.PS_id, Sum(A.Inv_Qty) As OverInv" &
                    $" From {InvTable} As A " &
                    " Inner Join Lot On A.LotID=Lot.LotID " &
                    " Where Status_ID=" & LotStatus_ID.在库良品 & " And DateDiff(day,LotDate,GetDate())>" & OverDays &
                    " Group By A.PS_ID) As I_Over On IP.PS_ID = I_Over.PS_ID " & vbCrLf &
                " Left Join " &
                        "(Select PS_ID, Sum(Inv_Qty) As BadInv From " & InvTable & " " &
                        " Where Status_ID<>" & LotStatus_ID.在库良品 & " And Status_ID <>" & LotStatus_ID.零公里或退货合格品 &
                        " Group By PS_ID) As BadInv On IP.PS_ID=BadInv.PS_ID " & vbCrLf &
                " Left Join " &
                        "(Select PS_ID, Sum(Inv_Qty) As BackInv From " & InvTable & " " &
                        " Where Status_ID = " & LotStatus_ID.零公里或退货合格品 &
                        " Group By PS_ID) As BackInv On IP.PS_ID=BackInv.PS_ID " & vbCrLf &
                "Inner Join PS_Version On PS_Version.PS_ID=IP.PS_ID " &
                "Inner Join Product On Product.Product_ID=Ps_Version.Product_ID " &
                " inner join item on product.item_id=item.item_id " &
                " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID &
                " And WMRO.Ac_Book_Type_ID=" & Ac_Book_Type.成品帐 &
                " Left Join StandardName On product.stp_id = StandardName.stp_id  " &
                " Where " & DataControl.DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.RALDATEC_PartNo,Item.Item,Product.Abb," &
                "Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name," &
                "dbo.Get_Product_Sale_CF(PS_Version.Product_ID)", "PS_Version.PS_ID,Product.Item_ID", Filter)
                ' Union All is used because the two halves come from disjoint PS_ID sets, #InvPS
                ' and #ZeroI. The zero-stock half also requires Product.Product_Version to equal
                ' PS_Version.PS_Version, so only the version matching the product record is added.
                Sql_PS_Inv &= " Union All " &
                "Select (Case When WMRO.No is null Then 99999+99999 Else WMRO.No+99999 End) As No," &
                " PS_Version.PS_ID,PS_Version.Product_ID,Product.Item_ID,Item.Item as 物料编码,Product.RALDATEC_PartNo as SHB零件号," &
                "Product.abb As 产品通称, Product.Product_Chinese_name As 名称, Product.Product_PartNo as 客户零件编号," &
                "PS_Version.PS_Version As 版本,PS_Version.Active As 在产, dbo.Get_Product_Version_Latest(PS_Version.Product_ID) As 最新版本," &
                "dbo.Get_Product_Sale_CF(PS_Version.Product_ID) As 销售客户,0 As 库存,Null As 超三个月库存, Null As 过期库存, Null As 冻结库存, Null As 备品数,StandardName.ST_Name  as 标准名称,Item.KisCode " &
                "From " &
                "Product Inner Join PS_Version On Product.Product_ID=PS_Version.Product_ID  " &
                "inner join item on product.item_id=item.item_id  " &
                " And Product.Product_Version = PS_Version.PS_Version " &
                " Left Join WMRO On WMRO.PS_ID=PS_Version.PS_ID And WMRO.Bu_ID=" & Bu.ID &
                " And WMRO.Ac_Book_Type_ID=" & Ac_Book_Type.成品帐 &
                " Left Join StandardName On product.stp_id = StandardName.stp_id  " &
                " Where PS_Version.PS_ID In (Select PS_ID From #ZeroI) " &
                " And " & DataControl.DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.RALDATEC_PartNo, Item.Item,Product.Abb," &
                "Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name," &
                "dbo.Get_Product_Sale_CF(PS_Version.Product_ID)", "PS_Version.PS_ID,Product.Item_ID", Filter)
                ' As in the item branch, the outer select orders by the shifted No and then omits
                ' it from the returned columns.
                Sql_PS_Inv = "Select PS_ID, Product_ID,Item_ID,物料编码,SHB零件号, 产品通称,名称,客户零件编号,版本,在产," &
                             "最新版本,销售客户,库存,超三个月库存,过期库存,冻结库存,备品数,标准名称,KisCode " &
                             "From (" & Sql_PS_Inv & ") As XXX Order By NO "
                ' The prelude that creates #ZeroI and #InvPS must come before the query that reads
                ' them, all in one batch.
                Sql_PS_Inv = Sql_ZeroI & SQL_InvPS & Sql_PS_Inv
                '----------------------------------------------------------------------------------------------------------------------
                Dim DT As DataTable = DataControl.DC.GetTable(Sql_PS_Inv, True)
                ' This post-processing runs on the loaded table, keyed on PS_ID, before the stock
                ' adjustment.
                Query_Pro_Inv_Ex_St_Info(Bu, DT, "PS_ID")
                ' The column names passed in tell the helper which columns hold good stock (库存)
                ' and frozen stock (冻结库存) to adjust.
                Adjust_Pro_Inv_By_Bad_Pallet(Bu, DT, "库存", "冻结库存")
                ' This step is keyed on Item_ID, which is present in this layout through
                ' Product.Item_ID.
                Query_Part_Good_Inv_Add_Three_Months_In_Warehouse(Bu, DT, "Item_ID")
                Return DT

            ' Stock held outside is grouped by customer facility, taken from Lot.Des_ID, and by
            ' PS_ID. The lots come from Bu.Lot_Table, not the shared Lot table.
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Dim LotTable As String = Bu.Lot_Table
                ' Conditional sums turn five lot statuses into separate columns. A status not
                ' listed here adds to no column. Grouped rows whose Des_ID has no
                ' Customer_Facility match are dropped by the inner join.
                Return DataControl.DC.GetTable("Select CF.CF_ID, CF.CF_Chinese_Name As 客户工厂, PS_Version.Product_ID, PS_Version.PS_ID, Product.Item_ID," &
                                                "Product.abb As 产品通称, Product.Product_Chinese_name As 名称, Product.Product_PartNo as 客户零件编号," &
                                                "PS_Version.PS_Version As 版本,GoodInvQty As 配套库存,BakInvQty As 备品库存, InvQty102 As 暂停使用," &
                                                " InvQty107 As 零公里退货, InvQty108 As 三包退货" &
                                                " From" &
                                                 " (Select Des_ID As CF_ID, PS_ID, " &
                                                 " Sum(Case When Lot.LotStatus_ID=" & LotStatus_ID.在库良品 & " Then Inv_Qty Else 0 End) As GoodInvQty, " &
                                                 " Sum(Case When Lot.LotStatus_ID=" & LotStatus_ID.零公里或退货合格品 & " Then Inv_Qty Else 0 End) As BakInvQty, " &
                                                 " Sum(Case When Lot.LotStatus_ID=" & LotStatus_ID.待处理 & " Then Inv_Qty Else 0 End) As InvQty102, " &
                                                 " Sum(Case When Lot.LotStatus_ID=" & LotStatus_ID.零公里退货等待确认处理 & " Then Inv_Qty Else 0 End) As InvQty107, " &
                                                 " Sum(Case When Lot.LotStatus_ID=" & LotStatus_ID.三包退货等待确认处理 & " Then Inv_Qty Else 0 End) As InvQty108 " &
                                                 " From " & InvTable & " As Inv " &
                                                 " Inner Join " & LotTable & " As Lot On Lot.LotID=Inv.LotID " &
                                                 " Group By PS_ID,Lot.Des_ID) As Inv" &
                                                 " Inner Join PS_Version On PS_Version.PS_ID=Inv.PS_ID" &
                                                 " Inner Join Product On Product.Product_ID=Ps_Version.Product_ID " &
                                                 " Inner Join Customer_Facility As CF On CF.CF_ID=Inv.CF_ID " &
                                                 " Where " & DataControl.DC.SQL_MakeUp_Multi_Filter("CF.CF_Chinese_Name," &
                                                  "Product.Product_PartNo,Product.Abb," &
                                                  "Product.Product_DrawNo,Product.Product_Chinese_Name,Product.Product_English_Name",
                                                  "Product.Product_ID,PS_Version.PS_ID,Product.Item_ID", Filter), True)

            ' Line-side stock is totalled per storage location and item version, with no filter
            ' applied.
            Case Ac_Book_Type.线边仓账
                ' Inv_Qty is summed across all statuses. The Group By lists every selected
                ' non-aggregate column, so each Ist_ID, Item_ID and version combination gives one
                ' row.
                Return DataControl.DC.GetTable(" Select Inv.Ist_ID, Item_Storage.Ist_Name As 线边仓, Inv.Item_ID," &
                                            "Item As 物料编码, Item_Name As 名称, Item_Version.Item_Version As 版本, Item_Spec2 As 规格, Item.KisCode, " &
                                            " Sum(Inv_Qty) As 库存, Item_Unit As 单位 " &
                                            " From " & InvTable & " As Inv " & DataControl.DC.Join("Inv", "Item_Storage", "Ist_ID") &
                                            DataControl.DC.Join("Inv", "Item", "Item_ID") &
                                            DataControl.DC.Join("Inv", "Item_Version", "IV_ID") &
                                            " Group By Inv.Ist_ID,Item_Storage.Ist_Name, Inv.Item_ID, Item.Item, Item.Item_Name, Item_Version.Item_Version," &
                                            " Item.Item_Spec2, Item.KisCode, Item.Item_Unit ", True)

        End Select
    End Function

#End Region

#Region "计划账 "

#End Region

End Class

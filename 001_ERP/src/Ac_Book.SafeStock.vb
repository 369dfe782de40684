Imports C1.Win.C1FlexGrid
Imports DataControl
Partial Public Class Ac_Book
    ''' <summary>
    ''' 获取组合后的安全库存数量
    ''' </summary>
    ''' <param name="iBu"></param>
    ''' <param name="BT"></param>
    ''' <param name="FilterControl"></param>
    ''' <param name="OverDays"></param>
    ''' <returns></returns>
    Public Shared Function Get_Inv_Plus_Safe_Part(ByVal iBu As Bu, ByVal BT As Ac_Book_Type, ByVal FilterControl As Control, ByVal OverDays As Integer) As DataTable
        ' The control's text is the item filter, applied through t_Item.SQL_Item_Filter to both
        ' halves of the final Union All.
        Dim Str_FilterString As String = FilterControl.Text
        Dim SQL_Text As String = ""
        ''计算基准日期
        Dim BaseDate As Date = DateAdd(DateInterval.Day, 1, DC.Get_Db_Now_ByLocal().Date)
        ' The window starts tomorrow and ends 29 days later. Because Between includes both ends,
        ' the window covers 30 days.
        Dim EndDate As Date = DateAdd(DateInterval.Day, 29, BaseDate)
        ' One is added because both ends of the window count. With BaseDate on day 1 and EndDate
        ' on day 30, DateDiff gives 29 and the count is 30. The count divides the total need to
        ' give a daily rate.
        Dim WeekDaysCount As Integer = DateDiff(DateInterval.Day, BaseDate, EndDate) + 1

        Dim MpiTable As String = "SafeInv_MPI"
        ' Each temp table is dropped before Select Into, so running this again on the same
        ' connection does not fail on an existing table.
        Dim Sql_MPI As String = "if object_id('tempdb..#" & MpiTable & "') is not null drop Table #" & MpiTable & "; " & vbCrLf
        ' The MPI rows are limited by the Bu's mp_Get_History_Where clause, the 30-day window and
        ' this Bu_ID. Every need query below reads this snapshot instead of MPI.
        Sql_MPI &= " Select  MPI_Date,Product_ID,PS_ID,Item_ID,IV_ID,Bu_ID,Deleted,MPI_Quantity Into #" & MpiTable & " From MPI " _
            & "Where " & iBu.mp_Get_History_Where(#1/1/1900#) & " And mpi.mpi_date Between '" & DC.Date_To_SQL_String(BaseDate) & "' And '" & DC.Date_To_SQL_String(EndDate) & "' " _
            & " And MPI.Bu_ID = " & iBu.ID & "; " & vbCrLf
        ' The IV_ID index serves the join from the MPI snapshot to Abomv on IV_ID.
        Sql_MPI &= "Create Index IX_PPP_MPI_TEMP_iv_ID on #" & MpiTable & "(IV_ID);"

        ' Component need is the planned quantity times the per-unit quantity of the active Abomv
        ' version. For example, 100 planned units with an Abom.Qty of 2 give 200.
        Dim Sql_TempMPI_Need_ByABOM As String = " Select Abom.Item_ID, Abom.IV_ID,Sum(Mpi.MPI_Quantity * Abom.Qty) As Qty " _
           & " From #" & MpiTable & " As MPI " _
           & DC.Join("MPI", "Abomv", "IV_ID") & " And Abomv.Active=1 " _
           & DC.Join("Abomv", "Abom", "Abv_ID") _
               & " Group By Abom.Item_ID, Abom.IV_ID"
        ' Packing need scales planned units by PBOM_Quantity per Package_Quantity. Items counted
        ' in '个' are converted to int, which drops any fraction. Other units keep two decimals.
        Dim Sql_TempMPI_Need_ByPackingBom As String = "Select Item.Item_ID, Item.IV_ID, " _
        & "Case When Item.Item_Unit='个' Then Convert(int, Sum(Mpi.MPI_Quantity * PBOM_Quantity/Package.Package_Quantity))  " _
        & "Else Convert(Decimal(19,2), Sum(Mpi.MPI_Quantity * PBOM_Quantity/Package.Package_Quantity)) End As Qty " _
        & " From #" & MpiTable & " As MPI " _
        & DC.Join("MPI", "Product", "Product_ID") _
        & DC.Join("Product", "Package_Bom", "Package_ID") _
        & DC.Join("Package_Bom", "Package", "Package_ID") _
        & DC.Join("Package_Bom", "Item", "Item_ID") _
        & " Group By Item.Item_ID,  Item.Item_Unit, Item.IV_ID "
        ' Assist items are reached from the planned item through the PItem_ID key, and their need
        ' is the planned quantity times Item_Assist.Qty.
        Dim Sql_TempMPI_Need_ByItemAssist As String = "Select Item.Item_ID, Item.IV_ID, " _
        & " Case When Item.Item_Unit='个' Then Convert(int,Sum(Mpi.MPI_Quantity * Qty))  " _
        & "Else Convert(Decimal(19,2),Sum(Mpi.MPI_Quantity * Qty)) End As Qty " _
        & " From #" & MpiTable & " As MPi " _
        & DC.Join("MPI", "Item_Assist", "Item_ID", "PItem_ID") _
        & DC.Join("Item_Assist", "Item", "Item_ID") _
        & " Group By Item.Item_ID, Item.Item_Unit,  Item.IV_ID "

        Dim SQL_TempMPINeed As String = "if object_id('tempdb..#TempMPI_Need') is not null drop Table #TempMPI_Need; " & vbCrLf
        ' The three sources are stacked with Union All and then summed per Item_ID and IV_ID. An
        ' item needed by two paths therefore gets one total. Plain Union would drop one of two
        ' identical rows before the sum.
        SQL_TempMPINeed &= "Select Item_ID,IV_ID,Sum(Qty) As Qty Into #TempMPI_Need From (" & Sql_TempMPI_Need_ByABOM _
            & vbCrLf & " Union All " & vbCrLf & Sql_TempMPI_Need_ByPackingBom _
            & vbCrLf & " Union All " & vbCrLf & Sql_TempMPI_Need_ByItemAssist _
            & vbCrLf & ") As AllNeed Group By Item_ID,IV_ID "

        ' Auto rows turn the daily need into days of cover. For example, a need of 300 over 30
        ' days is 10 a day, so Safe_Days_Min 5 gives 50 and Safe_Days_Max 10 gives 100. The Inner
        ' Join drops auto rows whose item has no need in the window. The WeekDaysCount guard
        ' avoids dividing by zero.
        Dim Sql_SafeAuto As String = "Select SafeInv.Item_ID,SafeInv.IV_ID,SafeInv.Bu_ID,Cal_Type,Safe_Days_Min,Safe_Days_Max, " _
                    & "Case When " & WeekDaysCount & "<=0 Then 0 Else Need.Qty/" & WeekDaysCount & "*Safe_Days_Min End As SafeMin, " _
                    & " Case When " & WeekDaysCount & "<=0 Then 0 Else Need.Qty/" & WeekDaysCount & "*Safe_Days_Max End As SafeMax " _
                    & " From SafeInv " _
                    & " Inner Join #TempMPI_Need As Need On Need.IV_ID=SafeInv.IV_ID " _
                    & " Where SafeInv.Deleted = 0 " _
                    & "And (SafeInv.Bu_ID=" & iBu.ID & " Or SafeInv.Bu_ID=" & iBu.Share_Bu_ID & ")  And SafeInv.Cal_Type=" & SafeInvCalType.Auto
        ' Make rows take absolute minimum and maximum values, so they are kept whether or not the
        ' item has any need.
        Dim Sql_SafeMake As String = "Select SafeInv.Item_ID,SafeInv.IV_ID,SafeInv.Bu_ID,Cal_Type, Safe_Days_Min,Safe_Days_Max, " _
                    & " Safe_Abso_Min As SafeMin, " _
                    & " Safe_Abso_Max As SafeMax  " _
                    & " From SafeInv " _
                    & " Where SafeInv.Deleted = 0 " _
                    & "And (SafeInv.Bu_ID=" & iBu.ID & " Or SafeInv.Bu_ID=" & iBu.Share_Bu_ID & ") And SafeInv.Cal_Type=" & SafeInvCalType.Make
        Dim SqlSafeInv As String = " if object_id('tempdb..#SafeI') is not null Drop table #SafeI; "
        ' #SafeI can hold rows for both this Bu and its share Bu. Bu_ID is kept so the final join
        ' can choose between them.
        SqlSafeInv &= "Select * Into #SafeI From (" & Sql_SafeAuto & " Union All " & Sql_SafeMake & ") As SafeUnion; "

        Dim Sql_PPP As String = " if object_id('tempdb..#Safe_PPP') is not null Drop table #Safe_PPP; "
        ' Planned order quantities in PPP are summed per item and version over the same 30-day
        ' window.
        Sql_PPP &= "Select Item_ID, IV_ID, Sum(PPP_Quantity) As PPP_Quantity Into #Safe_PPP From PPP " _
        & " Where Bu_ID=" & iBu.ID & " And PPP_Date Between '" & DC.Date_To_SQL_String(BaseDate) & "' And '" & DC.Date_To_SQL_String(EndDate) & "' " _
        & " And Deleted=0 " _
        & " Group By Item_ID, IV_ID; "

        Dim Sql_PPP_S As String = " if object_id('tempdb..#Safe_PPP_Supplier') is not null Drop table #Safe_PPP_Supplier; "
        ' Supplier plans are summed the same way from PPP_Supplier.
        Sql_PPP_S &= "Select Item_ID, IV_ID, Sum(PPP_Quantity) As PPP_Quantity Into #Safe_PPP_Supplier From PPP_Supplier " _
        & " Where Bu_ID=" & iBu.ID & " And PPP_Date Between '" & DC.Date_To_SQL_String(BaseDate) & "' And '" & DC.Date_To_SQL_String(EndDate) & "' " _
        & " And Deleted=0 " _
        & " Group By Item_ID, IV_ID; "

        Dim Ac_B As Ac_Book = iBu.Ac_Books.Get_Active_Book(BT)
        ' Without an active book of type BT there is no inventory table to read, so callers get
        ' Nothing and no query runs.
        If Ac_B Is Nothing Then Return Nothing
        Dim InvTable As String = Ac_B.Inv_Table  ''存储库存量的主表


        ''以上相关的表都用当前的时间 @ Today
        Dim Search_Date As Date = DC.Get_Db_Today
        Dim Below_Ac_Book_List As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, DateAdd(DateInterval.Day, -30, Search_Date), Search_Date)

        '''处理零库存的物料信息，要包含所有的账户表

        Dim SQL_Zero_Item As String = " if object_id('tempdb..#ZeroI') is not null "
        SQL_Zero_Item &= " drop table #ZeroI ; "
        ' #ZeroI collects items found in recent book tables that have no stock row, no need and no
        ' plan.
        SQL_Zero_Item &= " Create Table #ZeroI ([Item_ID] [bigint] NULL);"

        ''只处理所有车间的情况，首先处理零库存的物料信息
        Dim TableList As List(Of String) = iBu.Get_Ac_Book_Names(BT)
        ' Only the last two names in TableList are scanned, or fewer if the list is shorter. With
        ' 5 names the indexes are 3 and 4. With one name, Math.Max keeps the start at 0. With
        ' none, the loop does not run.
        For I As Integer = Math.Max(0, TableList.Count - 2) To TableList.Count - 1
            ' The Not In check keeps each Item_ID once when the same item appears in both tables.
            SQL_Zero_Item &= " Insert Into #ZeroI Select Distinct Item_ID From [" & TableList(I) & "] Where Not Item_ID In (Select Item_ID From #ZeroI); "
        Next
        ' These deletes remove every item that #InvItem will include. An Item_ID therefore never
        ' appears in both halves of the final union.
        SQL_Zero_Item &= " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From [" & InvTable & "]);"
        SQL_Zero_Item &= " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From #TempMPI_Need); "
        SQL_Zero_Item &= " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From #Safe_PPP); "
        SQL_Zero_Item &= " Delete From #ZeroI Where Item_ID In (Select Distinct Item_ID From #Safe_PPP_Supplier); "

        Dim SqlInvItem As String = "If Object_ID('tempdb..#InvItem') is not null drop table #InvItem; " & vbCrLf
        ' Union, not Union All, makes each (Item_ID, IV_ID) pair appear once. A pair seen in
        ' stock, need and plans still gives one output row.
        SqlInvItem &= "Select * Into #InvItem From  (" _
            & "Select Distinct Item_ID, IV_ID From " & InvTable _
            & " Union " _
            & " Select Distinct Item_ID, IV_ID From #TempMPI_Need " _
            & " Union " _
            & " Select Distinct Item_ID, IV_ID From #Safe_PPP " _
            & " Union " _
            & " Select Distinct Item_ID, IV_ID From #Safe_PPP_Supplier " _
            & " ) As UI; "

        Dim SqlInv As String = " if object_id('tempdb..#InvGood') is not null drop table #InvGood " & vbCrLf
        ' Only stock in Inv_Status.OK is counted. The join to Item drops stock rows whose item is
        ' missing.
        SqlInv &= "Select [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID, Sum(Inv_Qty) As Inv" _
        & " Into #InvGood" _
        & " From [" & InvTable & "] " _
        & DC.Join(InvTable, "Item", "Item_ID") _
        & " Where 1=1" _
        & " And Status_ID=" & Inv_Status.OK _
        & " Group By [" & InvTable & "].Item_ID,[" & InvTable & "].IV_ID; " & vbCrLf

        ' The order of the batches matters. #TempMPI_Need must exist before #SafeI joins it and
        ' before the #ZeroI deletes read it. The PPP tables must exist before #ZeroI and #InvItem.
        ' Everything runs as one batch in the same session.
        SQL_Text = Sql_MPI & SQL_TempMPINeed & SqlSafeInv
        SQL_Text &= Sql_PPP & Sql_PPP_S
        SQL_Text &= SQL_Zero_Item & vbCrLf & SqlInvItem & vbCrLf & SqlInv & vbCrLf

        ' No comes from WMRO and defaults to 99999 when the item has no WMRO row for this Bu and
        ' book type. V1 is the version on the row and V2 is the item's current version. 库存可用天数 is
        ' good stock times 30 over the 30-day need. For example, stock 50 with need 300 gives 5
        ' days. It is Null when need is not positive.
        SQL_Text &= "Select Isnull(WMRO.No,99999) As No, Item.Item_ID, X.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V1.Item_Version As 版本, V2.Item_Version As 最新版本, " _
                & " #InvGood.Inv As 数量, Item.Item_Unit As 单位, " _
                & " Need.Qty As [下30日需求数量], " _
                & " PPP.PPP_Quantity As [计划下单数量], PPPS.PPP_Quantity As [计划采购数量], " _
                & "Case When Safe.Cal_Type=" & SafeInvCalType.Make & " Then '绝对数值'  " _
                & " Else '需求天数' End As 计算方法, Safe_Days_Min As 最低天数, Safe_Days_Max As 最高天数," _
                & "Case When Item.Item_Unit='个' Then Convert(int,Safe.SafeMin) Else Convert(decimal(19,2),Safe.SafeMin) End As 最低安全库存, " _
                & "Case When Item.Item_Unit='个' Then Convert(int,Safe.SafeMax) Else Convert(decimal(19,2),Safe.SafeMax) End As 最高安全库存, " _
                & "Case When Need.Qty>0 Then Convert(int, #InvGood.Inv*30/Need.Qty) Else Null End 库存可用天数 " _
                & " From #InvItem As X " _
                & " Inner Join Item_Version As V1 On X.IV_ID=V1.IV_ID " _
                & " Inner Join Item ON Item.Item_ID=X.Item_ID " _
                & " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " _
                & " Left Join #TempMPI_Need As Need On Need.IV_ID=X.IV_ID " _
                & " Left Join #SafeI As Safe On Safe.IV_ID=X.IV_ID And (Safe.Bu_ID=" & iBu.ID & " Or Not Exists (Select 1 From #SafeI As S2 Where S2.IV_ID=X.IV_ID And S2.Bu_ID=" & iBu.ID & ")) " _
                & " Left Join #InvGood On X.IV_ID=#InvGood.IV_ID " _
                & " Left Join #Safe_PPP As PPP On PPP.IV_ID=X.IV_ID " _
                & " Left Join #Safe_PPP_Supplier As PPPS On PPPS.IV_ID=X.IV_ID " _
                & " Left Join WMRO On X.Item_ID=WMRO.Item_ID And WMRO.Bu_ID=" & iBu.ID & " And Ac_Book_Type_ID=" & BT _
                & " Where 1=1 " _
                & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False)

        SQL_Text &= " Union All " & vbCrLf
        ' Items with no stock, need or plan are listed under their current version with Nulls
        ' elsewhere. The column count and order must match the first select for Union All.
        SQL_Text &= "Select Distinct 99999 As No, Item.Item_ID, Item.IV_ID,Item.Item As 物料编码, Item.Item_Name As 名称,Item.Item_Spec2 As 规格, V2.Item_Version As 版本, V2.Item_Version As 最新版本,  " _
            & "Null As 数量, Item.Item_Unit As 单位,  Null As [下30日需求数量],  Null As [计划下单数量], Null As [计划采购数量], Null As 计算方法,Null As 最低天数, Null As 最高天数, " _
            & "Null As 最低安全库存, Null As 最高安全库存,  Null As 库存可用天数 " _
            & " From #ZeroI " _
            & DC.Join("#ZeroI", "Item", "Item_ID") _
            & " Inner Join Item_Version As V2 On Item.IV_ID=V2.IV_ID " _
            & " Where 1=1 " _
            & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False)
        Return DC.GetTable(SQL_Text, True)

    End Function

    ''' <summary>
    ''' This builds the safe stock SQL for a given Bu. The need sources are limited through a join
    ''' to #Ti and kept as a derived table instead of temp tables.
    ''' </summary>
    Private Sub Get_SQL_Cal_Safe_Inv(B As Bu)
        Dim BaseDate As Date = DC.Get_Db_Now_ByLocal().Date
        Dim EndDate As Date = DateAdd(DateInterval.Month, 1, BaseDate)
        ' Here the window runs one calendar month from today and no day is added. A 31-day month
        ' gives a count of 31.
        Dim WeekDaysCount As Integer = DateDiff(DateInterval.Day, BaseDate, EndDate)
        Dim MpiTable As String = "SafeInv_MPI"
        Dim Sql_MPI As String = "if object_id('tempdb..#" & MpiTable & "') is not null drop Table #" & MpiTable & "" & vbCrLf
        Sql_MPI &= " Select  MPI_Date,Product_ID,PS_ID,Item_ID,IV_ID,Bu_ID,Deleted,MPI_Quantity Into #" & MpiTable & " From MPI Where " + B.mp_Get_History_Where(#1/1/1900#) & " And mpi.mpi_date Between '" & BaseDate & "' And '" & EndDate & "'  And MPI.Bu_ID = " & B.ID & "; " & vbCrLf
        Sql_MPI &= "Create Index IX_PPP_MPI_TEMP_iv_ID on #" & MpiTable & "(IV_ID);"
        ' The join to #Ti keeps only the IV_IDs listed there, so #Ti must exist in the session
        ' when this SQL runs.
        Dim Sql_TempMPI_Need_ByABOM As String = " Select Abom.Item_ID, Abom.IV_ID,Sum(Mpi.MPI_Quantity * Abom.Qty) As Qty " _
           & " From #" & MpiTable & " As MPI " _
           & DC.Join("MPI", "Abomv", "IV_ID") & " And Abomv.Active=1 " _
           & DC.Join("Abomv", "Abom", "Abv_ID") _
           & DC.Join("Abom", "#Ti", "IV_ID") _
               & " Group By Abom.Item_ID, Abom.IV_ID"
        Dim Sql_TempMPI_Need_ByPackingBom As String = "Select Item.Item_ID, Item.IV_ID, Case When Item.Item_Unit='个' Then Convert(int, Sum(Mpi.MPI_Quantity * PBOM_Quantity/Package.Package_Quantity))  Else Convert(Decimal(19,2), Sum(Mpi.MPI_Quantity * PBOM_Quantity/Package.Package_Quantity)) End As Qty " _
        & " From #" & MpiTable & " As MPI " _
        & DC.Join("MPI", "Product", "Product_ID") _
        & DC.Join("Product", "Package_Bom", "Package_ID") _
        & DC.Join("Package_Bom", "Package", "Package_ID") _
        & DC.Join("Package_Bom", "Item", "Item_ID") _
        & DC.Join("Item", "#Ti", "IV_ID") _
        & " Group By Item.Item_ID,  Item.Item_Unit, Item.IV_ID "
        Dim Sql_TempMPI_Need_ByItemAssist As String = "Select Item.Item_ID, Item.IV_ID,  Case When Item.Item_Unit='个' Then Convert(int,Sum(Mpi.MPI_Quantity * Qty))  Else Convert(Decimal(19,2),Sum(Mpi.MPI_Quantity * Qty)) End As Qty  From #" & MpiTable & " As MPi " _
        & DC.Join("MPI", "Item_Assist", "Item_ID", "PItem_ID") _
        & DC.Join("Item_Assist", "Item", "Item_ID") _
        & DC.Join("Item", "#Ti", "IV_ID") _
        & " Group By Item.Item_ID, Item.Item_Unit,  Item.IV_ID "
        Dim SQL_TempMPINeed As String = "Select Item_ID,IV_ID,Sum(Qty) As Qty From (" & Sql_TempMPI_Need_ByABOM _
            & vbCrLf & " Union All " & vbCrLf & Sql_TempMPI_Need_ByPackingBom _
            & vbCrLf & " Union All " & vbCrLf & Sql_TempMPI_Need_ByItemAssist _
            & vbCrLf & " Union All " & vbCrLf & ") As AllNeed Group By Item_ID,IV_ID "
        ' The combined need is inlined as a derived table and joined on IV_ID.
        Dim Sql_SafeAuto As String = "Select SafeInv.Item_ID,SafeInv.IV_ID,Cal_Type, Case When " & WeekDaysCount & "<=0 Then 0 Else Need.Qty/" & WeekDaysCount & "*Safe_Days_Min End As SafeMin, " _
                    & " Case When " & WeekDaysCount & "<=0 Then 0 Else Need.Qty/" & WeekDaysCount & "*Safe_Days_Max End As SafeMax " _
                    & " From SafeInv " _
                    & " Inner Join ( " & SQL_TempMPINeed & " ) As Need On Need.IV_ID=SafeInv.IV_ID " _
                    & " Where SafeInv.Deleted = 0 " _
                    & "And (SafeInv.Bu_ID=" & B.ID & " Or SafeInv.Bu_ID=" & B.Share_Bu_ID & ")  And SafeInv.Cal_Type=" & SafeInvCalType.Auto
        Dim Sql_SafeMake As String = "Select SafeInv.Item_ID,SafeInv.IV_ID,Cal_Type, " _
                    & " Safe_Abso_Min As SafeMin, " _
                    & " Safe_Abso_Max As SafeMax  " _
                    & " From SafeInv " _
                    & " Where SafeInv.Deleted = 0 " _
                    & "And (SafeInv.Bu_ID=" & B.ID & " Or SafeInv.Bu_ID=" & B.Share_Bu_ID & ") And SafeInv.Cal_Type=" & SafeInvCalType.Make
        Dim SQLSafeINV As String = "Select * From (" & Sql_SafeAuto & " Union All " & Sql_SafeMake & ") As SafeUnion "
    End Sub

    Private Sub t()
    End Sub

    ''' <summary>
    ''' Lists good stock per item and version for each inventory table of this Bu, with the Bu name
    ''' as 车间.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal iBu As Bu, ByVal FilterControl As Control) As DataTable

        Dim Str_FilterString As String = FilterControl.Text

        Dim SQL_Text As String = ""

        ' Only Bu_Ac rows with a non-empty Inv_Table are used, and Distinct gives one iteration
        ' per inventory table.
        Dim AllInv As DataTable = DC.GetTable("Select Distinct Inv_Table,Bu_Ac.Bu_ID,Bu_Name From Bu_Ac Inner Join Bu On Bu.Bu_ID=Bu_Ac.Bu_ID where Bu_Ac.Bu_ID=" & iBu.ID & " And Not isnull(Inv_Table,'')='' ", True)
        For I As Integer = 0 To AllInv.Rows.Count - 1
            Dim Br_ID As Integer = AllInv.Rows(I)("Bu_ID")
            Dim Br_Name As String = AllInv.Rows(I)("Bu_Name")
            Dim InvTable As String = AllInv.Rows(I)("Inv_Table")  ''存储库存量的主表
            ' When several books share an inventory table, the one with the highest Ac_Book_ID
            ' supplies the account table. Doubling quotes keeps the table name a valid SQL
            ' literal.
            Dim AT As String = DC.GetRow("Select Ac_Table From Bu_Ac Where Inv_Table ='" & Replace(InvTable, "'", "''") & "' Order By Ac_Book_ID Desc", Nothing)("Ac_Table")
            ''存储账户信息的主表
            Dim ThisSql As String = "Select '" & Replace(Br_Name, "'", "''") & "' As 车间," & Ac_Item_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位 From (" _
                & "Select " & InvTable & ".Item_ID, " & InvTable & ".IV_ID, Sum(Inv_Qty) As Inv From " & InvTable & " Where Status_ID=" & Inv_Status.OK & " Group By " & InvTable & ".Item_ID," & InvTable & ".IV_ID) As X " _
                & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                    & " Where 1=1" _
                    & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False)
            ' Items found in the account table but with no row at all in the inventory table are
            ' added with quantity 0. Items that have stock rows, none of them in OK status, are in
            ' neither part.
            Dim ThisSql0 As String = ThisSql & " Union All Select Distinct '" & Replace(Br_Name, "'", "''") & "' As 车间," & Ac_Item_Field(AT) & ", 0 As 数量,Item.Item_Unit As 单位  From " & AT _
                & DC.Join(AT, "Item", "Item_ID") _
                & " Where 1=1" _
                & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False) _
                 & " And Item.Item_ID Not In (Select Item_ID From " & InvTable & ")"
            ' The first table's SQL starts the text and each later table is appended with Union
            ' All, giving one result across all tables.
            If I = 0 Then
                SQL_Text = ThisSql0
            Else
                SQL_Text &= " Union All " & ThisSql0
            End If
        Next

        Return DC.GetTable(SQL_Text, True)

    End Function
    ''' <summary>
    ''' Does the same as the Bu overload across the company's Bu rows, skipping any Bu whose Enabled
    ''' is not 1.
    ''' </summary>
    Public Shared Function Get_Inv(ByVal C As Company, ByVal FilterControl As Control) As DataTable

        Dim Str_FilterString As String = FilterControl.Text

        Dim SQL_Text As String = ""

        ' Here Bu_Ac is filtered by Company_ID, so each enabled Bu with an inventory table adds
        ' its own block labelled by Bu_Name.
        Dim AllInv As DataTable = DC.GetTable("Select Distinct Inv_Table,Bu_Ac.Bu_ID,Bu_Name From Bu_Ac Inner Join Bu On Bu.Bu_ID=Bu_Ac.Bu_ID where Bu_Ac.Company_ID=" & C.ID & " And Not isnull(Inv_Table,'')='' And Bu.Enabled=1 ", True)
        For I As Integer = 0 To AllInv.Rows.Count - 1
            Dim Br_ID As Integer = AllInv.Rows(I)("Bu_ID")
            Dim Br_Name As String = AllInv.Rows(I)("Bu_Name")
            Dim InvTable As String = AllInv.Rows(I)("Inv_Table")  ''存储库存量的主表
            Dim AT As String = DC.GetRow("Select Ac_Table From Bu_Ac Where Inv_Table ='" & Replace(InvTable, "'", "''") & "' Order By Ac_Book_ID Desc", Nothing)("Ac_Table")
            ''存储账户信息的主表
            Dim ThisSql As String = "Select '" & Replace(Br_Name, "'", "''") & "' As 车间," & Ac_Item_Field("X") & ", X.Inv As 数量, Item.Item_Unit As 单位 From (" _
                & "Select " & InvTable & ".Item_ID, " & InvTable & ".IV_ID, Sum(Inv_Qty) As Inv From " & InvTable & " Where Status_ID=" & Inv_Status.OK & " Group By " & InvTable & ".Item_ID," & InvTable & ".IV_ID) As X " _
                & "Inner Join Item ON Item.Item_ID=X.Item_ID " _
                    & " Where 1=1" _
                    & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False)
            ' As in the Bu overload, items found only in the account table are shown with 0 for
            ' this 车间.
            Dim ThisSql0 As String = ThisSql & " Union All  Select Distinct '" & Replace(Br_Name, "'", "''") & "' As 车间," & Ac_Item_Field(AT) & ", 0 As 数量,Item.Item_Unit As 单位  From " & AT _
                & DC.Join(AT, "Item", "Item_ID") _
                & " Where 1=1" _
                & " And " & t_Item.SQL_Item_Filter(Str_FilterString, False) _
                & " And Item.Item_ID Not In (Select Item_ID From " & InvTable & ")"
            If I = 0 Then
                SQL_Text = ThisSql0
            Else
                SQL_Text &= " Union All " & ThisSql0
            End If
        Next

        Return DC.GetTable(SQL_Text, True)

    End Function

End Class

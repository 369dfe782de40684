' Builds SQL text over a business unit's account-book tables and runs it through DC.GetTable or
' DC.GetRow to return stock lots, stock totals and long-idle stock reports. Each shared function
' first resolves the table names for a book type, either from the active book
' (iBu.Ac_Books.Get_Active_Book) or from every book of that type (iBu.Get_Ac_Books_byType). It
' then concatenates those names into joins. Where several books are involved, it builds one SELECT
' per book table and chains them with Union All, so a single result covers all of them. The
' instance methods read this book's own Inv_Table instead, and lot status is filtered against
' LotStatus.正常.
Imports DataControl
Partial Public Class Ac_Book

#Region "获取库存批次"
    ''' <summary>
    ''' ID is matched against IV_ID for 零部件帐 and against PS_ID for 成品帐. The 零部件帐 branch returns
    ''' in-stock lots with storage area and original lot data. The 成品帐 branch returns ledger entries
    ''' from every 成品帐 book whose lot still has a row in the active inventory table. 在途货物帐, 在外仓库帐
    ''' and 成品寄存客户帐 return Nothing, so callers must handle a Nothing result.
    ''' </summary>
    Public Shared Function Get_Inv_Lots(iBu As Bu, BT As Ac_Book_Type, ID As Long) As DataTable
        Dim Sql As String = ""
        Select Case BT
            Case Ac_Book_Type.零部件帐
                Dim B As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                If B Is Nothing Then
                    ' Placeholder used when no active book exists: a one-column result of '无',
                    ' with at most one row because of Distinct.
                    Sql = "Select Distinct '无' From Ac_IO"
                Else
                    Dim IT As String = B.Inv_Table
                    Dim STBL As String = B.Bu.Storage_Part_Definition.f_Table_Storage_Inv
                    Dim SQLX As String = "Select " & IT & ".LotID As LotID, " & IT & ".Inv_Qty As 库存余数, " & IT & ".AcLotNo As 批次, Ac_Title.Ac_Title As 原入库科目, Lot.Source_Name AS 原来料客户, Lot.LotDate As 原入库日期, Lot.LotQty As 原入库数, Item_Storage.Ist_Name From [" & IT & "] "
                    SQLX &= DC.Join(IT, STBL, "LotID")
                    SQLX &= DC.Join(STBL, "Item_Storage", "IST_ID")
                    SQLX &= DC.Join(IT, "Lot", "LotID")
                    SQLX &= DC.LeftJoin("Lot", "Ac_Title", "In_Title_ID", "Ac_Title_ID")
                    ' Isnull turns a null Status_ID into 101 before it is compared with
                    ' LotStatus.正常.
                    SQLX &= " Where [" & IT & "].IV_ID=" & ID & " And Isnull(Status_ID,101) = " & LotStatus.正常
                    Get_Inv_Lots = DC.GetTable(SQLX, True)
                    Return Get_Inv_Lots
                End If

            Case Ac_Book_Type.成品帐
                Dim B As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If B Is Nothing Then
                    Sql = "Select Distinct '无' From Ac_IO"
                Else
                    Dim IT As String = B.Inv_Table
                    ' The inner lot set renames AcLotNo to LotNo so that the outer SELECT can read
                    ' LotX.LotNo.
                    Dim XXBox_SQLX As String = "Select LotID,Inv_Qty,AcLotNo As LotNo From [" & IT & "] "
                    XXBox_SQLX &= " Where [" & IT & "].PS_ID=" & ID & " And Isnull(Status_ID,101) = " & LotStatus.正常
                    ' The title IDs are kept in SQL IN syntax with the parentheses included, so
                    ' the string is appended straight after "In".
                    Dim AcTitle600 As String = "(600,601,602,603,604,605,606,612,607,608,609,611,613,614,615,616,621,623,649)"
                    Dim Accounts As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                    Dim SBI As String
                    ' The first book's SELECT starts the statement and each later one is appended
                    ' with Union All. Duplicates are kept, so a lot that appears in two books'
                    ' tables yields two rows.
                    For I As Integer = 0 To Accounts.Count - 1
                        SBI = "Select Ac_Date As 日期, Ac_Entity_Name As 来料客户, LotX.LotNo As 批次, Ac_Quantity As 原入库数, LotX.Inv_Qty As 库存余数 "
                        SBI &= " From " & Accounts(I).Ac_Table & ""
                        ' The inner join against the lot subquery keeps only ledger rows whose lot
                        ' is still in stock for this PS_ID with normal status.
                        SBI &= " Inner Join (" & XXBox_SQLX & ") As LotX On " & Accounts(I).Ac_Table & ".LotID=LotX.LotID "
                        SBI &= " Where  "
                        SBI &= " Ac_Title_ID In " & AcTitle600
                        If I = 0 Then
                            Sql = SBI
                        Else
                            Sql &= " Union All " & vbCrLf & SBI
                        End If
                    Next
                    Get_Inv_Lots = DC.GetTable(Sql, True)
                    Return Get_Inv_Lots
                End If

            Case Ac_Book_Type.在途货物帐
                Return Nothing
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                DC.GetTable("Select Distinct Warehouse.WareHouse_ID,Warehouse.Warehouse_Name,Bu_Ac.Inv_Table From Bu_Ac " & DC.Join("Bu_Ac", "Bu_W_Ac", "Ac_Book_ID") & DC.Join("Bu_W_Ac", "Warehouse", "Warehouse_ID") & " Where Bu_Ac.Ac_Type=" & CInt(BT) & " And bu_Ac.Bu_ID=" & iBu.ID, True)
                ' Both of these book types end with Nothing returned to the caller.
                Return Nothing
        End Select
        ' Reached when the active book is missing, which runs the placeholder query. It is also
        ' reached when BT matches no Case, in which case Sql is still the empty string.
        Get_Inv_Lots = DC.GetTable(Sql, True)
        Return Get_Inv_Lots
    End Function

    ''' <summary>
    ''' Switches on B.Ac_Type but reads from the active book of that type rather than from B itself.
    ''' Unlike the overload above, lot status comes from Lot.LotStatus_ID and not from the
    ''' inventory's Status_ID. Here the 零部件帐 branch returns ledger history across all 零部件帐 books,
    ''' not just the lot list.
    ''' </summary>
    Public Shared Function Get_Inv_Lots(iBu As Bu, B As Ac_Book, ID As Long) As DataTable
        Dim Sql As String = ""
        Select Case B.Ac_Type
            Case Ac_Book_Type.零部件帐
                Dim B1 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.零部件帐)
                If B1 Is Nothing Then
                    Sql = "Select Distinct '无' From Ac_IO"
                Else
                    Dim IT As String = B1.Inv_Table
                    Dim STBL As String = B1.Bu.Storage_Part_Definition.f_Table_Storage_Inv
                    Dim SQLX As String = "Select Lot.LotID,Inv_Qty,Lot.LotNo,Ist_Name From [" & IT & "] "
                    SQLX &= DC.Join(IT, STBL, "LotID")
                    SQLX &= DC.Join(STBL, "Item_Storage", "IST_ID")
                    ' The status test is concatenated directly onto the Lot join text, ahead of
                    ' the Where clause.
                    SQLX &= DC.Join(IT, "Lot", "LotID") & " And Lot.LotStatus_ID=" & LotStatus.正常
                    SQLX &= " Where [" & IT & "].IV_ID=" & ID
                    ' These title IDs select which ledger entries appear in the 零部件帐 history.
                    Dim AcTitle_Box As String = "(1,2,3,4,5,6,8,10,11,12,15,1701,1702,1703,1753,25,28,83,27,49,9)"

                    Dim Accounts As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.零部件帐)
                    Dim SBI As String
                    For I As Integer = 0 To Accounts.Count - 1
                        SBI = "Select Ac_Date As 日期, Ac_Title.Ac_Title As 科目, Ac_Entity_Name As 来料客户, LotX.LotNo As 批次," & "" & "Ac_Title.Ac_IO*Ac_Quantity As 原入库数, LotX.Inv_Qty As 库存余数,Ist_Name As 存储区域 "
                        SBI &= " From " & Accounts(I).Ac_Table & ""
                        SBI &= " Inner Join (" & SQLX & ") As LotX On " & Accounts(I).Ac_Table & ".LotID=LotX.LotID "
                        SBI &= DC.Join(Accounts(I).Ac_Table, "Ac_Title", "Ac_Title_ID")
                        SBI &= " Where "
                        SBI &= " Ac_Title.Ac_Title_ID In " & AcTitle_Box
                        If I = 0 Then
                            Sql = SBI
                        Else
                            Sql &= " Union All " & vbCrLf & SBI
                        End If
                    Next
                    Dim Mk_TrmpTable As String = ""
                    ' #templots lives for the whole database session. Dropping any leftover copy
                    ' first stops SELECT INTO from failing on a connection where an earlier call
                    ' already created it.
                    Mk_TrmpTable = " if object_id('tempdb..#templots') is not null drop table #templots "
                    ' The lot subquery is materialized once, so every per-book branch below joins
                    ' the stored rows instead of repeating the subquery. SELECT INTO returns no
                    ' rows itself, so the rows the batch returns come from the Union query
                    ' appended after the semicolon.
                    Mk_TrmpTable &= " Select * Into #templots From (" & SQLX & ") As LL; "
                    For I As Integer = 0 To Accounts.Count - 1
                        ' Ac_Title.Ac_IO*Ac_Quantity signs the quantity by the title's direction.
                        ' For example, Ac_IO of -1 with quantity 50 shows -50 in 原入库数.
                        SBI = "Select Ac_Date As 日期, Ac_Title.Ac_Title As 科目, Ac_Entity_Name As 来料客户, LotX.LotNo As 批次," & "" & "Ac_Title.Ac_IO*Ac_Quantity As 原入库数, LotX.Inv_Qty As 库存余数,Ist_Name As 存储区域 "
                        SBI &= " From " & Accounts(I).Ac_Table & ""
                        SBI &= " Inner Join #templots As LotX On " & Accounts(I).Ac_Table & ".LotID=LotX.LotID "
                        SBI &= DC.Join(Accounts(I).Ac_Table, "Ac_Title", "Ac_Title_ID")
                        SBI &= " Where "
                        SBI &= " Ac_Title.Ac_Title_ID In " & AcTitle_Box
                        If I = 0 Then
                            Mk_TrmpTable = Mk_TrmpTable & SBI
                        Else
                            Mk_TrmpTable = Mk_TrmpTable & " Union All " & vbCrLf & SBI
                        End If
                    Next
                    ' The whole batch (drop, SELECT INTO, then the union) is sent as one command
                    ' so that all of it runs in the same session as the temp table.
                    Return DC.GetTable(Mk_TrmpTable, True)
                End If
            Case Ac_Book_Type.成品帐
                Dim B1 As Ac_Book = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If B1 Is Nothing Then
                    Sql = "Select Distinct '无' From Ac_IO"
                Else
                    Dim IT As String = B1.Inv_Table
                    Dim XXBox_SQLX As String = "Select Lot.LotID,Inv_Qty,Lot.LotNo From [" & IT & "] "
                    ' Status is tested on Lot.LotStatus_ID within the Lot join, so only lots with
                    ' normal status are kept.
                    XXBox_SQLX &= DC.Join(IT, "Lot", "LotID") & " And Lot.LotStatus_ID=" & LotStatus.正常
                    XXBox_SQLX &= " Where [" & IT & "].PS_ID=" & ID
                    ' This title list is shorter than the one in the type-based overload, so this
                    ' branch returns fewer ledger rows for the same lot.
                    Dim AcTitle600 As String = "(600,601,602,603,604,605,607,608,609,611,649)"
                    Dim Accounts As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(Ac_Book_Type.成品帐)
                    Dim SBI As String
                    For I As Integer = 0 To Accounts.Count - 1
                        SBI = "Select Ac_Date As 日期, Ac_Entity_Name As 来料客户, LotX.LotNo As 批次, Ac_Quantity As 原入库数, LotX.Inv_Qty As 库存余数 "
                        SBI &= " From " & Accounts(I).Ac_Table & ""
                        SBI &= " Inner Join (" & XXBox_SQLX & ") As LotX On " & Accounts(I).Ac_Table & ".LotID=LotX.LotID "
                        ' Besides the title list, only ledger rows whose Ac_IO is 1 are kept.
                        SBI &= " Where Ac_IO=1 "
                        SBI &= " And Ac_Title_ID In " & AcTitle600
                        If I = 0 Then
                            Sql = SBI
                        Else
                            Sql &= " Union All " & vbCrLf & SBI
                        End If
                    Next
                    Get_Inv_Lots = DC.GetTable(Sql, True)
                    Return Get_Inv_Lots
                End If
            Case Ac_Book_Type.在途货物帐
                Return Nothing
            Case Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                Return Nothing
        End Select
        ' Reached only through the placeholder query when no active book of B's type exists.
        Get_Inv_Lots = DC.GetTable(Sql, True)
        Return Get_Inv_Lots
    End Function
#End Region

#Region "获取库存商品数量"
    ''' <summary>
    ''' Sums Inv_Qty in this book's inventory for lots whose Lot.IV_ID matches and whose status is
    ''' normal. An aggregate with no Group By always yields one row, and Isnull makes "no matching
    ''' lots" come back as 0 rather than NULL.
    ''' </summary>
    Public Function Get_Inv_Item(ByVal IV_ID As Long) As Decimal
        Dim R1 As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As S From " & Inv_Table & " Inner Join Lot On Lot.LotID=" & Inv_Table & ".LotID And Lot.LotStatus_ID=" & LotStatus.正常 & " And Lot.IV_ID=" & IV_ID)
        If R1 Is Nothing Then
            Return 0
        End If
        Return CDec(R1("S"))
    End Function
    Public Function Get_Inv_Item_Vers(ByVal IV_ID As Long) As String
        ' The version is loaded only to get its item. The query then totals stock for every
        ' version of that item, grouped and ordered by IV_ID.
        Dim IV1 As New ERP.t_Item_Version(IV_ID)
        Dim DT1 As DataTable = DC.GetTable("Select Item_Version.IV_ID,Item_Version.Item_Version, Isnull(Sum(Inv_Qty),0) As S From " & Inv_Table & " As Inv  Inner Join Lot On Lot.LotID=Inv.LotID And Lot.LotStatus_ID=" & LotStatus.正常 & " And Inv.Item_ID=" & IV1.f_Item_ID & " Inner Join Item_Version On Inv.IV_ID=Item_Version.IV_ID " & " Group By Item_Version.IV_ID,Item_Version.Item_Version  Order By Item_Version.IV_ID ", True)
        ' The Integer 0 is returned through a String function, so the caller receives "0".
        If DT1.Rows.Count = 0 Then Return 0
        ' With a single row, the bare quantity is returned if that row is the requested version.
        ' Otherwise "version:quantity" is returned, so the caller can see that the stock sits
        ' under a different version.
        If DT1.Rows.Count = 1 Then
            If DT1.Rows(0).Item("IV_ID") = IV_ID Then
                Return DC.FormatDot4(DT1.Rows(0).Item("S"))
            Else
                Return (DT1.Rows(0).Item("Item_Version") & ":" & DC.FormatDot4(DT1.Rows(0).Item("S")))
            End If
        End If
        Dim RV1 As String = ""
        ' With several versions, one "version:quantity" line is produced per row, separated by
        ' CRLF. For example, versions A with 10 and B with 5 give two lines, A first because of
        ' the IV_ID ordering.
        For I As Integer = 0 To DT1.Rows.Count - 1
            If I = 0 Then
                RV1 = (DT1.Rows(0).Item("Item_Version") & ":" & DC.FormatDot4(DT1.Rows(0).Item("S")))
            Else
                RV1 = RV1 & vbCrLf & (DT1.Rows(I).Item("Item_Version") & ":" & DC.FormatDot4(DT1.Rows(I).Item("S")))
            End If
        Next
        Return RV1
    End Function
#End Region


#Region "长期未使用的物料"
    ''' <summary>
    ''' Lists items that have stock in lots dated at least Days ago, with the total split into
    ''' normal and non-normal status. 零部件帐 and 内部成品帐 use the active book of that type, 成品帐 uses its
    ''' own active book, and every other type, or a missing book, returns Nothing.
    ''' </summary>
    Public Shared Function Get_Inv_Of_LongTime(iBu As Bu, BT As Ac_Book_Type, Days As Long) As DataTable
        Dim InvTable As String
        Dim B As Ac_Book
        Select Case BT
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                B = iBu.Ac_Books.Get_Active_Book(BT)
                If B Is Nothing Then Return Nothing
                InvTable = B.Inv_Table
            Case Ac_Book_Type.成品帐
                B = iBu.Ac_Books.Get_Active_Book(Ac_Book_Type.成品帐)
                If B Is Nothing Then Return Nothing
                InvTable = B.Inv_Table
            Case Else
                Return Nothing
        End Select

        Dim SqlM As String
        SqlM = "Select A.Item_ID As Item_ID, Sum(Inv_Qty) as Q From " & InvTable & " As A "
        SqlM &= " Inner Join Lot On A.LotID=Lot.LotID "
        ' Datediff(d, ...) counts calendar-day boundaries, so with Days = 90 a lot dated 90 days
        ' before today is included whatever its time of day.
        SqlM &= " Where Datediff(d,Lot.LotDate,getdate())>=" & Days
        SqlM &= " Group By A.Item_ID "

        Dim SqlOk As String
        SqlOk = "Select A.Item_ID As Item_ID, Sum(Inv_Qty) as Q From " & InvTable & " As A "
        SqlOk &= " Inner Join Lot On A.LotID=Lot.LotID And Lot.LotStatus_ID=" & LotStatus.正常
        SqlOk &= " Where Datediff(d,Lot.LotDate,getdate())>=" & Days
        SqlOk &= " Group By A.Item_ID "

        Dim SqlNG As String
        SqlNG = "Select A.Item_ID As Item_ID, Sum(Inv_Qty) as Q From " & InvTable & " As A "
        ' Lots whose LotStatus_ID is NULL satisfy neither = nor <>, so they count in 全部数量 but in
        ' neither 合格数量 nor 不合格数量.
        SqlNG &= " Inner Join Lot On A.LotID=Lot.LotID And Lot.LotStatus_ID<>" & LotStatus.正常
        SqlNG &= " Where Datediff(d,Lot.LotDate,getdate())>=" & Days
        SqlNG &= " Group By A.Item_ID "

        ' A1 (all statuses) drives the rows. A2 and A3 are left-joined, so an item with no old
        ' lots of that status shows NULL rather than 0.
        Dim SB As String = "Select Item.Item_ID, Item.Item_Name as 名称, Item.Item As 物料编码, Item.Item_Spec2 as 规格, " &
                           "A1.Q As 全部数量,A2.Q As 合格数量, A3.Q As 不合格数量 From (" & SqlM & ") As A1 " &
                           " Inner Join Item on A1.Item_ID=Item.Item_ID " &
                           " Left Join (" & SqlOk & ") As A2 On A2.Item_ID=Item.Item_ID " &
                           " Left Join (" & SqlNG & ") As A3 on A3.Item_ID=Item.Item_ID"
        Get_Inv_Of_LongTime = DC.GetTable(SB, True)

        Return Get_Inv_Of_LongTime
    End Function

    ''' <summary>
    ''' Returns items still in stock that have no outbound ledger entry in the last Days days,
    ''' together with their latest in and out dates. "Today" is taken from the database clock and
    ''' cut to the date. With Days = 30, the idle test looks back 30 days and the date lookup looks
    ''' back 120 days.
    ''' </summary>
    Public Shared Function Get_Inv_Of_LongTimeNoUse(iBu As Bu, BT As Ac_Book_Type, Days As Long) As DataTable
        Dim iDate_Today As Date = DC.Get_Db_Now_ByLocal().Date
        Dim iDate_DaysAgo1 As Date = DateAdd(DateInterval.Day, -Days, iDate_Today)
        Dim iDate_DaysAgo2 As Date = DateAdd(DateInterval.Day, -Days * 4, iDate_Today)

        Dim Sql As String = ""

        Select Case BT
            Case Ac_Book_Type.零部件帐
                ' Books are fetched for the longer window, 4 × Days, and are used only to find
                ' each item's most recent in and out dates.
                Dim Bs1 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, iDate_DaysAgo2, iDate_Today)
                Dim Sql2_UNION_All As String = ""
                For I As Integer = 0 To Bs1.Count - 1
                    Dim B As Ac_Book = Bs1(I)
                    Dim SBI As String
                    '51 委外直入 63  减值处理 62 委外加工不良品入库 54 零部件不良品出库 52 采购退回供应商 69  采购倒冲出库 71 采购仓库入库后退货 80PMC转仓出库 56 其它出
                    '81调仓出库(发往客户) 72供应仓库退料入库
                    '1采购零部件入库 2采购零部件_超收 4供应仓库退回  5加工直入 8指定供应采购 11报废转入 13其他入 25零部件不良品入库 27委外加工报废率入库 28委外加工周期入库
                    SBI = "Select Item_ID, " &
                        "Max(Case When Ac_Title_ID In (51,52,54,69,71,72,81,80,62,63,1751,1754,56) Then Ac_Date Else Null End) As MaxOutDate, " &
                        "Max(Case When Ac_Title_ID In (1,4,13,2,8,11,25,27,28,1702,5) Then Ac_Date Else Null End) As MaxInDate  " &
                        " From [" & B.Ac_Table & "] As T Group By Item_ID "
                    If I = 0 Then
                        Sql2_UNION_All = SBI
                    Else
                        Sql2_UNION_All &= " Union All " & SBI
                    End If
                Next
                ' Because each book contributes its own per-item maxima, taking Max again over the
                ' Union All gives the latest date across all books.
                Sql2_UNION_All = "Select Item_ID, Max(MaxOutDate) As MaxOutDate, Max(MaxInDate) As MaxInDate From (" & Sql2_UNION_All & ") As MDX Group By Item_ID "
                Dim Bs2 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, iDate_DaysAgo1, iDate_Today)
                Dim Sql3_Union As String = ""
                For I As Integer = 0 To Bs2.Count - 1
                    Dim B As Ac_Book = Bs2(I)
                    ' Collects the items that had an outbound title on or after DaysAgo1. Plain
                    ' Union removes duplicate item IDs across books.
                    Dim SqlX_SubBill = "Select Distinct Item_ID From [" & B.Ac_Table & "] As T  Where  Ac_Date>='" & DC.Date_To_Short_String(iDate_DaysAgo1) & "'  And Ac_Title_ID In (51,52,54,69,71,72,81,80,62,63,1751,1754,56) "
                    If I = 0 Then
                        Sql3_Union = SqlX_SubBill
                    Else
                        Sql3_Union &= " Union " & SqlX_SubBill
                    End If
                Next
                ' Stock is read from the first inventory table returned for this book type only.
                Dim ITable As String = iBu.Get_Inv_Table_ByType(BT)(0)
                Sql = "Select Item.Item_ID, Item.Item_Name as 名称, Item.Item As 物料编码, Item.Item_Spec2 as 规格, "
                Sql &= "Sum(V.Inv_Qty) As 长期未用物料库存 From [" & ITable & "] As V "
                Sql &= " Inner Join Item on V.Item_ID=Item.Item_ID "
                ' Items that moved out inside the Days window are excluded, so only idle stock
                ' remains.
                Sql &= " And Not V.Item_ID In (" & Sql3_Union & ") "
                Sql &= " Group By Item.Item_ID, Item.Item_Name, Item.item, item.Item_Spec2 "
                ' The dates are left-joined, so an idle item with no in or out entry in the 4 ×
                ' Days window still appears, with NULL dates.
                Sql = "Select Vx.*, Mx.MaxOutDate 最近出库日期, Mx.MaxInDate As 最近入库日期 From (" & Sql & ") As Vx Left Join (" & Sql2_UNION_All & ") As Mx On Vx.Item_ID=Mx.Item_ID "
            Case Ac_Book_Type.成品帐
                Dim Bs1 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, iDate_DaysAgo2, iDate_Today)
                Dim Sql2_UNION_All As String = ""
                For I As Integer = 0 To Bs1.Count - 1
                    Dim B As Ac_Book = Bs1(I)
                    Dim SBI As String
                    ' Finished-goods books use their own outbound (657, 658, 660) and inbound
                    ' (601, 602, 609) title IDs, and the same logic as the 零部件帐 branch.
                    SBI = "Select Item_ID, " &
                           "Max(Case When Ac_Title_ID In (657,658,660) Then Ac_Date Else Null End) As MaxOutDate, " &
                           "Max(Case When Ac_Title_ID In (601,602,609) Then Ac_Date Else Null End) As MaxInDate  " &
                           " From [" & B.Ac_Table & "] As T Group By Item_ID "
                    If I = 0 Then
                        Sql2_UNION_All = SBI
                    Else
                        Sql2_UNION_All &= " Union All " & SBI
                    End If
                Next
                Sql2_UNION_All = "Select Item_ID, Max(MaxOutDate) As MaxOutDate, Max(MaxInDate) As MaxInDate From (" & Sql2_UNION_All & ") As MDX Group By Item_ID "

                Dim Bs2 As List(Of Ac_Book) = iBu.Get_Ac_Books_byType(BT, iDate_DaysAgo1, iDate_Today)
                Dim Sql3_Union As String = ""
                For I As Integer = 0 To Bs2.Count - 1
                    Dim B As Ac_Book = Bs2(I)
                    Dim SqlX_SubBill As String = "Select Distinct Item_ID From [" & B.Ac_Table & "] As T " & " Where " &
                           " Ac_Date>='" & DC.Date_To_Short_String(iDate_DaysAgo1) & "' " &
                           " And Ac_Title_ID In (657,658,660) "
                    If I = 0 Then
                        Sql3_Union = SqlX_SubBill
                    Else
                        Sql3_Union &= " Union " & SqlX_SubBill
                    End If
                Next
                Dim ITable As String = iBu.Get_Inv_Table_ByType(BT)(0)
                ' Rows are grouped per product, PS_ID and Item_ID, so one product can appear once
                ' for each spec and item combination it holds in stock.
                Sql = "Select Product.Product_ID,V.PS_ID,V.Item_ID, Product.Abb as 产品通称, Product.Product_PartNo As 客户零件号, "
                Sql &= "Sum(V.Inv_Qty) As 长期未用物料库存 From [" & ITable & "] As V "
                Sql &= " Inner Join Product On V.Product_ID=Product.Product_ID "
                Sql &= " And Not V.Item_ID In (" & Sql3_Union & ") "
                Sql &= " Group By Product.Product_ID,V.PS_ID,product.abb, Product.product_partNo,V.Item_ID   "
                ' The date lookup joins on Item_ID, so every product row sharing an item shows the
                ' same latest in and out dates.
                Sql = "Select Vx.*, Mx.MaxOutDate 最近出库日期, Mx.MaxInDate As 最近入库日期 From (" & Sql & ") As Vx Left Join (" & Sql2_UNION_All & ") As Mx On Vx.Item_ID=Mx.Item_ID "
            Case Else
                ' Any other book type returns Nothing without querying.
                Get_Inv_Of_LongTimeNoUse = Nothing
                Return Get_Inv_Of_LongTimeNoUse
        End Select

        Get_Inv_Of_LongTimeNoUse = DC.GetTable(Sql, True)
        Return Get_Inv_Of_LongTimeNoUse
    End Function
#End Region

End Class

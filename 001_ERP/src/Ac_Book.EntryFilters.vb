Imports System.Runtime.InteropServices
Imports DataControl
Imports ERP.Bu
Partial Public Class Ac_Book

    ''' <summary>
    ''' Returns ledger rows for this book, chosen by book type. A blank filter falls back to
    ''' Get_Ac_Top1000. Otherwise the SQL is "Where 1=1 And" plus the generated filter. 在途货物帐 and
    ''' 原材料委外库存帐 have empty branches, so the function returns Nothing for them.
    ''' </summary>
    Public Function Get_Ac(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                ' Books with Wujin set use their own field list and FROM clause, and build the
                ' filter inline instead of through Ac_Part_Filter.
                If Not Wujin Then
                    If Filter.Trim = "" Then
                        Get_Ac = Get_Ac_Top1000()
                    Else
                        Get_Ac = DC.GetTable("Select " & Ac_Part_Field() & Ac_Part_From_Table() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise), True)
                    End If
                Else
                    If Filter.Trim = "" Then
                        Get_Ac = Get_Ac_Top1000()
                    Else
                        Dim StrSQL As String
                        If Precise = False Then
                            ' Fuzzy mode also passes the book's Ac_Date column, so date text in
                            ' the filter can match it. Precise mode has no date column list.
                            StrSQL = "Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & DC.SQL_MakeUp_Multi_Filter("Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2,Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title", "Item.Item_ID", Ac_Table & ".Ac_Date", Filter)
                        Else
                            StrSQL = "Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & DC.SQL_MakeUp_Multi_Filter_Precise("Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2,Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title", "Item.Item_ID", Filter)
                        End If

                        Get_Ac = DC.GetTable(StrSQL, True)
                    End If
                End If
            Case Ac_Book_Type.在途货物帐
            Case Ac_Book_Type.原材料委外库存帐
            Case Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                If Filter.Trim = "" Then
                    Get_Ac = Get_Ac_Top1000()
                Else
                    Get_Ac = DC.GetTable("Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise), True)
                End If
        End Select
    End Function


    ''' <summary>
    ''' Normalises the filter text, then hands three column lists to the DC helpers: text columns,
    ''' the ID column, and (fuzzy mode only) date columns. Book columns are prefixed with Ac_Table
    ''' so they are not ambiguous with the joined tables.
    ''' </summary>
    Public Function Ac_Part_Filter(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As String
        Filter = Clean_Filter_Text(Filter)

        Dim SQL As String = ""
        If Precise = False Then
            SQL = DC.SQL_MakeUp_Multi_Filter(Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,Lot.LotNo,Lot.ManuLotNo,Ac_Title.Ac_Title,HR.HR_Name", "Item.Item_ID", Ac_Table & ".Ac_Date,Item.KisCode", Filter.Trim)
        Else
            ' In precise mode Item.KisCode moves from the date list into the text-column list,
            ' because the precise helper takes no date list.
            SQL = DC.SQL_MakeUp_Multi_Filter_Precise(Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,Lot.LotNo,Lot.ManuLotNo,Ac_Title.Ac_Title,HR.HR_Name,Item.KisCode", "Item.Item_ID", Filter.Trim)
        End If
        Return SQL
    End Function

    ''' <summary>
    ''' Same as Ac_Part_Filter plus columns from MPI_WC and the OutIT item alias. It must be used
    ''' with a FROM clause that joins those aliases, as Get_Ac_Good_For_Warehouse_Plus_MP does.
    ''' </summary>
    Public Function Ac_Part_MP_Filter(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As String
        Filter = Clean_Filter_Text(Filter)

        Dim SQL As String = ""
        If Precise = False Then
            SQL = DC.SQL_MakeUp_Multi_Filter(Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,Lot.LotNo,Lot.ManuLotNo,Ac_Title.Ac_Title,HR.HR_Name", "Item.Item_ID", Ac_Table & ".Ac_Date,Item.KisCode,MPI_WC.MPIWC_ID,,MPI_WC.Item_ID,OutIT.Item,OutIT.Item_Name,OutIT.KisCode", Filter.Trim)
        Else
            SQL = DC.SQL_MakeUp_Multi_Filter_Precise(Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,Lot.LotNo,Lot.ManuLotNo,Ac_Title.Ac_Title,HR.HR_Name,Item.KisCode,MPIWC_ID", "Item.Item_ID,MPI_WC.MPIWC_ID,,MPI_WC.Item_ID,OutIT.Item,OutIT.Item_Name,OutIT.KisCode", Filter.Trim)
        End If
        Return SQL
    End Function

    ''' <summary>
    ''' Trims, collapses runs of spaces to one, then converts full-width characters to half-width so
    ''' the text matches stored data.
    ''' </summary>
    Public Shared Function Clean_Filter_Text(ByVal F As String) As String
        Dim FF As String = F.Trim
        ' A single Replace pass only halves a run, so the loop repeats until no double space
        ' remains. For example, four spaces become two, then one.
        Do While FF.Contains("  ")
            FF = FF.Replace("  ", " ")
        Loop
        FF = DC.Convert_Full_Half_Char(FF)
        Return FF
    End Function
    ''' <summary>
    ''' Product ledgers search product part number, Chinese name and Abb besides the item fields,
    ''' and treat both PS_ID and Item_ID as ID columns.
    ''' </summary>
    Public Function Ac_Pro_Filter(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As String
        Filter = Clean_Filter_Text(Filter)

        Dim SQL As String = ""
        If Precise = False Then
            SQL = DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Ac_Table & ".Ac_Date", Filter)
        Else
            SQL = DC.SQL_MakeUp_Multi_Filter_Precise("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Filter)
        End If
        Return SQL
    End Function
    ''' <summary>
    ''' Builds the same column lists as Ac_Pro_Filter. It is the filter used with the 在外仓库帐 SO field
    ''' and FROM clauses.
    ''' </summary>
    Public Function Ac_Pro_SO_Filter(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As String
        Filter = Clean_Filter_Text(Filter)

        Dim SQL As String = ""
        If Precise = False Then
            SQL = DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Ac_Table & ".Ac_Date", Filter)
        Else
            SQL = DC.SQL_MakeUp_Multi_Filter_Precise("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Filter)
        End If
        Return SQL

    End Function

    ''' <summary>
    ''' Also the same column lists as Ac_Pro_Filter, used with the 完工区帐 FA field and FROM clauses.
    ''' </summary>
    Public Function Ac_FA_Filter(ByVal Filter As String, Optional ByVal Precise As Boolean = False) As String
        Filter = Clean_Filter_Text(Filter)

        Dim SQL As String = ""
        If Precise = False Then
            SQL = DC.SQL_MakeUp_Multi_Filter("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Ac_Table & ".Ac_Date", Filter)
        Else
            SQL = DC.SQL_MakeUp_Multi_Filter_Precise("Product.Product_PartNo,Product.Product_Chinese_Name,Product.Abb," & Ac_Table & ".Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2," & Ac_Table & ".Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title,HR.HR_Name", Ac_Table & ".PS_ID,Item.Item_ID", Filter)
        End If
        Return SQL
    End Function
    ''' <summary>
    ''' Unlike the Ac_*_Filter methods, this skips Clean_Filter_Text and uses unqualified column
    ''' names. The FROM clause must leave Ac_RecordNo and Ac_Entity_Name unambiguous.
    ''' </summary>
    Public Function Part_Filter(ByVal Filter As String) As String
        Return DC.SQL_MakeUp_Multi_Filter("Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2,Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title", "Item.Item_ID", Ac_Table & ".Ac_Date", Filter)
    End Function
    Public Function Part_Precise_Filter(ByVal Filter As String) As String
        Return DC.SQL_MakeUp_Multi_Filter_Precise("Ac_RecordNo,Item.Item,Item.Item_Name,Item.Item_Spec2,Ac_Entity_Name,AcLotNo,Ac_Title.Ac_Title", "Item.Item_ID", Filter)
    End Function
    ''' <summary>
    ''' The date-aware overload of Get_Ac. The Top1000 shortcut applies only when the filter is
    ''' blank and D is 不限. Otherwise the MakeUp_Query_Date clause for Ac_Date is appended after the
    ''' text filter, using SD and ED as given.
    ''' </summary>
    Public Function Get_Ac(ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False, Optional ByVal SD As Date = #1/1/1900#, Optional ByVal ED As Date = #1/1/1900#) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.原材料委外加工客户寄存帐
                If Not Wujin Then
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac = Get_Ac_Top1000()
                    Else
                        Get_Ac = DC.GetTable("Select " & Ac_Part_Field() & Ac_Part_From_Table() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED), True)
                    End If
                Else
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac = Get_Ac_Top1000()
                    Else
                        ' In this overload the Wujin branch uses Ac_Part_Filter, so it gets the
                        ' cleaned text and the wider column set.
                        Get_Ac = DC.GetTable("Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED), True)
                    End If
                End If
            Case Ac_Book_Type.在途货物帐
            Case Ac_Book_Type.原材料委外库存帐
            Case Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac = Get_Ac_Top1000()
                Else
                    Get_Ac = DC.GetTable("Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED), True)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Like Get_Ac but adds Status_ID = 正常使用 to the query, except in the Wujin branch. The date
    ''' clause always receives 1/1/1900 for both ends, so only the DateOption itself shapes it.
    ''' </summary>
    Public Function Get_Ac_Good(ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                If Not Wujin Then
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac_Good = Get_Ac_Good_Top1000()
                    Else
                        Get_Ac_Good = DC.GetTable("Select " & Ac_Part_Field() & Ac_Part_From_Table() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " And Status_ID=" & LotStatus.正常使用, True)
                    End If
                Else
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac_Good = Get_Ac_Good_Top1000()
                    Else
                        Get_Ac_Good = DC.GetTable("Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#), True)
                    End If
                End If
            Case Ac_Book_Type.在途货物帐
            Case Ac_Book_Type.原材料委外库存帐
            Case Ac_Book_Type.成品帐, Ac_Book_Type.在外仓库帐, Ac_Book_Type.成品寄存客户帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac_Good = Get_Ac_Good_Top1000()
                Else
                    Get_Ac_Good = DC.GetTable("Select " & Ac_Pro_Field() & Ac_Pro_From_Table() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " And Status_ID=" & LotStatus.正常使用, True)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Warehouse view with storage-area fields. Part and 线边仓账 rows are sorted by Ac_Date then
    ''' Ac_ID. Finished-goods rows are passed to Deal_Pro_Ac_Two_Storage_Area before return. 在外仓库帐
    ''' also accepts the 在外仓库存 status and lists newest first. The last case returns Nothing.
    ''' </summary>
    Public Function Get_Ac_Good_For_Warehouse(ByVal Filter As String, ByVal D As DateOption, Optional ByVal SD As Date = #1/1/1900#, Optional ByVal ED As Date = #1/1/1900#, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.线边仓账
                If Not Wujin Then
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac_Good_For_Warehouse = Get_Ac_Good_Top1000_For_Warehouse()
                    Else
                        Get_Ac_Good_For_Warehouse = DC.GetTable("Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_Date, Ac_ID ", True)
                    End If
                Else
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac_Good_For_Warehouse = Get_Ac_Good_Top1000()
                    Else
                        Get_Ac_Good_For_Warehouse = DC.GetTable("Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED), True)
                    End If
                End If
            Case Ac_Book_Type.成品帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac_Good_For_Warehouse = Get_Ac_Good_Top1000()
                Else
                    Dim DTC As DataTable = DC.GetTable("Select " & Ac_Pro_Field_With_SA() & Ac_Pro_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Status_ID=" & LotStatus.正常使用, True)
                    Deal_Pro_Ac_Two_Storage_Area(DTC)
                    Get_Ac_Good_For_Warehouse = DTC
                End If
            Case Ac_Book_Type.在外仓库帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac_Good_For_Warehouse = Get_Ac_Good_Top1000()
                Else
                    Get_Ac_Good_For_Warehouse = DC.GetTable("Select " & Ac_Pro_SO_Field() & Ac_Pro_SO_From_Table() & "Where 1=1 " & " And " & Ac_Pro_SO_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And (Status_ID=" & LotStatus.正常使用 & " Or Status_ID=" & LotStatus.在外仓库存 & ")" & " Order By Ac_ID Desc ", True)
                End If
            Case Ac_Book_Type.成品寄存客户帐
                ' 成品寄存客户帐 always runs the full query, even with a blank filter and 不限, and adds no
                ' status condition.
                Dim RBK As Ac_Book = R_Ac_Book
                Get_Ac_Good_For_Warehouse = DC.GetTable("Select " & Ac_Pro_Sale_Field() & Ac_Pro_Sale_From_Table() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " Order By Ac_ID Desc ", True)
            Case Ac_Book_Type.完工区帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac_Good_For_Warehouse = Get_Ac_Good_Top1000()
                Else
                    Get_Ac_Good_For_Warehouse = DC.GetTable("Select " & Ac_FA_Field_With_SA() & Ac_FA_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_FA_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED), True)
                End If
            Case Ac_Book_Type.在途货物帐, Ac_Book_Type.原材料委外库存帐, Ac_Book_Type.原材料委外加工客户寄存帐
        End Select
    End Function
    ''' <summary>
    ''' Same shapes as Get_Ac_Good_For_Warehouse, restricted to rows whose FA_Marked is 1. Isnull
    ''' makes null count as unmarked. Only 完工区帐 keeps the Top1000 shortcut for a blank filter.
    ''' </summary>
    Public Function Get_Ac_Audit_For_Warehouse(ByVal Filter As String, ByVal D As DateOption, Optional ByVal SD As Date = #1/1/1900#, Optional ByVal ED As Date = #1/1/1900#, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐, Ac_Book_Type.线边仓账
                If Not Wujin Then
                    Get_Ac_Audit_For_Warehouse = DC.GetTable("Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Isnull(FA_Marked,0)=1 " & " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_Date, Ac_ID ", True)
                Else
                    Get_Ac_Audit_For_Warehouse = DC.GetTable("Select " & Ac_Part_Wujin_Field() & Ac_Part_Wujin_From_Sql() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Isnull(FA_Marked,0)=1 " & "", True)
                End If
            Case Ac_Book_Type.成品帐
                Dim DTC As DataTable = DC.GetTable("Select " & Ac_Pro_Field_With_SA() & Ac_Pro_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Status_ID=" & LotStatus.正常使用 & " And Isnull(FA_Marked,0)=1 ", True)
                ' Finished-goods rows get the same storage-area post-processing as in the
                ' non-audit warehouse query.
                Deal_Pro_Ac_Two_Storage_Area(DTC)
                Get_Ac_Audit_For_Warehouse = DTC
            Case Ac_Book_Type.在外仓库帐
                Get_Ac_Audit_For_Warehouse = DC.GetTable("Select " & Ac_Pro_SO_Field() & Ac_Pro_SO_From_Table() & "Where 1=1 " & " And " & Ac_Pro_SO_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And (Status_ID=" & LotStatus.正常使用 & " Or Status_ID=" & LotStatus.在外仓库存 & ")" & " And Isnull(FA_Marked,0)=1  Order By Ac_ID Desc ", True)
            Case Ac_Book_Type.成品寄存客户帐
                Dim RBK As Ac_Book = R_Ac_Book
                Get_Ac_Audit_For_Warehouse = DC.GetTable("Select " & Ac_Pro_Sale_Field() & Ac_Pro_Sale_From_Table() & "Where 1=1 " & " And " & Ac_Pro_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " Order By Ac_ID Desc ", True)
            Case Ac_Book_Type.完工区帐
                If Filter.Trim = "" And D = DateOption.不限 Then
                    Get_Ac_Audit_For_Warehouse = Get_Ac_Good_Top1000()
                Else
                    Get_Ac_Audit_For_Warehouse = DC.GetTable("Select " & Ac_FA_Field_With_SA() & Ac_FA_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_FA_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Isnull(FA_Marked,0)=1 ", True)
                End If
            Case Ac_Book_Type.在途货物帐, Ac_Book_Type.原材料委外库存帐, Ac_Book_Type.原材料委外加工客户寄存帐
        End Select
    End Function
    ''' <summary>
    ''' Only 零部件帐 books without Wujin produce rows here. They use the MP field list, FROM clause and
    ''' filter together, because the filter names MPI_WC and OutIT. Every other case returns
    ''' Nothing.
    ''' </summary>
    Public Function Get_Ac_Good_For_Warehouse_Plus_MP(ByVal Filter As String, ByVal D As DateOption, Optional ByVal SD As Date = #1/1/1900#, Optional ByVal ED As Date = #1/1/1900#, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐
                If Not Wujin Then
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        Get_Ac_Good_For_Warehouse_Plus_MP = Get_Ac_Good_Top1000_For_Warehouse()
                    Else
                        Get_Ac_Good_For_Warehouse_Plus_MP = DC.GetTable("Select " & Ac_Part_Field_With_MP() & Ac_Part_From_Table_With_MP() & "Where 1=1 " & " And " & Ac_Part_MP_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, SD, ED) & " And Status_ID=" & LotStatus.正常使用 & " Order By Ac_Date, Ac_ID ", True)
                    End If
                Else
                End If
        End Select
    End Function
    ''' <summary>
    ''' Packaging-material view: the query always requires normal status and Item_Type_ID 包装材料. With
    ''' a blank filter and 不限 it takes the 1000 newest rows by Ac_ID. Otherwise it applies the
    ''' filter and date option. Wujin books and other types return Nothing.
    ''' </summary>
    Public Function Get_Ac_PackageMaterial_For_Warehouse(ByVal Filter As String, ByVal D As DateOption, Optional ByVal Precise As Boolean = False) As DataTable
        Select Case Ac_Type
            Case Ac_Book_Type.零部件帐, Ac_Book_Type.内部成品帐
                If Not Wujin Then
                    Dim SQL As String
                    If Filter.Trim = "" And D = DateOption.不限 Then
                        SQL = "Select Top 1000 " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() & " Where Status_ID=" & LotStatus.正常使用 & " And Item.Item_Type_ID=" & Item_Type.包装材料 & " Order By Ac_ID desc"
                    Else
                        SQL = "Select " & Ac_Part_Field_With_SA() & Ac_Part_From_Table_With_SA() & "Where 1=1 " & " And " & Ac_Part_Filter(Filter, Precise) & MakeUp_Query_Date("Ac_Date", D, #1/1/1900#, #1/1/1900#) & " And Status_ID=" & LotStatus.正常使用 & " And Item.Item_Type_ID=" & Item_Type.包装材料
                    End If
                    Get_Ac_PackageMaterial_For_Warehouse = DC.GetTable(SQL, True)
                Else

                End If
        End Select
    End Function


End Class

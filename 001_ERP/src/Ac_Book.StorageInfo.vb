' Adds text columns to an inventory DataTable passed in by the caller and returns some inventory
' lookups. Each enrichment method runs one aggregate query and adds a column to dtInv. For every
' dtInv row it then finds the query rows matching the integer in IDCol and writes a string,
' usually one vbCrLf-separated line per storage, lot or version. Because the lookup filters the
' query result by IDCol, that name must exist in both dtInv and the result.
' Adjust_Pro_Inv_By_Bad_Pallet changes two numeric columns instead, and the last functions return
' tables or a single quantity.
Imports System.Data.SqlClient
Imports DataControl

Partial Public Class Ac_Book

    ''' <summary>
    ''' 查询账外库存 库位信息
    ''' </summary>
    Public Shared Sub Query_Part_Inv_Ex_St_Info(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)

        ' The inventory table name comes from the storage part definition and is wrapped in
        ' brackets wherever it appears in the SQL.
        Dim f_Table_Storage_Inv = Bu.Storage_Part_Definition.f_Table_Storage_Inv

        ' Returns one row per item, version, storage and lot with the summed Qty, ordered by item,
        ' storage and lot. Grouping also by IST_ID and LotID keeps storages or lots that share a
        ' name apart.
        Dim dtSt As DataTable = DC.GetTable("Select [" & f_Table_Storage_Inv & "].Item_ID, [" & f_Table_Storage_Inv & "].IV_ID," _
                                         & "Ist_Name, Lot.LotNo, LotStatus.LotStatus_ID, LotStatus.LotStatus, Sum(Qty) As Qty " _
                                         & " From [" & f_Table_Storage_Inv & "] " _
                                         & DC.Join(f_Table_Storage_Inv, "Item_Storage", "Ist_ID") _
                                         & DC.Join(f_Table_Storage_Inv, "Lot", "LotID") _
                                         & DC.Join("Lot", "LotStatus", "LotStatus_ID") _
                                         & " Group By [" & f_Table_Storage_Inv & "].Item_ID,[" & f_Table_Storage_Inv & "].IV_ID, " _
                                         & "Item_Storage.IST_ID, Ist_Name,Lot.LotID, Lot.LotNo ,LotStatus.LotStatus_ID, LotStatus.LotStatus " _
                                         & " Order By [" & f_Table_Storage_Inv & "].Item_ID, Item_Storage.Ist_ID, Lot.LotID  ; " & vbCrLf, True)

        ' Only rows with at least one match get a value in 存储区域; the others are left untouched.
        DC.Build_DataTable_Add_Column(dtInv, "存储区域", "System.String", Nothing)

        For i = 0 To dtInv.Rows.Count - 1
            Dim ID As Integer = dtInv.Rows(i)(IDCol)
            ' The filter string is IDCol=value, so IDCol must be Item_ID or IV_ID, the two key
            ' columns the query returns. For example, IDCol Item_ID with ID 42 selects every
            ' storage and lot row of item 42.
            Dim dr() As DataRow = dtSt.Select(IDCol & "=" & ID, "")
            If dr.Length > 0 Then
                Dim KW As String = ""
                For ii = 0 To dr.Length - 1
                    ' The lot status name is inserted only when the lot's status differs from
                    ' LotStatus.正常使用, so lots with that status show just storage, lot number and
                    ' quantity.
                    Dim sLS As String = IIf(dr(ii)("LotStatus_ID") <> LotStatus.正常使用, dr(ii)("LotStatus") & " ", "")
                    ' With two matches the first line is assigned and the second is appended after
                    ' vbCrLf, so the cell never starts with a line break.
                    If ii = 0 Then
                        KW = dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & sLS & DC.FormatDot4(dr(ii)("Qty"))
                    Else
                        KW &= vbCrLf & dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & sLS & DC.FormatDot4(dr(ii)("Qty"))
                    End If
                Next
                dtInv.Rows(i)("存储区域") = KW
            End If
        Next

    End Sub

    ''' <summary>
    ''' 查询账外库存 库位信息 ，良品
    ''' </summary>
    Public Shared Sub Query_Part_Good_Inv_Ex_St_Info(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)
        ' Follows the same steps as Query_Part_Inv_Ex_St_Info; the only difference is the lot
        ' status condition in the query.
        Dim f_Table_Storage_Inv = Bu.Storage_Part_Definition.f_Table_Storage_Inv

        ' The condition Lot.LotStatus_ID = LotStatus.正常使用 is appended right after the last join
        ' text and before Group By, narrowing the joined lots to that status.
        Dim dtSt As DataTable = DC.GetTable("Select [" & f_Table_Storage_Inv & "].Item_ID, [" & f_Table_Storage_Inv & "].IV_ID," _
                                         & "Ist_Name, Lot.LotNo, LotStatus.LotStatus_ID, LotStatus.LotStatus, Sum(Qty) As Qty " _
                                         & " From [" & f_Table_Storage_Inv & "] " _
                                         & DC.Join(f_Table_Storage_Inv, "Item_Storage", "Ist_ID") _
                                         & DC.Join(f_Table_Storage_Inv, "Lot", "LotID") _
                                         & DC.Join("Lot", "LotStatus", "LotStatus_ID") _
                                         & " And Lot.LotStatus_ID=" & LotStatus.正常使用 _
                                         & " Group By [" & f_Table_Storage_Inv & "].Item_ID,[" & f_Table_Storage_Inv & "].IV_ID, " _
                                         & "Item_Storage.IST_ID, Ist_Name,Lot.LotID, Lot.LotNo ,LotStatus.LotStatus_ID, LotStatus.LotStatus " _
                                         & " Order By [" & f_Table_Storage_Inv & "].Item_ID, Item_Storage.Ist_ID, Lot.LotID  ; " & vbCrLf, True)

        DC.Build_DataTable_Add_Column(dtInv, "存储区域", "System.String", Nothing)

        For i = 0 To dtInv.Rows.Count - 1
            Dim ID As Integer = dtInv.Rows(i)(IDCol)
            ' As above, IDCol must be Item_ID or IV_ID to match a column of dtSt.
            Dim dr() As DataRow = dtSt.Select(IDCol & "=" & ID, "")
            If dr.Length > 0 Then
                Dim KW As String = ""
                For ii = 0 To dr.Length - 1
                    Dim sLS As String = IIf(dr(ii)("LotStatus_ID") <> LotStatus.正常使用, dr(ii)("LotStatus") & " ", "")
                    If ii = 0 Then
                        KW = dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & sLS & DC.FormatDot4(dr(ii)("Qty"))
                    Else
                        KW &= vbCrLf & dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & sLS & DC.FormatDot4(dr(ii)("Qty"))
                    End If
                Next
                dtInv.Rows(i)("存储区域") = KW
            End If
        Next

    End Sub

    ''' <summary>
    ''' 零件台账 添加版本信息
    ''' </summary>
    Public Sub Query_Part_Good_Inv_Add_Item_Version(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)

        Dim S_inv As String = Inv_Table

        ' Sums Inv_Qty per item version over rows with Status_ID 101, giving one row per version
        ' that also carries its Item_ID, so IDCol must be Item_ID or IV_ID.
        Dim dt As DataTable = DC.GetTable("Select Item_Version.Item_ID,Item_Version.IV_ID,Item_Version.Item_Version,Sum(Inv_Qty) AS Q From [" & S_inv & "] As V  Inner Join Item_Version On V.IV_ID=Item_Version.IV_ID  Where V.Status_ID=" & 101 & " Group By Item_Version.Item_ID,Item_Version.IV_ID,Item_Version.Item_Version  Order By Item_Version.Item_ID, Item_Version.IV_ID ", True)

        ' Both added columns are strings, so several versions can be listed in one cell.
        DC.Build_DataTable_Add_Column(dtInv, "IV_ID", "System.String", Nothing)
        DC.Build_DataTable_Add_Column(dtInv, "版本", "System.String", Nothing)

        For i = 0 To dtInv.Rows.Count - 1
            Dim ID As Integer = dtInv.Rows(i)(IDCol)
            Dim dr() As DataRow = dt.Select(IDCol & "=" & ID, "")
            If dr.Length > 0 Then
                Dim IV_ID As String = ""
                Dim Ver As String = ""
                ' The two cells are built line for line: the n-th line of IV_ID belongs to the
                ' n-th line of 版本. For example, versions with IV_ID 7 and 9 give "7" vbCrLf "9" in
                ' IV_ID, with each version name and its quantity on the matching line of 版本.
                For ii = 0 To dr.Length - 1
                    If ii = 0 Then
                        IV_ID = dr(0)("IV_ID")
                        Ver = dr(0)("Item_Version") & " " & DC.FormatDot4(dr(0)("Q"))
                    Else
                        IV_ID &= vbCrLf & dr(ii)("IV_ID")
                        Ver &= vbCrLf & dr(ii)("Item_Version") & " " & DC.FormatDot4(dr(ii)("Q"))
                    End If
                Next
                dtInv.Rows(i)("IV_ID") = IV_ID
                dtInv.Rows(i)("版本") = Ver
            End If
        Next

    End Sub
    ''' <summary>
    ''' 近三个月是否有出入库记录
    ''' </summary>
    Public Sub Query_Part_Good_Inv_Add_Three_Months_In_Warehouse(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)

        Dim CMD As String = String.Empty
        ' The ledger names come from Me.Bu for the current Ac_Type. The last name in the list is
        ' always read, and the one before it only when there are two or more, so the list must not
        ' be empty.
        Dim BIS As List(Of String) = Me.Bu.Get_Ac_Book_Names(Ac_Type)

        ' Selects distinct Item_IDs with an Ac_Date later than three months before the server's
        ' current time. Union All can repeat an item found in both tables, which does no harm
        ' because only existence is tested below.
        CMD &= "  Select Distinct Item_ID From [" & BIS(BIS.Count - 1) & "] Where Ac_Date>DateAdd(Month,-3,GetDate()) "
        If BIS.Count > 1 Then
            CMD &= " Union All Select Distinct Item_ID From [" & BIS(BIS.Count - 2) & "] Where Ac_Date>DateAdd(Month,-3,GetDate()) "
        End If

        Dim dt As DataTable = DC.GetTable(CMD, True)

        DC.Build_DataTable_Add_Column(dtInv, "最近三个月有出入库记录", "System.String", Nothing)

        For i = 0 To dtInv.Rows.Count - 1
            Dim ID As Integer = dtInv.Rows(i)(IDCol)
            ' dt has only an Item_ID column, so IDCol must be Item_ID. A match writes the check
            ' mark; other rows keep the value the column was added with.
            If dt.Select(IDCol & "=" & ID, "").Length > 0 Then
                dtInv.Rows(i)("最近三个月有出入库记录") = "√"
            End If
        Next

    End Sub
    ''' <summary>
    ''' 查询账外库存 库位信息(只有Item无SPS_ID 情况)
    ''' </summary>
    Public Shared Sub Query_Part_Inv_Ex_St_Info2(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)

        ' Lists only storage names per item, without lot or quantity, for lots whose status is
        ' LotStatus.正常使用.
        Dim f_Table_Storage_Inv = Bu.Storage_Part_Definition.f_Table_Storage_Inv

        ' Grouping by item and storage gives one row per storage of an item. The ordering by
        ' Item_ID is what the merge loop below relies on.
        Dim dtSt As DataTable = DC.GetTable("Select [" & f_Table_Storage_Inv & "].Item_ID, " _
                                         & "Ist_Name " _
                                         & " From [" & f_Table_Storage_Inv & "] " _
                                         & DC.Join(f_Table_Storage_Inv, "Item_Storage", "Ist_ID") _
                                         & DC.Join(f_Table_Storage_Inv, "Lot", "LotID") _
                                         & " Where Lot.LotStatus_ID=" & LotStatus.正常使用 _
                                         & " Group By [" & f_Table_Storage_Inv & "].Item_ID, " _
                                         & "Item_Storage.IST_ID, Ist_Name  " _
                                         & " Order By [" & f_Table_Storage_Inv & "].Item_ID, Item_Storage.Ist_ID   ; " & vbCrLf, True)

        DC.Build_DataTable_Add_Column(dtInv, "存储区域", "System.String", Nothing)

        ' dtInv is walked through its own rows sorted by Item_ID, so the values in IDCol must
        ' follow that same order for the merge to work. Writes through ar land in dtInv's rows.
        Dim ar() As DataRow = dtInv.Select("1=1", "Item_ID")
        ' j is the cursor into dtSt and is never reset, so across all dtInv rows each dtSt row is
        ' visited at most once.
        Dim j As Integer = 0

        For i = 0 To ar.Length - 1
            Dim ID As Integer = ar(i)(IDCol)
            Dim St As String = ""
            ' This is a merge step: an equal ID appends the storage name with "/" and advances, a
            ' larger dtSt ID ends the scan for this row, and a smaller one is skipped. For
            ' example, dtSt IDs 3,3,5 against dtInv IDs 3,4,5 give item 3 "X/Y" and leave item 4
            ' untouched with j at 2. Item 5 then gets row 2's name. A second dtInv row with an
            ' already-handled ID finds the cursor past its matches and gets no text.
            While j <= dtSt.Rows.Count - 1
                Dim ID2 As Integer = dtSt.Rows(j)("Item_ID")
                If ID2 = ID Then
                    Dim KW As String = dtSt.Rows(j)("Ist_Name")
                    If St = "" Then
                        St = KW
                    Else
                        St = St & "/" & KW
                    End If
                    ar(i)("存储区域") = St
                    j += 1
                ElseIf ID2 > ID Then
                    Exit While
                Else
                    j += 1
                End If
            End While
        Next

    End Sub
    ''' <summary>
    ''' 查询账外库存 库位信息
    ''' </summary>
    Public Sub Query_Pro_Inv_Ex_St_Info(ByVal Bu As Bu, ByVal dtInv As DataTable, ByVal IDCol As String)

        ' The text from DC.GetTempTable for #PY and #PN is sent, in the same batch, ahead of the
        ' statements that fill those temp tables.
        Dim T As String = DC.GetTempTable("#PY")
        T &= DC.GetTempTable("#PN")

        ' #PY holds quantity on pallets placed in a storage, summed per storage, product, PS_ID
        ' and lot, with 在托盘 set to 1. Only pallets of this Bu.ID and lots with LotStatus_ID 101
        ' are counted.
        Dim C1 As String = "Select Account_Storage_Pallet_Inv.IST_ID, Item_Storage.IST_Name ,Account_Pallet_Inv.Product_ID,Account_Pallet_Inv.PS_ID, Account_Pallet_Inv.LotID, Lot.LotNo As LotNo,Sum(Account_Pallet_Inv.Qty) As Qty, Convert(bit,1) As 在托盘   Into #PY From Account_Storage_Pallet_Inv " _
                         & DC.Join("Account_Storage_Pallet_Inv", "Account_Pallet", "Pallet_ID") _
                         & DC.Join("Account_Pallet", "Account_Pallet_Inv", "Pallet_ID") _
                         & DC.Join("Account_Pallet_Inv", "Lot", "LotID") _
                         & " And Lot.LotStatus_ID=" & 101 _
                         & DC.Join("Account_Storage_Pallet_Inv", "Item_Storage", "IST_ID") _
                         & " Where Account_Pallet.Bu_ID=" & Bu.ID _
                         & " Group By Account_Storage_Pallet_Inv.IST_ID, Item_Storage.IST_Name, Account_Pallet_Inv.Product_ID,Account_Pallet_Inv.PS_ID, Account_Pallet_Inv.LotID, Lot.LotNo "

        ' #PN holds quantity kept directly in a storage with Ac_Type 2 for the same Bu.ID, with
        ' 在托盘 set to 0. Its columns follow the #PY order, so the Union All below lines them up
        ' column by column.
        Dim C2 As String = "Select  Account_Storage_Inv.IST_ID,Item_Storage.Ist_Name ,Account_Storage_Inv.Product_ID, Account_Storage_Inv.PS_ID,Account_Storage_Inv.LotID,Lot.LotNo As LotNo,  Sum(Account_Storage_Inv.Qty) As Qty,Convert(bit,0) As 在托盘  Into #PN  From Account_Storage_Inv " _
                         & DC.Join("Account_Storage_Inv", "Item_Storage", "Ist_ID") _
                         & DC.Join("Account_Storage_inv", "Lot", "LotID") _
                         & " And Lot.LotStatus_ID=" & 101 _
                         & " Where Account_Storage_Inv.Bu_ID=" & Bu.ID & " And Account_Storage_Inv.Ac_Type=" & 2 _
                         & " Group By Account_Storage_Inv.IST_ID,Item_Storage.Ist_Name,Account_Storage_Inv.Product_ID, Account_Storage_Inv.PS_ID,Account_Storage_Inv.LotID,Lot.LotNo "

        ' The result has IST_ID, IST_Name, Product_ID, PS_ID, LotID, LotNo, Qty and 在托盘, so IDCol
        ' must be one of these.
        Dim dtSt As DataTable = DC.GetTable(T & C1 & ";" & C2 & ";" & "Select * From (Select * FROM #PY" _
                                        & " Union All Select * FROM #PN" _
                                        & ") As I Order By IST_ID ", True)

        DC.Build_DataTable_Add_Column(dtInv, "存储区域", "System.String", Nothing)

        For i = 0 To dtInv.Rows.Count - 1
            Dim ID As Integer = dtInv.Rows(i)(IDCol)
            Dim dr() As DataRow = dtSt.Select(IDCol & "=" & ID, "")
            If dr.Length > 0 Then
                Dim KW As String = ""
                For ii = 0 To dr.Length - 1
                    If ii = 0 Then
                        ' No lot status text is added here. Pallet and loose quantities of the
                        ' same storage and lot come from separate sources, so they appear as
                        ' separate lines.
                        KW = dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & DC.FormatDot4(dr(ii)("Qty"))
                    Else
                        KW &= vbCrLf & dr(ii)("Ist_Name") & " " & dr(ii)("LotNo") & " " & DC.FormatDot4(dr(ii)("Qty"))
                    End If
                Next
                dtInv.Rows(i)("存储区域") = KW
            End If
        Next

    End Sub

    ''' <summary>
    ''' 调整库存，扣除不良品
    ''' </summary>
    Public Sub Adjust_Pro_Inv_By_Bad_Pallet(ByVal B As Bu, ByVal dtInv As DataTable, ByVal GoodInvCol As String, ByVal FreezeInvCol As String)

        ' Sums pallet quantity per PS_ID over the pallets of B.ID whose Status_ID is not 101.
        Dim dt As DataTable = DC.GetTable("Select v.PS_ID, Sum(v.Qty) As BQ From Account_Pallet_Inv as V  Inner Join Account_Pallet As AP On V.Pallet_ID=AP.Pallet_ID  Where AP.Bu_ID=" & B.ID & " And AP.Status_ID<>" & 101 & " Group By V.PS_ID ", True)

        For i = 0 To dt.Rows.Count - 1
            Dim iPS_ID As Integer = dt.Rows(i)("PS_ID")
            Dim lQty As Long = dt.Rows(i)("BQ")

            ' Only the first dtInv row with that PS_ID is adjusted, and PS_IDs missing from dtInv
            ' are ignored.
            Dim dr As DataRow = DC.Find_In_Table_First_Row(dtInv, "PS_ID", iPS_ID)
            If dr IsNot Nothing Then
                ' The quantity moves from the good column to the freeze column, with null cells
                ' counted as 0. For example, good 100, freeze null and BQ 30 become 70 and 30. The
                ' good value goes below zero when BQ exceeds it.
                dr(GoodInvCol) = DC.Isnull(dr(GoodInvCol), 0) - lQty
                dr(FreezeInvCol) = DC.Isnull(dr(FreezeInvCol), 0) + lQty
            End If
        Next

    End Sub

    ''' <summary>
    ''' 查询零件的不良品库存 旧模式
    ''' </summary>
    Public Function GetInv_Obsolete_Area_Part_Old() As DataTable

        Dim RTV As DataTable = Nothing

        ' The storage table supplies the quantities and the part box table supplies the lots to
        ' exclude.
        Dim tSt As t_Account_Storage_Part2_Definition = Bu.Storage_Part2_Definition
        Dim tP As t_Bu_Part_Box_Definition = Bu.Part_Box_Definition

        ' #OLot is dropped first if it already exists, so the Select Into does not fail. The left
        ' join with the null test then removes every lot listed in #OLot. Only storages with
        ' Obsolete=1 count, and rows are not summed, so each stored record comes back with its ID
        ' columns.
        RTV = DC.GetTable(" if object_id('tempdb..#OLot') is not null drop table #OLot " & vbCrLf _
                  & " Select Distinct LotID Into #OLot From " & tP.f_Bu_Part_Box_Basic & "; " & vbCrLf _
                  & "Select V.Item_ID, V.IV_ID, Item.Item As 物料编码, Item.Item_Name As 名称, Item.Item_Spec2 As 规格,  " _
                  & "Lot.LotNo As 入库批次,Lot.LotID, Lot.ManuLotNo As 生产批号,S.Ist_ID, S.Ist_Name AS 区域,SS.Sub_Ist_ID, SS.Ist_Name As 单元, V.Qty As 数量 " _
                  & "From " & tSt.f_Table_Storage_Inv & " As V " _
                  & " Inner Join Item_Storage As S On V.Ist_ID=S.Ist_ID " _
                  & " Inner Join Item_Storage_Sub As SS On V.Sub_Ist_ID=SS.Sub_Ist_ID " _
                  & " Inner Join Lot On Lot.LotID=V.LotID " _
                  & " Inner Join Item On Item.Item_ID=V.Item_ID " _
                  & " Left Join #OLot On #OLot.LotID=Lot.LotID " _
                  & " Where S.Obsolete=1 And #OLot.LotID is null", True)

        Return RTV
    End Function

    ''' <summary>
    ''' 查询零件不良品 新模式
    ''' </summary>
    Public Function GetInv_Obsolete_Area_Part_New() As DataTable

        Dim RTV As DataTable = Nothing

        Dim tSt As t_Account_Storage_Part2_Definition = Bu.Storage_Part2_Definition
        Dim tP As t_Bu_Part_Box_Definition = Bu.Part_Box_Definition

        ' Applies the same storage and lot filter as the old form, but excludes lots with a Not In
        ' subquery instead of a temp table. The result keeps Item_ID and drops the other ID
        ' columns.
        RTV = DC.GetTable("Select V.Item_ID, Item.Item As 物料编码, Item.Item_Name As 名称, Item.Item_Spec2 As 规格,  " _
                  & "Lot.LotNo As 入库批次, Lot.ManuLotNo As 生产批号, S.Ist_Name AS 区域, SS.Ist_Name As 单元, V.Qty As 数量 " _
                  & "From " & tSt.f_Table_Storage_Inv & " As V " _
                  & " Inner Join Item_Storage As S On V.Ist_ID=S.Ist_ID " _
                  & " Inner Join Item_Storage_Sub As SS On V.Sub_Ist_ID=SS.Sub_Ist_ID " _
                  & " Inner Join Lot On Lot.LotID=V.LotID " _
                  & " Inner Join Item On Item.Item_ID=V.Item_ID " _
                  & " Where S.Obsolete=1 And Lot.LotID Not In (Select LotID From " & tP.f_Bu_Part_Box_Basic & ")", True)

        Return RTV
    End Function
    Public Function DB_Get_Inv_Good_Item(ByVal Item_ID As Integer) As DataTable
        ' The first branch sums Inv_Qty with status LotStatus.正常使用 for the item. The second
        ' returns the Item row with 库存 0 only when no such row exists. An item present in Item
        ' therefore gets exactly one row, and an Item_ID missing from Item gets none.
        Return DC.GetTable("Select I.Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, Inv As 库存  From " _
                           & " (Select A.item_id, Sum(A.Inv_Qty) As Inv From " & Inv_Table & " As A " _
                           & " Where status_id=" & LotStatus.正常使用 _
                           & " And A.Item_ID=" & Item_ID _
                           & " Group By a.Item_ID) As I " _
                           & " Inner Join Item On Item.Item_ID=I.Item_ID " _
                           & " Union " _
                           & " Select Item_ID,Item,Item_Name,Item_Spec2,Item_Unit As 单位, 0 As 库存 " _
                           & " From  Item Where Item_ID=" & Item_ID & " And Item_ID Not In (Select Item_ID from " & Inv_Table & " Where status_id=" & LotStatus.正常使用 & ")", True)
    End Function
    ''' <summary>
    ''' The inner joins also drop the row when PS_Version or Product has no match.
    ''' </summary>
    Public Function DB_Get_Inv_Good_PS(ByVal PS_ID As Integer) As DataTable

        ' Only the Inv_Table rows of this PS_ID with Status_ID 101 are summed.
        ' If there are none, the table is empty.
        Return DC.GetTable("Select I.PS_ID,Product.Item_ID, Product.abb As 产品, Product.Product_PartNo as 客户零件编号,PS_Version.PS_Version As 版本,Inv As 库存" _
                           & " From (Select PS_ID, Sum(Inv_Qty) As Inv From " & Inv_Table _
                           & "  Where PS_ID=" & PS_ID _
                           & " And status_id=" & 101 _
                           & " Group By PS_ID) As I" _
                           & " Inner Join PS_Version On PS_Version.PS_ID=I.PS_ID" _
                           & " Inner Join Product On Product.Product_ID=Ps_Version.Product_ID ", True)
    End Function
    Public Function Get_SO_Inv_Good(ByVal CF_ID As Integer, ByVal PS_ID As Integer) As Decimal
        Dim Lot_Table As String = Bu.Lot_Table

        ' Sums Inv_Qty for this PS_ID over lots whose Des_ID equals CF_ID and whose LotStatus_ID
        ' is 101. Because of the Group By, no matching rows means no row at all rather than a row
        ' with 0.
        Dim R As DataRow = DC.GetRow("Select Isnull(Sum(Inv_Qty),0) As Inv From " & Inv_Table & " As Inv  " _
                                     & " Inner Join " & Lot_Table & " As Lot On Lot.LotID=Inv.LotID " _
                                     & " Where Lot.Des_ID=" & CF_ID _
                                     & " And Inv.PS_ID=" & PS_ID _
                                     & " And Lot.LotStatus_ID=" & 101 _
                                     & " Group By Inv.PS_ID", Nothing)
        Dim Qty As Decimal
        ' A missing row is mapped to 0, so the caller always receives a number.
        If R Is Nothing Then
            Qty = 0
        Else
            Qty = R("Inv")
        End If
        Return Qty

    End Function

End Class

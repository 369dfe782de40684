' Posts automatic outbound stock entries for an account book and keeps lot source links filled in.
' op_SO_AutoOut and op_SO_AutoOut_ByProduct work in one DataControl.Op. Each first removes the
' rows already posted for the same title, entity, key and date, along with their sale-value
' records. Each then spreads the new quantity over lots, oldest first, and writes every slice
' through op_SO_AutoOut_Sub before the Op is committed or rolled back. A parts-issuance pair plans
' the same oldest-first split in a grid and sums it by lot. The remaining methods check dates,
' find a nearby parts book, and back-fill lot source columns with set-based SQL updates.
Imports DataControl
Imports System.Data.SqlClient


Partial Public Class Ac_Book
    ''' <summary>
    ''' NewValue and OldValue are quantities but are also tested as flags, where any nonzero value
    ''' counts as true. The result is the committed Op. It is Nothing when both values are zero,
    ''' when an old row is already reconciled, or when an exception occurs. The Op's Tag holds the
    ''' last balance written or found.
    ''' </summary>
    Public Function op_SO_AutoOut(ByVal AW As t_Awarehouse, ByVal OutCF_ID As Int32, ByVal OutCF_Name As String, ByVal CF_Base_ID As Integer, ByVal CF_Base_Name As String, ByVal OutTitle_ID As Ac_Title.Title_No_SaleOffice, ByVal OutStatus As LotStatus, _
        ByVal Program_ID As Integer, ByVal PS_ID As Int32, ByVal DateX As Date, ByVal NewValue As Int32, ByVal OldValue As Int32) As DataControl.Op
        ' With nothing to undo and nothing to post, no Op is opened at all.
        If OldValue = 0 And NewValue = 0 Then Return Nothing
        Dim m_Op As DataControl.Op

        Try


            ' Every read, delete and insert below goes through this one Op, so a rollback undoes
            ' the deletions and the new lines together.
            m_Op = New DataControl.Op(OutTitle_ID, Me.Name, "自动出库", OP_Mode.类型_更新模式, True, True, "")
            If OldValue Then '要删除原出库
                '取回原来的
                Dim dt As DataTable = m_Op.GetTable("Select Ac_ID, SV_ID From " & Me.Ac_Table & "  Where Ac_Title_ID=" & OutTitle_ID & " And Ac_Entity=" & OutCF_ID & " And PS_ID=" & PS_ID & " And Ac_Date='" & DateX & "'")
                For j As Int32 = 0 To dt.Rows.Count - 1
                    With dt.Rows(j)
                        ' A linked sale-value record is deleted before its stock row. A reconciled
                        ' record stops the method and rolls back the deletions already made in
                        ' this loop.
                        If DC.Isnull(.Item("SV_ID"), 0) > 0 Then
                            Dim SV_ID As Int64 = .Item("SV_ID")
                            Dim m_Sv As t_sale_value = New t_sale_value(m_Op, SV_ID)
                            If m_Sv.f_Checked Then
                                MsgBox("PS_ID=" & PS_ID & "原出库数据，已经对账，不可删除；如需更改，请将对应销售项恢复为未对账。")
                                m_Op.RollBack()
                                Return Nothing
                            Else
                                m_Sv.Delete(m_Op)
                            End If
                        End If
                        Dim t_ID As Int64 = .Item("Ac_ID")
                        m_Op.ExecuteNonQuery("Delete From " & Me.Ac_Table & " Where Ac_ID=" & t_ID)
                    End With
                Next
                '修正后续行
                If NewValue = 0 Then
                    ' When no new quantity follows, Tag is set to the Ac_Left of the nearest
                    ' earlier row with the same entity, PS_ID and status. For example, if rows 120
                    ' and 125 were deleted, this reads the highest Ac_ID below 120. If dt had no
                    ' rows, Min gives DBNull, Isnull maps it to 0, and nothing is found.
                    Dim minID As Int64 = DC.Isnull(dt.Compute("Min(Ac_ID)", ""), 0)
                    Dim ac_Left As DataRow = m_Op.GetRow("Select Top 1 Ac_Left From " & Me.Ac_Table & "  Where Ac_ID<" & minID & " And Ac_Entity=" & OutCF_ID & " And PS_ID=" & PS_ID & " And Status_ID=" & OutStatus & " Order By Ac_ID Desc")
                    If Not ac_Left Is Nothing Then
                        m_Op.Tag = DC.Isnull(ac_Left.Item("Ac_Left"), 0)
                    End If
                End If
            End If

            If NewValue Then
                Dim Sheet_Table As String = Me.Bu.Account_Sheet_Table
                '取回账务主表
                Dim s_SQL As String = "Select Top 1 * From " & Sheet_Table & " Where [Date]='" & DateX & "' And Entity=" & OutCF_ID & " And Title=" & OutTitle_ID & " And Ac_Book_ID=" & ID
                ' When a sub-entity is given, the header sheet must also match it. Otherwise any
                ' sheet for that date, entity, title and book is accepted.
                If CF_Base_ID > 0 Then
                    s_SQL = "Select Top 1 * From " & Sheet_Table & " Where [Date]='" & DateX & "' And Entity=" & OutCF_ID & " And Sub_Entity_ID=" & CF_Base_ID & " And Title=" & OutTitle_ID & " And Ac_Book_ID=" & ID
                End If
                Dim dtSheet As DataTable = m_Op.GetTable(s_SQL)
                Dim Sheet As New t_Account_Sheet(Sheet_Table)
                ' Reusing a sheet for the same day keeps all automatic outbound lines of that day
                ' under one header. A sheet is inserted only when none exists.
                If dtSheet.Rows.Count = 0 Then
                    '保存新的出库记录主表
                    Sheet.Fill_SO_Sheet(Me.Bu, AW, Me, -1, OutTitle_ID, DateX, AA.DateToString(DateX), OutCF_ID, OutCF_Name, CF_Base_ID, CF_Base_Name, 0)
                    Sheet.Insert(m_Op, Sheet_Table)
                Else
                    Sheet = New t_Account_Sheet(Sheet_Table, dtSheet.Rows(0))
                End If
                '库存表
                Dim s_Inv_Table As String = Inv_Table
                Dim Lot_Table As String = Me.Bu.Lot_Table
                ' Inventory rows come back joined to their lots, restricted to lots whose Des_ID
                ' is the outbound entity, and ordered by LotDate so the oldest stock is used
                ' first.
                Dim s As String = "Select * From " & s_Inv_Table & " As Inv " & _
                    " Inner Join " & Lot_Table & " As LotX On Inv.LotID=LotX.LotID " & _
                    " Where Lotx.Des_ID=" & OutCF_ID & " And Inv.PS_ID=" & PS_ID & " And Inv.Status_ID=" & OutStatus & "  Order By LotX.LotDate Asc "
                Dim dtInv As DataTable = m_Op.GetTable(s)  '得到该产品的所有批号
                ' Worked example: NewValue 10 with lots holding 4, 3 and 8 gives slices of 4, 3
                ' and 3, and the loop stops at the third lot. If the lots hold less than NewValue,
                ' the loop simply ends with OutQ still above zero, posting only what exists and
                ' raising no error.
                Dim OutQ As Integer = NewValue  '这一行剩余要出库的量
                For i As Int32 = 0 To dtInv.Rows.Count - 1  '对于每一个Lot所在的行
                    Dim Inv As New t_Inv_Pro(s_Inv_Table, dtInv.Rows(i))
                    Dim Lot As New t_Lot(Lot_Table, dtInv.Rows(i))
                    ' A lot with zero stock reaches op_SO_AutoOut_Sub with a zero slice, which
                    ' that method skips.
                    If Inv.f_Inv_Qty >= OutQ Then   '够出了
                        op_SO_AutoOut_Sub(m_Op, Sheet, Program_ID, Inv, Lot, OutQ)
                        OutQ = 0
                        Exit For
                    Else
                        '不够出
                        op_SO_AutoOut_Sub(m_Op, Sheet, Program_ID, Inv, Lot, Inv.f_Inv_Qty)
                        OutQ = CInt(OutQ - Inv.f_Inv_Qty)
                        If OutQ = 0 Then Exit For
                    End If
                Next

            End If

            ' Commit happens only after every deletion and slice has succeeded.
            m_Op.Commit()
        Catch ex As Exception
            ' Any failure undoes the whole Op and returns Nothing, which the caller can tell apart
            ' from a committed Op.
            If Not m_Op Is Nothing Then m_Op.RollBack()
            m_Op = Nothing
            MsgBox(ex.Message)
        End Try
        Return m_Op
    End Function
    ''' <summary>
    ''' Writes one stock line for one lot slice, taking header fields from Sheet and product fields
    ''' from Inv and Lot. It then records the running balance on that line and creates the matching
    ''' sale-value record.
    ''' </summary>
    Private Sub op_SO_AutoOut_Sub(ByVal mOp As DataControl.Op, ByVal Sheet As t_Account_Sheet, ByVal Program_ID As Integer, ByVal Inv As t_Inv_Pro, ByVal Lot As t_Lot, ByVal OutQ As Integer)
        If OutQ = 0 Then Exit Sub
        ' Insert returns the new Ac_ID, which links the balance update and the sale-value record
        ' to this line. The date is also stored split into Y, M and D.
        Dim t_ID As Long = mOp.Insert(Ac_Table, "Ac_Date,Ac_IO,Product_ID,PS_ID,Item_ID,IV_ID,Ac_Title_ID,Ac_Entity,Ac_Entity_Name,LotID,Ac_RecordNo,Ac_Unit,Ac_Quantity,Ac_Remark,SID,Y,M,D,Status_ID,AcLotNo,SA_Des,Sub_Entity_ID,Sub_Entity_Name", _
        New Object() {Sheet.f_Date, Sheet.f_IO, Inv.f_Product_ID, Inv.f_PS_ID, Inv.f_Item_ID, Inv.f_IV_ID, Sheet.f_Title, Sheet.f_Entity, Sheet.f_Entity_Name, Inv.f_LotID, Sheet.f_RNo, "个", OutQ, "", Sheet.f_SID, Sheet.f_Date.Year, Sheet.f_Date.Month, Sheet.f_Date.Day, Lot.f_LotStatus_ID, Lot.f_LotNo, "", Sheet.f_Sub_Entity_ID, Sheet.f_Sub_Entity_Name}, "Ac_ID", "")
        Dim Entity As Int32 = Lot.f_Des_ID
        '取回库存余额
        Dim ac_Left As Int64 = mOp.GetRow("Select Isnull(Sum(Inv.Inv_Qty),0) As S From " & Inv_Table & " As Inv " & _
                        " Inner Join " & Me.Bu.Lot_Table & " As Lot On Inv.LotID=Lot.LotID " & _
                        " Where Lot.Des_ID=" & Entity & " And Inv.PS_ID=" & Inv.f_PS_ID & " And Inv.Status_ID=" & Lot.f_LotStatus_ID)("S")
        mOp.Update(Ac_Table, "Ac_Left", ac_Left, "Ac_ID", t_ID)
        '自动保存Sale_value
        t_sale_value.op_Sale_AW_Auto_Out_Sub(mOp, Me, t_ID, Sheet, Program_ID, Inv, OutQ)
        ' Tag is overwritten on each slice, so after the allocation loop it holds the balance from
        ' the last line written.
        mOp.Tag = ac_Left
    End Sub
    ''' <summary>
    ''' Follows the same flow as op_SO_AutoOut, but old rows and inventory are selected by
    ''' Product_ID instead of PS_ID. Balances in op_SO_AutoOut_Sub are still summed per PS_ID of
    ''' each inventory row.
    ''' </summary>
    Public Function op_SO_AutoOut_ByProduct(ByVal AW As t_Awarehouse, ByVal OutCF_ID As Int32, ByVal OutCF_Name As String, ByVal CF_Base_ID As Integer, ByVal CF_Base_Name As String, ByVal OutTitle_ID As Ac_Title.Title_No_SaleOffice, ByVal OutStatus As LotStatus, _
      ByVal Program_ID As Integer, ByVal Product_ID As Int32, ByVal DateX As Date, ByVal NewValue As Int32, ByVal OldValue As Int32) As DataControl.Op
        If OldValue = 0 And NewValue = 0 Then Return Nothing
        Dim m_Op As DataControl.Op

        Try


            m_Op = New DataControl.Op(OutTitle_ID, Me.Name, "自动出库", OP_Mode.类型_更新模式, True, True, "")
            If OldValue Then '要删除原出库
                '取回原来的
                Dim dt As DataTable = m_Op.GetTable("Select Ac_ID, SV_ID From " & Me.Ac_Table & "  Where Ac_Title_ID=" & OutTitle_ID & " And Ac_Entity=" & OutCF_ID & " And Product_ID=" & Product_ID & " And Ac_Date='" & DateX & "'")
                For j As Int32 = 0 To dt.Rows.Count - 1
                    With dt.Rows(j)
                        If DC.Isnull(.Item("SV_ID"), 0) > 0 Then
                            Dim SV_ID As Int64 = .Item("SV_ID")
                            Dim m_Sv As t_sale_value = New t_sale_value(m_Op, SV_ID)
                            If m_Sv.f_Checked Then
                                MsgBox("Product_ID=" & Product_ID & "原出库数据，已经对账，不可删除；如需更改，请将对应销售项恢复为未对账。")
                                m_Op.RollBack()
                                Return Nothing
                            Else
                                m_Sv.Delete(m_Op)
                            End If
                        End If
                        Dim t_ID As Int64 = .Item("Ac_ID")
                        m_Op.ExecuteNonQuery("Delete From " & Me.Ac_Table & " Where Ac_ID=" & t_ID)
                    End With
                Next
                '修正后续行
                If NewValue = 0 Then
                    Dim minID As Int64 = DC.Isnull(dt.Compute("Min(Ac_ID)", ""), 0)
                    ' The earlier balance is looked up by Product_ID and status, across all PS_ID
                    ' values of the product.
                    Dim ac_Left As DataRow = m_Op.GetRow("Select Top 1 Ac_Left From " & Me.Ac_Table & "  Where Ac_ID<" & minID & " And Ac_Entity=" & OutCF_ID & " And Product_ID=" & Product_ID & " And Status_ID=" & OutStatus & " Order By Ac_ID Desc")
                    If Not ac_Left Is Nothing Then
                        m_Op.Tag = DC.Isnull(ac_Left.Item("Ac_Left"), 0)
                    End If
                End If
            End If

            If NewValue Then
                Dim Sheet_Table As String = Me.Bu.Account_Sheet_Table
                '取回账务主表
                Dim s_SQL As String = "Select Top 1 * From " & Sheet_Table & " Where [Date]='" & DateX & "' And Entity=" & OutCF_ID & " And Title=" & OutTitle_ID & " And Ac_Book_ID=" & ID
                If CF_Base_ID > 0 Then
                    s_SQL = "Select Top 1 * From " & Sheet_Table & " Where [Date]='" & DateX & "' And Entity=" & OutCF_ID & " And Sub_Entity_ID=" & CF_Base_ID & " And Title=" & OutTitle_ID & " And Ac_Book_ID=" & ID
                End If
                Dim dtSheet As DataTable = m_Op.GetTable(s_SQL)
                Dim Sheet As New t_Account_Sheet(Sheet_Table)
                If dtSheet.Rows.Count = 0 Then
                    '保存新的出库记录主表
                    Sheet.Fill_SO_Sheet(Me.Bu, AW, Me, -1, OutTitle_ID, DateX, AA.DateToString(DateX), OutCF_ID, OutCF_Name, CF_Base_ID, CF_Base_Name, 0)
                    Sheet.Insert(m_Op, Sheet_Table)
                Else
                    Sheet = New t_Account_Sheet(Sheet_Table, dtSheet.Rows(0))
                End If
                '库存表
                Dim s_Inv_Table As String = Inv_Table
                Dim Lot_Table As String = Me.Bu.Lot_Table
                ' Because lots are chosen by Product_ID, one pass can consume stock of several
                ' PS_ID values, still in LotDate order.
                Dim s As String = "Select * From " & s_Inv_Table & " As Inv " & _
                    " Inner Join " & Lot_Table & " As LotX On Inv.LotID=LotX.LotID " & _
                    " Where Lotx.Des_ID=" & OutCF_ID & " And Inv.Product_ID=" & Product_ID & " And Inv.Status_ID=" & OutStatus & "  Order By LotX.LotDate Asc "
                Dim dtInv As DataTable = m_Op.GetTable(s)  '得到该产品的所有批号
                Dim OutQ As Integer = NewValue  '这一行剩余要出库的量
                For i As Int32 = 0 To dtInv.Rows.Count - 1  '对于每一个Lot所在的行
                    Dim Inv As New t_Inv_Pro(s_Inv_Table, dtInv.Rows(i))
                    Dim Lot As New t_Lot(Lot_Table, dtInv.Rows(i))
                    If Inv.f_Inv_Qty >= OutQ Then   '够出了
                        op_SO_AutoOut_Sub(m_Op, Sheet, Program_ID, Inv, Lot, OutQ)
                        OutQ = 0
                        Exit For
                    Else
                        '不够出
                        op_SO_AutoOut_Sub(m_Op, Sheet, Program_ID, Inv, Lot, Inv.f_Inv_Qty)
                        OutQ = CInt(OutQ - Inv.f_Inv_Qty)
                        If OutQ = 0 Then Exit For
                    End If
                Next

            End If

            m_Op.Commit()
        Catch ex As Exception
            If Not m_Op Is Nothing Then m_Op.RollBack()
            m_Op = Nothing
            MsgBox(ex.Message)
        End Try
        Return m_Op
    End Function
    ''' <summary>
    ''' Builds a grid of part stock per storage unit and lot, then fills the 出库数 column by using the
    ''' oldest lots first. This plans an issue of OutQty without writing anything.
    ''' </summary>
    Public Function dtGet_Part_Issuance_Table(ByVal Item_ID As Int32, ByVal OutQty As Decimal, Optional IncludeSuspendLot As Boolean = False) As DataTable
        Dim Inv_T As String = Bu.Storage_Part2_Definition.f_Table_Storage_Inv
        Dim s_Status_Where As String
        ' By default only lots with status 良品 are offered. IncludeSuspendLot also admits 暂停待处理
        ' lots and adds a 状态 column with the status name.
        If IncludeSuspendLot = False Then
            s_Status_Where = " And Lot.LotStatus_ID=" & LotStatus.良品
        Else
            s_Status_Where = " And (Lot.LotStatus_ID=" & LotStatus.良品 & " Or Lot.LotStatus_ID=" & LotStatus.暂停待处理 & ") "
        End If

        Dim s_SQL As String
        If IncludeSuspendLot = False Then

            s_SQL = "Select Inv2.Ist_ID, Inv2.Sub_Ist_ID, Inv2.LotID, Lot.LotNo As 批次,Lot.LotStatus_ID,Item_Version.IV_ID,Item_Version.Item_Version As 版本,Lot.LotDate As 入库日期, " & _
                "Item_Storage.Ist_Name + ' ' +Item_Storage_Sub.Ist_Name As 单元,  Inv2.Qty As 库存, " & _
                "Convert(decimal(19,4),null) As 出库数  From " & Inv_T & " Inv2 " & DC.Join("Inv2", "Item_Storage_Sub", "Sub_Ist_ID") & _
                DC.Join("Inv2", "Item_Storage", "Ist_ID") & DC.Join("Inv2", "Lot", "LotID") & DC.Join("Inv2", "Item_Version", "IV_ID") & _
                " Where Inv2.Item_ID=" & Item_ID & s_Status_Where & " Order By Lot.LotDate, Lot.LotID "

        Else
            s_SQL = "Select Inv2.Ist_ID, Inv2.Sub_Ist_ID, Inv2.LotID, Lot.LotNo As 批次,Lot.LotStatus_ID,LotStatus.LotStatus As 状态,Item_Version.IV_ID,Item_Version.Item_Version As 版本,Lot.LotDate As 入库日期, " & _
                "Item_Storage.Ist_Name + ' ' +Item_Storage_Sub.Ist_Name As 单元,  Inv2.Qty As 库存, " & _
                "Convert(decimal(19,4),null) As 出库数  From " & Inv_T & " Inv2 " & DC.Join("Inv2", "Item_Storage_Sub", "Sub_Ist_ID") & _
                DC.Join("Inv2", "Item_Storage", "Ist_ID") & DC.Join("Inv2", "Lot", "LotID") & DC.Join("Inv2", "Item_Version", "IV_ID") & DC.Join("Lot", "LotStatus", "LotStatus_ID") & _
                " Where Inv2.Item_ID=" & Item_ID & s_Status_Where & " Order By Lot.LotDate, Lot.LotID "

        End If

        Dim dt As DataTable = DC.GetTable(s_SQL, True)
        Dim outLeft As Decimal = OutQty
        ' Example: OutQty 5 over stock of 2, 2 and 6 gives 2, 2 and 1, and later rows stay null.
        ' If stock runs short, every row is issued in full and the shortfall is not reported. An
        ' OutQty of 0 puts 0 on the first row only.
        For i As Int32 = 0 To dt.Rows.Count - 1
            Dim inv As Decimal = dt.Rows(i).Item("库存")
            If inv >= outLeft Then
                dt.Rows(i).Item("出库数") = outLeft
                outLeft = 0
                Exit For
            Else
                dt.Rows(i).Item("出库数") = inv
                outLeft = outLeft - inv
            End If
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Sums the planned issue by lot number. One lot returns just its number. Several lots return
    ''' "(lot)qty;(lot)qty" in table order, with quantities formatted by DC.FormatDot4.
    ''' </summary>
    Public Function dtGet_Part_Issuance_Table_To_String(ByVal dt As DataTable) As String
        If dt Is Nothing Then Return ""
        Dim listLot As New List(Of Object)
        ' Only rows with a positive 出库数 count. A lot spread over several storage units appears
        ' once, and its quantities are summed by the Compute call below.
        Dim drs() As DataRow = dt.Select("Isnull(出库数,0)>0")
        For i As Int32 = 0 To drs.Length - 1
            If listLot.Contains(drs(i).Item("批次")) = False Then
                listLot.Add(drs(i).Item("批次"))
            End If
        Next
        If listLot.Count = 0 Then Return ""
        Dim s As String = ""
        If listLot.Count = 1 Then
            ' A single lot is returned without its quantity.
            Return listLot(0)
        End If
        For i As Int32 = 0 To listLot.Count - 1
            If i = 0 Then
                s = "(" & listLot(i) & ")" & DC.FormatDot4(dt.Compute("Sum(出库数)", "批次='" & DC.Y(listLot(i)) & "'"))
            Else
                s = s & ";(" & listLot(i) & ")" & DC.FormatDot4(dt.Compute("Sum(出库数)", "批次='" & DC.Y(listLot(i)) & "'"))
            End If
        Next
        Return s
    End Function
    Public Function Check_Date_Within(ByVal InputDate As Date, Optional ShowMsg As Boolean = True) As Boolean
        ' Both bounds are inclusive. The input's time of day is dropped before it is compared with
        ' StartDate and EndDate.
        If InputDate.Date >= Me.StartDate.Date And InputDate.Date <= Me.EndDate Then Return True
        If ShowMsg Then
            MsgBox("输入单据的日期不在当前账本指定的日期范围内[" & StartDate.ToShortDateString & " -- " & EndDate.ToShortDateString & "]", , "仓库登记日记账")
        End If
        Return False
    End Function
    ''' <summary>
    ''' 可能返回空
    ''' </summary>
    Public Function Get_Ac_Book_Part_By_StartDate(ByVal StartDate As Date) As Ac_Book
        ' Returns the first 零部件帐 book in Bu.Ac_Books whose start is less than three days from the
        ' given date in either direction. For example, books starting two days off match, and
        ' books three days off do not.
        For Each Ac As Ac_Book In Bu.Ac_Books
            If Ac.Ac_Type = Ac_Book_Type.零部件帐 Then
                If Math.Abs(DateDiff(DateInterval.Day, Ac.StartDate, StartDate)) < 3 Then
                    Return Ac
                End If
            End If
        Next
        Return Nothing
    End Function
    Public Function Pro_Lot_Update_Source()
        '成品批号的来源批号，并保存了
        Dim Product_Table As String = Me.Ac_Table
        ' Only 成品帐 books are updated, and only lots whose Source_Name is still empty are touched.
        If Ac_Type = Ac_Book_Type.成品帐 Then
            ' Each lot takes its title, entity and entity name from its lowest-Ac_ID row that has
            ' a positive AC_IO*Ac_Quantity among the listed titles.
            DC.ExecuteNonQuery(" Update Lot Set lot.In_Title_ID=ac_Title_ID, lot.Source_ID=ac_entity, lot.Source_Name= ac_entity_name
            From Lot 
            Inner Join " & Product_Table & " On " & Product_Table & ".Lotid=lot.lotid 
            Inner Join 
            (Select Lotid, Min(Ac_ID) As MAc From " & Product_Table & " Where AC_IO*Ac_Quantity>0 and Ac_Title_ID IN (601,602,603,604,607,612,615,617)
            Group by Lotid ) As X 
            On X.Mac= Ac_ID Where Isnull(Lot.Source_Name,'')='' ")
            ' The second pass needs a parts book starting within three days of this book. Without
            ' one it is skipped.
            Dim Ac As Ac_Book = Get_Ac_Book_Part_By_StartDate(StartDate)
            If Not Ac Is Nothing Then
                Dim Part_Table As String = Ac.Ac_Table
                ' For a lot whose earliest title-611 row matches a parts-book lot on sheet ASC_ID,
                ' item, lot quantity, lot number and date, the source fields and Source_LotID are
                ' copied from the parts lot. This pass runs after the first, so lots filled there
                ' are left alone.
                DC.ExecuteNonQuery("
                Update Lot Set Lot.In_Title_ID=611, Lot.Source_ID=m.Source_ID, Lot.Source_Name= m.Source_Name, lot.Source_LotID=M.Lotid
                 from Lot 
                Inner Join " & Product_Table & " On " & Product_Table & ".lotid=lot.lotid
                Inner join account_sheet on " & Product_Table & ".sid= account_sheet.sid
                Inner Join 
                /*这一段是成品帐*/
                (Select Lotid, min(ac_ID) As MAc from " & Product_Table & " where ac_IO*Ac_Quantity>0 and ac_Title_ID IN (611)
                group by Lotid ) As X 
                On X.Mac= ac_ID
                Inner Join 
                /*这一段是找到对应的零件帐*/
                (Select Lot.Lotid,Account_Sheet.Date, Lot.LotNO ,Lot.LotQty,
                Lot.Source_ID,Lot.In_Title_ID,Lot.Source_Name, " & Part_Table & ".Item_ID, " & Part_Table & ".Ac_Title_ID," & Part_Table & ".Ac_Entity, " & Part_Table & ".Ac_Entity_Name, Account_sheet.asc_ID from Lot 
                Inner Join 
                " & Part_Table & " On " & Part_Table & ".lotid=lot.lotid
                Inner join account_sheet on " & Part_Table & ".sid= account_sheet.sid
                Inner Join 
                (Select Lotid, min(ac_ID) As MAc from " & Part_Table & " where  ac_Title_ID IN (72)
                group by Lotid ) As X 
                On X.Mac= ac_ID) As M 
                /*连结的条件严格一点*/
                ON m.ASC_ID=Account_sheet.ASC_ID  And M.Item_ID=" & Product_Table & ".Item_ID and M.LotQty=" & Product_Table & ".Ac_Quantity And M.LotNo=Lot.LotNo
                And M.Date=" & Product_Table & ".Ac_Date 
                Where Isnull(Lot.Source_Name,'')='' ")
            End If
        End If

    End Function
    Public Sub SO_Lot_Update_Source_LotID()
        ' Applies only to 在外仓库帐 books. It fills Source_LotID for title-801 lots that still lack
        ' it.
        If Ac_Type = Ac_Book_Type.在外仓库帐 Then

            Dim Out_Table As String = Me.Ac_Table
            Dim Lot_Table As String = Me.Bu.Lot_Table

            ' The delivery-date span of the unlinked lots decides which product books are
            ' searched.
            Dim dr As DataRow = DC.GetRow("Select Min(Delivery_Date) As MinD, Max(Delivery_Date) As MaxD From " & Me.Ac_Table & " As Ac 
            Inner Join " & Me.Bu.Lot_Table & " As L On L.LotID=Ac.LotID 
            Inner Join Account_Delivery On Ac.Delivery_ID=Account_Delivery.Delivery_ID
            Where Ac.Ac_Title_ID=801 And L.Source_LotID Is null And Ac.Delivery_ID > 0 ", Nothing)

            ' Both values are null when no unlinked row exists, and the method stops before
            ' converting DBNull to Date.
            If IsDBNull(dr.Item("MinD")) Or IsDBNull(dr.Item("MaxD")) Then Exit Sub

            Dim MinD As Date = dr.Item("MinD")
            Dim MaxD As Date = dr.Item("MaxD")

            Dim AcS As List(Of Ac_Book) = Bu.Get_Ac_Books_byType(Ac_Book_Type.成品帐, MinD, MaxD)

            ' Each book runs its own update. Because only lots with a null Source_LotID are
            ' changed, a lot linked from an earlier book keeps that link.
            For cc As Int32 = 0 To AcS.Count - 1
                Dim Pro_Table As String = AcS(cc).Ac_Table

                ' For each delivery and PS_ID among rows titled 657 or 658, the product row with
                ' the largest quantity is picked, with the lowest Ac_ID breaking ties. Its LotID
                ' becomes the source of the outbound lots with that delivery and PS_ID.
                DC.ExecuteNonQuery("
            Update " & Lot_Table & " Set " & Lot_Table & ".Source_LotID=Pro.LotID
			FROM " & Lot_Table & " Inner Join " & Out_Table & " On  " & Lot_Table & ".Lotid=" & Out_Table & ".LotID
			 Inner Join 
			(Select " & Pro_Table & ".Delivery_ID, " & Pro_Table & ".PS_ID, " & Pro_Table & ".LotID from " & Pro_Table & " 
			Inner Join
			(select MaxQ.Delivery_ID, MaxQ.PS_ID, Min(ac_ID) As MAc_ID 
			from " & Pro_Table & " 
			Inner Join 
			(Select Delivery_ID, PS_ID, Max(Ac_quantity) as mq 
			from " & Pro_Table & " where
			delivery_ID>0 and ac_Title_ID IN (657,658) --销售出库
			Group By Delivery_ID, PS_ID) as MaxQ  --一次发货，一个产品，数量最大的那一笔
			On " & Pro_Table & ".delivery_ID=maxq.Delivery_ID and " & Pro_Table & ".ps_id=maxq.PS_ID and " & Pro_Table & ".Ac_Quantity=maxq.mq
			where " & Pro_Table & ".Delivery_ID>0 and " & Pro_Table & ".ac_Title_ID IN (657,658)
			Group By maxq.Delivery_ID, maxq.PS_ID) 
			As MAc On " & Pro_Table & ".ac_Id=mac.MAc_ID) As Pro On Pro.Delivery_ID  =  " & Out_Table & ".Delivery_ID And Pro.PS_ID=" & Out_Table & ".PS_ID
			Where " & Out_Table & ".Ac_Title_ID=801
            And " & Lot_Table & ".Source_LotID  IS null ")

            Next
        End If
    End Sub
End Class

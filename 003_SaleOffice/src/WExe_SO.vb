' Writes vouchers (Ac_Sheet) into the books through an Op, covering insert, update and delete for
' single sheets and for combined sheets (t_Account_Sheet_Combine). Each row is routed by the
' title's ID_SO to an in or out row routine on Ac_Title. After the rows, a per-title associate
' step updates delivery records and sale values (t_sale_value). A sale value is keyed by book ID
' and Ac_ID, so it is deleted before its row is re-inserted and re-linked to the new Ac_ID, and a
' sale value with f_Checked set throws and blocks the operation. Public entry points build one Op
' and commit it only at the end, while the combined-sheet routines write into the caller's Op, so
' an exception thrown before Commit leaves every queued write uncommitted.
Imports ERP
Imports DataControl

''' <summary>
''' The class has no fields. Each method works only on the Op, sheet and tables it is given, plus
''' the shared DC connection and ERP_SHB.theRole.
''' </summary>
Public Class WExe_SO

#Region "增加单据"
    ''' <summary>
    ''' Inserts the sheet header, then rows, then the associate step, and returns the committed Op
    ''' with OP_Result_Object set to the sheet. Rows are written only for 进销存管理 and 销售管理 books, so
    ''' any other book type gets a header with no rows. On an exception the function returns
    ''' Nothing, because the Catch has no Return.
    ''' </summary>
    Public Function SO_Exe_Act_Data(ByVal Acs As Ac_Sheet, ByVal dt As DataTable) As Op
        Try
            Dim mOP As New Op(Acs.Ac_Title.ID, Acs.Ac_Book.Name, Acs.Ac_Title.Act, OP_Mode.Insert)
            Acs.Insert(Acs.Bu.Account_Sheet_Table, mOP)

            ' Every row of dt is inserted before Exe_Act_Data_Associate runs, so that step sees
            ' the complete sheet.
            For I As Integer = 0 To dt.Rows.Count - 1
                Dim Dr As DataRow = dt.Rows(I)
                Select Case Acs.Ac_Book.Ac_Type
                    Case Ac_Book_Type.进销存管理, Ac_Book_Type.销售管理
                        Exe_Act_Data_Row_Other(mOP, Acs, Dr)
                End Select
            Next
            Exe_Act_Data_Associate(mOP, Acs, dt)
            mOP.OP_Result_Object = Acs
            mOP.Commit()
            Return mOP
        Catch ex As Exception
            ' The Op is left uncommitted. The shared connection is closed if it was left open, so
            ' the next call starts from a closed state.
            If DC.Connection.State = ConnectionState.Open Then
                DC.Connection.Close()
            End If
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Finds the other party's CF id from the title and inserts one row. A title not listed leaves
    ''' OtherCFID at 0, the Integer default. For example, a 借货 row takes the f_CF_ID of the first
    ''' selected delivery sheet, so Account_Delivery must have at least one entry in Selected_ADS;
    ''' an empty list throws when index 0 is read.
    ''' </summary>
    Private Sub Exe_Act_Data_Row_Other(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal Dr As DataRow)
        Dim OtherCFID As Integer
        '统一操作，将对方按往来做.
        Select Case Acs.Ac_Title.ID_SO
            Case Ac_Title.Title_No_SaleOffice.出口退回, Ac_Title.Title_No_SaleOffice.采购退回入库, Ac_Title.Title_No_SaleOffice.采购收入, Ac_Title.Title_No_SaleOffice.费用收入, Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.采购暂估
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.出口自提, Ac_Title.Title_No_SaleOffice.借货
                OtherCFID = Acs.Account_Delivery.Selected_ADS(0).f_CF_ID
            Case Ac_Title.Title_No_SaleOffice.外部仓库分解, Ac_Title.Title_No_SaleOffice.外部仓库组合
                OtherCFID = Acs.Ac_Warehouse.CF_ID
            Case Ac_Title.Title_No_SaleOffice.换货支出, Ac_Title.Title_No_SaleOffice.换货收入
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.其他往来出库, Ac_Title.Title_No_SaleOffice.其他往来入库
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.供应商借贷归还, Ac_Title.Title_No_SaleOffice.供应商借贷
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.客户借贷, Ac_Title.Title_No_SaleOffice.客户借贷归还
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.客户现金支出, Ac_Title.Title_No_SaleOffice.供应商现金退回, Ac_Title.Title_No_SaleOffice.客户借贷利息支出, Ac_Title.Title_No_SaleOffice.供应商借贷利息收入
                OtherCFID = Acs.Entity
        End Select

        ' Inv_Pro_SO_Insert_Row returns the new Ac_Row, and its Ac_ID is the key the sale value is
        ' stored under.
        Dim rto As Ac_Row = Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID)
        ' Insert_Associated_Sale_Value selects by Ac_Title.ID, not ID_SO, and adds a sale value
        ' only for the customer money titles. For every other title this call does nothing.
        Insert_Associated_Sale_Value(mOP, Acs, rto.Ac_ID)
    End Sub

    ''' <summary>
    ''' Routes to the in or out delete by title; the other titles (the outside warehouse's goods
    ''' titles) by the title's direction, and the row's sale goes with it (a reconciled one blocks
    ''' the delete), as the fast take-out drops the sales of the rows it takes back.
    ''' </summary>
    Private Sub Delete_Act_Row_Other(ByVal mOp As Op, ByVal ns As Ac_Sheet, ByVal Ac_ID As Long)
        Select Case ns.Ac_Title.ID_SO
            Case Ac_Title.Title_No_SaleOffice.出口退回, Ac_Title.Title_No_SaleOffice.出口自提, Ac_Title.Title_No_SaleOffice.采购退回入库, Ac_Title.Title_No_SaleOffice.其他往来入库
                ns.Ac_Title.Inv_In_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.采购收入, Ac_Title.Title_No_SaleOffice.换货收入, Ac_Title.Title_No_SaleOffice.费用收入, Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.采购暂估
                ns.Ac_Title.Inv_In_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.供应商现金退回, Ac_Title.Title_No_SaleOffice.供应商借贷利息收入, Ac_Title.Title_No_SaleOffice.供应商借贷, Ac_Title.Title_No_SaleOffice.客户借贷归还
                ns.Ac_Title.Inv_In_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.外部仓库分解, Ac_Title.Title_No_SaleOffice.外部仓库组合, Ac_Title.Title_No_SaleOffice.借货
                ns.Ac_Title.Inv_In_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.销售离岸, Ac_Title.Title_No_SaleOffice.销售成本, Ac_Title.Title_No_SaleOffice.服务费
                ns.Ac_Title.Inv_Out_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.换货支出, Ac_Title.Title_No_SaleOffice.采购退回出库
                ns.Ac_Title.Inv_Out_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.客户POS刷卡, Ac_Title.Title_No_SaleOffice.客户支票, Ac_Title.Title_No_SaleOffice.客户退款, Ac_Title.Title_No_SaleOffice.客户现金划账, Ac_Title.Title_No_SaleOffice.客户现金支出, Ac_Title.Title_No_SaleOffice.客户借贷, Ac_Title.Title_No_SaleOffice.客户借贷利息支出
                ns.Ac_Title.Inv_Out_Delete_Row(mOp, ns, Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.其他往来出库, Ac_Title.Title_No_SaleOffice.供应商借贷归还
                ns.Ac_Title.Inv_Out_Delete_Row(mOp, ns, Ac_ID)
            Case Else
                ' Titles outside the lists pick their direction from Is_Real_In. True deletes as
                ' an in row, and False deletes as an out row.
                If ns.Ac_Title.Is_Real_In Then ns.Ac_Title.Inv_In_Delete_Row(mOp, ns, Ac_ID) Else ns.Ac_Title.Inv_Out_Delete_Row(mOp, ns, Ac_ID)
                ' Only this branch drops the sale value here. For a whole-sheet delete, the listed
                ' loan and customer money titles lose theirs in Delete_Act_Associate instead.
                Delete_Associted_Sale_Value(mOp, ns, Ac_ID)
        End Select
    End Sub

    '修改账单，先删除后添加。
    Private Sub Update_Act_Data_Row_Other(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal Dr As DataRow)
        ' Works like Exe_Act_Data_Row_Other, except that here 出口自提 and 借货 take Acs.Entity rather
        ' than a delivery sheet's f_CF_ID, so no selected delivery sheet is needed. Titles not
        ' listed, such as 客户POS刷卡, leave OtherCFID at 0.
        Dim OtherCFID As Integer
        '统一操作，将对方按往来做.
        Select Case Acs.Ac_Title.ID_SO
            Case Ac_Title.Title_No_SaleOffice.出口退回, Ac_Title.Title_No_SaleOffice.采购退回入库, Ac_Title.Title_No_SaleOffice.采购收入, Ac_Title.Title_No_SaleOffice.费用收入, Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.采购暂估
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.出口自提, Ac_Title.Title_No_SaleOffice.借货
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.外部仓库分解, Ac_Title.Title_No_SaleOffice.外部仓库组合
                OtherCFID = Acs.Ac_Warehouse.CF_ID
            Case Ac_Title.Title_No_SaleOffice.其他往来出库, Ac_Title.Title_No_SaleOffice.其他往来入库, Ac_Title.Title_No_SaleOffice.换货支出, Ac_Title.Title_No_SaleOffice.换货收入, Ac_Title.Title_No_SaleOffice.供应商借贷归还, Ac_Title.Title_No_SaleOffice.供应商借贷
                OtherCFID = Acs.Entity
            Case Ac_Title.Title_No_SaleOffice.客户借贷, Ac_Title.Title_No_SaleOffice.客户借贷归还
                OtherCFID = Acs.Entity
        End Select

        ' The old row and its sale value are deleted before the row is re-inserted. The new row
        ' gets a new Ac_ID, and the sale value is re-linked to rti.Ac_ID. A reconciled sale value
        ' throws and blocks the whole edit. The titles not listed (the outside warehouse's goods
        ' titles) are redone so, their sale dropped until 对帐 registers it again.
        Select Case Acs.Ac_Title.ID_SO
            Case Ac_Title.Title_No_SaleOffice.出口退回, Ac_Title.Title_No_SaleOffice.出口自提, Ac_Title.Title_No_SaleOffice.采购退回入库, Ac_Title.Title_No_SaleOffice.其他往来入库, Ac_Title.Title_No_SaleOffice.采购收入, Ac_Title.Title_No_SaleOffice.费用收入, Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.采购暂估
                '先删除再添加
                Acs.Ac_Title.Inv_In_Delete_Row(mOP, Acs, CLng(Dr("Ac_ID")))
                ' The delete uses the old Ac_ID from Dr. It must run before the insert below,
                ' because after the insert only the new Ac_ID is known.
                Delete_Associted_Sale_Value(mOP, Acs, CLng(Dr("Ac_ID")))
                Dim rti As Ac_Row = Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID)
                Insert_Associated_Sale_Value(mOP, Acs, rti.Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.客户借贷归还, Ac_Title.Title_No_SaleOffice.外部仓库分解, Ac_Title.Title_No_SaleOffice.外部仓库组合, Ac_Title.Title_No_SaleOffice.借货
                Acs.Ac_Title.Inv_In_Delete_Row(mOP, Acs, CLng(Dr("Ac_ID")))
                Delete_Associted_Sale_Value(mOP, Acs, CLng(Dr("Ac_ID")))
                Dim rti As Ac_Row = Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID)
                Insert_Associated_Sale_Value(mOP, Acs, rti.Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.销售成本, Ac_Title.Title_No_SaleOffice.服务费, Ac_Title.Title_No_SaleOffice.采购退回出库, Ac_Title.Title_No_SaleOffice.其他往来出库
                Acs.Ac_Title.Inv_Out_Delete_Row(mOP, Acs, CLng(Dr("Ac_ID")))
                Delete_Associted_Sale_Value(mOP, Acs, CLng(Dr("Ac_ID")))
                Dim rto As Ac_Row = Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID)
                Insert_Associated_Sale_Value(mOP, Acs, rto.Ac_ID)
            Case Ac_Title.Title_No_SaleOffice.客户POS刷卡, Ac_Title.Title_No_SaleOffice.客户退款, Ac_Title.Title_No_SaleOffice.客户现金划账, Ac_Title.Title_No_SaleOffice.客户借贷
                Acs.Ac_Title.Inv_Out_Delete_Row(mOP, Acs, CLng(Dr("Ac_ID")))
                Delete_Associted_Sale_Value(mOP, Acs, CLng(Dr("Ac_ID")))
                Dim rti As Ac_Row = Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID)
                Insert_Associated_Sale_Value(mOP, Acs, rti.Ac_ID)
            Case Else
                ' Only the ledger row goes (Inv_Out_Delete_Row): an in row is booked again on its own lot,
                ' which takes the row's new quantity.
                Acs.Ac_Title.Inv_Out_Delete_Row(mOP, Acs, CLng(Dr("Ac_ID")))
                ' Dr must carry LotID and 数量 columns. For example, a row edited from quantity 5 to
                ' 8 sets LotQty to 8 on the row's existing lot before the row is booked again.
                If Acs.Ac_Title.Is_Real_In Then mOP.Update(Acs.Bu.Lot_Table, "LotQty", Dr("数量"), "LotID", Dr("LotID"))
                Delete_Associted_Sale_Value(mOP, Acs, CLng(Dr("Ac_ID")))
                ' The sale value is re-linked to the Ac_ID of the newly inserted row, not the one
                ' deleted two lines above.
                Insert_Associated_Sale_Value(mOP, Acs, Acs.Ac_Title.Inv_Pro_SO_Insert_Row(mOP, Acs, Dr, Acs.Bu.ID, OtherCFID).Ac_ID)
        End Select

    End Sub

    '修改账单，简单的更新。
    Private Sub Update_Act_Data_Row_Simple_Other(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal Dr As DataRow)
        ' Handles rows the form did not mark as inserted or updated.
        Select Case Acs.Ac_Title.ID_SO
            ' Every branch, Case Else included, makes the same Simple_Update_Row call, so the
            ' title does not change what happens to an unchanged row.
            Case Ac_Title.Title_No_SaleOffice.出口退回, Ac_Title.Title_No_SaleOffice.出口自提
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.外部仓库分解, Ac_Title.Title_No_SaleOffice.外部仓库组合, Ac_Title.Title_No_SaleOffice.借货
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.销售成本, Ac_Title.Title_No_SaleOffice.服务费, Ac_Title.Title_No_SaleOffice.采购收入, Ac_Title.Title_No_SaleOffice.采购暂估
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.费用收入
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.换货收入, Ac_Title.Title_No_SaleOffice.换货支出, Ac_Title.Title_No_SaleOffice.采购退回出库
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.供应商借贷, Ac_Title.Title_No_SaleOffice.客户退款, Ac_Title.Title_No_SaleOffice.供应商借贷归还
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.客户POS刷卡, Ac_Title.Title_No_SaleOffice.客户借贷, Ac_Title.Title_No_SaleOffice.客户支票, Ac_Title.Title_No_SaleOffice.客户借贷归还, Ac_Title.Title_No_SaleOffice.客户现金划账
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Ac_Title.Title_No_SaleOffice.其他往来出库, Ac_Title.Title_No_SaleOffice.其他往来入库
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
            Case Else
                Acs.Ac_Title.Simple_Update_Row(mOP, Acs, Dr)
        End Select
    End Sub


    ''' <summary>
    ''' Runs once per sheet after its rows are written, and does something only for 销售管理 books. The
    ''' inner Select uses ID_SO, while the update and delete associate steps select on Ac_Title.ID.
    ''' </summary>
    Private Sub Exe_Act_Data_Associate(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal dt As DataTable)
        Select Case Acs.Ac_Book.Ac_Type
            Case Ac_Book_Type.销售管理
                Select Case Acs.Ac_Title.ID_SO
                    ' _OnPass is a Title_No value cast into Title_No_SaleOffice so it can share a
                    ' Case with 出口自提.
                    Case Ac_Title.Title_No_SaleOffice.出口自提, CType(Ac_Title.Title_No._OnPass, Ac_Title.Title_No_SaleOffice)
                        ' When no delivery is attached, the delivery step is skipped and the sheet
                        ' is still committed by the caller.
                        If Acs.Account_Delivery Is Nothing Then Return
                        ' Each selected delivery sheet is marked done (by a receipt, which may bring
                        ' part of them, once all they carry has arrived) and points at this voucher's
                        ' book, SID, warehouse and date, stamped with the current role and
                        ' database time. Only after all of them are written is the delivery's done
                        ' or part-done state refreshed.
                        Acs.Account_Delivery.f_Arrive_Inventory_Type = 1
                        ' The delivery itself and each selected sheet point at this book before
                        ' Received_In_Full is asked. That call is given the same mOP.
                        Acs.Account_Delivery.f_Arrive_Ac_Book_ID = Acs.Ac_Book.ID
                        Acs.Account_Delivery.Selected_ADS.ForEach(Sub(S) S.f_Arrive_Ac_Book_ID = Acs.Ac_Book.ID)
                        ' For 出口自提, Done is always True. For _OnPass, Received_In_Full decides,
                        ' and the same Done value goes to every selected sheet.
                        Dim Done As Boolean = Acs.Ac_Title.ID_SO = Ac_Title.Title_No_SaleOffice.出口自提 OrElse Acs.Account_Delivery.Received_In_Full(Acs.Account_Delivery.Selected_ADS, mOP)
                        For i As Integer = 0 To Acs.Account_Delivery.Selected_ADS.Count - 1
                            With Acs.Account_Delivery.Selected_ADS(i)
                                .f_Done = Done
                                .f_op_Done_By = ERP.ERP_SHB.theRole.HR_ID
                                ' The time comes from the database through DC, not from the client
                                ' clock.
                                .f_op_Done_Time = DC.Get_Db_Now_ByLocal()
                                .f_Arrive_Date = Acs.Ac_Day
                                .f_Arrive_Inventory_Type = 1
                                .f_Arrive_AW_ID = Acs.Ac_Warehouse.AW_ID
                                .f_Arrive_Ac_Book_ID = Acs.Ac_Book.ID
                                .f_Arrive_SID = Acs.SID
                                .Update_DirtyCols(mOP)
                            End With
                        Next
                        Acs.Account_Delivery.Update_Done_PartDone(Acs, mOP)
                    Case Ac_Title.Title_No_SaleOffice.换货收入, Ac_Title.Title_No_SaleOffice.采购退回入库, Ac_Title.Title_No_SaleOffice.客户支票, Ac_Title.Title_No_SaleOffice.客户收现金, Ac_Title.Title_No_SaleOffice.客户借贷, Ac_Title.Title_No_SaleOffice.客户借贷利息支出, Ac_Title.Title_No_SaleOffice.客户借贷归还, Ac_Title.Title_No_SaleOffice.客户POS刷卡, Ac_Title.Title_No_SaleOffice.客户退款
                        ' 2012-06-25  记录销售专员 
                        For i As Integer = 0 To dt.Rows.Count - 1
                            ' Each row's Ac_ID is read from dt and passed to op_Sale_AW_sub with
                            ' 0, the same call that Insert_Associated_Sale_Value makes.
                            Dim acid As Long = dt.Rows(i)("Ac_ID")
                            t_sale_value.op_Sale_AW_sub(mOP, Acs.Ac_Book, acid, 0)
                        Next
                    ' 其他往来入库 has its own empty Case, so it takes no associate step.
                    Case Ac_Title.Title_No_SaleOffice.其他往来入库
                    Case Ac_Title.Title_No_SaleOffice.采购退回出库, Ac_Title.Title_No_SaleOffice._830_领用入
                        ' For these two titles, a return delivery is created for the sheet and its
                        ' ID is written back onto the sheet.
                        Generate_ReturnToFactory_Account_Deliery(mOP, Acs)
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Creates a return delivery (f_IsReturn, f_AWarehouse) for the sheet's warehouse and entity
    ''' and stamps the current role as editor. It then adds one delivery sheet, not done, that links
    ''' this book and SID to the delivery, and stores the delivery ID on the voucher. All writes go
    ''' through the caller's Op.
    ''' </summary>
    Private Sub Generate_ReturnToFactory_Account_Deliery(ByVal mOP As Op, ByVal Acs As Ac_Sheet)
        Dim ad As New t_Account_Delivery(mOP)
        ad.f_Ac_Book_ID = Acs.Ac_Book.ID
        ad.f_Ac_Title_ID = Acs.Ac_Title.ID
        ad.f_AWarehouse = True
        ad.f_AW_ID = Acs.Ac_Warehouse.AW_ID
        ad.f_CF_ID = Acs.Entity
        ad.f_Company_ID = Acs.Ac_Book.Bu.Company.ID
        ad.f_Bu_ID = Acs.Ac_Book.Bu.ID
        ad.f_Editor = ERP_SHB.theRole.HR_ID
        ad.f_EditorName = ERP_SHB.theRole.HR_Name
        ad.f_IsReturn = True
        ad.f_Delivery_Date = Acs.Ac_Day
        ad.f_MixedCF = False
        ad.f_MixedCompany = False
        ad.f_SID = Acs.SID
        ad.Insert(mOP)

        Dim t As New t_Account_Delivery_Sheet
        t.f_Ac_Book_ID = Acs.Ac_Book.ID
        t.f_SID = Acs.SID
        ' ad.IDValue is read after ad.Insert, so the delivery must be inserted before this link
        ' row is built.
        t.f_Delivery_ID = ad.IDValue
        t.f_Done = False
        t.f_Ac_Title_ID = ad.f_Ac_Title_ID
        t.f_CF_ID = ad.f_CF_ID
        t.Insert(mOP)
        ' Update_Delivery_ID is called after Delivery_ID is set on the sheet, so that value is
        ' what it writes.
        Acs.Delivery_ID = ad.IDValue
        Acs.Update_Delivery_ID(mOP)
    End Sub


    ''' <summary>
    ''' A batch routine over the Bu rows with the listed IDs. For each Bu's Account_Sheet_ table, it
    ''' finds title 830 sheets that have no Account_Delivery_Sheet for their book and SID, and gives
    ''' each one a return delivery, a delivery sheet and a Delivery_ID, as
    ''' Generate_ReturnToFactory_Account_Deliery does. Its writes take no Op argument. Because of
    ''' the Not Exists filter, a second run skips sheets that were already handled.
    ''' </summary>
    Public Shared Sub Tryto_Generate_All_ReturnToFactory_Account_Deliery()
        Dim dt As DataTable = DC.GetTable("Select * From Bu Where Bu_ID In (1,3,54)", True)
        For i As Int16 = 0 To dt.Rows.Count - 1
            Dim Bu_ID As Integer = dt.Rows(i)("Bu_ID")
            Dim tn As String = "Account_Sheet_" & Bu_ID
            ' The join to warehouse supplies AW_ID, which the sheet row does not carry itself.
            Dim asd As DataTable = DC.GetTable(" select S.*,AW_ID from " & tn & " As S 
                inner join warehouse on S.wid=warehouse.Warehouse_ID 
                    where title=830
                    and Not Exists(select * from Account_Delivery_Sheet where Account_Delivery_Sheet.Ac_Book_ID =S.Ac_Book_ID and account_delivery_sheet.sid=S.sid ) ", True)
            For j As Integer = 0 To asd.Rows.Count - 1
                Dim Acs As New t_Account_Sheet(tn, asd.Rows(j))
                Dim ad As New t_Account_Delivery
                ad.f_Ac_Book_ID = Acs.f_Ac_Book_ID
                ad.f_Ac_Title_ID = Acs.f_Title
                ad.f_AWarehouse = True
                ad.f_AW_ID = asd.Rows(j)("AW_ID")
                ad.f_CF_ID = Acs.f_Entity
                ' Company_ID comes from the Bu row, not from the sheet.
                ad.f_Company_ID = dt.Rows(i)("Company_ID")
                ad.f_Bu_ID = Bu_ID
                ad.f_IsReturn = True
                ad.f_Delivery_Date = Acs.f_Date
                ad.f_MixedCF = False
                ad.f_MixedCompany = False
                ad.f_SID = Acs.f_SID
                ad.Insert()

                Dim t As New t_Account_Delivery_Sheet
                t.f_Ac_Book_ID = Acs.f_Ac_Book_ID
                t.f_SID = Acs.f_SID
                t.f_Delivery_ID = ad.IDValue
                t.f_Done = False
                t.f_Ac_Title_ID = ad.f_Ac_Title_ID
                t.f_CF_ID = ad.f_CF_ID
                t.Insert()
                Acs.f_Delivery_ID = ad.IDValue
                ' Only the changed Delivery_ID column is written back to the per-Bu sheet table
                ' named in tn.
                Acs.Update_DirtyCols()
            Next
        Next
    End Sub


#End Region

#Region " 单据更新 "

    ''' <summary>
    ''' Opens the sheet form in Update mode. It returns the form's Op when the user confirms with
    ''' OK, and Nothing otherwise.
    ''' </summary>
    Public Function SO_Update_Act(ByVal Wa As WareHouse, ByVal Bo As Ac_Book, ByVal Sheet As Ac_Sheet) As Op
        Dim f As New frmSOSheet(OP_Mode.Update, Wa, Bo, Sheet)
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then Return f.Op
        Return Nothing
    End Function

    ''' <summary>
    ''' Deleted holds the Ac_IDs of rows removed in the form. Each row in dt carries a State of
    ''' "Insert", "Update" or "". Returns Nothing when an exception is caught.
    ''' </summary>
    Public Function SO_Update_Act_Data(ByVal Acs As Ac_Sheet, ByVal dt As DataTable, ByVal Deleted As ArrayList) As Op
        Try
            Dim mOP As New Op(Acs.Ac_Title.ID, Acs.Ac_Book.Name, Acs.Ac_Title.Act, OP_Mode.Update)
            Update_Act_Data_Sub(mOP, Acs, dt, Deleted)
            mOP.Commit()
            Return mOP
        Catch ex As Exception
            If DC.Connection.State = ConnectionState.Open Then
                DC.Connection.Close()
            End If
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Dispatches on Ac_Title.ID. For 销售自提 it refreshes the delivery's done state, so
    ''' Account_Delivery must be set. For 借货 it moves the delivery's Arrive_Date to the sheet's day,
    ''' where the matched Delivery_ID is Acs.Entity. For the loan titles it adjusts sale values.
    ''' </summary>
    Private Sub Update_Act_Data_Associate(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal dt As DataTable, ByVal Deleted As ArrayList)
        Select Case Acs.Ac_Title.ID
            Case Ac_Title.Title_No.销售自提
                Acs.Account_Delivery.Update_Done_PartDone(Acs, mOP)
            Case Ac_Title.Title_No.借货
                mOP.Update("Account_Delivery", "Arrive_Date", New Object() {Acs.Ac_Day}, "Delivery_ID", Acs.Entity, "")
            Case Ac_Title.Title_No.供应商借贷, Ac_Title.Title_No.供应商借贷归还, Ac_Title.Title_No.供应商借贷利息收入, Ac_Title.Title_No.客户借贷, Ac_Title.Title_No.客户借贷归还, Ac_Title.Title_No.客户借贷利息支出
                For i As Integer = 0 To Deleted.Count - 1
                    Dim Ac_ID As Long = Deleted.Item(i)
                    ' A deleted row's sale value is dropped. If that value is already checked, the
                    ' exception stops the whole update before Commit.
                    Delete_Associted_Sale_Value(mOP, Acs, Ac_ID)
                Next
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim Dr As DataRow = dt.Rows(i)
                    Dim Ac_ID As Long = Dr("Ac_ID")
                    Select Case Dr("State")
                        ' Inserted and updated rows are left alone here.
                        Case "Insert", "Update"
                        Case ""
                            Dim s As New t_sale_value(mOP)
                            If s.ExistAndFill("Ac_Book_ID", Acs.Ac_Book.ID, "Ac_ID", Ac_ID) Then
                                ' A row the form left unchanged keeps its sale value, but the
                                ' value is moved to the sheet's date. For example, if the sheet
                                ' date changes from day A to day B, S_Date becomes B.
                                s.f_S_Date = Acs.Ac_Day
                                s.Update_DirtyCols(mOP)
                            End If
                    End Select
                Next
        End Select
    End Sub

    Private Sub Insert_Associated_Sale_Value(ByVal mop As Op, ByVal Acs As Ac_Sheet, ByVal Ac_ID As Long)
        Select Case Acs.Ac_Title.ID
            Case Ac_Title.Title_No.客户收现金, Ac_Title.Title_No.客户POS刷卡, Ac_Title.Title_No.客户支票, Ac_Title.Title_No.客户退款, Ac_Title.Title_No.客户借贷, Ac_Title.Title_No.客户借贷归还, Ac_Title.Title_No.客户借贷利息支出, Ac_Title.Title_No.客户现金划账
                t_sale_value.op_Sale_AW_sub(mop, Acs.Ac_Book, Ac_ID, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing when no sale value exists for this book and Ac_ID. When the value is checked,
    ''' it throws before deleting anything, so the caller's Commit is never reached.
    ''' </summary>
    Private Sub Delete_Associted_Sale_Value(ByVal mop As Op, ByVal Acs As Ac_Sheet, ByVal Ac_ID As Long)
        Dim s As New t_sale_value(mop)
        If s.ExistAndFill("Ac_Book_ID", Acs.Ac_Book.ID, "Ac_ID", Ac_ID) Then
            If s.f_Checked Then Throw New Exception("已经对账，无法删除。")
            s.Delete(mop)
        End If
    End Sub

#End Region

#Region "单据删除"

    ''' <summary>
    ''' Asks the user to confirm, attaches the sheet's delivery, deletes each row, flags the header
    ''' as deleted, then runs Delete_Act_Associate, all in one Op. The return type is untyped, and
    ''' the function gives Nothing when the user answers No or an exception is caught.
    ''' </summary>
    Public Function SO_Delete_Act(ByVal ns As Ac_Sheet)
        Try
            If MsgBox(String.Format("确定要删除单据{0}以及里面的记录吗？", ns.Rno), MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then Return Nothing

            Dim mop As New Op(ns.Ac_Title.ID, ns.Ac_Book.Name, ns.Ac_Title.Act, OP_Mode.Delete)
            Dim dtAc As DataTable = mop.GetTable("Select Ac_ID,Ac_RecordNo,Delivery_ID From " & ns.Ac_Book.Ac_Table & " Where SID=" & ns.SID)
            If dtAc.Columns.Contains("Delivery_ID") AndAlso dtAc.Rows.Count > 0 AndAlso Not IsDBNull(dtAc.Rows(0)("Delivery_ID")) Then
                Dim Delivery_ID As Long = dtAc.Rows(0)("Delivery_ID")
                If Delivery_ID > 0 Then
                    ' Delete_Act_Associate reads ns.Account_Delivery.f_Delivery_ID for 销售自提, 借货 and
                    ' the receipt (801), so it must be set before that call. Only the first row's Delivery_ID is
                    ' used.
                    ns.Account_Delivery = New t_Account_Delivery(Delivery_ID)
                End If
            End If

            ' Rows are deleted before the associate step, which still works from dtAc, the list
            ' read before the deletes.
            For I As Integer = 0 To dtAc.Rows.Count - 1
                Dim Ac_ID As Long = dtAc.Rows(I)("AC_ID")
                Delete_Act_Row_Other(mop, ns, Ac_ID)
            Next

            ' The header row is kept and flagged f_Deleted with who and when. For non-进销存管理 books
            ' this is the shared table, and for 进销存管理 books it is the Bu's own sheet table. The
            ' combined-sheet Delete_Act removes the header row instead.
            If ns.Ac_Book.Ac_Type <> Ac_Book_Type.进销存管理 Then
                With New t_Account_Sheet(mop, ns.SID)
                    .f_Deleted = True
                    ERP_SHB.theRole.Fill_Who_When(.f_DeletedBy, .f_DeletedByName, .f_Delete_Time)
                    .Update_DirtyCols(mop)
                End With
            Else
                With New t_Account_Sheet(mop, ns.Account_Sheet_Table, ns.SID)
                    .f_Deleted = True
                    ERP_SHB.theRole.Fill_Who_When(.f_DeletedBy, .f_DeletedByName, .f_Delete_Time)
                    .Update_DirtyCols(mop)
                End With
            End If

            ' Runs after the rows are deleted, and relies on ns.Account_Delivery having been set
            ' above for the delivery titles.
            Delete_Act_Associate(mop, ns, dtAc)
            mop.Commit()
            Return mop
        Catch ex As Exception
            If DC.Connection.State = ConnectionState.Open Then
                DC.Connection.Close()
            End If
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Delivery sheets that this voucher marked as arrived are reset to not done, and then the
    ''' delivery state is refreshed. Loan and customer money titles drop their sale values, and a reconciled one blocks
    ''' the delete.
    ''' </summary>
    Private Sub Delete_Act_Associate(ByVal mop As Op, ByVal ns As Ac_Sheet, ByVal dtAc As DataTable)
        ' The delivery titles read ns.Account_Delivery.f_Delivery_ID, so the caller must have
        ' attached a delivery.
        Select Case ns.Ac_Title.ID
            Case Ac_Title.Title_No.销售自提, Ac_Title.Title_No.借货, Ac_Title.Title_No._OnPass
                ' Only delivery sheets whose arrival points at this book, this SID and this
                ' delivery are reset to not done.
                Dim dt As DataTable = mop.GetTable("Select * From Account_Delivery_Sheet  Where Arrive_Ac_Book_ID=" & ns.Ac_Book.ID & " And Arrive_SID=" & ns.SID & " And Delivery_ID=" & ns.Account_Delivery.f_Delivery_ID)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim ads As New t_Account_Delivery_Sheet(dt.Rows(i))
                    ads.f_Done = False
                    ads.Update_DirtyCols(mop)
                Next
                ns.Account_Delivery.Update_Done_PartDone(ns, mop)
            Case Ac_Title.Title_No.供应商借贷, Ac_Title.Title_No.供应商借贷归还, Ac_Title.Title_No.供应商借贷利息收入, Ac_Title.Title_No.客户借贷, Ac_Title.Title_No.客户借贷归还, Ac_Title.Title_No.客户借贷利息支出, Ac_Title.Title_No.客户收现金, Ac_Title.Title_No.客户POS刷卡, Ac_Title.Title_No.客户支票, Ac_Title.Title_No.客户退款, Ac_Title.Title_No.客户现金划账
                ' Goes over every row the sheet had, as listed in dtAc. The first checked sale
                ' value throws, and the delete is not committed.
                For i As Integer = 0 To dtAc.Rows.Count - 1
                    Dim Ac_ID As Long = dtAc.Rows(i)("Ac_ID")
                    Dim s As New t_sale_value(mop)
                    If s.ExistAndFill("Ac_Book_ID", ns.Ac_Book.ID, "Ac_ID", Ac_ID) Then
                        If s.f_Checked Then Throw New Exception("已经对账，无法删除。")
                        s.Delete(mop)
                    End If
                Next
        End Select
    End Sub

#End Region

#Region "Combine Account Sheet"

    ''' <summary>
    ''' Writes the combine header, then each member sheet through Exe_Act_Data_Sub, then one link
    ''' row per sheet, all in one Op. On an exception it shows the message and returns Nothing.
    ''' </summary>
    Public Function Insert_CT_Many(ByVal theASC As t_Account_Sheet_Combine) As Op
        Dim OPID As Op.op_Account_Combine_Sheet = theASC.Get_OP_ID(OP_Mode.Insert)
        Dim OPName As String = theASC.Get_OP_Name(OP_Mode.Insert)

        Dim mop As Op
        Try
            mop = New Op(OPID, OPName, True, True, "")
            theASC.Insert(mop)
            For i As Integer = 0 To theASC.Ac_Sheets.Count - 1
                Exe_Act_Data_Sub(mop, theASC, theASC.Ac_Sheets.Item(i))

                Dim ASC_SID As New t_Account_Sheet_Combine_SID
                ' The link position is i + 1, so for three sheets the rows are numbered 1, 2 and 3
                ' in Ac_Sheets order.
                ASC_SID.Fill_All(theASC.IDValue, i + 1, theASC.Ac_Sheets.Item(i).SID, "")
                ASC_SID.Insert(mop)
            Next

            mop.Commit()
        Catch ex As Exception
            mop = Nothing
            MsgBox(ex.Message)
        End Try

        Return mop
    End Function

    ''' <summary>
    ''' Updates the combine header and then each member sheet inside one Op. On an exception it
    ''' calls Op.AfterFail and still returns mop to the caller.
    ''' </summary>
    Public Function Update_CT_Sheets(ByVal theASC As t_Account_Sheet_Combine) As Op
        Dim OPID As Op.op_Account_Combine_Sheet = theASC.Get_OP_ID(OP_Mode.Update)
        Dim OPName As String = theASC.Get_OP_Name(OP_Mode.Update)

        Dim mop As Op
        Try
            mop = New Op(OPID, OPName, True, True, "")
            theASC.Update(mop)

            For i As Integer = 0 To theASC.Ac_Sheets.Count - 1
                ' Each sheet is written into mop, so a failing sheet throws and nothing is committed.
                Update_Act_Data_Sub(mop, theASC.Ac_Sheets(i), theASC.Ac_Sheets.Item(i).dtSheet, theASC.Ac_Sheets(i).Deleted)
            Next

            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message)
        End Try

        Return mop
    End Function

    ''' <summary>
    ''' ASC_ID is set before the insert, so the header row carries the combine ID. Unlike
    ''' SO_Exe_Act_Data, every row goes through Exe_Act_Data_Row_Other whatever the book type, and
    ''' nothing is committed here.
    ''' </summary>
    Public Sub Exe_Act_Data_Sub(ByVal mOP As Op, ByVal Asc As t_Account_Sheet_Combine, ByVal Acs As Ac_Sheet)
        Acs.ASC_ID = Asc.IDValue
        Acs.Insert(Acs.Bu.Account_Sheet_Table, mOP)
        For I As Integer = 0 To Acs.dtSheet.Rows.Count - 1
            Dim Dr As DataRow = Acs.dtSheet.Rows(I)
            Exe_Act_Data_Row_Other(mOP, Acs, Dr)
        Next
        Exe_Act_Data_Associate(mOP, Acs, Acs.dtSheet)
    End Sub

    ''' <summary>SO_Update_Act_Data's work, written into the caller's Op.</summary>
    Private Sub Update_Act_Data_Sub(ByVal mOP As Op, ByVal Acs As Ac_Sheet, ByVal dt As DataTable, ByVal Deleted As ArrayList)
        ' The header is written first. Deleted rows are removed before inserted and updated rows
        ' are processed, so a removed row's sale value is gone before new ones are added.
        Acs.Update(mOP)
        For I As Integer = 0 To Deleted.Count - 1
            Dim Ac_ID As Long = Deleted.Item(I)
            Delete_Act_Row_Other(mOP, Acs, Ac_ID)
        Next
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Dr As DataRow = dt.Rows(i)
            ' Only the States "Insert", "Update" and "" are handled, and a row with any other
            ' State is skipped.
            Select Case Dr("State")
                Case "Insert"
                    Exe_Act_Data_Row_Other(mOP, Acs, Dr)
                Case "Update"
                    Update_Act_Data_Row_Other(mOP, Acs, Dr)
                Case ""
                    Update_Act_Data_Row_Simple_Other(mOP, Acs, Dr)
            End Select
        Next
        Update_Act_Data_Associate(mOP, Acs, dt, Deleted)
    End Sub

    ''' <summary>
    ''' Chooses the edit form from the combine title. 外部仓库产品分解 cannot be edited and only shows a
    ''' message. Any title without a form, or a dialog not closed with OK, returns Nothing.
    ''' </summary>
    Public Function SO_Update_Act(ByVal Wa As WareHouse, ByVal Bo As Ac_Book, ByVal Asc As t_Account_Sheet_Combine) As Op
        Select Case Asc.Ac_Title.Title
            Case t_Ac_Title_Combine.Title_Combine.SaleOffice_Update
                ' The plain sale office form receives only the first member sheet.
                Dim f As New frmSOSheet(OP_Mode.Update, Wa, Bo, Asc.Ac_Sheets(0))
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then Return f.Op
            Case t_Ac_Title_Combine.Title_Combine.SO_ProductCombine_Update
                Dim f As New frmSOSheet_ProductCombine(OP_Mode.Update, Wa, Bo, Asc)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then Return f.Op
            Case t_Ac_Title_Combine.Title_Combine.SO_ProductDesembly_Update
                Dim f As New frmSOSheet_ProductDesembly(OP_Mode.Update, Wa, Bo, Asc)
                If f.ShowDialog = Windows.Forms.DialogResult.OK Then Return f.Op
            Case t_Ac_Title_Combine.Title_Combine.Inventory_Out_WH_Deompose_Update
                MsgBox("‘外部仓库产品分解’无法修改，可删除单据重新输入。", , "外部仓库管理程序")
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the combine's link rows before the Op exists. In one Op it then deletes the member
    ''' sheets in reverse order, for example 3, 2, 1 for three sheets, then the links, then the
    ''' header. It returns Nothing on No or on an exception.
    ''' </summary>
    Public Function Delete_Act(ByVal ASC As t_Account_Sheet_Combine) As Op
        Dim ns As Ac_Sheet = ASC.Ac_Sheets(0)
        If MsgBox(String.Format("确定要删除单据{0}以及里面的记录吗？", ns.Rno), MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then Return Nothing

        Dim tASC_SID As List(Of t_Account_Sheet_Combine_SID) = (New t_Account_Sheet_Combine_SID).ListMe("ASC_ID", ASC.IDValue)

        Dim mop As Op = Nothing
        Try
            Dim Op_ID = ASC.Get_OP_ID(OP_Mode.Delete)
            Dim Op_Name As String = ASC.Get_OP_Name(OP_Mode.Delete)
            mop = New Op(Op_ID, Op_Name, True, True, "")

            '前面的影响后面的，所以从后倒着删。
            For i As Integer = ASC.Ac_Sheets.Count - 1 To 0 Step -1
                ' The overload below removes each sheet's header row outright, rather than
                ' flagging it as deleted.
                Delete_Act(mop, ASC.Ac_Sheets.Item(i))
            Next

            For i As Integer = 0 To tASC_SID.Count - 1
                tASC_SID(i).Delete(mop)
            Next

            ASC.Delete(mop)

            mop.Commit()
        Catch ex As Exception
            mop = Nothing
            MsgBox(ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Return mop
    End Function

    ''' <summary>
    ''' Deletes the rows, the header and the associated data of one sheet inside the caller's Op.
    ''' Every row's Ac_RecordNo, with null read as "", must equal ns.Rno. The first mismatch throws,
    ''' so no deletes are committed. This overload does not attach Account_Delivery, so the delivery
    ''' titles rely on the caller having set it.
    ''' </summary>
    Public Sub Delete_Act(ByVal mop As Op, ByVal ns As Ac_Sheet)

        Dim dtAc As DataTable = mop.GetTable("Select Ac_ID,Ac_RecordNo From " & ns.Ac_Book.Ac_Table & " Where SID=" & ns.SID)

        For I As Integer = 0 To dtAc.Rows.Count - 1
            Dim Ac_ID As Long = dtAc.Rows(I)("AC_ID")
            Dim Ac_RecordNo As String = DC.Isnull(dtAc.Rows(I)("Ac_RecordNo"), "")
            If ns.Rno <> Ac_RecordNo Then
                Throw New Exception("此单据有误，请联系信息部做更正。")
            Else
                Delete_Act_Row_Other(mop, ns, Ac_ID)
            End If
        Next

        If ns.Ac_Book.Ac_Type <> Ac_Book_Type.进销存管理 Then
            ' The header row is removed from the shared table or the Bu's sheet table, chosen by
            ' book type as in SO_Delete_Act.
            mop.Delete("Account_Sheet", "SID", ns.SID, "")
        Else
            Dim AccountTable As String = ns.Bu.Account_Sheet_Table
            mop.Delete(AccountTable, "SID", ns.SID, "")
        End If
        Delete_Act_Associate(mop, ns, dtAc)
    End Sub
#End Region

End Class

Imports DataControl

''' <summary>
''' Corrections applied to the ledgers of account books, each in one Op: a sale-office lot booked
''' under the wrong product version, titles switched between dispatch and return, and a new unit for
''' an item. Each returns the committed Op, or Nothing after a failure (rolled back, message shown).
''' </summary>
Public Module op_Ac

    ''' <summary>
    ''' Moves a sale-office lot to another product version: every ledger row and stock row of the lot
    ''' in the book, and the lot itself, get the new product, version, item and item version.
    ''' </summary>
    Public Function op_Ac_Book_SO_In_PS_Ver_Err_Update(ByVal Book As Ac_Book, ByVal LotID As Long, ByVal Product_ID As Integer, ByVal PS_ID As Integer, ByVal Item_ID As Integer, ByVal IV_ID As Integer) As Op
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "外部仓库批次产品版本更正", True, True, "")
            Dim Fields As String = "Product_ID,PS_ID,Item_ID,IV_ID"
            Dim Values As Object() = New Object() {Product_ID, PS_ID, Item_ID, IV_ID}
            mop.Update(Book.Ac_Table, Fields, Values, "LotID", LotID, "")
            mop.Update(Book.Inv_Table, Fields, Values, "LotID", LotID, "")
            mop.Update(Book.Bu.Lot_Table, "IV_ID", IV_ID, "LotID", LotID, "")
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message)
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Books the selected rows that were customer take-outs (配套出库, 802) as spare-part issues (备品出库, 811) instead.
    ''' </summary>
    Public Function op_Ac_Book_SO_Change_Title_SetOut_2_BackOut(ByVal Book As Ac_Book, ByVal Ac_IDs As List(Of Long)) As Op
        Return Change_Title(Book, Ac_IDs, 802, 811, "配套出库转备品出库")
    End Function

    ''' <summary>
    ''' Books the selected rows that were spare-part issues (备品出库, 811) as customer take-outs (配套出库, 802) instead.
    ''' </summary>
    Public Function op_Ac_Book_SO_Change_Title_BackOut_2_SetOut(ByVal Book As Ac_Book, ByVal Ac_IDs As List(Of Long)) As Op
        Return Change_Title(Book, Ac_IDs, 811, 802, "备品出库转配套出库")
    End Function

    ''' <summary>
    ''' Sets NewTitle on those of the rows that are booked under OldTitle; rows under any other title
    ''' stay as they are.
    ''' </summary>
    Private Function Change_Title(ByVal Book As Ac_Book, ByVal Ac_IDs As List(Of Long), ByVal OldTitle As Integer, ByVal NewTitle As Integer, ByVal OpName As String) As Op
        If Ac_IDs Is Nothing OrElse Ac_IDs.Count = 0 Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(NewTitle, Book.Name, OpName, OP_Mode.Update, True, True, "")
            For Each Ac_ID As Long In Ac_IDs
                Dim Row As New t_Ac(mop, Book.Ac_Table)
                If Row.ExistAndFill(t_Ac.c_Ac_ID, Ac_ID, t_Ac.c_Ac_Title_ID, CInt(OldTitle)) Then
                    Row.f_Ac_Title_ID = NewTitle
                    Row.Update_DirtyCols(mop)
                End If
            Next
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message)
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Gives an item a new unit, where one new unit is Rate old units: the item's unit, and in every
    ''' parts book its quantities and balances (divided by Rate) and prices (multiplied by Rate) in
    ''' the ledger and in the stock table. Books whose ledger has the stock triggers (wujin books)
    ''' have their stock adjusted by the triggers; in the others the stock table is updated here.
    ''' </summary>
    Public Function op_Change_Item_Unit(ByVal Item_ID As Integer, ByVal Rate As Single, ByVal NewUnit As String) As Op
        If Rate <= 0 Then Return Nothing
        Dim R As Decimal = CDec(Rate)
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "更改物料单位", True, True, "")
            Dim BuAc As New t_Bu_ac
            BuAc.Op = mop
            Dim Books As DataTable = BuAc.SmartQuery("Distinct Ac_Table, Inv_Table, Isnull(wujin,0) As wujin", t_Bu_ac.c_Ac_Type, CInt(Ac_Book_Type.零部件帐))
            For i As Integer = 0 To Books.Rows.Count - 1
                Dim Ac_Table As String = CStr(Books.Rows(i)("Ac_Table"))
                Dim Inv_Table As String = CStr(Books.Rows(i)("Inv_Table"))
                Dim dtAc As DataTable = (New t_AcPart(mop, Ac_Table)).SmartQuery("Ac_ID,Ac_Quantity,Ac_Left,Ac_Price,Ac_PriceNoTax", t_AcPart.c_Item_ID, Item_ID)
                For Each A As DataRow In dtAc.Rows
                    mop.Update(Ac_Table, "Ac_Quantity,Ac_Left,Ac_Price,Ac_PriceNoTax,Ac_Unit",
                               New Object() {Divide(A("Ac_Quantity"), R), Divide(A("Ac_Left"), R), Multiply(A("Ac_Price"), R), Multiply(A("Ac_PriceNoTax"), R), NewUnit},
                               t_AcPart.c_Ac_ID, A("Ac_ID"), "")
                Next
                If Not CBool(Books.Rows(i)("wujin")) Then
                    Dim dtInv As DataTable = (New t_Inv_Part(mop, Inv_Table)).SmartQuery("Inv_ID,Inv_Qty,Inv_Price", t_Inv_Part.c_Item_ID, Item_ID)
                    For Each V As DataRow In dtInv.Rows
                        mop.Update(Inv_Table, "Inv_Qty,Inv_Price", New Object() {Divide(V("Inv_Qty"), R), Multiply(V("Inv_Price"), R)}, t_Inv_Part.c_Inv_ID, V("Inv_ID"), "")
                    Next
                End If
            Next
            mop.Update("Item", "Item_Unit", NewUnit, "Item_ID", Item_ID, "")
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message)
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' V / R, keeping a null as null.
    ''' </summary>
    Private Function Divide(ByVal V As Object, ByVal R As Decimal) As Object
        If IsDBNull(V) OrElse V Is Nothing Then Return DBNull.Value
        Return CDec(V) / R
    End Function

    ''' <summary>
    ''' V * R, keeping a null as null.
    ''' </summary>
    Private Function Multiply(ByVal V As Object, ByVal R As Decimal) As Object
        If IsDBNull(V) OrElse V Is Nothing Then Return DBNull.Value
        Return CDec(V) * R
    End Function

End Module

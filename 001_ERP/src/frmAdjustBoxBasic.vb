''' <summary>
''' Corrects the stock of one lot package of a unit (the lot package sibling of the top box
''' window): shows its stock row and its movements in the unit's box tables, takes all of it or a
''' quantity out (the middle and top box above it lose the same; t_Bu_Part_Box_Definition.Take_Out),
''' or undoes its outgoing movements (the package is full again and the boxes above it get the
''' quantity back as incoming movements).
''' </summary>
Public Partial Class frmAdjustBoxBasic
    Inherits Form

    Private ReadOnly Def As t_Bu_Part_Box_Definition
    Private ReadOnly Li As t_Supplier_Manu_Lot_Item
    Private ReadOnly fgBasic As New C1.Win.C1FlexGrid.C1FlexGrid
    Private ReadOnly fgBasicIO As New C1.Win.C1FlexGrid.C1FlexGrid
    Private ReadOnly tsMain As New ToolStrip
    Private ReadOnly btnAllOut As New ToolStripButton("全部出库")
    Private ReadOnly btnPartOut As New ToolStripButton("部分出库")
    Private ReadOnly btnDeleteOut As New ToolStripButton("撤销出库")

    ''' <summary>The window for package Li in the unit whose box tables Def names.</summary>
    Friend Sub New(ByVal Def As t_Bu_Part_Box_Definition, ByVal Li As t_Supplier_Manu_Lot_Item)
        Me.Def = Def
        Me.Li = Li
        Text = "调整包装库存 SMLI " & Li.f_SMLI_ID
        Size = New Size(900, 520)
        StartPosition = FormStartPosition.CenterParent
        Dim Split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        fgBasic.Dock = DockStyle.Fill
        fgBasicIO.Dock = DockStyle.Fill
        fgBasic.AllowEditing = False
        fgBasicIO.AllowEditing = False
        Split.Panel1.Controls.Add(fgBasic)
        Split.Panel2.Controls.Add(fgBasicIO)
        tsMain.Items.AddRange(New ToolStripItem() {btnAllOut, btnPartOut, btnDeleteOut})
        Controls.Add(Split)
        Controls.Add(tsMain)
        AddHandler btnAllOut.Click, AddressOf btnAllOut_Click
        AddHandler btnPartOut.Click, AddressOf btnPartOut_Click
        AddHandler btnDeleteOut.Click, AddressOf btnDeleteOut_Click
        Load_Grids()
    End Sub

    Private Sub Load_Grids()
        fgBasic.DataSource = ERP_Sql.PTable("Select * From [" & Def.f_Bu_Part_Box_Basic & "] Where SMLI_ID=@p0", Li.f_SMLI_ID)
        fgBasicIO.DataSource = ERP_Sql.PTable("Select * From [" & Def.f_Bu_Part_Box_Basic_IO & "] Where SMLI_ID=@p0 Order By IO_ID", Li.f_SMLI_ID)
    End Sub

    ''' <summary>Takes Qty out of the package (and the boxes above it) in one transaction.</summary>
    Private Sub Take(ByVal Qty As Decimal)
        Dim B As t_Bu_Part_Box_Basic = Def.Get_Box_Inv_Info(Li)
        If B.IDValue <= 0 OrElse Qty <= 0 Then Exit Sub
        If Qty > B.f_Left_Qty Then
            MsgBox("出库数(" & Qty & ")超出剩余数(" & B.f_Left_Qty & ")。", MsgBoxStyle.Critical, Text)
            Exit Sub
        End If
        Dim mop As New Op(0, "frmAdjustBoxBasic", False, False, "")
        Try
            Def.Take_Out(mop, B.f_SMT_ID, B.f_SMM_ID, B.f_SMLI_ID, Qty, 0)
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
        End Try
        Load_Grids()
    End Sub

    Private Sub btnAllOut_Click(ByVal sender As Object, ByVal e As EventArgs)
        Take(Def.Get_Box_Inv_Info(Li).f_Left_Qty)
    End Sub

    Private Sub btnPartOut_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim S As String = InputBox("输入出库数", Text)
        If IsNumeric(S) Then Take(CDec(S))
    End Sub

    ''' <summary>
    ''' Deletes the package's outgoing movements (Ac_IO times Qty below zero) and makes it full
    ''' again; its middle and top box get the same quantity back as incoming movements, in one
    ''' transaction.
    ''' </summary>
    Private Sub btnDeleteOut_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Outs As DataTable = ERP_Sql.PTable("Select * From [" & Def.f_Bu_Part_Box_Basic_IO & "] Where SMLI_ID=@p0 And Ac_IO*Qty<0", Li.f_SMLI_ID)
        If Outs.Rows.Count = 0 Then Exit Sub
        Dim mop As New Op(0, "frmAdjustBoxBasic", False, False, "")
        Try
            Dim Back As Decimal = 0
            For Each dr As DataRow In Outs.Rows
                Dim IO As New t_Bu_Part_Box_Basic_IO(Def.f_Bu_Part_Box_Basic_IO, dr)
                Back += -IO.f_Ac_IO * IO.f_Qty
                IO.Delete(mop)
            Next
            Dim B As New t_Bu_Part_Box_Basic(mop, Def.f_Bu_Part_Box_Basic, Li.f_SMLI_ID)
            B.f_Left_Qty = B.f_Left_Qty + Back
            B.f_Empty = (B.f_Left_Qty <= 0)
            B.Update(mop, t_Bu_Part_Box_Basic.c_Left_Qty & "," & t_Bu_Part_Box_Basic.c_Empty)
            If B.f_SMM_ID > 0 Then
                Dim M As New t_Bu_Part_Box_Middle(mop, Def.f_Bu_Part_Box_Middle, B.f_SMM_ID)
                If M.IDValue > 0 Then
                    M.f_Left_Qty = M.f_Left_Qty + Back
                    M.f_Empty = (M.f_Left_Qty <= 0)
                    M.Update(mop, t_Bu_Part_Box_Middle.c_Left_Qty & "," & t_Bu_Part_Box_Middle.c_Empty)
                    mop.Insert(Def.f_Bu_Part_Box_Middle_IO, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", New Object() {0, M.f_SMM_ID, M.f_SMT_ID, M.f_LotID, 0, 1, Back}, "IO_ID")
                End If
            End If
            If B.f_SMT_ID > 0 Then
                Dim T As New t_Bu_Part_Box_Top(mop, Def.f_Bu_Part_Box_Top, B.f_SMT_ID)
                If T.IDValue > 0 Then
                    T.f_Left_Qty = T.f_Left_Qty + Back
                    T.f_Empty = (T.f_Left_Qty <= 0)
                    T.Update(mop, t_Bu_Part_Box_Top.c_Left_Qty & "," & t_Bu_Part_Box_Top.c_Empty)
                    mop.Insert(Def.f_Bu_Part_Box_Top_IO, "SMLI_ID,SMM_ID,SMT_ID,LotID,Ac_ID,Ac_IO,Qty", New Object() {0, 0, T.f_SMT_ID, T.f_LotID, 0, 1, Back}, "IO_ID")
                End If
            End If
            mop.Commit()
        Catch ex As Exception
            Op.AfterFail(mop)
            MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
        End Try
        Load_Grids()
    End Sub
End Class

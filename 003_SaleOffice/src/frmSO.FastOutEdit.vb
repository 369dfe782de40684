' Handles the form's quick outbound grid, where each editable column stands for a date and each
' row for a PS_ID or, when ByProduct is set, a Product_ID. StartEdit stores the cell's prior value
' in OldCellValue, ValidateEdit lets only date columns through, and AfterEdit routes to the
' matching Execute_Fast_Out variant. That variant checks stock, posts the outbound through iBook
' and patches the row's balance and total columns in place. Also saves product order and plan
' flags edited in fgPros, fills in missing product numbers per program, and shows or hides groups
' of three delivery columns in fgOnWay.
Imports ERP
Imports DataControl
Imports DataControl.DC
Imports C1.Win.C1FlexGrid

Partial Public Class frmSO
    Inherits System.Windows.Forms.Form

#Region "vars"

#End Region

    ''' <summary>
    ''' Returns the balance for PS_ID as of Dx: the Ac_Left of the latest dtLeft row dated on or
    ''' before Dx, else the Inv0 opening figure from dtInv0, else 0. With dtLeft rows dated the 1st
    ''' and the 5th and Dx on the 3rd, the row from the 1st is used.
    ''' </summary>
    Private Function Get_Ac_Left(ByVal dtInv0 As DataTable, ByVal dtLeft As DataTable, ByVal PS_ID As Integer, ByVal Dx As Date) As Decimal
        Dim MyRows() As DataRow = dtLeft.Select("PS_ID=" & PS_ID & " And Ac_Date<='" & DC.Date_To_SQL_String(Dx) & "'", "Ac_Date Desc")
        If MyRows.Length > 0 Then
            Get_Ac_Left = MyRows(0)("Ac_Left")
        Else
            MyRows = dtInv0.Select("PS_ID=" & PS_ID)
            If MyRows.Length = 0 Then Return 0
            Return MyRows(0)("Inv0")
        End If
    End Function

    ''' <summary>
    ''' Same lookup as Get_Ac_Left, keyed on Product_ID instead of PS_ID.
    ''' </summary>
    Private Function Get_Ac_Left_ByProduct(ByVal dtInv0 As DataTable, ByVal dtLeft As DataTable, ByVal Product_ID As Integer, ByVal Dx As Date) As Decimal
        Dim MyRows() As DataRow = dtLeft.Select("Product_ID=" & Product_ID & " And Ac_Date<='" & DC.Date_To_SQL_String(Dx) & "'", "Ac_Date Desc")
        If MyRows.Length > 0 Then
            Get_Ac_Left_ByProduct = MyRows(0)("Ac_Left")
        Else
            MyRows = dtInv0.Select("Product_ID=" & Product_ID)
            If MyRows.Length = 0 Then Return 0
            Return MyRows(0)("Inv0")
        End If
    End Function

    ''' <summary>
    ''' Only one of the two variants runs per edit; ByProduct decides which key column the rows
    ''' carry.
    ''' </summary>
    Private Sub fgFastOut_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgFastOut.AfterEdit
        If ByProduct Then
            Execute_Fast_Out_ByProduct(e)
            Return
        End If
        Execute_Fast_Out(e)
    End Sub

    Private Sub Execute_Fast_Out(ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' These guards mirror fgFastOut_ValidateEdit; a column qualifies only when its UserData
        ' holds the date it posts to.
        If Me.fgFastOut.DataSource Is Nothing Then Exit Sub
        If Not Me.fgFastOut.Cols(e.Col).AllowEditing Then Exit Sub
        If Not Me.fgFastOut.Cols.Contains("PS_ID") Then Exit Sub
        If Not IsDate(fgFastOut.Cols(e.Col).UserData) Then Exit Sub
        Dim PS_ID As Integer = fgFastOut.Item(e.Row, "PS_ID")
        Dim Program_ID As Integer = fgFastOut.Item(e.Row, "Program_ID")
        ' An emptied cell is treated as a quantity of 0 and is still checked and posted against
        ' the old value.
        Dim Qty As Long = Isnull(Me.fgFastOut.Item(e.Row, e.Col), 0)
        ' Negative entries are rejected by putting back the value saved at StartEdit.
        If Qty < 0 Then
            e.Cancel = True
            Me.fgFastOut.Item(e.Row, e.Col) = OldCellValue
            Exit Sub
        End If
        Dim Dx As Date = CType(Me.fgFastOut.Cols(e.Col).UserData, Date)
        ' Available stock in OutStatus at OutCF_ID for this PS_ID.
        Dim My_Inv As Long = iBook.Get_SO_Inv_ByStatus(OutCF_ID, PS_ID, New List(Of LotStatus)({OutStatus}))

        ' The old cell quantity is added back to the limit, so with stock 4 and an old value of 5,
        ' a new value of 9 passes and 10 is rejected.
        If Qty > My_Inv + Isnull(OldCellValue, 0) Then
            MsgBox("PS_ID=" & PS_ID & "库存不够出库")
            e.Cancel = True
            fgFastOut.Item(e.Row, e.Col) = OldCellValue
            Exit Sub
        End If
        Dim CF_Base_Name As String = ""
        ' The base name is looked up only when a base is set; otherwise an empty name is passed.
        If OutCF_Base_ID > 0 Then CF_Base_Name = New t_CF_Base(OutCF_Base_ID).f_CF_Base_Name
        ' Both the new and the old quantity are passed; a Nothing result leaves the grid
        ' unchanged.
        Dim oOp As Op = iBook.op_SO_AutoOut(AW, OutCF_ID, OutCF_Name, OutCF_Base_ID, CF_Base_Name, OutAc_Title, OutStatus, Program_ID, PS_ID, Dx, Qty, Isnull(OldCellValue, 0))

        If oOp Is Nothing = False Then
            ' The returned Op carries the new balance for Dx in its Tag.
            Dim NewLeft As Integer = oOp.Tag
            fgFastOut.Item(e.Row, "结存" & Dx.ToShortDateString) = NewLeft
            ' The total moves by the difference only: total 20, old 5 and new 8 give 23.
            fgFastOut.Item(e.Row, "出库合计") = Isnull(fgFastOut.Item(e.Row, "出库合计"), 0) - Isnull(OldCellValue, 0) + Qty
            ' Each later balance column up to Out_ED shifts by old minus new, for example by -3
            ' when 5 becomes 8. Dates without a column are skipped, and when Out_ED is not after
            ' Dx no later column changes.
            For d1 As Integer = 1 To DateDiff(DateInterval.Day, Dx, Out_ED)
                Dim d2 As Date = DateAdd(DateInterval.Day, d1, Dx)
                Dim Col_Out As String = "结存" & d2.ToShortDateString
                If Me.fgFastOut.Cols.Contains(Col_Out) Then
                    Me.fgFastOut.Item(e.Row, Col_Out) = Isnull(fgFastOut.Item(e.Row, Col_Out), 0) + Isnull(OldCellValue, 0) - Qty
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Product-keyed copy of Execute_Fast_Out, using Get_SO_Inv_ByProduct_ByStatus and
    ''' op_SO_AutoOut_ByProduct; the stock check and the in-place column updates work the same way.
    ''' </summary>
    Private Sub Execute_Fast_Out_ByProduct(ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        If Me.fgFastOut.DataSource Is Nothing Then Exit Sub
        If Not Me.fgFastOut.Cols(e.Col).AllowEditing Then Exit Sub
        If Not Me.fgFastOut.Cols.Contains("Product_ID") Then Exit Sub
        If Not IsDate(fgFastOut.Cols(e.Col).UserData) Then Exit Sub
        Dim Product_ID As Integer = fgFastOut.Item(e.Row, "Product_ID")
        Dim Program_ID As Integer = fgFastOut.Item(e.Row, "Program_ID")
        Dim Qty As Long = Isnull(Me.fgFastOut.Item(e.Row, e.Col), 0)
        If Qty < 0 Then
            e.Cancel = True
            Me.fgFastOut.Item(e.Row, e.Col) = OldCellValue
            Exit Sub
        End If
        Dim Dx As Date = CType(Me.fgFastOut.Cols(e.Col).UserData, Date)
        Dim My_Inv As Long = iBook.Get_SO_Inv_ByProduct_ByStatus(OutCF_ID, Product_ID, New List(Of LotStatus)({OutStatus}))

        If Qty > My_Inv + Isnull(OldCellValue, 0) Then
            MsgBox("Product_ID=" & Product_ID & "库存不够出库")
            e.Cancel = True
            fgFastOut.Item(e.Row, e.Col) = OldCellValue
            Exit Sub
        End If
        Dim CF_Base_Name As String = ""
        If OutCF_Base_ID > 0 Then CF_Base_Name = New t_CF_Base(OutCF_Base_ID).f_CF_Base_Name
        Dim oOp As Op = iBook.op_SO_AutoOut_ByProduct(AW, OutCF_ID, OutCF_Name, OutCF_Base_ID, CF_Base_Name, OutAc_Title, OutStatus, Program_ID, Product_ID, Dx, Qty, Isnull(OldCellValue, 0))

        If oOp Is Nothing = False Then
            Dim NewLeft As Integer = oOp.Tag
            fgFastOut.Item(e.Row, "结存" & Dx.ToShortDateString) = NewLeft
            fgFastOut.Item(e.Row, "出库合计") = Isnull(fgFastOut.Item(e.Row, "出库合计"), 0) - Isnull(OldCellValue, 0) + Qty
            For d1 As Integer = 1 To DateDiff(DateInterval.Day, Dx, Out_ED)
                Dim d2 As Date = DateAdd(DateInterval.Day, d1, Dx)
                Dim Col_Out As String = "结存" & d2.ToShortDateString
                If Me.fgFastOut.Cols.Contains(Col_Out) Then
                    Me.fgFastOut.Item(e.Row, Col_Out) = Isnull(fgFastOut.Item(e.Row, Col_Out), 0) + Isnull(OldCellValue, 0) - Qty
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rejects the edit unless the grid is bound, has the key column for the current mode and the
    ''' column's UserData is a date, so AfterEdit only sees posting columns.
    ''' </summary>
    Private Sub fgFastOut_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles fgFastOut.ValidateEdit
        If Me.fgFastOut.DataSource Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
        If ByProduct Then
            If Not Me.fgFastOut.Cols.Contains("Product_ID") Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            If Not Me.fgFastOut.Cols.Contains("PS_ID") Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        If Not IsDate(fgFastOut.Cols(e.Col).UserData) Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Saves the value before editing; Execute_Fast_Out relies on it to restore rejected entries,
    ''' to widen the stock limit and to compute the balance deltas.
    ''' </summary>
    Private Sub fgFastOut_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgFastOut.StartEdit
        OldCellValue = Me.fgFastOut(e.Row, e.Col)
    End Sub

    ''' <summary>
    ''' For every program in Pm_PD, gives each product row whose f_No is 0 its 1-based position in
    ''' ListMe's order. Rows already numbered keep their number, so in a list [0, 7, 0] the first
    ''' becomes 1 and the third becomes 3.
    ''' </summary>
    Private Sub Ini_Pm_PD_No()
        Dim dt As DataTable = DC.GetTable("Select Distinct Program_ID From Pm_PD ", True)
        Dim O As New t_PM_PD
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim Program_ID As Integer = dt.Rows(i)("Program_ID")
            Dim ds As List(Of t_PM_PD) = O.ListMe("Program_ID", Program_ID)
            For j As Integer = 0 To ds.Count - 1
                If ds(j).f_No = 0 Then
                    ds(j).f_No = j + 1
                    ds(j).Update_DirtyCols()
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes one edited fgPros cell back to the database, chosen by column name: "No" sets the
    ''' product's f_No, "项目排序" sets the customer program's f_CF_PM_No, and "计划" sets f_Plan_Include.
    ''' </summary>
    Private Sub fgPros_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgPros.AfterEdit

        If Me.fgPros.Cols(e.Col).Name = "No" Then
            Dim No As Integer = Isnull(Me.fgPros.Item(e.Row, e.Col), 0)
            Dim Program_ID As Integer = Me.fgPros.Item(e.Row, "Program_ID")
            Dim Product_ID As Integer = Me.fgPros.Item(e.Row, "Product_ID")
            ' Rows with Program_ID 100000 are not tied to one program: the value goes to every
            ' Pm_PD row of this product in the programs linked to the row's CF_ID through Cu_PM.
            If Program_ID <> 100000 Then
                Dim oPro As New t_PM_PD
                If oPro.ExistAndFill("Program_ID", Program_ID, "Product_ID", Product_ID) Then
                    oPro.f_No = No
                    oPro.Update_DirtyCols()
                End If
            Else
                Dim CF_ID As Integer = Me.fgPros.Item(e.Row, "CF_ID")
                Dim dt As DataTable = DC.GetTable("Select Pm_PD.* from Cu_PM Inner Join Pm_PD On CU_Pm.Program_ID=Pm_PD.Program_ID Where Cu_Pm.CF_ID=" & CF_ID & " And Product_ID=" & Product_ID, True)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim oPro As New t_PM_PD(dt.Rows(i))
                    oPro.f_No = No
                    oPro.Update_DirtyCols()
                Next
            End If

            ' Reloads the grid so the new order shows; plan flag edits below do not trigger a
            ' reload.
            LoadMyPros()
        End If

        If Me.fgPros.Cols(e.Col).Name = "项目排序" Then
            Dim No As Integer = Isnull(Me.fgPros.Item(e.Row, e.Col), 0)
            Dim Program_ID As Integer = Me.fgPros.Item(e.Row, "Program_ID")
            Dim CF_ID As Integer = Me.fgPros.Item(e.Row, "CF_ID")
            ' For Program_ID 100000 no Cu_PM row is updated, and only the reload runs.
            If Program_ID <> 100000 Then
                Dim oPro As New t_Cu_PM
                If oPro.ExistAndFill("Program_ID", Program_ID, "CF_ID", CF_ID) Then
                    oPro.f_CF_PM_No = No
                    oPro.Update_DirtyCols()
                End If
            End If

            LoadMyPros()
        End If

        If Me.fgPros.Cols(e.Col).Name = "计划" Then
            ' An empty checkbox cell counts as not included.
            Dim Include As Boolean = Isnull(Me.fgPros.Item(e.Row, e.Col), False)
            Dim Program_ID As Integer = Me.fgPros.Item(e.Row, "Program_ID")
            Dim Product_ID As Integer = Me.fgPros.Item(e.Row, "Product_ID")
            If Program_ID <> 100000 Then
                Dim oPro As New t_PM_PD
                If oPro.ExistAndFill("Program_ID", Program_ID, "Product_ID", Product_ID) Then
                    oPro.f_Plan_Include = Include
                    oPro.Update_DirtyCols()
                End If
            Else
                Dim CF_ID As Integer = Me.fgPros.Item(e.Row, "CF_ID")
                Dim dt As DataTable = DC.GetTable("Select Pm_PD.* from Cu_PM Inner Join Pm_PD On CU_Pm.Program_ID=Pm_PD.Program_ID Where Cu_Pm.CF_ID=" & CF_ID & " And Product_ID=" & Product_ID, True)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim oPro As New t_PM_PD(dt.Rows(i))
                    oPro.f_Plan_Include = Include
                    oPro.Update_DirtyCols()
                Next
            End If
        End If

    End Sub

    Private Sub fgPros_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgPros.BeforeEdit

    End Sub

    Private Sub dpReport_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dpReport.ValueChanged

    End Sub

    ''' <summary>
    ''' Shows the three-column group of each delivery column (numeric UserData, row 1 reading "发货")
    ''' when the current row has a nonzero value there, and hides it when the value is 0 or empty.
    ''' </summary>
    Private Sub tsmCurrentRow_ShowData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCurrentRow_ShowData.Click
        If Me.fgOnWay.DataSource Is Nothing OrElse Not Me.fgOnWay.Cols.Contains("PS_ID") Then Exit Sub

        For i As Integer = 0 To Me.fgOnWay.Cols.Count - 1
            Dim oCol As C1.Win.C1FlexGrid.Column = Me.fgOnWay.Cols(i)
            If IsNumeric(oCol.UserData) = False Then Continue For
            If Me.fgOnWay.Item(1, oCol.Index) <> "发货" Then Continue For

            If Isnull(Me.fgOnWay.Item(Me.fgOnWay.Row, oCol.Index), 0) = 0 Then
                Me.fgOnWay.Cols(oCol.Index).Visible = False
                ' The columns at +1 and +2 belong to the same delivery and follow its visibility.
                Me.fgOnWay.Cols(oCol.Index + 1).Visible = False
                Me.fgOnWay.Cols(oCol.Index + 2).Visible = False
            Else
                Me.fgOnWay.Cols(oCol.Index).Visible = True
                Me.fgOnWay.Cols(oCol.Index + 1).Visible = True
                Me.fgOnWay.Cols(oCol.Index + 2).Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides the groups whose delivery, read from the column UserData as Account_Delivery_ID, is
    ''' marked f_Done and shows the rest. Groups with an ID of 0 or less are left as they are.
    ''' </summary>
    Private Sub tsmHide_Done_Delivery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmHide_Done_Delivery.Click
        If Me.fgOnWay.DataSource Is Nothing Then Exit Sub

        For i As Integer = 0 To Me.fgOnWay.Cols.Count - 1
            Dim oCol As C1.Win.C1FlexGrid.Column = Me.fgOnWay.Cols(i)
            If IsNumeric(oCol.UserData) = False Then Continue For
            If Me.fgOnWay.Item(1, oCol.Index) <> "发货" Then Continue For
            Dim Account_Delivery_ID As Integer = oCol.UserData
            If Account_Delivery_ID <= 0 Then Continue For
            Dim oDelivery As New t_Account_Delivery(Account_Delivery_ID)
            If oDelivery.f_Done Then
                Me.fgOnWay.Cols(oCol.Index).Visible = False
                Me.fgOnWay.Cols(oCol.Index + 1).Visible = False
                Me.fgOnWay.Cols(oCol.Index + 2).Visible = False
            Else
                Me.fgOnWay.Cols(oCol.Index).Visible = True
                Me.fgOnWay.Cols(oCol.Index + 1).Visible = True
                Me.fgOnWay.Cols(oCol.Index + 2).Visible = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes every delivery column group visible again, undoing either of the two filters above.
    ''' </summary>
    Private Sub tsmShowAllHidenCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmShowAllHidenCols.Click
        If Me.fgOnWay.DataSource Is Nothing OrElse Not Me.fgOnWay.Cols.Contains("PS_ID") Then Exit Sub

        For i As Integer = 0 To Me.fgOnWay.Cols.Count - 1
            Dim oCol As C1.Win.C1FlexGrid.Column = Me.fgOnWay.Cols(i)
            If IsNumeric(oCol.UserData) = False Then Continue For
            If Me.fgOnWay.Item(1, oCol.Index) <> "发货" Then Continue For
            Me.fgOnWay.Cols(oCol.Index).Visible = True
            Me.fgOnWay.Cols(oCol.Index + 1).Visible = True
            Me.fgOnWay.Cols(oCol.Index + 2).Visible = True
        Next
    End Sub

End Class

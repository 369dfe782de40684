''' <summary>
''' Drop-down editor for choosing per-lot out quantities for one data row. Ini_Editor keeps the
''' sheet, row and shared row-to-lots dictionary, then binds the grid to a copy of that row's lot
''' table. Opening the drop-down records the owner control's current value. OK stores the edited
''' table back in the dictionary under the same row and sets the owner value from the book's summary
''' string; Cancel just closes. Ini_Editor must run before OK, which relies on the fields it sets.
''' </summary>
Public Class ucSelectLots
    Public Property OriginalValue As String
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private OwnerFormer_dicDrDataTable As Dictionary(Of DataRow, DataTable)
    Private Owner_Dr As DataRow
    Private Owner_Sheet As ERP.Ac_Sheet
    Public Sub Ini_Editor(ByVal Sheet As ERP.Ac_Sheet, _
                          ByVal CF_ID As Long, _
                          ByVal PS_ID As Long, _
                          ByVal IniOutQty As Decimal, _
                          ByVal Dr As DataRow, _
                          ByVal dicDrDataTable As Dictionary(Of DataRow, DataTable))
        Try
            Me.fgLots.DataSource = Nothing
            Me.Owner_Sheet = Sheet
            Me.Owner_Dr = Dr
            Me.OwnerFormer_dicDrDataTable = dicDrDataTable
            Dim Book As ERP.Ac_Book = Sheet.Ac_Book
            ' When the row has no lot table, the grid stays unbound.
            If dicDrDataTable.ContainsKey(Dr) = False Then
                Exit Sub
            End If
            ' A copy, so grid edits reach the dictionary only when OK replaces the entry; Cancel
            ' discards them.
            Dim dtLots As DataTable = dicDrDataTable.Item(Dr).Copy

            Me.fgLots.DataSource = dtLots
            C1_Common.CCommon.cfg_ReadOnly_Columns(Me.fgLots, "LotID,批次号,入库日期,库存数量,状态,说明,LotStatus_ID", False)
            C1_Common.CCommon.cfg_Hide_Columns(Me.fgLots, "LotID,LotStatus_ID", False)
            ' Width ends at the right edge of the out-quantity column, plus 6.
            Me.Width = Me.fgLots.Cols("批次出库数").Right + 6
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '记录原值，可能需要还原
    Private Sub ucSelectLots_Open(sender As Object, e As EventArgs) Handles Me.Open
        ' A null owner value is stored as an empty string.
        Me.OriginalValue = DataControl.DC.Isnull(Me.OwnerControl.Value, "")
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        CloseDropDown()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim dt As DataTable = Me.fgLots.DataSource
        '写入回去
        Me.OwnerFormer_dicDrDataTable.Item(Owner_Dr) = dt

        Dim SO_CODE As String = Owner_Sheet.Ac_Book.dtGet_SO_Inv_String(dt)
        Me.OwnerControl.Value = SO_CODE
        CloseDropDown()
    End Sub

    Private Sub btnLotOut_Click(sender As Object, e As EventArgs) Handles btnLotOut.Click
        '在行中间可以
        If Me.fgLots.Row > 0 Then
            Try
                Me.fgLots.Item(Me.fgLots.Row, "批次出库数") = Me.fgLots.Item(Me.fgLots.Row, "库存数量")
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub btnAllLotOut_Click(sender As Object, e As EventArgs) Handles btnAllLotOut.Click
        ' Starts at 1 to skip the header; an error on one row is swallowed so later rows are still
        ' filled.
        For i As Integer = 1 To Me.fgLots.Rows.Count - 1
            Try
                Me.fgLots.Item(i, "批次出库数") = Me.fgLots.Item(i, "库存数量")
            Catch ex As Exception

            End Try
        Next

    End Sub


End Class

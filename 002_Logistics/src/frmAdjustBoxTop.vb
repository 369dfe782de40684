' A form for one supplier-manufacturer top box that shows its top, middle and basic box rows and
' their in/out log rows in six grids, each filtered by SMT_ID. Its buttons either hand an outbound
' adjustment to the Part_Box_Definition object or undo outbound movement. Undoing deletes the
' outbound log rows at each level and refills that level's boxes. The handlers rely on _B and
' _SMT, which only the two-argument constructor sets.
Imports DataControl
Imports ERP
Public Class frmAdjustBoxTop
    ''' <summary>
    ''' Set only by the two-argument constructor, so with the parameterless one it stays Nothing
    ''' when a button is clicked.
    ''' </summary>
    Dim _SMT As t_Supplier_Manu_Top_Box
    Dim _B As Bu
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal B As Bu, ByVal SMT As t_Supplier_Manu_Top_Box)
        InitializeComponent()
        _B = B : _SMT = SMT
        ' Supplies the table names, so the same form can work on whichever tables this business
        ' object points to.
        Dim m = B.Part_Box_Definition
        Dim SQL = "Select * From [" & m.f_Bu_Part_Box_Top & "] As T Where SMT_ID=" & SMT.IDValue
        fgTop.DataSource = DC.GetTable(SQL, True)
        SQL = "Select * From [" & m.f_Bu_Part_Box_Top_IO & "] As T Where SMT_ID=" & SMT.IDValue
        fgTopIO.DataSource = DC.GetTable(SQL, True)
        SQL = "Select * From [" & m.f_Bu_Part_Box_Middle & "] As T Where SMT_ID=" & SMT.IDValue
        fgMiddle.DataSource = DC.GetTable(SQL, True)
        SQL = "Select * From [" & m.f_Bu_Part_Box_Middle_IO & "] As T Where SMT_ID=" & SMT.IDValue
        fgMiddleIO.DataSource = DC.GetTable(SQL, True)
        SQL = "Select * From [" & m.f_Bu_Part_Box_Basic & "] As T Where SMT_ID=" & SMT.IDValue
        fgBasic.DataSource = DC.GetTable(SQL, True)
        SQL = "Select * From [" & m.f_Bu_Part_Box_Basic_IO & "] As T Where SMT_ID=" & SMT.IDValue
        fgBasicIO.DataSource = DC.GetTable(SQL, True)
    End Sub

    Private Sub rbAllOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAllOut.Click
        ' Passes the box with no quantity, in contrast to the partial handler, which adds a
        ' decimal amount.
        _B.Part_Box_Definition.Box_AdjustOut(_SMT)
    End Sub

    Private Sub rbPartOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPartOut.Click
        Dim m = _B.Part_Box_Definition
        Dim S = InputBox("输入出库数")
        ' Input that is not numeric is ignored and no adjustment is made.
        If IsNumeric(S) Then
            m.Box_AdjustOut(_SMT, CDec(S))
        End If
    End Sub

    Private Sub rbDeleteOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDeleteOut.Click
        Dim m = _B.Part_Box_Definition
        ' Ac_IO*Qty<0 picks outbound rows whose sign and quantity disagree. For example, Ac_IO=-1
        ' and Qty=5 gives -5, so the row is deleted, while Ac_IO=1 and Qty=5 gives 5, so the row
        ' is kept.
        Dim dt As DataTable = DC.GetTable("Select * From " & m.f_Bu_Part_Box_Top_IO & " Where SMT_ID=" & _SMT.IDValue & " And Ac_IO*Qty<0 ", True)
        Dim oRow As DataRow
        For i = 0 To dt.Rows.Count - 1
            Dim Bu_Part_Box_Top_IO As New t_Bu_Part_Box_Top_IO(m.f_Bu_Part_Box_Top_IO, dt.Rows(i))
            ' Repeats the SQL sign test on the loaded row object before deleting it.
            If (Bu_Part_Box_Top_IO.f_Ac_IO * Bu_Part_Box_Top_IO.f_Qty < 0) Then
                Bu_Part_Box_Top_IO.Delete()
            End If
        Next i
        'reset top box
        oRow = DC.GetRow("Select * From " & m.f_Bu_Part_Box_Top & " Where SMT_ID=" & _SMT.IDValue, Nothing)
        ' Only one top-box row is read per SMT_ID, whereas the middle and basic levels loop over
        ' every row.
        Dim Bu_Part_Box_Top As New t_Bu_Part_Box_Top(m.f_Bu_Part_Box_Top, oRow)
        ' Refilling to Box_Qty and clearing Empty puts the box back to its state before any
        ' outbound movement, to match the deleted log rows.
        Bu_Part_Box_Top.f_Left_Qty = Bu_Part_Box_Top.f_Box_Qty
        Bu_Part_Box_Top.f_Empty = False
        Bu_Part_Box_Top.Update()

        '=============================
        dt = DC.GetTable("Select * From " & m.f_Bu_Part_Box_Middle_IO & " Where SMT_ID=" & _SMT.IDValue & " And Ac_IO*Qty<0 ", True)
        For i = 0 To dt.Rows.Count - 1
            Dim B_Middle_I_O As New t_Bu_Part_Box_Middle_IO(m.f_Bu_Part_Box_Middle_IO, dt.Rows(i))
            If (B_Middle_I_O.f_Ac_IO * B_Middle_I_O.f_Qty < 0) Then
                B_Middle_I_O.Delete()
            End If
        Next i
        'reset middle box
        dt = DC.GetTable("Select * From " & m.f_Bu_Part_Box_Middle & " Where SMT_ID=" & _SMT.IDValue, True)
        ' Runs after that level's outbound logs are deleted, so the box state and its log are
        ' restored together.
        For i = 0 To dt.Rows.Count - 1
            Dim Bu_Part_Box_Middle As New t_Bu_Part_Box_Middle(m.f_Bu_Part_Box_Middle, dt.Rows(i))
            Bu_Part_Box_Middle.f_Left_Qty = Bu_Part_Box_Middle.f_Box_Qty
            Bu_Part_Box_Middle.f_Empty = False
            Bu_Part_Box_Middle.Update()
        Next i

        '=============================
        dt = DC.GetTable("Select * From " & m.f_Bu_Part_Box_Basic_IO & " Where SMT_ID=" & _SMT.IDValue & " And Ac_IO*Qty<0 ", True)
        For i = 0 To dt.Rows.Count - 1
            Dim B_Basic_I_O As New t_Bu_Part_Box_Basic_IO(m.f_Bu_Part_Box_Basic_IO, dt.Rows(i))
            If (B_Basic_I_O.f_Ac_IO * B_Basic_I_O.f_Qty < 0) Then
                B_Basic_I_O.Delete()
            End If
        Next i


        'reset Basic box
        dt = DC.GetTable("Select * From " & m.f_Bu_Part_Box_Basic & " Where SMT_ID=" & _SMT.IDValue, True)
        For i = 0 To dt.Rows.Count - 1
            Dim Bu_Part_Box_Basic As New t_Bu_Part_Box_Basic(m.f_Bu_Part_Box_Basic, dt.Rows(i))
            Bu_Part_Box_Basic.f_Left_Qty = Bu_Part_Box_Basic.f_Box_Qty
            Bu_Part_Box_Basic.f_Empty = False
            Bu_Part_Box_Basic.Update()
        Next i
    End Sub

End Class

''' <summary>
''' Fills a grid with the table that iBook returns, lets the user tick rows in the 选择 column, and on
''' OK counts the ticked rows. The three-argument constructor stores its arguments before loading,
''' since the load reads iBook. Only 选择 stays editable, and the two buttons set or clear it over the
''' highlighted rows.
''' </summary>
Public Class frmSOImport
    Dim Wa As ERP.WareHouse
    Dim iBook As ERP.Ac_Book
    Dim iBookSale As ERP.Ac_Book

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Public Sub New(ByVal xWa As ERP.WareHouse, ByVal xBook As ERP.Ac_Book, ByVal xBookSale As ERP.Ac_Book)
        Me.New()
        Me.Wa = xWa
        Me.iBook = xBook
        Me.iBookSale = xBookSale
        ' This runs after the fields are assigned, because loading earlier would query a book that
        ' is still Nothing.
        Load_Rec_Not_Imported_Yet()

    End Sub
    Private Sub Load_Rec_Not_Imported_Yet()
        Dim dt As DataTable = iBook.DB_Get_SO_Warehouse_Not_Imported_Sale()
        fg.DataSource = dt
        FormatAc(fg)
    End Sub
    Private Sub FormatAc(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        C1_Common.CCommon.cfg_Hide_Columns(fg, "Ac_ID,Ac_IO,Product_ID,Ac_Title_ID,Ac_Entity,Item_ID,IV_ID,LotID,Op_Date,SID,单位,批次,单据号", False)
        C1_Common.CCommon.cfg_AutoSize_Columns(fg, "日期,出/入库,Product_ID,PS_ID,版本,科目,状态", 0)

        Dim i As Integer
        ' The loop starts at 1, so column 0 is left as it is while every later column is locked.
        For i = 1 To fg.Cols.Count - 1
            fg.Cols(i).AllowEditing = False
        Next
        fg.Cols("选择").AllowEditing = True

    End Sub
    Private Sub btnSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelected.Click
        Dim i As Integer
        ' The loop covers the whole highlighted block, so selecting rows 3 to 5 ticks three rows.
        For i = fg.Selection.TopRow To fg.Selection.BottomRow
            fg(i, "选择") = True
        Next

    End Sub

    Private Sub btnSelectedNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectedNot.Click
        Dim i As Integer
        For i = fg.Selection.TopRow To fg.Selection.BottomRow
            fg(i, "选择") = False
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A count of zero ends the handler with a message.
        Dim n As Integer = CType(fg.DataSource, DataTable).Select("选择=1").Length
        If n = 0 Then
            MsgBox("没有选择任何数据要导入。")
            Exit Sub
        End If


    End Sub
End Class

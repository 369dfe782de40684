' A user control that builds the material issue list for one production plan work-centre record
' (MW). Ini loads the header fields, the saved issue rows and the BOM grids once. After that, each
' barcode scanned into txtBox is decoded and, if it passes its checks, added to the issue grid's
' DataTable as a new unaccepted row. Four label kinds are handled: lot-item package, middle box,
' top box and old stock card. Each path checks BOM membership, repeats already in the grid and
' first-in-first-out by lot date, then raises NewIssue and recolours the BOM item grid through
' Show_Compare.
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports DataControl
Imports C1_Common.CCommon

Public Class ucMPIWC_Iss

    ''' <summary>
    ''' Raised once for each row added to the issue table by a scan, right after Rows.Add, so the
    ''' handler receives a row that is already in dtISS and has no MIS_ID or MI_ID yet.
    ''' </summary>
    Event NewIssue(ByVal sender As Object, ByVal drIss As DataRow)

    ''' <summary>
    ''' The plan record the control works on; every loader and scan handler reads it, so it must be
    ''' set before Ini.
    ''' </summary>
    Private _MW As ERP.t_MPI_WC
    ''' <summary>
    ''' Setting MW after a successful Ini does not reload the grids, because Ini_Done stays True.
    ''' </summary>
    Public Property MW() As ERP.t_MPI_WC
        Get
            Return _MW
        End Get
        Set(ByVal value As ERP.t_MPI_WC)
            _MW = value
        End Set
    End Property

    ''' <summary>
    ''' Gives the shared grid helpers (cfg_Locate_Row, Get_Current_Row) the issue grid.
    ''' </summary>
    Function theFG() As C1.Win.C1FlexGrid.C1FlexGrid
        Return fgIss
    End Function

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Makes Ini load only on its first call with MW set; a call with MW empty clears the fields
    ''' but leaves this flag unchanged.
    ''' </summary>
    Private Ini_Done As Boolean = False

    Public Sub Ini()
        If _MW Is Nothing Then
            ClearAll()
            Exit Sub
        End If

        If Ini_Done = False Then
            ' The order matters only at the end: Show_Compare, which scans use, reads both fgIss
            ' and fgBOM, so both must have a data source before scanning starts.
            Load_MW()
            Load_Iss()
            Load_BOM()

            Ini_Done = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the header text boxes and the issue grid, including its merged ranges; the BOM grids
    ''' are left as they are.
    ''' </summary>
    Private Sub ClearAll()
        txtDate.Text = ""
        txtMPI_Qty.Text = ""
        txtProduct.Text = ""
        txtShift.Text = ""
        txtWC.Text = ""
        fgIss.Clear()
        fgIss.MergedRanges.Clear()
    End Sub

    Sub txtBox_Focus()
        txtBox.Focus()
    End Sub

    ''' <summary>
    ''' Copies the plan's date, shift, work centre, product and planned quantity into the read-only
    ''' header boxes.
    ''' </summary>
    Private Sub Load_MW()
        cspMPIWC.Text = "生产计划 #" & _MW.IDValue
        txtDate.Text = _MW.f_MPI_Date.ToShortDateString
        txtShift.Text = _MW.objPShift_ID.f_Shift_Name
        txtWC.Text = _MW.objWC_ID.f_WC_Name
        txtProduct.Text = _MW.Product_Name()
        txtMPI_Qty.Text = _MW.f_MPI_Quantity
    End Sub

    ''' <summary>
    ''' Rows of the issue table that were still unaccepted (签收=0) when Load_Iss ran; rows added
    ''' later by scans are not put in this list.
    ''' </summary>
    Private Pending_Iss As New List(Of DataRow)

    Public Function Get_Pending_Iss() As List(Of DataRow)
        Return Pending_Iss
    End Function

    Private Sub Load_Iss()
        If _MW Is Nothing Then
            Exit Sub
        End If

        ' MaxInv is a constant 0 column here, so loaded rows carry no stock limit, while scanned
        ' rows set it to the package or lot stock.
        Dim dt As DataTable = DC.GetTable("Select MIS_ID,MI_ID,MPIWC_ID,SMT_ID,SMM_ID,SMLI_ID, P_WC.WC_ID," & _
                                          "  Issuer_name As 投料员, ISS_Moment As 投料时刻, mi.IV_ID,WC_Name As 生产线, Box_Name As 包装形式," & _
                                          " Item.Item_ID, Item.Item_Name As 名称, Item.Item_DrawNo As 图号, Item_Version.Item_Version As 版本, " & _
                                          " mi.LotID, mi.LotNo As 批次, MI.No, Qty As 数量, Convert(decimal(18,4),0) As MaxInv, Unit As 单位, " & _
                                          "  Accepted As 签收, Accepted_Moment As 签收时间, Ist_ID,Sub_Ist_ID " & _
                                          " From MPIWC_Iss As MI " & DC.Join("MI", "Item", "Item_ID") & DC.Join("MI", "Item_Version", "IV_ID") & _
                                          DC.Join("MI", "P_WC", "WC_ID") & _
                                          " Where MI.MPIWC_ID=" & _MW.IDValue & _
                                          " Order By MI_ID ", True)

        fgIss.DataSource = dt

        Call cfg_Hide_Columns(fgIss, "WC_ID,MIS_ID,MI_ID,Item_ID,SMT_ID,SMM_ID,SMLI_ID,MPIWC_ID,生产线,IV_ID,LotID,Ist_ID,Sub_Ist_ID,MaxInv", False)
        cfg_Format_Columns(fgIss, "投料时刻,签收时间", "HH:mm")
        ' Sheet-level columns merge over equal MIS_ID. Item columns merge only when both MIS_ID
        ' and Item_ID match, so the same item on two sheets stays in separate cells.
        fgIss.AllowMerging = AllowMergingEnum.Custom
        fgIss.MergedRanges.Clear()
        MergeCol(fgIss, 1, "MIS_ID", "投料员")
        MergeCol(fgIss, 1, "MIS_ID", "投料时刻")
        MergeCol(fgIss, 1, "MIS_ID", "签收")
        MergeCol(fgIss, 1, "MIS_ID", "签收时间")

        Dim MergeCols As New List(Of String)(New String() {"MIS_ID", "Item_ID"})
        MergeCol_ByManyCols(fgIss, 1, MergeCols, "名称")
        MergeCol_ByManyCols(fgIss, 1, MergeCols, "图号")
        MergeCol_ByManyCols(fgIss, 1, MergeCols, "版本")

        cfg_AutoSize_Columns(fgIss, "投料员,投料时刻,Item_ID,版本,No,数量,单位,签收", 0)
        cfg_Format_Columns(fgIss, "数量", "###,###,###,###,###,##0.##########")

        Dim ii() As DataRow
        ' Collects the unaccepted rows for Get_Pending_Iss; with none found, the list stays as it
        ' was.
        ii = dt.Select("签收=0")
        If ii.Count > 0 Then
            For K As Integer = 0 To ii.Count - 1
                Pending_Iss.Add(ii(K))
            Next
        End If

        Mark_No(fgIss)
    End Sub

    ''' <summary>
    ''' Writes a running number into column 0 of every data row, and is called again after each add
    ''' or remove. With one fixed row, K=1 gives 1+1-1=1 and K=2 gives 2.
    ''' </summary>
    Sub Mark_No(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        For K As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            fg(K, 0) = (fg.Rows.Fixed + K - 1)
        Next
    End Sub

    ''' <summary>
    ''' Sums the issued quantity of the item over all issue rows, accepted or not, and compares it
    ''' with the largest 需求数 among its BOM rows. With a need of 100: 0 gives Red, 50 gives Yellow,
    ''' 110 gives Green (below 120), and 120 or more gives Blue.
    ''' </summary>
    Sub Show_Compare(ByVal Item_ID As Integer)
        Dim dtIssue As DataTable = fgIss.DataSource
        Dim dtBom As DataTable = fgBOM.DataSource
        Dim ISS_Qty As Decimal = DC.Isnull(dtIssue.Compute("Sum(数量)", "Item_ID=" & Item_ID), 0)
        Dim Need_Qty As Decimal = DC.Isnull(dtBom.Compute("Max(需求数)", "Item_ID=" & Item_ID), 0)

        ' The colour goes on the item's row in fgBomItems; an item not listed there is skipped
        ' without a message.
        Dim R As Row = cfg_Get_Row(fgBomItems, "Item_ID", Item_ID)
        If R IsNot Nothing Then
            If ISS_Qty = 0 Then
                R.Style = fgBomItems.Styles.Item("Red")
            ElseIf ISS_Qty < Need_Qty Then
                R.Style = fgBomItems.Styles.Item("Yellow")
            ElseIf ISS_Qty < Need_Qty * 1.2 Then
                R.Style = fgBomItems.Styles.Item("Green")
            Else
                R.Style = fgBomItems.Styles.Item("Blue")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The issue grid's bound DataTable. Scan handlers add rows to it directly, and it is the table
    ''' searched for repeats and for pending quantities.
    ''' </summary>
    Public Property dtISS() As DataTable
        Get
            Return fgIss.DataSource
        End Get
        Set(ByVal value As DataTable)
            fgIss.DataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Fills fgBOM from MW.Get_BOM_Iss, merging per-item columns over equal Item_ID, and then fills
    ''' fgBomItems, the grid that Show_Compare colours.
    ''' </summary>
    Private Sub Load_BOM()
        Dim dt As DataTable = MW.Get_BOM_Iss
        fgBOM.DataSource = dt

        Call cfg_Hide_Columns(fgBOM, "ab_id,iv_id,mi_id", False)
        cfg_AutoSize_Columns(fgBOM, "No,Item_ID,单机用量,版本,需求数,已投数,件数,投料时刻,投料员,数量", 0)
        cfg_Format_Columns(fgBOM, "投料时刻", "HH:mm")
        cfg_Format_Columns(fgBOM, "需求数,已投数,数量", "###,###,###,###,###,##0.####")

        fgBOM.AllowMerging = AllowMergingEnum.Custom
        fgBOM.MergedRanges.Clear()
        MergeCol(fgBOM, 1, "Item_ID", "No")
        MergeCol(fgBOM, 1, "Item_ID")
        MergeCol(fgBOM, 1, "Item_ID", "名称")
        MergeCol(fgBOM, 1, "Item_ID", "图号")
        MergeCol(fgBOM, 1, "Item_ID", "版本")
        MergeCol(fgBOM, 1, "Item_ID", "单机用量")
        MergeCol(fgBOM, 1, "Item_ID", "需求数")
        MergeCol(fgBOM, 1, "Item_ID", "库存")
        MergeCol(fgBOM, 1, "Item_ID", "已投数")

        cfg_Set_Width(fgBOM, "库存", 240)

        ' Rows are auto-sized after the 库存 column is fixed at 240 wide, so long stock text wraps
        ' into taller rows.
        fgBOM.AutoSizeRows()

        Mark_No(fgBOM)

        Dim dt1 As DataTable = MW.Get_BOM_Iss_Items
        fgBomItems.DataSource = dt1

        Call cfg_Hide_Columns(fgBomItems, "No,Item_ID", False)

    End Sub

    ''' <summary>
    ''' when scanner deposited a value in, the system will call this event
    ''' </summary>
    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            ' when a complete code is received, system will call a barcode read sub for specific action
            Dim X As String = txtBox.Text.Trim
            ' The box is emptied after processing whatever the result, ready for the next scan.
            Call Process_Input_Load(X)
            txtBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Each decoder that recognises the text runs its own handler, in the order package, middle
    ''' box, top box, old stock card. Text that none of them recognises is ignored without a
    ''' message.
    ''' </summary>
    Private Sub Process_Input_Load(ByVal X As String)
        Dim Li As ERP.t_Supplier_Manu_Lot_Item = ERP.ShbBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        Dim Lm As ERP.t_Supplier_Manu_Middle_Box = ERP.ShbBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        Dim Lt As ERP.t_Supplier_Manu_Top_Box = ERP.ShbBarcode.DeCode_Supplier_Manu_Top_Box(X)
        Dim V As ERP.t_Account_Storage_Part2_Inv = ERP.ShbBarcode.Decode_Old_Inv_VC(X)

        If Li Is Nothing And Lm Is Nothing And Lt Is Nothing And V Is Nothing Then Exit Sub
        If Li IsNot Nothing Then Call Process_Mi_Load(Li)
        If Lm IsNot Nothing Then Call Process_MM_Load(Lm)
        If Lt IsNot Nothing Then Call Process_MT_Load(Lt)
        If V IsNot Nothing Then Call Process_OldInv_Load(V)
    End Sub

    ''' <summary>
    ''' Fills the plan, work-centre, item, version, issuer and time columns and marks the row
    ''' unaccepted. MIS_ID and MI_ID are left unset, which Remove_Current_Row reads as 0, meaning
    ''' not saved yet.
    ''' </summary>
    Private Sub Fill_New_Iss_Common(ByVal dr As DataRow, ByVal Item As ERP.t_Item, ByVal IV As ERP.t_Item_Version)
        dr("MPIWC_ID") = MW.IDValue
        dr("WC_ID") = MW.objWC_ID.IDValue
        dr("生产线") = MW.objWC_ID.f_WC_Name

        dr("Item_ID") = Item.IDValue
        dr("IV_ID") = IV.IDValue
        dr("图号") = Item.f_Item_DrawNo
        dr("名称") = Item.f_Item_Name
        dr("版本") = IV.f_Item_Version
        dr("单位") = Item.f_Item_Unit

        dr("投料员") = ERP.ERP_SHB.theRole.HR_Name
        dr("投料时刻") = DC.Get_Db_Now_ByLocal()
        dr("签收") = False
    End Sub

    Private Sub Process_Mi_Load(ByVal Li As ERP.t_Supplier_Manu_Lot_Item)
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Scan_NG), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Check_Iss_Item(Li.objItem_ID) = False Then Exit Sub

        Dim dtIssue As DataTable = dtISS
        ' A repeat of the same package counts only among unaccepted rows, and the grid jumps to
        ' the existing row; any error while locating it is ignored.
        If dtIssue.Select("SMLI_ID=" & Li.f_SMLI_ID & " And 签收=0").Length > 0 Then
            Try : Call cfg_Locate_Row(theFG(), "SMLI_ID", Li.f_SMLI_ID) : Catch : : End Try
            Exit Sub
        End If

        Dim BPDB As ERP.t_Bu_Part_Box_Basic = ERP.ERP_SHB.theBu.Part_Box_Definition.Get_Box_Inv_Info(Li)
        If BPDB Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub
        End If

        If BPDB.f_Freezed = True Then
            MsgBox("此包装封存中，不可出库。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub
        End If

        If Check_FIFO(Li.f_IV_ID, Li.f_LotID) = False Then
            Exit Sub
        End If

        ' With no quantity left in the scanned package, one row is added for each package returned
        ' by Get_Inv_From_Other, given the current issue table. Each row takes its quantity from
        ' the package's Tag and its MaxInv from that package's left quantity.
        If BPDB.f_Left_Qty = 0 Then
            Dim L As List(Of ERP.t_Bu_Part_Box_Basic) = BPDB.Get_Inv_From_Other(dtISS)
            For K As Integer = 0 To L.Count - 1
                Dim dr0 As DataRow = dtIssue.NewRow

                Fill_New_Iss_Common(dr0, Li.objItem_ID, Li.objIV_ID)
                Dim T As ERP.t_Bu_Part_Box_Basic = L(K)

                dr0("包装形式") = T.f_Box_Name
                dr0("SMT_ID") = 0
                dr0("SMM_ID") = 0
                dr0("SMLI_ID") = T.f_SMLI_ID

                dr0("LotID") = T.f_LotID
                dr0("批次") = T.f_ManuLot

                dr0("No") = T.f_No
                dr0("数量") = DC.FormatDot4(T.Tag)
                dr0("Ist_ID") = T.f_Ist_ID
                dr0("Sub_Ist_ID") = T.f_Sub_Ist_ID
                dr0("MaxInv") = T.f_Left_Qty

                dtIssue.Rows.Add(dr0)
                RaiseEvent NewIssue(Me, dr0)
            Next
        Else
            ' Otherwise a single row issues the package's whole left quantity, which also becomes
            ' its MaxInv.
            Dim dr As DataRow = dtIssue.NewRow

            Fill_New_Iss_Common(dr, Li.objItem_ID, Li.objIV_ID)

            dr("包装形式") = Li.f_Box_Name
            dr("SMT_ID") = 0
            dr("SMM_ID") = 0
            dr("SMLI_ID") = Li.f_SMLI_ID

            dr("LotID") = Li.f_LotID
            dr("批次") = Li.f_ManuLot

            dr("No") = Li.f_No
            dr("数量") = DC.FormatDot4(BPDB.f_Left_Qty)
            dr("Ist_ID") = BPDB.f_Ist_ID
            dr("Sub_Ist_ID") = BPDB.f_Sub_Ist_ID
            dr("MaxInv") = BPDB.f_Left_Qty

            dtIssue.Rows.Add(dr)
            RaiseEvent NewIssue(Me, dr)
        End If

        Mark_No(fgIss)
        Show_Compare(Li.f_Item_ID)
    End Sub

    ''' <summary>
    ''' Only items of type 生产物料 must appear in the plan's BOM; items of any other type pass without
    ''' a check.
    ''' </summary>
    Private Function Check_Iss_Item(ByVal Item As ERP.t_Item) As Boolean
        If Item.f_Item_Type_ID = Item_Type.生产物料 Then
            If MW.Check_Bom_Have_Item(Item) = False Then
                MsgBox("当前产品的投料单不含所选择的产品。", MsgBoxStyle.Critical, "选择投料")
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Blocks the scan when the scanned lot's date is later than the 入库日期 of the first stock lot
    ''' that still has quantity not already pending in the grid. Example: the first free lot was
    ''' stored on the 3rd and the scanned lot is dated the 5th, so a message names the earlier lot
    ''' and False is returned.
    ''' </summary>
    Private Function Check_FIFO(ByVal IV_ID As Integer, ByVal LotID As Long) As Boolean
        Dim Lots As DataTable = MW.GetBu.Storage_Part2_Definition.dtGet_Inv_Good_Lot(IV_ID)
        If Lots.Rows.Count = 0 Then Return False   ' can not happen.

        Dim Lot As New ERP.t_Lot
        If Not Lot.IDExistAndFill(LotID) Then Return False   ' can not happen

        Dim dr As DataRow = Get_First_LotID_Inv(dtISS, Lots)
        ' When every stock lot is fully covered by pending rows, there is no earlier lot to prefer
        ' and the scan is allowed.
        If dr Is Nothing Then Return True

        If Lot.f_LotDate > dr("入库日期") Then
            Dim f_ManuLot As String = DC.Isnull(dr("生产批次"), "")
            Dim f_RawLotNo As String = dr("来料批次")
            Dim f_StorageDate As Date = dr("入库日期")
            Dim f_Location As String = dr("区域")

            MsgBox("存在更早的批次：生产批次：" & f_ManuLot & ", 来料批次:" & f_RawLotNo & _
                   ", 入库日期=" & f_StorageDate.ToShortDateString & ", 存储区域=" & f_Location, MsgBoxStyle.OkOnly, "先进先出")
            txtBox.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Walks dtInv in its row order and returns the first lot whose stock quantity exceeds the
    ''' unaccepted quantity already issued from it. For example, lot A holds 10 with 10 pending, so
    ''' it is skipped; lot B holds 5 with 0 pending, so B is returned. dtInv must have at least one
    ''' row, which Check_FIFO ensures.
    ''' </summary>
    Function Get_First_LotID_Inv(ByVal dtIss As DataTable, ByVal dtInv As DataTable) As DataRow
        Dim i As Integer = 0

        Dim dr As DataRow = dtInv.Rows(0)

        Dim LotID As Long = dr("LotID")     ' get the first lot info from Stock sub-system.
        Dim MaxQty As Decimal = dr("数量")
        Dim Complete As Boolean = False

        Do While Complete = False
            Dim issQty As Decimal = DC.Isnull(dtIss.Compute("Sum(数量)", "签收=0 And LotID=" & LotID), 0)

            If MaxQty > issQty Then
                Complete = True
                Exit Do
            End If

            If i >= dtInv.Rows.Count - 1 Then
                Return Nothing   ' can not happen. no pending material.
            Else
                i = i + 1
                dr = dtInv.Rows(i)
                LotID = dr("LotID")
                MaxQty = dr("数量")
            End If
        Loop

        Return dr
    End Function

    Private Sub Process_MM_Load(ByVal LM As ERP.t_Supplier_Manu_Middle_Box)
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Scan_NG), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Check_Iss_Item(LM.objItem_ID) = False Then Exit Sub

        Dim dtIssue As DataTable = dtISS
        ' Unlike the package and top-box paths, this repeat check matches any row with the same
        ' SMM_ID, accepted or not, and shows no message.
        If dtIssue.Select("SMM_ID=" & LM.f_SMM_ID).Length > 0 Then
            Exit Sub
        End If

        Dim BPDB As ERP.t_Bu_Part_Box_Middle = ERP.ERP_SHB.theBu.Part_Box_Definition.Get_Box_Inv_Info(LM)

        If BPDB Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub

        ElseIf BPDB.f_Freezed = True Then
            MsgBox("此包装封存中，不可出库。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub

        ElseIf Check_FIFO(LM.f_IV_ID, LM.f_LotID) = False Then  ' first in first out rule
            Exit Sub

        End If

        ' A middle-box row issues the box's whole left quantity, keeps only SMM_ID and zeroes the
        ' other two package IDs.
        Dim dr As DataRow = dtIssue.NewRow
        Fill_New_Iss_Common(dr, LM.objItem_ID, LM.objIV_ID)

        dr("包装形式") = LM.f_Box_Name
        dr("SMT_ID") = 0
        dr("SMM_ID") = LM.f_SMM_ID
        dr("SMLI_ID") = 0

        dr("LotID") = LM.f_LotID
        dr("批次") = LM.f_ManuLot

        dr("No") = LM.f_No
        dr("数量") = DC.FormatDot4(BPDB.f_Left_Qty)
        dr("Ist_ID") = BPDB.f_Ist_ID
        dr("Sub_Ist_ID") = BPDB.f_Sub_Ist_ID
        dr("MaxInv") = BPDB.f_Left_Qty

        dtIssue.Rows.Add(dr)
        RaiseEvent NewIssue(Me, dr)

        Mark_No(fgIss)
        Show_Compare(LM.f_Item_ID)

    End Sub

    Private Sub Process_MT_Load(ByVal LT As ERP.t_Supplier_Manu_Top_Box)
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(ERP.t_Bu_Part_Box_Definition.Get_Label_Err(ERP.t_Bu_Part_Box_Definition.Label_Err.Scan_NG), MsgBoxStyle.OkOnly, "选择包装")
            Exit Sub
        End If

        If Check_Iss_Item(LT.objItem_ID) = False Then Exit Sub

        Dim dtIssue As DataTable = dtISS
        ' A repeat top box counts only among unaccepted rows; no row is located and no message is
        ' shown.
        If dtIssue.Select("SMT_ID=" & LT.f_SMT_ID & " And 签收=0").Length > 0 Then
            Exit Sub
        End If

        Dim BPDT As ERP.t_Bu_Part_Box_Top = ERP.ERP_SHB.theBu.Part_Box_Definition.Get_Box_Inv_Info(LT)
        If BPDT Is Nothing Then
            MsgBox("此包装不在仓库库存数据中。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub

        ElseIf BPDT.f_Freezed = True Then
            MsgBox("此包装封存中，不可出库。", MsgBoxStyle.Critical, "选择包装")
            Exit Sub

        ElseIf Check_FIFO(LT.f_IV_ID, LT.f_LotID) = False Then
            Exit Sub

        End If

        ' A top-box row keeps only SMT_ID and issues the box's whole left quantity.
        Dim dr As DataRow = dtIssue.NewRow

        Fill_New_Iss_Common(dr, LT.objItem_ID, LT.objIV_ID)

        dr("包装形式") = LT.f_Box_Name
        dr("SMT_ID") = LT.f_SMT_ID
        dr("SMM_ID") = 0
        dr("SMLI_ID") = 0

        dr("LotID") = LT.f_LotID
        dr("批次") = LT.f_ManuLot

        dr("No") = LT.f_No
        dr("数量") = DC.FormatDot4(BPDT.f_Left_Qty)
        dr("Ist_ID") = BPDT.f_Ist_ID
        dr("Sub_Ist_ID") = BPDT.f_Sub_Ist_ID
        dr("MaxInv") = BPDT.f_Left_Qty

        dtIssue.Rows.Add(dr)
        RaiseEvent NewIssue(Me, dr)

        Mark_No(fgIss)
        Show_Compare(LT.f_Item_ID)

    End Sub

    Public Sub Process_OldInv_Load(ByVal V As ERP.t_Account_Storage_Part2_Inv)
        Dim IV As New ERP.t_Item_Version(V.f_IV_ID)
        Dim Item As New ERP.t_Item(IV.f_Item_ID)
        Dim Lot As New ERP.t_Lot(V.f_LotID)

        If Check_Iss_Item(Item) = False Then Exit Sub
        ' An old stock card row has all three package IDs at 0, so it is matched by version, lot
        ' and the Ist_ID / Sub_Ist_ID pair among unaccepted rows.
        If dtISS.Select("SMT_ID=0 And SMM_ID=0 And SMLI_ID=0 And IV_ID=" & IV.IDValue & " And LotID=" & Lot.IDValue & " And Ist_ID=" & V.f_IST_ID & " And Sub_Ist_ID=" & V.f_Sub_IST_ID & " And 签收=0").Length > 0 Then Exit Sub
        ' This path checks BOM membership, a pending repeat of the same card and FIFO only; no
        ' package lookup or frozen check applies to old stock cards.
        If Check_FIFO(V.f_IV_ID, V.f_LotID) = False Then Exit Sub

        Dim dtIssue As DataTable = dtISS
        Dim dr0 As DataRow = dtIssue.NewRow

        Fill_New_Iss_Common(dr0, Item, IV)

        Dim Lot_Inv As Decimal = ERP.t_Account_Storage_Part2_Inv.Get_Ist_Lot_Inv(ERP.ERP_SHB.theBu.Storage_Part2_Definition, V)
        ' Issues no more than the lot's stock in that storage place. For example, a card for 50
        ' with 30 in stock gives 30, and MaxInv keeps the 30.
        Dim Qty As Decimal = Math.Min(Lot_Inv, V.f_Qty)

        dr0("包装形式") = ""
        dr0("SMT_ID") = 0
        dr0("SMM_ID") = 0
        dr0("SMLI_ID") = 0

        dr0("LotID") = Lot.IDValue
        dr0("批次") = Lot.f_LotNo

        ' Old stock cards have no package number or box name, so No is 0 and 包装形式 is empty.
        dr0("No") = 0
        dr0("数量") = DC.FormatDot4(Qty)
        dr0("Ist_ID") = V.f_IST_ID
        dr0("Sub_Ist_ID") = V.f_Sub_IST_ID
        dr0("MaxInv") = Lot_Inv

        dtIssue.Rows.Add(dr0)
        RaiseEvent NewIssue(Me, dr0)

        Mark_No(fgIss)
        Show_Compare(IV.f_Item_ID)
    End Sub

    ''' <summary>
    ''' Removes the selected issue row, or the first data row when none is selected, and returns its
    ''' DataRow; it returns Nothing when the grid has no data rows.
    ''' </summary>
    Function Remove_Current_Row() As DataRow
        Dim R As C1.Win.C1FlexGrid.Row = Get_Current_Row(theFG)

        If R Is Nothing Then
            If theFG.Rows.Count > theFG.Rows.Fixed Then
                theFG.Row = theFG.Rows.Fixed
                R = Get_Current_Row(theFG)
                If R Is Nothing Then Return Nothing
            Else
                Return Nothing
            End If
        End If

        Dim dr As DataRow

        dr = R.DataSource.Row
        ' Item_ID is read before the row is removed so Show_Compare can recolour that item
        ' afterwards.
        Dim Item_ID As Integer = dr("Item_ID")

        Dim MIS_ID As Long = DC.Isnull(dr("MIS_ID"), 0)
        Dim MI_ID As Long = DC.Isnull(dr("MI_ID"), 0)
        ' Only rows that are already saved (both IDs greater than 0) touch the database. The
        ' item is deleted only while unaccepted; the header likewise, and only when no other row of
        ' its sheet remains in the grid.
        If MIS_ID > 0 And MI_ID > 0 Then
            Dim II_Head As New ERP.t_MPIWC_ISS_Sheet
            Dim II_Item As New ERP.t_MPIWC_ISS
            If II_Head.IDExistAndFill(MIS_ID) Then
                ' The Select still counts the row being removed, so a result of 1 means this is
                ' the sheet's last row in the grid.
                If II_Head.f_Accepted = False AndAlso dtISS.Select("MIS_ID=" & MIS_ID).Length <= 1 Then II_Head.Delete()
            End If
            If II_Item.IDExistAndFill(MI_ID) Then
                If II_Item.f_Accepted = False Then II_Item.Delete()
            End If
        End If

        ' The grid row is removed whether or not the database records were deleted, so an accepted
        ' row leaves the grid but stays saved.
        theFG.Rows.Remove(R)
        Show_Compare(Item_ID)

        Return dr
    End Function

    ''' <summary>
    ''' Handles TextChanged but does nothing; scans are handled only on Enter in the KeyPress
    ''' handler.
    ''' </summary>
    Private Sub txtBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBox.TextChanged

    End Sub

End Class

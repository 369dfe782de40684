' Shows a caller's list of pending issue rows in a grid, lets a warehouse operator scan barcodes,
' and posts issues to work centres on confirm. The constructor copies the caller's rows into a
' private table bound to fgBOX and remembers which copy belongs to which original. Package and lot
' scans only move the grid cursor, while a work-centre scan stamps 签收时间 on matching rows.
' btnOK_Click posts only stamped rows that are not yet signed, writes results back to the original
' rows and shows a summary dialog that decides whether this form returns OK.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl

Public Class frmPartScanOut
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

#Region "装载时刻的操作"
    ''' <summary>
    ''' 列表中才有资格出库
    ''' </summary>
    ''' <remarks></remarks>
    Private IssList As List(Of DataRow)
    ''' <summary>
    ''' Key is the copied row bound to fgBOX and value is the caller's row; after a successful post
    ''' it is used to write 签收 and 签收时间 back, so the caller's rows change only for rows that
    ''' actually posted.
    ''' </summary>
    Private ListMapping As Dictionary(Of DataRow, DataRow)
    Private xBU As Bu
    Public Sub New(ByVal _IssList As List(Of DataRow))
        Me.New()
        IssList = _IssList
        ListMapping = New Dictionary(Of DataRow, DataRow)
        If _IssList.Count > 0 Then
            ' Clone copies only the schema, so the grid edits a separate table; an empty list
            ' leaves fgBOX unbound, and Check_To_Iss_OK then refuses to post.
            Dim dt As DataTable = _IssList(0).Table.Clone
            For i As Integer = 0 To _IssList.Count - 1
                Dim dr As DataRow = DC.AppendRow(dt, _IssList(i))
                ListMapping.Add(dr, _IssList(i))
            Next
            Me.fgBOX.DataSource = dt
            '隐藏列
            CCommon.cfg_Hide_Columns(fgBOX, "MIS_ID,MI_ID,Item_ID,IV_ID,LotID,Ist_ID,Sub_Ist_ID,SMT_ID,SMM_ID,SMLI_ID,MPIWC_ID,WC_ID,单位,投料员,投料时刻,投料中,签收,签收者,MaxInv", False)
            CCommon.cfg_Format_Columns(fgBOX, "投料时刻,签收时间", "HH:mm")

            fgBOX.AutoSizeCols()

        End If
        Mark_No(fgBOX)
    End Sub
    ''' <summary>
    ''' 行头编号
    ''' </summary>
    ''' <param name="fg"></param>
    ''' <remarks></remarks>
    Public Sub Mark_No(ByVal fg As C1FlexGrid)
        ' Writes a running number into column 0 of each data row; with one fixed row, row 1 gets 1
        ' + 1 - 1 = 1 and row 2 gets 2.
        For I As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            fg(I, 0) = fg.Rows.Fixed + I - 1
        Next

    End Sub
#End Region

#Region "条码操作"
    Private Sub txtBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBox.KeyPress
        ' Enter (character 13) ends a scan, so the whole trimmed text is handled at once.
        If e.KeyChar = ChrW(13) Then
            Dim X As String = txtBox.Text.Trim
            Process_Input_Unload(X)
        End If
    End Sub

    Private Sub Process_Input_Unload(ByVal X As String)

        ' Every decoder is tried on the same text and returns Nothing when the text is not its
        ' format; if more than one matches, every matching handler runs in the order below.
        Dim LI = DeCode_Supplier_Manu_Lot_Package(X)

        Dim ll = DeCode_Supplier_Manu_Middle_Box(X)

        Dim LT = DeCode_Supplier_Manu_Top_Box(X)
        Dim Lx = Decode_Old_Inv_VC(X)

        Dim PWC = Decode_PWC(X)

        If LI Is Nothing And ll Is Nothing And LT Is Nothing And Lx Is Nothing And PWC Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.格式错误), , "选择包装")
            txtBox.Text = ""
            Exit Sub
        End If
        ' Cleared before handling so the next scan starts empty even when a handler shows an
        ' error.
        txtBox.Text = ""
        If LI IsNot Nothing Then
            Process_Mi_UnLoad(LI)
        End If
        If ll IsNot Nothing Then
            Process_MM_UnLoad(ll)
        End If
        If LT IsNot Nothing Then
            Process_MT_UnLoad(LT)
        End If
        If Lx IsNot Nothing Then
            Process_Lx_UnLoad(Lx)
        End If
        If PWC IsNot Nothing Then
            Process_PWC_UnLoad(PWC)
        End If


    End Sub

    Private Sub Process_Mi_UnLoad(ByVal Li As t_Supplier_Manu_Lot_Item)
        ' The decoded label must match an existing record; its ID then selects the grid row with
        ' that SMLI_ID, which only moves the cursor and marks nothing for issue.
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.格式错误), , "选择包装")
            txtBox.Focus()
            Exit Sub
        End If
        CCommon.cfg_Locate_Row(fgBOX, "SMLI_ID", Li.IDValue)
    End Sub

    Private Sub Process_MM_UnLoad(ByVal LM As t_Supplier_Manu_Middle_Box)
        ' Same check as for a lot item, but the row is found by SMM_ID.
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.格式错误), , "选择包装")
            txtBox.Focus()
            Exit Sub
        End If
        CCommon.cfg_Locate_Row(fgBOX, "SMM_ID", LM.IDValue)
    End Sub

    Private Sub Process_MT_UnLoad(ByVal LT As t_Supplier_Manu_Top_Box)
        ' Same check again, with the row found by SMT_ID.
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.格式错误), , "选择包装")
            txtBox.Focus()
            Exit Sub
        End If
        CCommon.cfg_Locate_Row(fgBOX, "SMT_ID", LT.IDValue)
    End Sub

    Private Sub Process_Lx_UnLoad(ByVal LX As t_Account_Storage_Part2_Inv)
        ' No existence check here; the row is found by the decoded LotID.
        CCommon.cfg_Locate_Row(fgBOX, "LotID", LX.f_LotID)
    End Sub

    Private Sub Process_PWC_UnLoad(ByVal PWC As t_P_WC)
        ' Needs a current data row; every row whose WC_ID equals the scanned work centre gets the
        ' database's current time in 签收时间, the mark btnOK_Click looks for.
        If fgBOX.Row >= fgBOX.Rows.Fixed Then
            For I As Integer = fgBOX.Rows.Fixed To fgBOX.Rows.Count - 1
                If CInt(fgBOX(I, "WC_ID")) = PWC.IDValue Then
                    fgBOX(I, "签收时间") = DC.Get_Db_Now_ByLocal()
                End If
            Next
        End If

    End Sub
#End Region

#Region "出库"
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If Check_To_Iss_OK() Then
            Dim dt As DataTable = fgBOX.DataSource
            Dim Iss_List As New List(Of DataRow)
            Dim L As New List(Of Long)
            For I As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(I)

                ' A row is posted only when a work-centre scan has stamped it and it is not yet
                ' signed, so pressing the button again skips rows that already succeeded.
                If IsDBNull(dr("签收时间")) = False Then
                    If DC.Isnull(dr("签收"), False) = False Then
                        Dim F_MPIWC_ID As Long = dr("MPIWC_ID")
                        Dim mw As New t_MPI_WC(F_MPIWC_ID)
                        Dim SH As t_MPIWC_ISS_Sheet = Get_Iss_Sheet(mw, dr)
                        Dim I0 As t_MPIWC_ISS = Get_Iss_Data(mw, dr)

                        Dim LI_ID As Long = dr("SMLI_ID")
                        Dim LM_ID As Long = dr("SMM_ID")
                        Dim LT_ID As Long = dr("SMT_ID")
                        Dim op As Op = Nothing

                        ' With no package IDs the issue is posted without a package; otherwise the
                        ' overload for each positive ID is called, and op keeps the result of the
                        ' last call made.
                        If LI_ID = 0 And LM_ID = 0 And LT_ID = 0 Then
                            op = t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(mw, SH, I0)
                        End If
                        If LI_ID > 0 Then
                            Dim LI As New t_Supplier_Manu_Lot_Item(LI_ID)
                            op = t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(mw, SH, I0, LI)
                        End If
                        If LM_ID > 0 Then
                            Dim LM As New t_Supplier_Manu_Middle_Box(LM_ID)
                            op = t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(mw, SH, I0, LM)
                        End If
                        If LT_ID > 0 Then
                            Dim LT As New t_Supplier_Manu_Top_Box(LT_ID)
                            op = t_MPI_WC.op_Warehouse_Iss_To_MPI_Wc(mw, SH, I0, LT)
                        End If
                        ' Nothing from the posting call means failure; the row stays unsigned but
                        ' keeps its stamp, so the next press retries it.
                        If op IsNot Nothing Then
                            dr("签收") = True
                            Iss_List.Add(dr)
                            ' Overwritten on every posted row, so the summary uses the business unit
                            ' of the last one. If none posted it stays Nothing and the form does
                            ' not close. The issue line's ID is read once posting has saved it.
                            xBU = RALDATEC.GetBu(I0.f_Bu_ID)
                            L.Add(I0.IDValue)
                            ' Errors from the broadcast are swallowed so they do not stop the loop
                            ' after the issue has already posted.
                            Try
                                SH.BroadCastIssuance(mw)
                            Catch ex As Exception

                            End Try

                            ' Copies the outcome to the caller's original row through the mapping
                            ' built in the constructor.
                            Dim dr1 As DataRow = ListMapping.Item(dr)
                            dr1("签收") = True
                            dr1("签收时间") = dr("签收时间")

                        Else
                            MsgBox("第" & CStr(I + 1) & "行，没有成功签收出库，请重新执行‘确认出库’", , "物流系统出库")
                        End If
                    End If
                End If
            Next
            ' Setting DialogResult closes this modal form with OK only when the summary dialog
            ' returns OK; otherwise the form stays open.
            If Get_Result_Ac(L) = DialogResult.OK Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Cancel without showing anything when no row posted; otherwise shows the posted
    ''' issue-line IDs for the last posted row's business unit and returns that dialog's result.
    ''' </summary>
    Function Get_Result_Ac(ByVal Iss_List As List(Of Long)) As DialogResult
        If xBU Is Nothing Then
            Get_Result_Ac = DialogResult.Cancel
        Else
            Dim x As New frmShowToWarehouseResult(xBU, Iss_List)
            Get_Result_Ac = x.ShowDialog()
        End If
    End Function

    Private Function Check_To_Iss_OK() As Boolean
        If fgBOX.DataSource Is Nothing Then
            Return False
        End If
        ' Also refuses to post when the grid has no rows at all.
        If fgBOX.Rows.Count = 0 Then
            Return False
        End If

        Return True
    End Function

    Private Function Get_Iss_Sheet(ByVal MW As t_MPI_WC, ByVal dr As DataRow) As t_MPIWC_ISS_Sheet

        ' MIS_ID falls back to 0 when null; the sheet is marked accepted at the stamped time, with
        ' the logged-in role as issuer.
        Dim SH As New t_MPIWC_ISS_Sheet With {.f_MIS_ID = DC.Isnull(dr("MIS_ID"), 0), _
                                         .f_Bu_ID = MW.f_Bu_ID, _
                                         .f_WC_ID = MW.f_WC_ID, _
                                         .f_MPIWC_ID = MW.IDValue, _
                                         .f_ISS_Moment = CDate(dr("投料时刻")), _
                                         .f_Accepted = True, _
                                          .f_Accepted_Moment = CDate(dr("签收时间")), _
                                             .f_Issuer = theRole.HR_ID, _
                                          .f_Issuer_name = theRole.HR_Name}
        Return SH
    End Function

    Private Function Get_Iss_Data(ByVal MW As t_MPI_WC, ByVal dr As DataRow) As t_MPIWC_ISS
        ' Item, lot, stock and quantity fields come straight from the grid row; 签收时间 is non-null
        ' here because btnOK_Click checked it before calling.
        Dim I As New t_MPIWC_ISS With {.f_MIS_ID = DC.Isnull(dr("MIS_ID"), 0), _
                                        .f_MI_ID = DC.Isnull(dr("MI_ID"), 0), _
                                        .f_Bu_ID = MW.f_Bu_ID, _
                                        .f_WC_ID = MW.f_WC_ID, _
                                        .f_MPIWC_ID = MW.IDValue, _
                                        .f_Item_ID = dr("Item_ID"), _
                                        .f_IV_ID = dr("IV_ID"), _
                                        .f_LotID = dr("LotID"), _
                                        .f_LotNo = dr("批次"), _
                                        .f_Ist_ID = dr("Ist_ID"), _
                                        .f_Sub_Ist_ID = dr("Sub_Ist_ID"), _
                                        .f_Qty = CDec(dr("数量")), _
                                        .f_ISS_Moment = CDate(dr("投料时刻")), _
                                        .f_Accepted = True, _
                                        .f_Accepted_Moment = CDate(dr("签收时间"))}
        ' The unit is read from the item record rather than from the row's hidden 单位 column.
        I.f_Unit = (New t_Item(I.f_Item_ID)).f_Item_Unit
        I.f_Issuer = theRole.HR_ID
        I.f_Issuer_name = theRole.HR_Name
        I.f_SMLI_ID = dr("SMLI_ID")
        I.f_SMM_ID = dr("SMM_ID")

        I.f_SMT_ID = dr("SMT_ID")
        ' A null No becomes 0, unlike the package IDs above, which are converted as they stand.
        I.f_No = DC.Isnull(dr("No"), 0)
        Return I
    End Function

#End Region

End Class

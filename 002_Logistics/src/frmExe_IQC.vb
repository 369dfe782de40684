' A Windows form that lists incoming item records waiting for inspection or review and opens the
' per-record dialogs that process them. The case chosen at construction, supplier or inner, is
' held in IQC_Case. It picks which queries fill fgII and fgAudit and which overdue check runs. The
' case list loads when the form is shown, and it reloads after a dialog closes with OK. Scanning a
' barcode narrows fgII to a single record. The ribbon tab that is selected decides which one of
' the three cdtDII pages is visible.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Excel
Imports ERP
Imports ERP.ShareClass
Imports C1_Common.CCommon
Imports ERP.t_DS_Item_Income_Case

Public Class frmExe_IQC
    ''' <summary>
    ''' EM_ID and EMV_ID are passed to t_ERP_Module.Check_Ver on every construction, since both
    ''' constructors run New().
    ''' </summary>
    Const EM_ID As Long = 29
    Const EMV_ID As Long = 317
    Const EM_Version = "1.4.2"

    ''' <summary>
    ''' Defaults to Supplier, so a form built with the parameterless constructor uses the supplier
    ''' queries and skips the overdue check.
    ''' </summary>
    Dim IQC_Case As enWSS_Case = enWSS_Case.Supplier

    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        t_ERP_Module.Check_Ver(EM_ID, EMV_ID)
    End Sub

    ''' <summary>
    ''' Chaining to New() runs the designer setup and version check first. Check_Old_Data runs only
    ''' after IQC_Case is assigned, so the overdue count matches the chosen case.
    ''' </summary>
    Public Sub New(ByVal WS As enWSS_Case)
        ' 此调用是 Windows 窗体设计器所必需的。
        Me.New()
        IQC_Case = WS
        Check_Old_Data()
    End Sub

    ''' <summary>
    ''' Counts unprocessed records older than 7 days for the current case and warns only when the
    ''' count is above zero. For example, a count of 3 produces the message
    ''' "存在3笔超过7天的未检验记录,务必立即处理。".
    ''' </summary>
    Public Sub Check_Old_Data()
        Dim Old_Data_Count As Integer
        If IQC_Case = enWSS_Case.Supplier Then
            Old_Data_Count = t_DS_Item_Income.dtGetProcessingDII_IQC_Supplier_OverDue(7)
            If Old_Data_Count > 0 Then
                MsgBox("存在" & Old_Data_Count & "笔超过7天的未检验记录,务必立即处理。")
                Exit Sub
            End If
        Else
            Old_Data_Count = t_DS_Item_Income.dtGetProcessingDII_IQC_Inner_OverDue(7)
            If Old_Data_Count > 0 Then
                MsgBox("存在" & Old_Data_Count & "笔超过7天的未检验记录,务必立即处理。")
            End If
        End If
    End Sub

    Private Sub rbQueryDII_ToBeIQC_Click(sender As Object, e As EventArgs) Handles rbQueryDII_ToBeIQC_Case.Click
        Load_To_Be_IQC_Case()
    End Sub

    ''' <summary>
    ''' Maps each flag by position to a tab page. Math.Min stops at the shorter of the two, so with
    ''' 3 pages and 2 flags, only pages 0 and 1 change and page 2 keeps its visibility.
    ''' </summary>
    Public Sub TPC_Visible(ParamArray Visible() As Boolean)
        Dim I As Integer
        For I = 0 To Math.Min(cdtDII.TabPages.Count, Visible.Length) - 1
            cdtDII.TabPages(I).TabVisible = Visible(I)
        Next I
    End Sub

    ''' <summary>
    ''' The quantity format gives thousands separators, at least one integer digit and up to four
    ''' decimals, so 1234567.5 shows as "1,234,567.5".
    ''' </summary>
    Private Sub Format_fgII()
        cfg_AutoSize_Columns(fgII, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账,过程状态,来源,发出日期,接收日期,条码检验", 0)
        cfg_Format_Columns(fgII, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgII, "数量,包装数量,批次,录入", 0)
        cfg_Hide_Columns(fgII, "包装数量,仓库位置", False)
        cfg_AutoSize_Columns(fgII, "临时存放,备注", 0)
    End Sub

    Private Sub rbDII_Refresh_Click(sender As Object, e As EventArgs) Handles rbDII_Refresh.Click
        Load_To_Be_IQC()
    End Sub
    ''' <summary>
    ''' An ID above zero loads only that record. Otherwise the trimmed filter text queries records
    ''' from all cases without regard to IQC_Case. The refresh button, the "All" button and the
    ''' barcode path use this.
    ''' </summary>
    Private Sub Load_To_Be_IQC(Optional ByVal DII_ID As Long = -1)
        Dim D As ERP.DateOption
        Dim Keys As String = txtQueryFilter.Text.Trim

        If DII_ID > 0 Then
            fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC(DII_ID)
        Else
            fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC(D, Keys)
        End If

        Format_fgII()
    End Sub

    ''' <summary>
    ''' Works like Load_To_Be_IQC but picks the supplier or inner query from IQC_Case. If IQC_Case
    ''' is neither case, the grid is left unchanged.
    ''' </summary>
    Private Sub Load_To_Be_IQC_Case(Optional ByVal DII_ID As Long = -1)
        Dim D As ERP.DateOption
        Dim Keys As String

        If IQC_Case = enWSS_Case.Supplier Then
            Keys = txtQueryFilter.Text.Trim
            If DII_ID > 0 Then
                fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC(DII_ID)
            Else
                fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC_Supplier(D, Keys)
            End If
            Format_fgII()
        End If
        If IQC_Case = enWSS_Case.Inner Then
            Dim D1 As ERP.DateOption
            Dim Keys1 As String = txtQueryFilter.Text.Trim

            If DII_ID > 0 Then
                fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC(DII_ID)
            Else
                fgII.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC_Inner(D1, Keys1)
            End If
            Format_fgII()
            ' Runs after Format_fgII, so this call is the last one applied to receive date,
            ' company and Supplier_ID, which Format_fgII autosized.
            cfg_Hide_Columns(fgII, "接收日期,公司,Supplier_ID", False)
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens only for a selected row whose DII_ID exists. The list reloads only on OK,
    ''' so a cancel leaves the grid as it was.
    ''' </summary>
    Private Sub rbDII_IQC_Click(sender As Object, e As EventArgs) Handles rbDII_IQC.Click
        Dim DII_ID As Long = Get_Current_Row_ID(fgII, "DII_ID")
        If DII_ID > 0 Then
            Dim DII As New t_DS_Item_Income
            If DII.IDExistAndFill(DII_ID) Then
                If New frmII_IQC(DII).ShowDialog = DialogResult.OK Then
                    Load_To_Be_IQC_Case()
                End If
            End If

        End If

    End Sub

    Private Sub rbIQC_Setup_Click(sender As Object, e As EventArgs) Handles rbIQC_Setup.Click
        MsgBox("待开发")
    End Sub

    Private Sub rbIQC_Working_Click(sender As Object, e As EventArgs) Handles rbIQC_Working.Click
        MsgBox("待开发")
    End Sub

    Private Sub frmExe_IQC_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Load_To_Be_IQC_Case()
    End Sub

    Private Sub txtQueryFilter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQueryFilter.KeyPress
        ' Enter treats the filter text as a barcode. Only when it resolves to an ID above zero is
        ' that record loaded and the box cleared; otherwise the text stays for editing.
        If e.KeyChar = vbCr Then
            Dim DII_ID As Long = t_DS_Item_Income.Get_DII_From_Barcode(txtQueryFilter.Text)
            If DII_ID > 0 Then
                Load_To_Be_IQC(DII_ID)
                txtQueryFilter.Text = ""
            End If
        End If
    End Sub

    Private Sub rbQueryDII_ToBeIQC_Supplier_Click(sender As Object, e As EventArgs) Handles rbQueryDII_ToBeIQC_All.Click
        Load_To_Be_IQC()
    End Sub

    Private Sub rbQueryProcess_Supplier_Click(sender As Object, e As EventArgs) Handles rbQueryProcess_Supplier.Click
        Query_Process_Supplier()
    End Sub

    ''' <summary>
    ''' Applies the same steps as Format_fgII to whichever grid is passed, here the process and
    ''' audit grids.
    ''' </summary>
    Private Sub Format_fg(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账,过程状态,来源,发出日期,接收日期,条码检验", 0)
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
        cfg_Hide_Columns(fg, "包装数量,仓库位置", False)
        cfg_AutoSize_Columns(fg, "临时存放,备注", 0)
    End Sub

    ''' <summary>
    ''' Fills the to-be-inspected grid first and then the to-be-reviewed grid, both with empty
    ''' filters.
    ''' </summary>
    Public Sub Query_Process_Supplier()
        Query_Process_Supplier_IQC()
        Query_Process_Supplier_Audit()
    End Sub
    Public Sub Query_Process_Supplier_IQC()
        Dim D As ERP.DateOption
        Dim Keys As String = ""
        fgDII_ToBeIQC.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC_Supplier(D, Keys)
        Format_fg(fgDII_ToBeIQC)
    End Sub
    Public Sub Query_Process_Supplier_Audit()
        fgDII_ToBeAudit.DataSource = t_DS_Item_Income.dtGetProcessingDII_Review_Supplier("")
        Format_fg(fgDII_ToBeAudit)
    End Sub

    Private Sub rbQueryProcess_Inner_Click(sender As Object, e As EventArgs) Handles rbQueryProcess_Inner.Click
        Query_Process_Inner()
    End Sub


    Public Sub Query_Process_Inner()
        Query_Process_Inner_IQC()
        Query_Process_Inner_Audit()
    End Sub

    Public Sub Query_Process_Inner_IQC()
        Dim D As ERP.DateOption
        Dim Keys As String = ""
        fgDII_ToBeIQC.DataSource = t_DS_Item_Income.dtGetProcessingDII_IQC_Inner(D, Keys)
        Format_fg(fgDII_ToBeIQC)
    End Sub

    Public Sub Query_Process_Inner_Audit()
        fgDII_ToBeAudit.DataSource = t_DS_Item_Income.dtGetProcessingDII_Review_Inner("")
        Format_fg(fgDII_ToBeAudit)
    End Sub

    Private Sub cbbItemIncome_SelectedTabChanged(sender As Object, e As EventArgs) Handles cbbItemIncome.SelectedTabChanged
        ' Each of the three ribbon tabs shows one matching cdtDII page, hides the other two and
        ' selects the shown page. Any other tab leaves the pages unchanged.
        If Object.Equals(cbbItemIncome.SelectedTab, rtItemIncome) Then
            TPC_Visible(True, False, False)
            cdtDII.SelectedTab = tpIQC
        End If

        If Object.Equals(cbbItemIncome.SelectedTab, rtProcess) Then
            TPC_Visible(False, True, False)
            cdtDII.SelectedTab = tpProcess
        End If

        If Object.Equals(cbbItemIncome.SelectedTab, rtAudit) Then
            TPC_Visible(False, False, True)
            cdtDII.SelectedTab = tpAudit
        End If
    End Sub

    Private Sub rbQueryDII_ToBeAudit_Click(sender As Object, e As EventArgs) Handles rbQueryDII_ToBeAudit_Supplier.Click
        Load_To_Be_Audit()
    End Sub

    ''' <summary>
    ''' The supplier case queries with an empty filter, while the other case uses
    ''' txtQueryFilterAudit. Two buttons call this.
    ''' </summary>
    Public Sub Load_To_Be_Audit()
        If IQC_Case = t_DS_Item_Income_Case.enWSS_Case.Supplier Then
            fgAudit.DataSource = t_DS_Item_Income.dtGetProcessingDII_Review_Supplier("")
            Format_fg(fgAudit)
        Else
            fgAudit.DataSource = t_DS_Item_Income.dtGetProcessingDII_Review_Inner(txtQueryFilterAudit.Text)
            Format_fg(fgAudit)

        End If
    End Sub

    Private Sub rbQueryDII_ToBeAudit_Inner_Click(sender As Object, e As EventArgs) Handles rbDII_Refresh1.Click
        Load_To_Be_Audit()
    End Sub

    Private Sub LoadProcessingDII_State(ByVal State As t_DS_Item_Income_Status.enDII_Status, ByVal D As ERP.DateOption, Optional ByVal Keys As String = "")
        ' Replaces the audit grid with records in the given state, filtered by date option and
        ' keys.
        fgAudit.DataSource = t_DS_Item_Income.dtLoadProcessingDII_State(State, D, Keys)
        Format_fg(fgAudit)
    End Sub

    Private Sub rbDII_Audit_Click(sender As Object, e As EventArgs) Handles rbDII_Audit.Click
        Dim DII_ID As Long = Get_Current_Row_ID(fgAudit, "DII_ID")
        If DII_ID > 0 Then
            Dim DII As New t_DS_Item_Income
            If DII.IDExistAndFill(DII_ID) Then
                ' The review dialog opens only when the record flags that a review is needed.
                ' Otherwise the click does nothing and shows no message.
                If DII.f_Tech_NGReview_Need Then
                    If New frmII_NG_Review(DII).ShowDialog = DialogResult.OK Then
                        Load_To_Be_Audit()
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub rbDII_Audit_Done_Click(sender As Object, e As EventArgs) Handles rbDII_Audit_Done.Click
        Load_Audit_Done()
    End Sub

    Private Sub Load_Audit_Done()
        ' Shows records whose review is done, without a filter, in the same grid the
        ' pending-review lists use.
        fgAudit.DataSource = t_DS_Item_Income.dtGetProcessingDII_Review_Done()
        Format_fg(fgAudit)
    End Sub
End Class

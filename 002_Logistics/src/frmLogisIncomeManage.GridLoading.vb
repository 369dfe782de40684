' Shows incoming-material records in several C1FlexGrid views, one for each stage of the workflow:
' deputy supplier, supplier on-way, incoming, to-be-inspected, NG review, rework, outsourced
' return and warehousing. The constructors set the role and business unit, and Ini then loads this
' week's processing records for that role into fgII. Switching ribbon tabs reveals the matching
' tab page through SetTabPageVisible. It runs that stage's query only while the stage's grid still
' has no DataSource. Each loader fetches a DataTable from t_DS_Item_Income, binds it and applies
' the shared column formatting. GetCurrentFGII reads the selected DII_ID, which
' Refresh_Current_Row uses to re-read that single record.
Imports ERP
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports C1.Win.C1Command
Imports DataControl
Imports C1_Common.CCommon
Imports SHB_Supplier_Service.SHB_Services
Imports C1.Win.C1Ribbon

Partial Public Class frmLogisIncomeManage
    Inherits C1RibbonForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Sets the defaults used when no business unit is passed: ribbon tab index 1, the Logistics
    ''' role label, a collapsed detail panel, and company and unit labels taken from the global SHB
    ''' and theBu. It does not call Ini, so nothing is loaded into fgII here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        t_ERP_Module.Check_Ver(EM_ID, EMV_ID)
        Me.cbbItemIncome.SelectedTabIndex = 1
        Me.rcbRole.Text = Me.rbRoleLogistics.Text
        Me.scDII.Panel2Collapsed = True
        Me.rblCompany.Text = SHB.ChineseName
        Me.rblCurrentBu.Text = theBu.Name
    End Sub

    ''' <summary>
    ''' Runs the default constructor first, then overwrites its labels with xBu's values. Ini must
    ''' come after MyRole is assigned, because it reads MyRole for both the role label and the
    ''' initial query.
    ''' </summary>
    Public Sub New(ByVal xBu As Bu, ByVal xRole As t_DS_Item_Income.Logis_Role)
        Me.New()
        Me.SenderBu = xBu
        Me.MyRole = xRole
        Me.rblCurrentBu.Text = xBu.Name
        Me.rblCompany.Text = xBu.Company.ChineseName
        Ini()
    End Sub


    Private Sub Ini()
        ' A role that matches no case keeps the Logistics label set by the default constructor.
        Select Case MyRole
            Case t_DS_Item_Income.Logis_Role.Logistics
                Me.rcbRole.Text = Me.rbRoleLogistics.Text
            Case t_DS_Item_Income.Logis_Role.IQC
                Me.rcbRole.Text = Me.rbRoleIQC.Text
            Case t_DS_Item_Income.Logis_Role.Receiver
                Me.rcbRole.Text = Me.rbRoleReceiver.Text
            Case t_DS_Item_Income.Logis_Role.Sender
                Me.rcbRole.Text = Me.rbRoleSender.Text
        End Select
        LoadProcessingDII(DateOption.ThisWeek, "")
    End Sub
#End Region

#Region " Public variables "
    Private Scanning As Boolean = False  '是否扫描
    ''' <summary>
    ''' Stays Logistics for forms built with the parameterless constructor.
    ''' </summary>
    Private MyRole As t_DS_Item_Income.Logis_Role = t_DS_Item_Income.Logis_Role.Logistics 'Default 物流
#End Region

#Region " Ribbon Select a bar "
    ''' <summary>
    ''' Exactly one branch can match, since SelectedTab is a single object. Each stage's query runs
    ''' only while its grid has no DataSource, so coming back to a tab keeps its earlier results
    ''' until the user queries again. The role tab and the incoming tab both show only the first
    ''' page.
    ''' </summary>
    Private Sub cbbItemIncome_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbbItemIncome.SelectedTabChanged

        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtUserRole) Then 'Role
            SetTabPageVisible(True, False, False, False, False, False, False, False, False)

        End If
        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtDeputySupplier) Then '代供应商
            SetTabPageVisible(False, True, False, False, False, False, False, False, False)
            Me.cdtII.SelectedTab = Me.dtpDeputySupplier
            If Me.fgDeputySupplier.DataSource Is Nothing Then
                rbDeputySupplierQuery_Click(Nothing, Nothing)
            End If
        End If
        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtSupplierOnway) Then '供应商在途
            SetTabPageVisible(False, False, True, False, False, False, False, False, False)
            Me.cdtII.SelectedTab = Me.dtpSupplierOnWay
            If Me.fgOnway.DataSource Is Nothing Then
                Me.rbQuerySupplierOnWay_Click(Nothing, Nothing)
            End If
        End If
        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtItemIncome) Then '来料
            SetTabPageVisible(True, False, False, False, False, False, False, False, False)
            Me.cdtII.SelectedTab = Me.dtpDSII
            Me.scDII.Panel2Collapsed = True
        End If
        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtToBeIQC) Then '待检
            SetTabPageVisible(False, False, False, True, False, False, False, False, False)
            Me.cdtII.SelectedTab = Me.dtpDSII_IQC
            If Me.fgII_IQC.DataSource Is Nothing Then
                rbQueryDSII_ToBeIQC_Click(Nothing, Nothing)
            End If
        End If

        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtNGReview) Then '待评审
            SetTabPageVisible(False, False, False, False, True, False, False, False, False)
            Me.cdtII.SelectedTab = Me.dtpDSII_Review
            If Me.fgII_Review.DataSource Is Nothing Then
                rbQueryDSII_NGReview_Click(Nothing, Nothing)
            End If
        End If

        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtRework) Then  '待返工
            ' The rework tab is the only one that shows two pages, index 5 and index 6.
            SetTabPageVisible(False, False, False, False, False, True, True, False, False)
            Me.cdtII.SelectedTab = Me.dtpDSII_Rework
            If Me.fgII_Rework.DataSource Is Nothing Then
                rbQueryDSII_Rework_Click(Nothing, Nothing)
            End If
        End If
        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtOuterJob) Then '外协返回检验
            SetTabPageVisible(False, False, False, False, False, False, False, True, False)
            Me.cdtII.SelectedTab = Me.dtpOuterJob
            If Me.fgII_Outer.DataSource Is Nothing Then
                rbOuterDIIQuery_Outering_Click(Nothing, Nothing)
            End If
        End If

        If Equals(Me.cbbItemIncome.SelectedTab, Me.rtTakeToWarehouse) Then  '入库
            SetTabPageVisible(False, False, False, False, False, False, False, False, True)
            Me.cdtII.SelectedTab = Me.dtpToWarehouse
            If Me.fgII_Warehosue.DataSource Is Nothing Then
                rbQueryToWarehouse_Click(Nothing, Nothing)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Flag i sets TabPages(i). The loop stops at the shorter of the two lists, so extra flags are
    ''' ignored and pages past the last flag keep their visibility. For example, nine flags and
    ''' seven pages set only pages 0 through 6.
    ''' </summary>
    Private Sub SetTabPageVisible(ByVal ParamArray Vi() As Boolean)
        For i As Integer = 0 To Math.Min(Me.cdtII.TabPages.Count - 1, Vi.Length - 1)
            Me.cdtII.TabPages(i).TabVisible = Vi(i)
        Next
    End Sub

#End Region

#Region " Public Voids "

    ''' <summary>
    ''' Only this loader targets fgII, filters by MyRole and date option, and uses the parameterless
    ''' formatter.
    ''' </summary>
    Private Sub LoadProcessingDII(ByVal D As DateOption, Optional ByVal Keys As String = "")
        Me.fgII.DataSource = t_DS_Item_Income.dtLoadProcessingDII_IncomeDate(MyRole, D, Keys)
        Format_fgII()
    End Sub
    Private Sub LoadProcessingDII_Rework(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Reworking() '返工的要显示所有，D the latest Version
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_Outer(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Outer() '外协的要显示所有，D the latest Version
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_Outer_Done(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Outer_Done() '外协的要显示所有，D the latest Version
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    ''' <summary>
    ''' Fills two grids: the incoming rows in fgx, and their boxes in fgBox_Warehouse.
    ''' </summary>
    Private Sub LoadProcessingDII_ToWarehouse(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse()
        fgx.DataSource = dtD
        Format_fgII(fgx)
        cfg_Hide_Columns(fgx, "DII_ID,Supplier_ID,录入", False)

        Dim dtDIII As DataTable = t_DS_Item_Income.dtGetProcessingDII_ToWarehouse_Boxes()
        Me.fgBox_Warehouse.DataSource = dtDIII
        cfg_Hide_Columns(Me.fgBox_Warehouse, "DIII_ID,DII_ID,Supplier_ID,SMT_ID,SMM_ID,SMLI_ID", False)
        cfg_Hide_Columns(Me.fgBox_Warehouse, "标签", False)
        ' Adds thousands separators, keeps at least one integer digit and shows up to four
        ' decimals. For example, 1234.5 shows as 1,234.5 and 0 shows as 0.
        cfg_Format_Columns(Me.fgBox_Warehouse, "数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(Me.fgBox_Warehouse, "Item_ID,No,版本,装载,入库", 0)

        ' Clearing first stops ranges from piling up when the loader runs again. Custom merging
        ' merges only the ranges added explicitly. Each MergeCol call pairs the DII_ID key column
        ' with one item-detail column.
        Me.fgBox_Warehouse.MergedRanges.Clear()
        Me.fgBox_Warehouse.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "Item_ID")
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "图号")
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "名称")
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "规格")
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "版本")
        MergeCol(Me.fgBox_Warehouse, 1, "DII_ID", "供应商")

    End Sub
    Private Sub LoadProcessingDII_IQC(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_IQC()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_IQC_Done(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_IQC_Done()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_SupplierOnWay_RecentAccept(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_SupplierOnWay_RecentAccept()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_Review(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Review()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub
    Private Sub LoadProcessingDII_Review_Done(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Review_Done()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub

    Private Sub LoadProcessingDII_Rework_Done(ByVal fgx As C1FlexGrid)
        Dim dtD As DataTable = t_DS_Item_Income.dtGetProcessingDII_Rework_Done()
        fgx.DataSource = dtD
        Format_fgII(fgx)
    End Sub

    ''' <summary>
    ''' Reads the DII_ID of fgII's current row and fetches that record again. It copies the result
    ''' into the bound DataRow in place, so the grid keeps its position. I &gt; 0 rules out the -1
    ''' sentinel, and a lookup that returns no rows or several rows leaves the grid unchanged.
    ''' </summary>
    Private Sub Refresh_Current_Row(ByVal DII As t_DS_Item_Income)
        Dim I As Long = GetCurrentFGII()
        If I > 0 Then
            Dim dtDII As DataTable = t_DS_Item_Income.dtGetDII(I)
            If dtDII.Rows.Count = 1 Then
                Dim RNew As DataRow = dtDII.Rows(0)
                ' The grid row's DataSource is the bound row view, and its Row gives the
                ' underlying DataRow that receives the copy.
                Dim ROld As DataRow = fgII.Rows(fgII.Row).DataSource.Row
                DC.CopyRowMost(RNew, ROld)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both overloads apply the same settings: auto-sizing for the key, date and status columns,
    ''' and the quantity number format. This one always targets fgII.
    ''' </summary>
    Private Sub Format_fgII()
        cfg_AutoSize_Columns(fgII, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        cfg_Format_Columns(fgII, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fgII, "数量,包装数量,批次,录入", 0)
    End Sub
    Private Sub Format_fgII(ByVal fg As C1FlexGrid)
        cfg_AutoSize_Columns(fg, "DII_ID,日期,Item_ID,公司,车间,Supplier_ID,版本,件数,返工,报检,检验,评审,交付,完全交付,记账", 0)
        cfg_Format_Columns(fg, "数量,包装数量", "###,###,###,###,###,##0.####")
        cfg_AutoSize_Columns(fg, "数量,包装数量,批次,录入", 0)
    End Sub

#End Region

#Region " 工具条：【记录】【来料】 "
    ''' <summary>
    ''' Wired only to the rework "new" button. Logistics and Receiver roles open the rework entry
    ''' dialog directly. The rework grid reloads only when the dialog returns OK.
    ''' </summary>
    Private Sub rbItemIncomeNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbItemIncomeNew_Rework.Click
        If Me.MyRole = t_DS_Item_Income.Logis_Role.Logistics Or MyRole = t_DS_Item_Income.Logis_Role.Receiver Then '物流
            Dim F As New frmItemIncoming(MyRole, ERP.t_DS_Item_Income_Case.enWSS_Case.RW_Rework)
            If F.ShowDialog() = DialogResult.OK Then
                LoadProcessingDII_Rework(Me.fgII_Rework)
            End If
        ElseIf Me.MyRole = t_DS_Item_Income.Logis_Role.Sender Then
            ' A Sender may enter rework only when the global business unit has a supplier ID above
            ' zero. The check uses ERP_SHB.theBu, not SenderBu.
            If ERP_SHB.theBu.ID_Supplier > 0 Then
                Dim F As New frmItemIncoming(MyRole, ERP.t_DS_Item_Income_Case.enWSS_Case.RW_Rework)
                If F.ShowDialog() = DialogResult.OK Then
                    LoadProcessingDII_Rework(Me.fgII_Rework)
                End If
            Else
                MsgBox("必须先赋予本车间的对应的供应商ID")
            End If
        Else
            ' Reached by the IQC role, or by any other role value.
            MsgBox("物流人员可录入收到的来料；供货车间可录入送货；收货车间可录入本车间来料")

        End If
    End Sub

#End Region

#Region " Current Row "
    ''' <summary>
    ''' Returns -1 in four cases: nothing is bound, a fixed header row is selected, column 0 is
    ''' selected, or there is no DII_ID column. For example, with one fixed row and Row = 0 it
    ''' returns -1. Otherwise the cell value is converted implicitly to Long.
    ''' </summary>
    Private Function GetCurrentFGII() As Long
        If fgII.DataSource Is Nothing Then Return -1
        If fgII.Row < fgII.Rows.Fixed Then Return -1
        If fgII.Col = 0 Then Return -1
        If Not fgII.Cols.Contains("DII_ID") Then Return -1
        Return fgII(fgII.Row, "DII_ID")
    End Function
    ''' <summary>
    ''' Applies the same checks and the same -1 sentinel to any grid passed in, rather than only to
    ''' fgII.
    ''' </summary>
    Private Function GetCurrentFGII(ByVal fg As C1FlexGrid) As Long
        If fg.DataSource Is Nothing Then Return -1
        If fg.Row < fg.Rows.Fixed Then Return -1
        If fg.Col = 0 Then Return -1
        If Not fg.Cols.Contains("DII_ID") Then Return -1
        Return fg(fg.Row, "DII_ID")
    End Function
#End Region


End Class

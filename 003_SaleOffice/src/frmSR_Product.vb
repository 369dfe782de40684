' Shows the sales report of one customer facility and one product model over a date range, and
' leaves the filling of the grids to a report object passed in by the caller. Each parameterized
' constructor stores the two IDs, fills the labels, sets the range from January 1 of this year to
' today, gives the report object this form's two grids and runs the first query. Later queries
' reuse that same report object, and a check routine tests balance columns row by row.
Option Strict Off
Option Explicit On
Public Class frmSR_Product
    Dim CF_ID As Integer      '客户ID
    Dim PS_ID As Integer         '型号ID
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Me.New() must run first so the designer controls exist before any label, date picker or grid
    ''' is touched.
    ''' </summary>
    Public Sub New(ByVal xSR As SaleReport2018_Company, ByVal xCF_ID As Integer, ByVal xPS_ID As Integer)
        Me.New()
        CF_ID = xCF_ID
        PS_ID = xPS_ID
        ' The model ID is written into the text box because later queries read it back from there,
        ' so the user can switch models but never customers.
        Me.txtPS_ID.Text = xPS_ID
        Dim xCF As New ERP.t_Customer_Facility(CF_ID)
        lblCF.Text = xCF.f_CF_Chinese_Name
        Dim xPS As New ERP.t_Ps_Version(PS_ID)
        lblProduct.Text = xPS.Show_Name_WithOut_Ver() & " " & xPS.Show_PartNo_Name()

        dtpFromMonth.Value = New Date(Today.Year, 1, 1)
        dtpToMonth.Value = Today
        cbShowReportDetail.Checked = False

        Me.SR_C = xSR
        ' Both grids are handed over before Show_Sale_Report_Single_Product, since that call is
        ' where the report is shown.
        Me.SR_C.fgSingle = Me.fgMR
        Me.SR_C.fgDetail_Single = Me.fgDetail
        Me.SR_C.Show_Sale_Report_Single_Product(CF_ID, PS_ID, dtpFromMonth.Value, dtpToMonth.Value)
        Dim MSRManager As New CellNotesVB.CellNoteManager(Me.fgMR)
        MSRManager.ShowOpMenu = False
    End Sub
    ''' <summary>
    ''' Same setup for the other report type; each constructor sets only one of SR_C and SR_S, so
    ''' the query handler checks both for Nothing.
    ''' </summary>
    Public Sub New(ByVal xSR As SaleReport2018_Companys, ByVal xCF_ID As Integer, ByVal xPS_ID As Integer)
        Me.New()
        CF_ID = xCF_ID
        PS_ID = xPS_ID
        Me.txtPS_ID.Text = xPS_ID
        Dim xCF As New ERP.t_Customer_Facility(CF_ID)
        lblCF.Text = xCF.f_CF_Chinese_Name
        Dim xPS As New ERP.t_Ps_Version(PS_ID)
        lblProduct.Text = xPS.Show_Name_WithOut_Ver() & " " & xPS.Show_PartNo_Name()

        dtpFromMonth.Value = New Date(Today.Year, 1, 1)
        dtpToMonth.Value = Today
        cbShowReportDetail.Checked = False

        Me.SR_S = xSR
        Me.SR_S.fgSingle = Me.fgMR
        Me.SR_S.fgDetail_Single = Me.fgDetail
        Me.SR_S.Show_Sale_Report_Single_Product(CF_ID, PS_ID, dtpFromMonth.Value, dtpToMonth.Value)
        Dim MSRManager As New CellNotesVB.CellNoteManager(Me.fgMR)
        MSRManager.ShowOpMenu = False
    End Sub
    ''' <summary>
    ''' 界面设置
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Ini()

    End Sub
    Private WithEvents SR_C As SaleReport2018_Company
    Private WithEvents SR_S As SaleReport2018_Companys
    ''' <summary>
    ''' Non-numeric text or an ID that IDExistAndFill rejects leaves the labels and grids unchanged,
    ''' with no message.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQueryAgain.Click
        If IsNumeric(txtPS_ID.Text) Then
            PS_ID = CInt(txtPS_ID.Text)
            Dim xPS As New ERP.t_Ps_Version
            If xPS.IDExistAndFill(PS_ID) Then
                lblProduct.Text = xPS.Show_Name_WithOut_Ver() & " " & xPS.Show_PartNo_Name()
                If Not SR_C Is Nothing Then
                    SR_C.Show_Sale_Report_Single_Product(CF_ID, PS_ID, dtpFromMonth.Value, dtpToMonth.Value)
                End If
                If Not SR_S Is Nothing Then
                    SR_S.Show_Sale_Report_Single_Product(CF_ID, PS_ID, dtpFromMonth.Value, dtpToMonth.Value)
                End If
            End If
        End If
    End Sub
    Private Sub frmSR_Product_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub cbShowReportDetail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShowReportDetail.CheckedChanged
        scReport_Detail.Panel2Collapsed = Not Me.cbShowReportDetail.Checked

    End Sub

    Private Sub rbCheck_PS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCheck_PS.Click

        Call SimpleCheck(fgMR)

    End Sub
    Public Sub SimpleCheck(ByVal fg As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Each row below the fixed rows is checked; target column, source columns and signs are
        ' paired by position, so both lists must keep the same length and order. Example: 10 + 5 +
        ' 0 − 3 − 0 − 0 − 0 gives an expected 本月结余 of 12.
        For i As Integer = fg.Rows.Fixed To fg.Rows.Count - 1
            frmSR.Simple_Check_Sum(fg, i, "本月结余", New List(Of String)(New String() {"上月结余", "本月入库小计", "其它入库", "客户提取小计", _
                                                                                                    "零售出库", "组装分拆", "其它出库"}), _
                                                New List(Of Integer)(New Integer() {1, 1, 1, -1, _
                                                                                    -1, -1, -1}))
            ' The settlement balance is expected to equal 结算上月结余 plus 结算本月入库 minus 结算数量.
            frmSR.Simple_Check_Sum(fg, i, "结算本月结余", New List(Of String)(New String() {"结算上月结余", "结算本月入库", "结算数量"}), _
                                                   New List(Of Integer)(New Integer() {1, 1, -1}))
        Next
    End Sub
End Class

Imports ERP

''' <summary>
''' Accepts a supplier's delivery at the receiving point: a scanned delivery (DII) or package
''' label names the delivery, and with it every delivery of the same manifest (DSIM_ID); accepting
''' hands each one not yet accepted to inspection (t_DS_Item_Income.Commit_To_Check). OK ends
''' after accepting, Retry accepts and asks for the next manifest, Cancel accepts nothing.
''' </summary>
Public Class frmScanManifest

    ''' <summary>The manifest on show; 0 while none is, or when the scanned delivery has none.</summary>
    Private DSIM_ID As Long = 0
    ''' <summary>The deliveries on show, accepted or not.</summary>
    Private DII_IDs As New List(Of Long)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Opens on the deliveries of manifest xDSIM_ID.</summary>
    Public Sub New(ByVal xDSIM_ID As Long)
        Me.New()
        Load_Manifest(xDSIM_ID)
    End Sub

    Private Sub txtScan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScan.KeyPress
        If e.KeyChar <> ControlChars.Cr Then Exit Sub
        e.Handled = True
        Dim Code As String = txtScan.Text.Trim()
        txtScan.Text = ""
        If Code = "" Then Exit Sub

        Dim DII_ID As Long = t_DS_Item_Income.Get_DII_From_Barcode(Code)
        If DII_ID <= 0 Then
            MsgBox("不是来料记录或包装标签：" & Code, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim DII As New t_DS_Item_Income(DII_ID)
        If DII.IDValue <= 0 OrElse DII.f_Deleted Then
            MsgBox("来料记录不存在：DII" & DII_ID, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If DII.f_DSIM_ID > 0 Then
            Load_Manifest(DII.f_DSIM_ID)
        Else
            ' A delivery sent without a manifest is accepted on its own.
            DSIM_ID = 0
            Show_DII(New List(Of Long) From {DII_ID})
        End If
    End Sub

    ''' <summary>Shows the deliveries (not deleted) of manifest xDSIM_ID.</summary>
    Private Sub Load_Manifest(ByVal xDSIM_ID As Long)
        DSIM_ID = xDSIM_ID
        Dim IDs As New List(Of Long)
        Dim dt As DataTable = New t_DS_Item_Income().SmartQuery("DII_ID,Deleted", t_DS_Item_Income.c_DSIM_ID, xDSIM_ID)
        For Each dr As DataRow In dt.Rows
            If Not CBool(DataControl.DC.Isnull(dr("Deleted"), False)) Then IDs.Add(CLng(dr("DII_ID")))
        Next
        Show_DII(IDs)
    End Sub

    Private Sub Show_DII(ByVal IDs As List(Of Long))
        DII_IDs = IDs
        lblManifest.Text = If(DSIM_ID > 0, "送货单：" & DSIM_ID, "送货单：无") & "，来料 " & IDs.Count & " 项"
        If IDs.Count = 0 Then
            fgDII.DataSource = Nothing
            Exit Sub
        End If
        fgDII.DataSource = New t_DS_Item_Income().SmartQuery("DII_ID,Supplier_Name,Item_ID,DII_LotNo,DII_Qty,DII_Unit,DII_Logis_Accept", IDs)
        fgDII.AutoSizeCols()
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        If Accept_All() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnAcceptNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAcceptNext.Click
        If Accept_All() Then
            Me.DialogResult = Windows.Forms.DialogResult.Retry
        End If
    End Sub

    ''' <summary>
    ''' Hands every delivery on show that logistics has not accepted yet to inspection. False when
    ''' nothing is on show or all of it was accepted before.
    ''' </summary>
    Private Function Accept_All() As Boolean
        If DII_IDs.Count = 0 Then
            MsgBox("请先扫描来料标签。", MsgBoxStyle.Information)
            Return False
        End If
        Dim N As Integer = 0
        For Each ID As Long In DII_IDs
            Dim DII As New t_DS_Item_Income(ID)
            If DII.f_DII_Logis_Accept Then Continue For
            DII.Commit_To_Check()
            N += 1
        Next
        If N = 0 Then
            MsgBox("这些来料已经接收过了。", MsgBoxStyle.Information)
            Return False
        End If
        Return True
    End Function

End Class

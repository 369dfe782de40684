''' <summary>
''' A dialog that moves a chosen set of delivery sheets off an existing delivery into a new delivery
''' with its own track number and date. The parameterized constructor loads the original delivery
''' and the listed sheets, shows their account details in the grid, and fills in the old track
''' number and the latest outbound date. OK checks the new number and calls
''' Divide_To_Another_Delivery. The second button rewrites the track number's year and month-day
''' parts from the picked date.
''' </summary>
Public Class frmDeliverySheet_ByDivide

    Dim Old_Delivery As Long
    Dim List As List(Of Long)
    Dim Old_D As ERP.t_Account_Delivery
    Dim ListOfADS As List(Of ERP.t_Account_Delivery_Sheet)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub


    Public Sub New(ByVal Original_Delivery_ID As Long, ByVal ListOf_ADS As List(Of Long))

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Old_Delivery = Original_Delivery_ID
        Old_D = New ERP.t_Account_Delivery(Old_Delivery)
        List = ListOf_ADS
        ListOfADS = New List(Of ERP.t_Account_Delivery_Sheet)
        ' Each ID becomes a sheet object, kept in the same order. ListOfADS is what OK later hands
        ' to the divide.
        For i As Integer = 0 To List.Count - 1
            ListOfADS.Add(New ERP.t_Account_Delivery_Sheet(List(i)))
        Next

        Dim tab As DataTable = ERP.t_Account_Delivery.Delivery_get_Content_Account_Details(ListOfADS)
        Me.cfgAcs.DataSource = tab
        C1_Common.CCommon.cfg_AutoSize_Columns(Me.cfgAcs, "发货车间,PS_ID,版本,数量", 0)
        C1_Common.CCommon.cfg_Hide_Columns(Me.cfgAcs, "SID", False)

        C1_Common.CCommon.MergeCol(Me.cfgAcs, 1, "发货车间")
        C1_Common.CCommon.MergeCol(Me.cfgAcs, 1, "SID", "出库日期")
        C1_Common.CCommon.MergeCol(Me.cfgAcs, 1, "SID", "出库单")

        txtTrackNo.Text = Old_D.f_TrackNo
        ' The date defaults to the latest outbound date among the loaded detail rows.
        dtpDate.Value = tab.Compute("Max(出库日期)", "")

    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtTrackNo.Text.Trim = "" Then
            MsgBox("请输入跟踪号")
            Exit Sub
        End If
        ' The check is made after trimming, so "X " typed over an original "X" is rejected as
        ' unchanged.
        If txtTrackNo.Text.Trim = Old_D.f_TrackNo Then
            MsgBox("请输入新的跟踪号，跟踪号不能和原来的一样，易于区别。")
            Exit Sub
        End If

        ' Only the date part of the picker is passed, so any time of day is dropped.
        Dim New_Delivery As ERP.t_Account_Delivery = Old_D.Divide_To_Another_Delivery(txtTrackNo.Text.Trim, dtpDate.Value.Date, ListOfADS)
        If IsNothing(New_Delivery) = False Then

            ' The dialog closes with OK only when the divide returns a delivery; otherwise it
            ' stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Worked case, with today in 2025 and a picked date of 5 March 2024. "AB25-0312-7" first
    ''' becomes "AB24-0312-7". The first dash is at index 4 and the second at index 9, so the text
    ''' between them becomes "-0305", giving "AB24-0305-7".
    ''' </summary>
    Private Sub btnWiseUpdate_Click(sender As Object, e As EventArgs) Handles btnWiseUpdate.Click
        Dim trackno As String = txtTrackNo.Text

        If trackno = "" Then Exit Sub

        '先更改年份
        Dim s_CurYear As Integer = (Today.Year - 2000)
        Dim s_Year1 As String = s_CurYear.ToString
        Dim s_LastYear As Integer = DateAdd(DateInterval.Year, -1, Today).Year
        Dim s_Year2 As String = s_LastYear - 2000

        ' Only the first five characters are checked for this year's two digits (2025 gives "25"),
        ' and Replace swaps only the "25" within those characters for last year's "24".
        If trackno.Substring(0, Math.Min(5, trackno.Length)).Contains(s_Year1) Then
            If dtpDate.Value.Year = s_LastYear Then
                trackno = trackno.Substring(0, Math.Min(5, trackno.Length)).Replace(s_Year1, s_Year2) + trackno.Substring(Math.Min(5, trackno.Length))
            End If
        End If

        '寻找符号
        Dim i_indexOfGang As Integer = trackno.IndexOf("-")
        ' With no dash, only the year change is written back.
        If i_indexOfGang < 0 Then
            txtTrackNo.Text = trackno
            Exit Sub
        End If

        '产生月日，字符串格式
        Dim s_Month As String = dtpDate.Value.Date.Month
        Dim s_Day As String = dtpDate.Value.Day
        ' Pads to two digits, so month 3 becomes "03".
        If s_Month.Length = 1 Then
            s_Month = "0" + s_Month
        End If
        If s_Day.Length = 1 Then
            s_Day = "0" + s_Day
        End If

        Dim s_Date As String = "-" & s_Month & s_Day

        '在符号后面找是否含有日期，如果有，则抹去之或直接替换
        Dim i_indexOfGang2 As Integer = trackno.IndexOf("-", i_indexOfGang + 1)
        ' With one dash, "AB24-7" becomes "AB24-0305-7". The date is inserted and the existing
        ' dash is kept.
        If i_indexOfGang2 < 0 Then
            '后面没有符号了,直接插入新的日期即可
            trackno = trackno.Substring(0, i_indexOfGang) + s_Date + trackno.Substring(i_indexOfGang)
            txtTrackNo.Text = trackno
        Else
            '后面还有符号，替换两个符号之间的部分
            trackno = trackno.Substring(0, i_indexOfGang) + s_Date + trackno.Substring(i_indexOfGang2)
            txtTrackNo.Text = trackno
        End If

    End Sub

End Class

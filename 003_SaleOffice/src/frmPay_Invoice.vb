' Lets the user link one customer payment to invoices, choose how much of the payment goes to
' each, and save those links. The constructor that takes a payment fills the read-only payment
' fields and then binds a grid of candidate invoices to a DataTable. Grid events and the auto-fill
' button keep the amount column's subtotal in step with each edit. Another button can append an
' invoice that belongs to another facility of the same customer. Saving turns each table row into
' an insert, update or delete of a link record and passes the list to
' t_Cu_pay.op_Associate_Pay_And_Invoice.
Imports ERP
Imports DataControl
Imports System.Math
Imports DataControl.AA
Imports DataControl.DC
Imports C1_Common.CCommon
Public Class frmPay_Invoice
    Dim Mode As OP_Mode = OP_Mode.Show
    Dim thePay As t_Cu_pay
    ''' <summary>
    ''' Set to True only while the DataSource is being assigned, so that CellChanged ignores the
    ''' events raised by binding.
    ''' </summary>
    Dim NoCellChange As Boolean = False
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Both loaders read thePay, so it must be assigned first and must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal Pay As t_Cu_pay)
        Me.New()
        thePay = Pay
        LoadPay()
        Load_Pay_Invoice_To_Attach()
    End Sub
    Private Sub LoadPay()
        txtCU.Text = thePay.objCustomer_ID.f_Customer_Chinese_Name
        txtFacility.Text = thePay.objCF_ID.f_CF_Chinese_Name
        txtPayDay.Text = thePay.f_Pay_Date.Date
        txtMoney.Text = thePay.objCurrency.f_Symbol & " " & DC.FormatDot4(thePay.f_Pay_Money)
        txtRemark.Text = thePay.f_Remark
    End Sub
    Private Sub Load_Pay_Invoice_To_Attach()
        ' The two union values go straight into SQL "in" clauses, so they must already be
        ' parenthesized lists.
        Dim CC_ID As Integer = theBu.CC_ID
        Dim union_cc = t_CC.Get_CC_Pay_Union(CC_ID)
        Dim union_Company = t_CC.Get_Company_Pay_Union(CC_ID)
        ' For each invoice of this facility within the company union, this sums the money linked
        ' by every payment except this one.
        Dim PayedToOtherInvoice As String = "Select Cu_Invoice.CI_ID, Sum(PI_Money) As OtherMoney From Cu_Pay_Invoice " + DC.Join("Cu_Pay_Invoice", "Cu_Invoice", "CI_ID") + " Where Cu_Invoice.Company_ID in " + union_Company + " And Cu_Invoice.CF_ID=" & thePay.f_CF_ID & " And Cu_Pay_Invoice.CP_ID<>" & thePay.f_CP_ID & " Group By Cu_Invoice.CI_ID "
        ' The left join to this payment's own links gives CP_CI_ID, which is null when the invoice
        ' is not yet linked, and the checkbox bit. Rows are open invoices of the facility
        ' (Pay_Status null, 0 or 1) plus every invoice already linked to this payment, whatever
        ' its status. The open amount is the taxed total minus other payments: 1000 with 300
        ' linked elsewhere gives 700.
        Dim sql As String = "Select Cu_Invoice.CI_ID,Company.Brief AS 结算公司,CC.CC_Name As 事业部, Cu_Invoice.CI_Date As 发票日期, Cu_Invoice.CI_No As 发票号码, " & _
                           " Cu_Invoice.CI_MoneyPlusTax As 含税金额, Isnull(OtherPay.OtherMoney,0) As 其它支付已关联金额, " & _
                           " Cu_Invoice.CI_MoneyPlusTax - Isnull(OtherPay.OtherMoney,0) As 待关联金额, " & _
                           " Cu_Pay_Invoice.CP_CI_ID, Convert(bit,Case When Isnull(Cu_Pay_Invoice.CP_CI_ID,0)=0 then 0 else 1 End) As 选择, " & _
                           " Cu_Pay_Invoice.PI_Money As 本支付关联金额, Cu_Pay_Invoice.CC_Remark As 说明 " & _
                           " From Cu_Invoice " + DC.Join("Cu_Invoice", "Company", "SubjectCompany_ID", "Company_ID") + DC.Join("Cu_Invoice", "CC", "SubjectCC_ID", "CC_ID") + _
                           " Left Join Cu_Pay_Invoice On Cu_Invoice.CI_ID=Cu_Pay_Invoice.CI_ID And Cu_Pay_Invoice.CP_ID=" & thePay.f_CP_ID & _
                           " Left Join (" + PayedToOtherInvoice + ") As OtherPay On OtherPay.CI_ID=Cu_Invoice.CI_ID " + _
                           " Where (Cu_Invoice.CF_ID =" & thePay.f_CF_ID & " And SubjectCC_ID in " & union_cc & " And Isnull(Cu_Invoice.Pay_Status," & 0 & ") In (" & 0 & "," & 1 & ")) " + _
                           " Or Cu_Invoice.CI_ID In (Select Cu_Pay_Invoice.CI_ID From Cu_Pay_Invoice Where CP_ID=" & thePay.f_CP_ID & ") "

        sql = sql + " Order By Cu_Invoice.CI_Date "
        Dim table As DataTable = GetTable(sql, True)

        ' Binding raises cell events that must not trigger subtotal work.
        NoCellChange = True
        cfgInvoice.DataSource = table
        NoCellChange = False
        ' CI_ID and CP_CI_ID stay in the table because save relies on them.
        cfg_Hide_Columns(cfgInvoice, "CI_ID,CP_CI_ID", False)
        cfg_Format_Columns(cfgInvoice, "含税金额,其它支付已关联金额,待关联金额,本支付关联金额", "###,###,###,###,###,##0.00")
        cfg_AutoSize_Columns(cfgInvoice, "选择", 0)
        cfg_WriteOnly_Columns(cfgInvoice, "选择,本支付关联金额,说明")
        ' Adds grand-total rows. Column 9 is the one that the edit handlers recompute after
        ' amounts change.
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 4)
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 5)
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 6)
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 9)
    End Sub

    Private Sub cfgInvoice_CancelAddRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgInvoice.CancelAddRow

    End Sub

    ''' <summary>
    ''' Only edits to the linked-amount column change the column 9 total.
    ''' </summary>
    Private Sub cfgInvoice_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgInvoice.CellChanged
        If cfgInvoice.DataSource Is Nothing OrElse NoCellChange Then Exit Sub
        If cfgInvoice.Cols(e.Col).Name = "本支付关联金额" Then
            cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 9)
        End If
    End Sub

    ''' <summary>
    ''' Checking a row assigns its full open amount and unchecking assigns 0. For example, an open
    ''' 700 becomes 700.
    ''' </summary>
    Private Sub cfgInvoice_CellChecked(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles cfgInvoice.CellChecked
        If cfgInvoice.DataSource Is Nothing Then Exit Sub
        If cfgInvoice.Rows(e.Row)("选择") = True Then
            cfgInvoice.Rows(e.Row)("本支付关联金额") = cfgInvoice.Rows(e.Row)("待关联金额")
        Else
            cfgInvoice.Rows(e.Row)("本支付关联金额") = 0
        End If
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 9)
    End Sub

    ''' <summary>
    ''' Spreads whatever is left of the payment over rows from grid row 1 down. Each row with no
    ''' amount gets min(open, rest). Pay 1000 with rows open 600 and 700: the first gets 600, rest
    ''' 400, the second gets 400, rest 0, and the loop stops.
    ''' </summary>
    Private Sub btnAutoFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoFill.Click
        If cfgInvoice.DataSource Is Nothing Then Exit Sub
        Dim theData As DataTable = cfgInvoice.DataSource

        ' Isnull turns the DBNull sum of an all-empty column into 0.
        Dim CurrentSum As Decimal = Isnull(theData.Compute("Sum(本支付关联金额)", "1=1"), 0)
        Dim RestMoney As Decimal = thePay.f_Pay_Money - CurrentSum
        If RestMoney > 0 Then
            For i As Integer = 1 To cfgInvoice.Rows.Count - 1
                ' Negative rows right after row i are filled in full first. A following -200
                ' raises RestMoney by 200 before row i is filled.
                If IS_Followed_Minus(i) Then
                    Handle_Followed_Minus(i)
                    CurrentSum = theData.Compute("Sum(本支付关联金额)", "1=1")
                    RestMoney = thePay.f_Pay_Money - CurrentSum
                End If
                ' Rows that already carry a nonzero amount keep it.
                If Isnull(cfgInvoice(i, "本支付关联金额"), 0) = 0 Then
                    cfgInvoice(i, "选择") = True
                    cfgInvoice(i, "本支付关联金额") = Min(cfgInvoice.Rows(i)("待关联金额"), RestMoney)
                End If

                CurrentSum = theData.Compute("Sum(本支付关联金额)", "1=1")
                RestMoney = thePay.f_Pay_Money - CurrentSum
                If RestMoney <= 0 Then Exit For
            Next
        End If
        cfgInvoice.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, 0, 9)
    End Sub
    ''' <summary>
    ''' The last row has no successor, so it returns False.
    ''' </summary>
    Private Function IS_Followed_Minus(ByVal Ri As Integer) As Boolean
        If Ri = cfgInvoice.Rows.Count - 1 Then Return False
        If cfgInvoice(Ri + 1, "待关联金额") < 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Fills each consecutive row with a negative open amount after Ri, and stops at the first
    ''' non-negative one.
    ''' </summary>
    Private Sub Handle_Followed_Minus(ByVal Ri As Integer)
        If Ri = cfgInvoice.Rows.Count - 1 Then Exit Sub
        For i As Integer = Ri + 1 To cfgInvoice.Rows.Count - 1
            If cfgInvoice(i, "待关联金额") >= 0 Then Exit For
            cfgInvoice(i, "选择") = True
            cfgInvoice(i, "本支付关联金额") = cfgInvoice(i, "待关联金额")
        Next
    End Sub


    ''' <summary>
    ''' Rejects the save when the linked total exceeds the payment money. The loop runs over
    ''' DataTable rows rather than grid rows, so subtotal rows are not included.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim theData As DataTable = cfgInvoice.DataSource

        If Isnull(theData.Compute("Sum(本支付关联金额)", "1=1"), 0) > thePay.f_Pay_Money Then
            MsgBox("发票金额汇总不能大于付款金额。")
            Exit Sub
        End If
        Dim lstPI As New List(Of t_Cu_Pay_Invoice)

        ' No CP_CI_ID with a nonzero amount is an insert. An existing link becomes an update when
        ' its amount is nonzero and a delete when its amount is 0 or null. Unlinked rows with no
        ' amount are skipped.
        For i As Integer = 0 To theData.Rows.Count - 1
            Dim dr As DataRow = theData.Rows(i)
            If IsDBNull(dr("CP_CI_ID")) Then
                If Not IsDBNull(dr("本支付关联金额")) AndAlso dr("本支付关联金额") <> 0 Then
                    Dim CI_ID As Long = dr("CI_ID")
                    Dim PI As New t_Cu_Pay_Invoice
                    PI.Fill_All(thePay.f_CP_ID, CI_ID, dr("本支付关联金额"), Isnull(dr("说明"), ""))
                    PI.EditState = VbEditState.Insert
                    lstPI.Add(PI)
                End If
            Else
                Dim CP_CI_ID As Long = theData.Rows(i)("CP_CI_ID")
                Dim theIP As New t_Cu_Pay_Invoice(CP_CI_ID)
                If Isnull(dr("本支付关联金额"), 0) <> 0 Then
                    Dim CI_ID As Long = dr("CI_ID")
                    theIP.f_PI_Money = dr("本支付关联金额")
                    theIP.f_CC_Remark = Isnull(dr("说明"), "")
                    theIP.EditState = VbEditState.Update
                    lstPI.Add(theIP)
                Else
                    theIP.EditState = VbEditState.Delete
                    lstPI.Add(theIP)
                End If
            End If
        Next
        ' DialogResult OK is set only after the association call returns.
        t_Cu_pay.op_Associate_Pay_And_Invoice(thePay, lstPI)
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Offers open invoices of the same customer from other facilities. The chosen one is appended
    ''' unless its CI_ID is already in the table.
    ''' </summary>
    Private Sub btnAddExtraInvocie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddExtraInvocie.Click
        If thePay Is Nothing Then Exit Sub
        If Mode <> 0 Then Exit Sub
        Dim frm As New frmSelectAnything
        frm.Text = "选择本支付客户所属集团客户的其它发票"
        Dim sql As String = "Select Cu_Invoice.CI_ID, Customer_Facility.CF_Chinese_Name As 客户名称, Cu_Invoice.Ci_No As 发票号码, Cu_Invoice.Ci_Date As 日期, Cu_Invoice.Ci_MoneyPlusTax AS 含税金额, Payed_Money As 已支付金额, Cu_Invoice.Ci_Remark As 备注" & _
                            " From Cu_Invoice " + DC.Join("Cu_Invoice", "Customer_Facility", "CF_ID") + "" + _
                            " Where Cu_Invoice.Pay_Status in (" & 0 & "," & 1 & ")  And Cu_Invoice.Customer_ID =" & thePay.f_Customer_ID & " And Cu_Invoice.CF_ID<>" & thePay.f_CF_ID
        frm.Dgv.DataSource = GetTable(sql, True)

        Dim theData As DataTable = cfgInvoice.DataSource

        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Returns -1 when the dialog grid has no current row, and the CI_ID > 0 test then
            ' skips the add.
            Dim CI_ID As Long = dgv_CurrentRow_ID(frm.Dgv, "CI_ID", -1L)
            If CI_ID > 0 AndAlso Not Find_In_Table_Exist(theData, "CI_ID", CI_ID) Then
                Dim theInvoice As New t_Cu_Invoice(CI_ID)
                Dim dr As DataRow = theData.NewRow()
                FillDr(dr, theInvoice)
                theData.Rows.Add(dr)
            End If
        End If
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' The new row is checked and given its full open amount, and CP_CI_ID stays null, so save
    ''' treats it as an insert. An exception is caught here, and the caller still adds the row as
    ''' far as it was filled.
    ''' </summary>
    Private Sub FillDr(ByVal dr As DataRow, ByVal Ci As t_Cu_Invoice)
        Try
            Dim theCompany As New t_Company(Ci.f_SubjectCompany_ID)
            Dim theCC As New t_CC(Ci.f_SubjectCC_ID)
            dr("Ci_ID") = Ci.f_CI_ID
            dr("结算公司") = theCompany.f_Brief
            dr("事业部") = theCC.f_CC_Name
            dr("发票日期") = Ci.f_CI_Date
            dr("发票号码") = Ci.f_CI_No
            dr("含税金额") = Ci.f_CI_MoneyPlusTax
            dr("其它支付已关联金额") = Ci.f_Payed_Money
            dr("待关联金额") = Ci.f_CI_MoneyPlusTax - Isnull(Ci.f_Payed_Money, 0)
            dr("选择") = True
            dr("本支付关联金额") = Ci.f_CI_MoneyPlusTax - Isnull(Ci.f_Payed_Money, 0)
            dr("说明") = "其它客户发票"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the sum of the selected grid cells in txtSum.
    ''' </summary>
    Private Sub cfgInvoice_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles cfgInvoice.SelChange
        txtSum.Text = CFG_SelectedCell_Sum_String(cfgInvoice)
    End Sub

End Class

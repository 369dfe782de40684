''' <summary>
''' Dialog that picks a facility of the customers of a unit (Bu_Customer): the list can be narrowed by typing
''' part of a customer or facility name; OK (or a double click on a row) gives the chosen facility as CF_ID.
''' </summary>
Public Class frmSelectCustomerFacility
    Inherits Form

    Private ReadOnly mBu_ID As Integer
    Private mCF_ID As Integer
    Private ReadOnly txtFilter As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly dgv As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
    Private ReadOnly btnOK As New Button With {.Text = "确定"}
    Private ReadOnly btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Lists the facilities of the customers of unit Bu_ID.
    ''' </summary>
    Public Sub New(ByVal Bu_ID As Integer)
        mBu_ID = Bu_ID
        Me.Text = "选择客户工厂"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(520, 420)
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40}
        pnl.Controls.Add(btnCancel)
        pnl.Controls.Add(btnOK)
        Me.Controls.Add(dgv)
        Me.Controls.Add(txtFilter)
        Me.Controls.Add(pnl)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        AddHandler txtFilter.TextChanged, Sub() Load_List()
        AddHandler btnOK.Click, Sub() Pick()
        AddHandler dgv.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then Pick()
        Load_List()
    End Sub

    ''' <summary>
    ''' The chosen facility (0 until one is chosen).
    ''' </summary>
    Public ReadOnly Property CF_ID As Integer
        Get
            Return mCF_ID
        End Get
    End Property

    Private Sub Load_List()
        Dim F As String = "%" & txtFilter.Text.Trim & "%"
        dgv.DataSource = ERP_Sql.PTable("Select Customer_Facility.CF_ID, Customer.Customer_Chinese_Name As 客户, Customer_Facility.CF_Chinese_Name As 客户工厂," &
                                        " Customer_Facility.CF_Address As 地址 From Customer_Facility" &
                                        " Inner Join Customer On Customer.Customer_ID=Customer_Facility.Customer_ID" &
                                        " Where Customer_Facility.Customer_ID In (Select Customer_ID From Bu_Customer Where Bu_ID=@p0)" &
                                        " And (Customer_Facility.CF_Chinese_Name Like @p1 Or Customer.Customer_Chinese_Name Like @p1 Or Customer_Facility.CF_English_Name Like @p1)" &
                                        " Order By Customer.Customer_Chinese_Name, Customer_Facility.CF_Chinese_Name", mBu_ID, F)
    End Sub

    Private Sub Pick()
        If dgv.CurrentRow Is Nothing Then
            MsgBox("请选择一个客户工厂。")
            Return
        End If
        mCF_ID = CInt(dgv.CurrentRow.Cells("CF_ID").Value)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class

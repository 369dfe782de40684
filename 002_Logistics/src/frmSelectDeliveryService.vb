' A selection dialog lists delivery records filtered by Bu_ID, CF_ID, the filter text and a day
' window, and returns the chosen one through theDelivery with DialogResult OK. The grid is
' reloaded when the form is first shown, on Query, on Enter in the filter box, and after any
' editor dialog closes with OK. Creating, copy-creating and editing all go through
' frmDeliveryEditor and receive the same Bu_ID and CF_ID this form was constructed with.
Imports DataControl
Imports ERP

Public Class frmSelectDeliveryService
    ''' <summary>
    ''' Both IDs stay 0 when the parameterless constructor is used and are passed unchanged to the
    ''' query and the editors.
    ''' </summary>
    Dim Bu_ID As Integer = 0
    Dim CF_ID As Integer = 0

    ''' <summary>
    ''' Remains Nothing until OK is pressed with a grid row selected.
    ''' </summary>
    Private _theDelivery As t_Account_Delivery
    Public Property theDelivery() As t_Account_Delivery
        Get
            Return _theDelivery
        End Get
        Set(ByVal value As t_Account_Delivery)
            _theDelivery = value
        End Set
    End Property


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' The button's visibility is the only backing store, so hiding the button is how creation is
    ''' disabled.
    ''' </summary>
    Public Property Allow_Create_New() As Boolean
        Get
            Return btnNew.Visible
        End Get
        Set(ByVal value As Boolean)
            btnNew.Visible = value
        End Set
    End Property

    Public Property Allow_Edit() As Boolean
        Get
            Return btnModify.Visible
        End Get
        Set(ByVal value As Boolean)
            btnModify.Visible = value
        End Set
    End Property

    Public Sub New(ByVal mBu_ID As Integer)

        ' 此调用是设计器所必需的。
        Me.New()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Bu_ID = mBu_ID
    End Sub

    Public Sub New(ByVal mBu_ID As Integer, ByVal mCF_ID As Integer)

        ' 此调用是设计器所必需的。
        Me.New()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Bu_ID = mBu_ID
        CF_ID = mCF_ID
    End Sub

    ''' <summary>
    ''' If the query throws, the message is shown and the grid keeps its previous data source.
    ''' </summary>
    Private Sub Load_Table()
        Try
            Dim dt As DataTable = Query_Delivery_Service()
            cfgDelivery.DataSource = dt
            Formt_Table()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub Formt_Table()

    End Sub

    Private Function Query_Delivery_Service() As DataTable
        ' The look-back window is 30 days by default and 90 when cbIncludeLeft is checked, and the
        ' same checkbox is also passed as the query's first argument.
        Dim dayNum As Integer = 30
        If cbIncludeLeft.Checked Then
            dayNum = 90
        End If

        Return t_Account_Delivery.Query_Delivery_Service_For_Selection(Me.cbIncludeLeft.Checked, Bu_ID, CF_ID, txtFilter.Text.Trim, dayNum)
    End Function

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Using d As New frmDeliveryEditor(Bu_ID, CF_ID)
            If d.ShowDialog() = DialogResult.OK Then
                ' Clearing the filter keeps the reload from being narrowed by old filter text.
                txtFilter.Text = ""
                Load_Table()
            End If
        End Using
    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Load_Table()
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        ' Nothing happens unless the current grid row index is greater than 0.
        If cfgDelivery.Row > 0 Then
            Dim Delivery_ID As Long = CLng(cfgDelivery(cfgDelivery.Row, "Delivery_ID"))
            Dim del As New t_Account_Delivery(Delivery_ID)
            ' The sheet list is fetched before the object is handed to the editor.
            del.GetListOfAccount_Delivery_Sheet()
            Using d As New frmDeliveryEditor(del)
                If d.ShowDialog() = DialogResult.OK Then
                    Load_Table()
                End If
            End Using
        End If
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cfgDelivery.Row > 0 Then
            Dim Delivery_ID As Long = CLng(cfgDelivery(cfgDelivery.Row, "Delivery_ID"))
            ' A fresh object is built from the selected ID, and setting DialogResult closes the
            ' modal dialog.
            Me.theDelivery = New t_Account_Delivery(Delivery_ID)

            Me.DialogResult = DialogResult.OK

        End If
    End Sub

    Private Sub frmSelectDeliveryService_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Load_Table()

    End Sub


    Private Sub txtFilter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilter.KeyPress
        ' The Enter key produces character 13, which equals Keys.Enter, so pressing Enter reruns
        ' the query.
        If Asc(e.KeyChar) = Keys.Enter Then
            Load_Table()
        End If
    End Sub


    Private Sub cbIncludeDone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIncludeLeft.CheckedChanged
    End Sub

    Private Sub btnCopyCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyCreate.Click
        ' This picks the highest Delivery_ID for the same Bu_ID and CF_ID. If no such row exists,
        ' the code falls back to a plain new-record editor.
        Dim row As DataRow = DC.GetRow("Select Top 1 * From Account_Delivery Where Bu_ID=" & Bu_ID & " And CF_ID=" & CF_ID & " Order By Delivery_ID Desc", Nothing)

        If row Is Nothing Then
            Using d As New frmDeliveryEditor(Bu_ID, CF_ID)
                If d.ShowDialog() = DialogResult.OK Then
                    txtFilter.Text = ""
                    Load_Table()
                End If
            End Using
        Else
            Dim del As New t_Account_Delivery(row)

            Using d As New frmDeliveryEditor(del)
                ' The editor is seeded from the latest record and switched by Make_It_Creat_New
                ' before it is shown.
                d.Make_It_Creat_New()
                If d.ShowDialog() = DialogResult.OK Then
                    Load_Table()
                End If
            End Using
        End If

    End Sub
End Class

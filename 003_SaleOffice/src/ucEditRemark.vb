' Drop-down list of earlier remarks from an account book's table, from which the user picks one to
' write into the owning control. Ini_Editor has to run first to set the caption and fill the list;
' clicking a row copies its text and closes the drop-down.
Imports ERP
Imports DataControl

Public Class ucEditRemark

    Private Owner_Sheet As Ac_Sheet

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Chooses the query from the title and the lot status. A real-in title with a status other
    ''' than LotStatus.合格 gets the non-合格 remarks for PS_ID. Failing that, title 812 runs the same
    ''' query under a different caption, and every other case lists the 合格 remarks.
    ''' </summary>
    Public Sub Ini_Editor(ByVal Sheet As Ac_Sheet, ByVal PS_ID As Long, ByVal LS As LotStatus)
        Me.Owner_Sheet = Sheet

        If Sheet.Ac_Title.Is_Real_In And Not LS = LotStatus.合格 Then

            Dim Account_Sheet_Table As String = Sheet.Ac_Book.Ac_Table

            ' Ac_Remark is converted to nvarchar(400) before DISTINCT compares it, so remarks are
            ' cut to 400 characters. Null and empty remarks are left out.
            Dim Table As DataTable = DC.GetTable("Select Distinct Convert(nvarchar(400), Ac_Remark) As Remark From " & Account_Sheet_Table & " As T " _
                      & "Where PS_ID=" & PS_ID & " And Status_ID<>" & LotStatus.合格 & " And Not Isnull(Convert(nvarchar(400), Ac_Remark),'')=''", True)

            List.Columns(0).Caption = "不合格说明"
            List.ClearItems()
            For i As Integer = 0 To Table.Rows.Count - 1
                List.AddItem(Table.Rows(i)("Remark"))
            Next

        ElseIf Sheet.Ac_Title.ID_SO = 812 Then

            Dim Account_Sheet_Table As String = Sheet.Ac_Book.Ac_Table

            Dim Table As DataTable = DC.GetTable("Select Distinct Convert(nvarchar(400), Ac_Remark) As Remark From " & Account_Sheet_Table & " As T " _
                      & "Where PS_ID=" & PS_ID & " And Status_ID<>" & LotStatus.合格 & " And Not Isnull(Convert(nvarchar(400), Ac_Remark),'')=''", True)

            List.Columns(0).Caption = "工程变更说明"
            List.ClearItems()
            For i As Integer = 0 To Table.Rows.Count - 1
                List.AddItem(Table.Rows(i)("Remark"))
            Next

        Else
            Dim Account_Sheet_Table As String = Sheet.Ac_Book.Ac_Table

            Dim Table As DataTable = DC.GetTable("Select Distinct Convert(nvarchar(400), Ac_Remark) As Remark From " & Account_Sheet_Table & " As T " _
                      & "Where PS_ID=" & PS_ID & " And Status_ID=" & LotStatus.合格 & " And Not Isnull(Convert(nvarchar(400), Ac_Remark),'')=''", True)

            List.Columns(0).Caption = "备注"
            List.ClearItems()
            For i As Integer = 0 To Table.Rows.Count - 1
                List.AddItem(Table.Rows(i)("Remark"))
            Next

        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        CloseDropDown()
    End Sub

    Private Sub C1List1_Click(sender As Object, e As EventArgs) Handles List.Click

        ' The value is set before CloseDropDown, so the owner already holds the choice when the
        ' drop-down closes.
        Me.OwnerControl.Value = Me.List.SelectedText

        CloseDropDown()
    End Sub
End Class

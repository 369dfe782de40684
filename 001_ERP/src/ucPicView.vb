''' <summary>
''' Picture viewer for the images of a record (Item_Image rows of an item or product). DataSource is
''' a table with the columns ID, Name, Description, Image (the picture's bytes) and DML; the view
''' shows one picture at a time with its name and description and steps through them. When Editable,
''' pictures can be added from files (DML "I") and removed (a stored picture's ID goes to Deleted_ID),
''' for the owner form to save; TableName, IDCol and IDValue name the record the pictures belong to.
''' </summary>
Public Class ucPicView
    Inherits UserControl

    ''' <summary>
    ''' The picture area: the picture box and the line with the picture's name and description.
    ''' </summary>
    Public Class ucPic
        Inherits UserControl
        Friend WithEvents pbPic As New PictureBox
        Friend lblInfo As New Label
        Public Sub New()
            lblInfo.Dock = DockStyle.Bottom
            lblInfo.Height = 36
            pbPic.Dock = DockStyle.Fill
            pbPic.SizeMode = PictureBoxSizeMode.Zoom
            Controls.Add(pbPic)
            Controls.Add(lblInfo)
        End Sub
    End Class

    Friend UcPic1 As New ucPic
    Private WithEvents btnPrev As New Button
    Private WithEvents btnNext As New Button
    Private WithEvents btnAdd As New Button
    Private WithEvents btnDelete As New Button
    Private lblPos As New Label
    Private pnlBar As New Panel
    Private mDataSource As DataTable
    Private mEditable As Boolean
    Private mIndex As Integer = -1

    Public Sub New()
        btnPrev.Text = "<"
        btnNext.Text = ">"
        btnAdd.Text = "添加"
        btnDelete.Text = "删除"
        For Each b As Button In New Button() {btnPrev, btnNext, btnAdd, btnDelete}
            b.Width = 48
            b.Dock = DockStyle.Left
        Next
        lblPos.Dock = DockStyle.Fill
        lblPos.TextAlign = ContentAlignment.MiddleCenter
        pnlBar.Dock = DockStyle.Bottom
        pnlBar.Height = 26
        pnlBar.Controls.Add(lblPos)
        pnlBar.Controls.Add(btnDelete)
        pnlBar.Controls.Add(btnAdd)
        pnlBar.Controls.Add(btnNext)
        pnlBar.Controls.Add(btnPrev)
        UcPic1.Dock = DockStyle.Fill
        Controls.Add(UcPic1)
        Controls.Add(pnlBar)
        Editable = False
        ShowCurrent()
    End Sub

    ''' <summary>
    ''' The pictures to show (columns ID, Name, Description, Image, DML); Nothing shows none. Setting
    ''' it shows the first picture and clears Deleted_ID.
    ''' </summary>
    Public Property DataSource As DataTable
        Get
            Return mDataSource
        End Get
        Set(value As DataTable)
            mDataSource = value
            Deleted_ID = New List(Of Long)
            Reload()
        End Set
    End Property
    ''' <summary>
    ''' The table shown, with the pictures added and without the ones removed while editing.
    ''' </summary>
    Public ReadOnly Property ImgDt As DataTable
        Get
            Return mDataSource
        End Get
    End Property
    ''' <summary>
    ''' IDs of stored pictures removed while editing.
    ''' </summary>
    Public Property Deleted_ID As New List(Of Long)
    Public Property TableName As String
    Public Property IDCol As String
    Public Property IDValue As Long

    ''' <summary>
    ''' Whether the add and delete buttons are offered.
    ''' </summary>
    Public Property Editable As Boolean
        Get
            Return mEditable
        End Get
        Set(value As Boolean)
            mEditable = value
            btnAdd.Visible = value
            btnDelete.Visible = value
        End Set
    End Property
    Public Property SizeMode As PictureBoxSizeMode
        Get
            Return UcPic1.pbPic.SizeMode
        End Get
        Set(value As PictureBoxSizeMode)
            UcPic1.pbPic.SizeMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shows DataSource again from its first picture.
    ''' </summary>
    Public Sub Reload()
        mIndex = If(mDataSource IsNot Nothing AndAlso mDataSource.Rows.Count > 0, 0, -1)
        ShowCurrent()
    End Sub

    Private Sub ShowCurrent()
        Dim Old As Image = UcPic1.pbPic.Image
        UcPic1.pbPic.Image = Nothing
        If Old IsNot Nothing Then Old.Dispose()
        Dim n As Integer = If(mDataSource Is Nothing, 0, mDataSource.Rows.Count)
        If mIndex < 0 OrElse mIndex >= n Then
            UcPic1.lblInfo.Text = ""
            lblPos.Text = "0/" & n
        Else
            Dim r As DataRow = mDataSource.Rows(mIndex)
            Try
                If Not IsDBNull(r("Image")) Then UcPic1.pbPic.Image = AA.ImageFromBytes(r("Image"))
            Catch ex As Exception
                ' A picture that cannot be read shows as empty; its name still shows.
            End Try
            UcPic1.lblInfo.Text = DC.NotNull(r("Name")) & vbCrLf & DC.NotNull(r("Description"))
            lblPos.Text = (mIndex + 1) & "/" & n
        End If
        btnPrev.Enabled = mIndex > 0
        btnNext.Enabled = mIndex >= 0 AndAlso mIndex < n - 1
        btnDelete.Enabled = mIndex >= 0
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        If mIndex > 0 Then mIndex -= 1
        ShowCurrent()
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        If mDataSource IsNot Nothing AndAlso mIndex < mDataSource.Rows.Count - 1 Then mIndex += 1
        ShowCurrent()
    End Sub

    ''' <summary>
    ''' Adds the chosen picture files as new rows (ID 0, DML "I", Name the file name) and shows the
    ''' first of them.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Using Dlg As New OpenFileDialog
            Dlg.Multiselect = True
            Dlg.Filter = "图片|*.jpg;*.jpeg;*.png;*.bmp;*.gif|所有文件|*.*"
            If Dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            If mDataSource Is Nothing Then
                mDataSource = New DataTable
                mDataSource.Columns.Add("ID", GetType(Long))
                mDataSource.Columns.Add("Name", GetType(String))
                mDataSource.Columns.Add("Description", GetType(String))
                mDataSource.Columns.Add("Image", GetType(Byte()))
                mDataSource.Columns.Add("DML", GetType(String))
            End If
            Dim First As Integer = mDataSource.Rows.Count
            For Each F As String In Dlg.FileNames
                Dim r As DataRow = mDataSource.NewRow
                r("ID") = 0
                r("Name") = IO.Path.GetFileNameWithoutExtension(F)
                r("Description") = ""
                r("Image") = IO.File.ReadAllBytes(F)
                r("DML") = "I"
                mDataSource.Rows.Add(r)
            Next
            mIndex = First
            ShowCurrent()
        End Using
    End Sub

    ''' <summary>
    ''' Removes the picture shown; a stored one (ID above 0) is listed in Deleted_ID.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If mIndex < 0 Then Exit Sub
        Dim r As DataRow = mDataSource.Rows(mIndex)
        Dim ID As Long = DC.Isnull(r("ID"), 0)
        If ID > 0 AndAlso Not Deleted_ID.Contains(ID) Then Deleted_ID.Add(ID)
        mDataSource.Rows.Remove(r)
        If mIndex >= mDataSource.Rows.Count Then mIndex = mDataSource.Rows.Count - 1
        ShowCurrent()
    End Sub
End Class

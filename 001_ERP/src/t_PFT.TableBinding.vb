Imports DataControl
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection
Imports System.Runtime.Serialization
Partial Class t_PFT
    Inherits BaseTable
    ''' <summary>
    ''' Every constructor forwards to a matching base constructor; the overloads that take
    ''' UserDefineTableName also store it in mTable afterwards, so Table reports the caller's name
    ''' rather than the default once construction is done.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(UserDefineTableName As String)
        MyBase.New()
        mTable = UserDefineTableName
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.new(Dr)
    End Sub
    Public Sub New(mop As DataControl.Op, Dr As DataRow)
        MyBase.New(mop, Dr)
    End Sub
    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub
    Public Sub New(UserDefineTableName As String, ID As Long)
        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName
    End Sub
    Public Sub New(T As SqlClient.SqlTransaction, ID As Long)
        MyBase.New(T, ID)
    End Sub
    ''' <summary>
    ''' The base is built without an Op and the given Op is assigned afterwards, so it is in place
    ''' only once this constructor returns.
    ''' </summary>
    Public Sub New(mop As DataControl.Op)
        MyBase.New()
        Me.Op = mop
    End Sub
    Public Sub New(mop As DataControl.Op, UserDefineTableName As String)
        MyBase.New()
        Me.Op = mop
        mTable = UserDefineTableName
    End Sub
    Public Sub New(mop As DataControl.Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub
    Public Sub New(mop As DataControl.Op, UserDefineTableName As String, ID As Long)
        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName
    End Sub
    ''' <summary>
    ''' WhereField and WhereFieldValue pass unchanged to the base constructor, which decides how
    ''' they select a row.
    ''' </summary>
    Public Sub New(WhereField As String, WhereFieldValue() As Object)
        MyBase.New(WhereField, WhereFieldValue)
    End Sub
    Public Sub New(mop As DataControl.Op, WhereField As String, WhereFieldValue() As Object)
        MyBase.New(mop, WhereField, WhereFieldValue)
    End Sub
    ''' <summary>
    ''' Restores state by reflection. BoundDataRow comes from the first row of a serialized
    ''' DataTable. The f_ properties whose suffix is a known column are restored, as are names
    ''' listed in SerializableProperty.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New()
        ' GetProperties returns the public properties of the runtime type, inherited ones
        ' included, and each one is tested in turn against the rules below.
        Dim PIs As PropertyInfo() = Me.GetType.GetProperties
        For i As Integer = 0 To PIs.Length - 1
            Dim PropertyName As String = PIs(i).Name
            Dim DoDeserialize As Boolean = False
            If PropertyName.ToLower = "bounddatarow" Then
                Try
                    ' GetValue throws when the entry is missing or of another type, and Rows(0)
                    ' throws on an empty table; in either case the catch leaves BoundDataRow
                    ' unassigned here.
                    Dim dtt As DataTable = info.GetValue(PropertyName, (New DataTable).GetType)
                    Me.BoundDataRow = dtt.Rows(0)
                Catch ex As Exception

                End Try
                ' Continue For keeps BoundDataRow out of the f_ and SerializableProperty checks
                ' that follow.
                Continue For
            Else
                ' Substring(2) drops "f_", so f_F_Hide maps to the column "f_hide".
                If PropertyName.ToLower.StartsWith("f_") AndAlso Cols.Contains(PropertyName.ToLower.Substring(2)) Then
                    DoDeserialize = True
                ElseIf Me.SerializableProperty IsNot Nothing Then
                    For Each v In Me.SerializableProperty
                        If v.ToLower = PropertyName.ToLower Then
                            DoDeserialize = True
                            Exit For
                        End If
                    Next
                End If
                If DoDeserialize Then
                    Dim PropValue As Object
                    Try
                        ' Entries absent from the stream are skipped and the property keeps its
                        ' default.
                        PropValue = info.GetValue(PropertyName, PIs(i).PropertyType)
                    Catch ex As Exception
                        Continue For
                    End Try

                    ' Read-only properties are skipped without error even when their value was
                    ' found in the stream.
                    If PIs(i).CanWrite Then
                        ' Restoring through the f_ setters marks each restored column dirty.
                        PIs(i).SetValue(Me, PropValue, Nothing)
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' The two arrays must have the same length. An exception inside the loop is swallowed, so
    ''' columns set before it keep their values. This path never calls NewDirtyCol.
    ''' </summary>
    Public Overloads Sub SetValue(F() As en_PFT, FV() As Object)
        ' The length check runs before any assignment, so a mismatch changes nothing; two fields
        ' with three values throws at once.
        If F.GetLength(0) <> FV.GetLength(0) Then Throw New Exception("赋值列个数与值个数不等。")
        Try
            For i As Integer = 0 To F.GetLength(0) - 1
                ' GetColName turns each enum into its lower-case column name, and a call with a
                ' string name resolves to the base SetValue, not this array overload.
                Me.SetValue(GetColName(F(i)), FV(i))
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The array overloads join the names through FS into one comma-separated list and pass it to
    ''' Update with a string; an empty array passes "".
    ''' </summary>
    Public Overloads Sub Update(F() As en_PFT)
        Update(FS(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F() As en_PFT)
        MyBase.Update(T, FS(F))
    End Sub
    Public Overloads Sub Update(mop As DataControl.Op, F() As en_PFT)
        MyBase.Update(mop, FS(F))
    End Sub
    ''' <summary>
    ''' The single-field overloads pass the same one name that FS would give for a one-element
    ''' array.
    ''' </summary>
    Public Overloads Sub Update(F As en_PFT)
        Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(T As SqlClient.SqlTransaction, F As en_PFT)
        Update(T, GetColName(F))
    End Sub
    Public Overloads Sub Update(mop As DataControl.Op, F As en_PFT)
        Update(mop, GetColName(F))
    End Sub
    ''' <summary>
    ''' Joins lower-case names from mCols: {e_Name, e_Ext} gives "name,ext". An empty array gives
    ''' "".
    ''' </summary>
    Public Function FS(F() As en_PFT) As String
        ' A one-element array returns its name with no comma; longer arrays start from the first
        ' name and prefix each later one with a comma, so three fields give three names and two
        ' commas.
        If F.Length = 0 Then Return ""
        If F.Length = 1 Then Return GetColName(F(0))
        Dim S As String = GetColName(F(0))
        For i As Integer = 1 To F.Length - 1
            S &= "," & GetColName(F(i))
        Next
        Return S
    End Function

    ''' <summary>
    ''' The default 1/1/1900 leaves CreationTime and DeleteTime unchanged. Every other field is
    ''' assigned, and so marked dirty. FI_ID is not touched.
    ''' </summary>
    Public Sub Fill_All(Optional p_Company_ID As Short = 0 _
, Optional p_Department_ID As Short = 0 _
, Optional p_Program_ID As Integer = 0 _
, Optional p_Folder As Long = 0 _
, Optional p_FF As Boolean = 0 _
, Optional p_ShortCut As Boolean = 0 _
, Optional p_Des_Lib_ID As Long = 0 _
, Optional p_Des_File As Long = 0 _
, Optional p_Name As String = "" _
, Optional p_Ext As String = "" _
, Optional p_Active_FV As Long = 0 _
, Optional p_Creater As Integer = 0 _
, Optional p_CreationTime As DateTime = #1/1/1900# _
, Optional p_ReadScope As Short = 0 _
, Optional p_ModifyScope As Short = 0 _
, Optional p_DeleteScope As Short = 0 _
, Optional p_AccessPassword As String = "" _
, Optional p_Ref_Count As Short = 0 _
, Optional p_KeyWord As String = "" _
, Optional p_Deleted As Boolean = 0 _
, Optional p_Deleter As Integer = 0 _
, Optional p_DeleteTime As DateTime = #1/1/1900# _
, Optional p_File_Remark As String = "" _
, Optional p_Hide As Boolean = 0 _
, Optional p_NetPath As String = "" _
, Optional p_F_Hide As Boolean = 0 _
, Optional p_Old_FI As Long = 0 _
, Optional p_File_Lib_ID As Integer = 0 _
, Optional p_NodeID As Microsoft.SqlServer.Types.SqlHierarchyId = Nothing _
, Optional p_New_ID As Long = 0 _
, Optional p_Old_ID As Long = 0 _
, Optional p_File_Data_Missed As Boolean = 0 _
, Optional p_Real_Deleted As Boolean = 0 _
, Optional p_CreaterName As String = "" _
, Optional p_Shared As Boolean = 0 _
, Optional p_Limited As Boolean = 0 _
)
        ' Calling with no arguments still overwrites every field but the two dates with zero,
        ' False or "", so a filled record is reset rather than left alone.
        f_Company_ID = p_Company_ID
        f_Department_ID = p_Department_ID
        f_Program_ID = p_Program_ID
        f_Folder = p_Folder
        f_FF = p_FF
        f_ShortCut = p_ShortCut
        f_Des_Lib_ID = p_Des_Lib_ID
        f_Des_File = p_Des_File
        f_Name = p_Name
        f_Ext = p_Ext
        f_Active_FV = p_Active_FV
        f_Creater = p_Creater
        ' Because 1/1/1900 is the sentinel, that exact date can never be written through this
        ' method; a caller needing it has to set f_CreationTime itself.
        If p_CreationTime <> #1/1/1900# Then
            f_CreationTime = p_CreationTime
        End If

        f_ReadScope = p_ReadScope
        f_ModifyScope = p_ModifyScope
        f_DeleteScope = p_DeleteScope
        f_AccessPassword = p_AccessPassword
        f_Ref_Count = p_Ref_Count
        f_KeyWord = p_KeyWord
        f_Deleted = p_Deleted
        f_Deleter = p_Deleter
        If p_DeleteTime <> #1/1/1900# Then
            f_DeleteTime = p_DeleteTime
        End If

        f_File_Remark = p_File_Remark
        f_Hide = p_Hide
        f_NetPath = p_NetPath
        f_F_Hide = p_F_Hide
        f_Old_FI = p_Old_FI
        f_File_Lib_ID = p_File_Lib_ID
        f_NodeID = p_NodeID
        f_New_ID = p_New_ID
        f_Old_ID = p_Old_ID
        f_File_Data_Missed = p_File_Data_Missed
        f_Real_Deleted = p_Real_Deleted
        f_CreaterName = p_CreaterName
        f_Shared = p_Shared
        f_Limited = p_Limited
    End Sub


    ''' <summary>
    ''' SmartQuery selects every column with the given filter, and each returned row becomes its own
    ''' t_PFT through the DataRow constructor; no matching rows gives an empty list.
    ''' </summary>
    Public Function ListMe(WhereField As String, WhereFieldValue As Object) As List(Of t_PFT)
        Dim L As New List(Of t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            L.Add(p1)
        Next
        Return L
    End Function
    Public Function ListMe(WhereField As String, WhereFieldValue() As Object) As List(Of t_PFT)
        Dim L As New List(Of t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            L.Add(p1)
        Next
        Return L
    End Function
    ''' <summary>
    ''' The id-list overload hands the ids to SmartQuery, and the result keeps the row order of the
    ''' returned table.
    ''' </summary>
    Public Function ListMe(IDList As List(Of Long)) As List(Of t_PFT)
        Dim L As New List(Of t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", IDList)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            L.Add(p1)
        Next
        Return L
    End Function
    ''' <summary>
    ''' Dictionary.Add throws on a repeated IDValue.
    ''' </summary>
    Public Function DictionaryMe(WhereField As String, WhereFieldValue As Object) As Dictionary(Of Long, t_PFT)
        ' Entries are keyed by each row's IDValue, so the dictionary is looked up by record id; no
        ' matching rows gives an empty dictionary.
        Dim D As New Dictionary(Of Long, t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            D.Add(p1.IDValue, p1)
        Next
        Return D
    End Function
    Public Function DictionaryMe(WhereField As String, WhereFieldValue() As Object) As Dictionary(Of Long, t_PFT)
        Dim D As New Dictionary(Of Long, t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", WhereField, WhereFieldValue)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            D.Add(p1.IDValue, p1)
        Next
        Return D
    End Function
    Public Function DictionaryMe(IDList As List(Of Long)) As Dictionary(Of Long, t_PFT)
        Dim D As New Dictionary(Of Long, t_PFT)
        Dim DT As DataTable = MyBase.SmartQuery("*", IDList)
        For i As Integer = 0 To DT.Rows.Count - 1
            Dim p1 As New t_PFT(DT.Rows(i))
            D.Add(p1.IDValue, p1)
        Next
        Return D
    End Function
    ''' <summary>
    ''' Each field binds to one control per instance, and registering a field twice throws.
    ''' </summary>
    Dim Dic_Field_Control As New Dictionary(Of en_PFT, Control)
    ''' <summary>
    ''' Radio pairs are kept apart from plain controls because one boolean field drives two buttons.
    ''' </summary>
    Dim Dic_Field_RadioButton As New Dictionary(Of en_PFT, Tuple(Of RadioButton, RadioButton))
    ''' <summary>
    ''' Clearing both dictionaries is the only way to rebind a field, since Add_ControlPair and
    ''' Add_RadioButtonPair throw when the field is already present.
    ''' </summary>
    Public Sub ClearControlPair()
        Dic_Field_Control.Clear()
        Dic_Field_RadioButton.Clear()
    End Sub
    Public Sub Add_ControlPair(Field As en_PFT, Ctrl As Control)
        Dic_Field_Control.Add(Field, Ctrl)
    End Sub
    Public Sub Add_RadioButtonPair(Field As en_PFT, RadioTrue As RadioButton, RadioFalse As RadioButton)
        Dim T As New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse)
        Dic_Field_RadioButton.Add(Field, T)
    End Sub
    ''' <summary>
    ''' Each control's assignment is guarded on its own, so one failed conversion leaves the rest
    ''' filled.
    ''' </summary>
    Public Sub Fill_Control_By_Object()
        ' The five type tests are separate Ifs, but these control classes do not derive from one
        ' another, so each control takes at most one branch and any other type is ignored.
        For Each KF As en_PFT In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(KF)
            If TypeOf (Ctrl) Is Label Then
                Try
                    ' A value that will not convert to text is caught here and the label keeps its
                    ' old text.
                    CType(Ctrl, Label).Text = GetValue(GetColName(KF))
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is TextBox Then
                Try
                    CType(Ctrl, TextBox).Text = GetValue(GetColName(KF))
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is ComboBox Then
                Try
                    ' A bound ComboBox is set by SelectedValue, an unbound one by Text.
                    If CType(Ctrl, ComboBox).DataSource Is Nothing Then
                        CType(Ctrl, ComboBox).Text = GetValue(GetColName(KF))
                    Else
                        CType(Ctrl, ComboBox).SelectedValue = GetValue(GetColName(KF))
                    End If
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is DateTimePicker Then
                Try
                    ' MinValue is skipped because it is outside the picker's range, so the picker
                    ' keeps its current value.
                    If Not GetValue(GetColName(KF)) = DateTime.MinValue Then
                        CType(Ctrl, DateTimePicker).Value = GetValue(GetColName(KF))
                    End If
                Catch ex As Exception

                End Try
            End If


            If TypeOf (Ctrl) Is CheckBox Then
                Try
                    CType(Ctrl, CheckBox).Checked = GetValue(GetColName(KF))
                Catch ex As Exception

                End Try
            End If
        Next

        For Each KF As en_PFT In Dic_Field_RadioButton.Keys
            Dim RT As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(KF)
            ' Item1 shows True and Item2 shows False.
            If Me.GetValue(GetColName(KF)) = True Then
                RT.Item1.Checked = True
                RT.Item2.Checked = False
            Else
                RT.Item1.Checked = False
                RT.Item2.Checked = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Date pickers, check boxes, radio pairs and bound combo boxes are left as they are.
    ''' </summary>
    Public Sub Fill_Control_By_EmptyObject()
        ' Only the controls are cleared; the object's own values are not changed.
        For Each KF As en_PFT In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(KF)
            If TypeOf (Ctrl) Is Label Then
                Try
                    CType(Ctrl, Label).Text = ""
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is TextBox Then
                Try
                    CType(Ctrl, TextBox).Text = ""
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is ComboBox Then
                Try
                    If CType(Ctrl, ComboBox).DataSource Is Nothing Then
                        CType(Ctrl, ComboBox).Text = ""
                    End If
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each control is written back through SetPropertyValue with the lower-case column name, and
    ''' every write has its own Try, so a failed conversion leaves that one field unchanged and the
    ''' rest still set.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each KF As en_PFT In Dic_Field_Control.Keys
            Dim Ctrl As Control = Dic_Field_Control(KF)
            If TypeOf (Ctrl) Is Label Then
                Try
                    SetPropertyValue(GetColName(KF), CType(Ctrl, Label).Text)
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is TextBox Then
                Try
                    SetPropertyValue(GetColName(KF), CType(Ctrl, TextBox).Text)
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is ComboBox Then
                Try
                    If CType(Ctrl, ComboBox).DataSource Is Nothing Then
                        SetPropertyValue(GetColName(KF), CType(Ctrl, ComboBox).Text)
                    Else
                        ' A bound ComboBox gives SelectedValue, which is Nothing when no item is
                        ' selected, so that is what the field receives.
                        SetPropertyValue(GetColName(KF), CType(Ctrl, ComboBox).SelectedValue)
                    End If
                Catch ex As Exception

                End Try
            End If

            If TypeOf (Ctrl) Is DateTimePicker Then
                Try
                    ' The picker's value is always written back, so a field that held
                    ' DateTime.MinValue, skipped when filling, comes back as whatever date the
                    ' picker was showing.
                    SetPropertyValue(GetColName(KF), CType(Ctrl, DateTimePicker).Value)
                Catch ex As Exception

                End Try
            End If


            If TypeOf (Ctrl) Is CheckBox Then
                Try
                    SetPropertyValue(GetColName(KF), CType(Ctrl, CheckBox).Checked)
                Catch ex As Exception

                End Try
            End If
        Next

        ' Only Item1 is read back.
        For Each KF As en_PFT In Dic_Field_RadioButton.Keys
            Dim RT As Tuple(Of RadioButton, RadioButton) = Dic_Field_RadioButton(KF)
            Try
                ' With neither button checked the field reads False, the same as when Item2 is
                ' checked.
                SetPropertyValue(GetColName(KF), RT.Item1.Checked)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Each call replaces this object's AfterEdit handler, so binding the same grid twice handles
    ''' each edit once.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1.Win.C1FlexGrid.C1FlexGrid)

        ' The query text from Get_Simple_SQL("") is passed through Translate_SQL_Alias before
        ' DC.GetTable loads it, and the grid's column names come from that table; AfterEdit maps
        ' them back with TryGetFieldName.
        Dim S As String = Get_Simple_SQL("")
        S = Translate_SQL_Alias(S)
        Dim DT As DataTable = DC.GetTable(S, True)
        fg.DataSource = DT
        ' The FI_ID column is passed to cfg_Hide_Columns after the grid has taken its columns from
        ' the new data source.
        C1_Common.CCommon.cfg_Hide_Columns(fg, c_FI_ID, False)
        ' RemoveHandler can take a new delegate because delegates compare by target and method, so
        ' the one added by an earlier call on this object is the one removed.
        RemoveHandler fg.AfterEdit, New C1.Win.C1FlexGrid.RowColEventHandler(AddressOf BindFlexGrid_AfterEdit)
        AddHandler fg.AfterEdit, New C1.Win.C1FlexGrid.RowColEventHandler(AddressOf BindFlexGrid_AfterEdit)
    End Sub

    ''' <summary>
    ''' This overload binds the caller's SQL as given; AfterEdit reads each row's id from the column
    ''' named by IDCol, so the result of S is expected to include it.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1.Win.C1FlexGrid.C1FlexGrid, S As String)

        Dim DT As DataTable = DC.GetTable(S, True)
        fg.DataSource = DT
        C1_Common.CCommon.cfg_Hide_Columns(fg, c_FI_ID, False)
        RemoveHandler fg.AfterEdit, New C1.Win.C1FlexGrid.RowColEventHandler(AddressOf BindFlexGrid_AfterEdit)
        AddHandler fg.AfterEdit, New C1.Win.C1FlexGrid.RowColEventHandler(AddressOf BindFlexGrid_AfterEdit)
    End Sub

    ''' <summary>
    ''' Raised after each saved grid edit, with the saved t_PFT as sender and the field name from
    ''' TryGetFieldName.
    ''' </summary>
    Public Event Object_AfterEdit(sender As Object, FieldName As String)
    ''' <summary>
    ''' Each edit is saved at once through a fresh t_PFT, not Me. A row with an id re-reads its
    ''' record and updates only the edited column. If the record is gone, the edit is dropped.
    ''' </summary>
    Private Sub BindFlexGrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim FG As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim sColName As String = FG.Cols(e.Col).Name
        Dim EditValue As Object = FG(e.Row, e.Col)
        ' TryGetFieldName maps the grid column's name to the object's field name, which
        ' SetValue_Dirty then uses.
        Dim ObjectField As String = TryGetFieldName(sColName)
        ' The new object is built with mTable, so a grid bound by an instance with a custom table
        ' name writes to that same table.
        Dim DialogObj As New t_PFT(mTable)
        ' DC.Isnull turns a null id cell into 0, and any id of 0 or less takes the insert branch
        ' below.
        Dim IDValue As Long = DC.Isnull(FG(e.Row, DialogObj.IDCol), 0)
        If IDValue > 0 Then
            If DialogObj.IDExistAndFill((IDValue)) Then
                ' SetValue_Dirty stores the value and marks that one column, so Update_DirtyCols
                ' writes only the edited cell's column.
                DialogObj.SetValue_Dirty(ObjectField, EditValue)
                DialogObj.Update_DirtyCols()
                RaiseEvent Object_AfterEdit(DialogObj, ObjectField)
            End If
        Else
            ' A row without an id inserts a new record holding only the edited column, then writes
            ' the new id back into the grid.
            DialogObj.SetValue_Dirty(ObjectField, EditValue)
            DialogObj.Insert()
            ' Writing the id back sends the next edit on the same row down the update path; a new
            ' row whose first edit inserts record 57 has its second edit update record 57.
            FG(e.Row, DialogObj.IDCol) = DialogObj.IDValue
            RaiseEvent Object_AfterEdit(DialogObj, ObjectField)
        End If
    End Sub
End Class

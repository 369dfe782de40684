' Stand-in for the C1 input controls (C1.Win.C1Input): the numeric box, the button, the
' drop-down box that opens a form of the program, and that form's base class.

Namespace C1.Win.C1Input

    ''' <summary>Buttons shown at the right of an input box.</summary>
    <Flags>
    Public Enum DropDownControlButtonFlags
        None = 0
        DropDown = 1
    End Enum

    ''' <summary>A plain button.</summary>
    Public Class C1Button
        Inherits Button
    End Class

    ''' <summary>A text box for a number: Value is the number typed (a Decimal) or DBNull when there is none.</summary>
    Public Class C1NumericEdit
        Inherits TextBox
        Implements ISupportInitialize
        Private _value As Object = DBNull.Value
        Private _setting As Boolean

        Public Event ValueChanged As EventHandler

        Public Property VisibleButtons As DropDownControlButtonFlags = DropDownControlButtonFlags.None
        Public Property ImagePadding As Padding

        Public Sub New()
            TextAlign = HorizontalAlignment.Right
        End Sub

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                Dim v As Object = DBNull.Value
                If value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso IsNumeric(value) Then v = CDec(value)
                _setting = True
                Try
                    Text = If(IsDBNull(v), "", CDec(v).ToString())
                Finally
                    _setting = False
                End Try
                SetValue(v)
            End Set
        End Property

        Private Sub SetValue(v As Object)
            If Object.Equals(v, _value) Then Return
            _value = v
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If _setting Then Return
            Dim d As Decimal
            SetValue(If(Decimal.TryParse(Text, d), CObj(d), DBNull.Value))
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
            Dim nf As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
            Dim s As String = e.KeyChar.ToString()
            If s = nf.NumberDecimalSeparator OrElse s = nf.NegativeSign Then Return
            e.Handled = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' A text box with a drop-down button that opens the form named by DropDownFormClassName (a
    ''' DropDownForm of the program) under it. The form sets Value and closes itself. The box can also be a
    ''' grid column's Editor.
    ''' </summary>
    Public Class C1DropDownControl
        Inherits TextBox
        Implements ISupportInitialize, C1.Win.C1FlexGrid.IGridCellEditor

        Private ReadOnly _button As Button
        Private _form As DropDownForm
        Private _value As Object
        Private _setting As Boolean

        Public Property DropDownFormClassName As String = ""
        Public Property ImagePadding As Padding
        ''' <summary>Opens the drop-down when a key is typed in the box.</summary>
        Public Property AutoOpen As Boolean
        Public Property DateTimeInput As Boolean = True
        Public Property NumericInput As Boolean = True

        Public Sub New()
            _button = New Button() With {.Text = "▼", .Dock = DockStyle.Right, .Width = 18, .TabStop = False, .Cursor = Cursors.Default, .FlatStyle = FlatStyle.Flat}
            _button.FlatAppearance.BorderSize = 0
            AddHandler _button.Click, Sub(s, e) OpenDropDown()
            Controls.Add(_button)
        End Sub

        Private _visibleButtons As DropDownControlButtonFlags = DropDownControlButtonFlags.DropDown
        Public Property VisibleButtons As DropDownControlButtonFlags
            Get
                Return _visibleButtons
            End Get
            Set(value As DropDownControlButtonFlags)
                _visibleButtons = value
                _button.Visible = (value And DropDownControlButtonFlags.DropDown) <> 0
            End Set
        End Property

        ''' <summary>The value: what the drop-down form set, or the text typed.</summary>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                _setting = True
                Try
                    Text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
                Finally
                    _setting = False
                End Try
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not _setting Then _value = Text
        End Sub

        ''' <summary>The drop-down form, made from DropDownFormClassName on first use.</summary>
        Public ReadOnly Property DropDownForm As DropDownForm
            Get
                If _form Is Nothing OrElse _form.IsDisposed Then
                    _form = CreateForm()
                End If
                Return _form
            End Get
        End Property

        Private Function CreateForm() As DropDownForm
            If String.IsNullOrEmpty(DropDownFormClassName) Then Return Nothing
            Dim t As Type = Nothing
            For Each asm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                t = asm.GetType(DropDownFormClassName, False, True)
                If t IsNot Nothing Then Exit For
            Next
            If t Is Nothing Then Throw New TypeLoadException("Drop-down form class not found: " & DropDownFormClassName)
            Dim f As DropDownForm = DirectCast(Activator.CreateInstance(t), DropDownForm)
            f.Attach(Me)
            Return f
        End Function

        Friend ReadOnly Property IsDroppedDown As Boolean
            Get
                Return _form IsNot Nothing AndAlso Not _form.IsDisposed AndAlso _form.Visible
            End Get
        End Property

        ''' <summary>Shows the drop-down form under the box (raising its Open event).</summary>
        Public Sub OpenDropDown()
            Dim f As DropDownForm = DropDownForm
            If f Is Nothing OrElse f.Visible Then Return
            f.RaiseOpen()
            Dim pt As Point = PointToScreen(New Point(0, Height))
            f.StartPosition = FormStartPosition.Manual
            f.Location = pt
            f.Show(FindForm())
            f.Activate()
        End Sub

        ''' <summary>The form closed: a grid that edits with this box takes the value.</summary>
        Friend Sub DropDownClosed()
            Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(Parent, C1.Win.C1FlexGrid.C1FlexGrid)
            If grid IsNot Nothing Then grid.EditorFinished(True) Else Focus()
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Down AndAlso e.Alt OrElse e.KeyCode = Keys.F4 Then
                OpenDropDown()
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If AutoOpen AndAlso Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then OpenDropDown()
        End Sub

        Private Sub SetEditValue(value As Object) Implements C1.Win.C1FlexGrid.IGridCellEditor.SetEditValue
            Me.Value = value
        End Sub

        Private Function GetEditValue() As Object Implements C1.Win.C1FlexGrid.IGridCellEditor.GetEditValue
            Return Value
        End Function

        Private ReadOnly Property KeepsEditing As Boolean Implements C1.Win.C1FlexGrid.IGridCellEditor.KeepsEditing
            Get
                Return IsDroppedDown
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Base of the program's drop-down forms: borderless, shown under its C1DropDownControl (OwnerControl),
    ''' raising Open each time it opens and closing itself with CloseDropDown.
    ''' </summary>
    Public Class DropDownForm
        Inherits Form
        Private _owner As C1DropDownControl

        Public Event Open As EventHandler

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
        End Sub

        Public ReadOnly Property OwnerControl As C1DropDownControl
            Get
                Return _owner
            End Get
        End Property

        Friend Sub Attach(owner As C1DropDownControl)
            _owner = owner
        End Sub

        Friend Sub RaiseOpen()
            RaiseEvent Open(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Hides the form; the owner box keeps the Value the form set.</summary>
        Public Sub CloseDropDown()
            Hide()
            _owner?.DropDownClosed()
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            ' closing by the user hides the form so that it can open again
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                CloseDropDown()
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

End Namespace

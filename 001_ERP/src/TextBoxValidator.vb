Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' Checks the text boxes given to it when they lose focus: required, of the data type, within the
''' minimum and maximum, matching the regular expression. A box in error gets InvalidBackColor and
''' the message (with its display name) in ErrorProvider, TooltipProvider and DisplayControl; a
''' correct box gets its colour back and the message is cleared. Enabled False stops all checks.
''' </summary>
Public Class TextBoxValidator
    Inherits Component

    Private Class Rule
        Public CustomValidationEnabled As Boolean
        Public DataType As DataTypeConstants = DataTypeConstants.StringType
        Public DisplayName As String = ""
        Public MaxValue As String = ""
        Public MinValue As String = ""
        Public RegularExpression As String = ""
        Public Required As Boolean
        Public NormalBackColor As Color
    End Class
    Private ReadOnly Rules As New Dictionary(Of TextBox, Rule)

    Public Property Enabled As Boolean = True
    Public Property DisplayControl As Control
    Public Property ErrorProvider As ErrorProvider
    Public Property InvalidBackColor As Color = Color.FromArgb(255, 128, 128)
    Public Property TooltipProvider As ToolTip

    Public Sub New(ByVal Container As IContainer)
        Container.Add(Me)
    End Sub

    Private Function RuleOf(ByVal tb As TextBox) As Rule
        Dim R As Rule = Nothing
        If Not Rules.TryGetValue(tb, R) Then
            R = New Rule With {.NormalBackColor = tb.BackColor}
            Rules.Add(tb, R)
            AddHandler tb.Validating, AddressOf TextBox_Validating
        End If
        Return R
    End Function
    Public Sub SetCustomValidationEnabled(ByVal tb As TextBox, ByVal Value As Boolean)
        RuleOf(tb).CustomValidationEnabled = Value
    End Sub
    Public Sub SetDataType(ByVal tb As TextBox, ByVal Value As DataTypeConstants)
        RuleOf(tb).DataType = Value
    End Sub
    Public Sub SetDisplayName(ByVal tb As TextBox, ByVal Value As String)
        RuleOf(tb).DisplayName = If(Value, "")
    End Sub
    Public Sub SetMaxValue(ByVal tb As TextBox, ByVal Value As String)
        RuleOf(tb).MaxValue = If(Value, "")
    End Sub
    Public Sub SetMinValue(ByVal tb As TextBox, ByVal Value As String)
        RuleOf(tb).MinValue = If(Value, "")
    End Sub
    Public Sub SetRegularExpression(ByVal tb As TextBox, ByVal Value As String)
        RuleOf(tb).RegularExpression = If(Value, "")
    End Sub
    Public Sub SetRequired(ByVal tb As TextBox, ByVal Value As Boolean)
        RuleOf(tb).Required = Value
    End Sub

    ''' <summary>
    ''' The error of the box's text under its rule, or "" when it is correct. An empty box is correct
    ''' unless required; numbers are compared with the minimum and maximum, text by its length.
    ''' </summary>
    Private Function Check(ByVal R As Rule, ByVal T As String) As String
        Dim Name As String = If(R.DisplayName = "", "此项", R.DisplayName)
        If T = "" Then
            If R.Required Then Return Name & "必须填写。"
            Return ""
        End If
        Dim V As Double
        Select Case R.DataType
            Case DataTypeConstants.Int16Type
                Dim I As Short
                If Not Short.TryParse(T, I) Then Return Name & "必须是整数。"
                V = I
            Case DataTypeConstants.SingleType
                Dim S As Single
                If Not Single.TryParse(T, S) Then Return Name & "必须是数字。"
                V = S
            Case Else
                V = T.Length
        End Select
        Dim Lim As Double
        If R.MinValue <> "" AndAlso Double.TryParse(R.MinValue, Lim) AndAlso V < Lim Then
            Return Name & If(R.DataType = DataTypeConstants.StringType, "的长度不能少于", "不能小于") & R.MinValue & "。"
        End If
        If R.MaxValue <> "" AndAlso Double.TryParse(R.MaxValue, Lim) AndAlso V > Lim Then
            Return Name & If(R.DataType = DataTypeConstants.StringType, "的长度不能超过", "不能大于") & R.MaxValue & "。"
        End If
        If R.RegularExpression <> "" AndAlso Not Regex.IsMatch(T, R.RegularExpression) Then Return Name & "的格式不正确。"
        Return ""
    End Function

    Private Sub TextBox_Validating(sender As Object, e As CancelEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        Dim R As Rule = Rules(tb)
        Dim Msg As String = ""
        If Enabled AndAlso R.CustomValidationEnabled Then Msg = Check(R, tb.Text.Trim)
        tb.BackColor = If(Msg = "", R.NormalBackColor, InvalidBackColor)
        If ErrorProvider IsNot Nothing Then ErrorProvider.SetError(tb, Msg)
        If TooltipProvider IsNot Nothing Then TooltipProvider.SetToolTip(tb, Msg)
        If DisplayControl IsNot Nothing Then DisplayControl.Text = Msg
    End Sub
End Class

''' <summary>
''' The kind of value a TextBoxValidator accepts in a text box.
''' </summary>
Public Enum DataTypeConstants
    StringType = 0
    Int16Type = 1
    SingleType = 2
End Enum

''' <summary>
''' The edits made in an editor before Save, in the order they were made (see t_EditMsg).
''' </summary>
Public Class Edits
    Inherits System.Collections.ObjectModel.Collection(Of t_EditMsg)
End Class

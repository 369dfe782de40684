''' <summary>
''' What Save does with an edited record: insert it, update it or delete it.
''' </summary>
Public Enum VbEditState
    Insert = 1
    Update = 2
    Delete = 3
End Enum

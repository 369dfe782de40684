' Stand-in for the C1 shared enumeration C1.Framework.AutoSizeElement that the designers set on
' ribbons, status bars and split containers.

Namespace C1.Framework

    ''' <summary>Which dimension of an element sizes itself to the content.</summary>
    Public Enum AutoSizeElement
        Width = 1
        Both = 2
    End Enum

End Namespace

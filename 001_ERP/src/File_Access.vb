''' <summary>
''' The right asked for on a file or folder of a file library (t_PFT.Is_Accessible_For_HR and the
''' library, limited-folder and share-folder checks). Each right includes the ones below it: whoever
''' may delete may also write and read, whoever may write may read.
''' </summary>
Public Enum File_Access
    Read = 1
    Write = 2
    Delete = 3
End Enum

''' <summary>
''' Type of PDFolder.PD, the file system a PDFolder entry belongs to (PD_Index is its position and
''' Folder the FI_ID of the folder in it). No member of it is read by the programs.
''' </summary>
Public Class File_System
End Class

''' <summary>
''' The key of one file-library entry (t_PFT.PFT_Index): the library, the entry's FI_ID in the
''' library's PFT table and its place in the folder tree (NodeID).
''' </summary>
Public Structure PFT_Index
    Public File_Lib_ID As Integer
    Public FI_ID As Long
    Public NodeID As Microsoft.SqlServer.Types.SqlHierarchyId
End Structure

''' <summary>
''' File-library helpers the entry code (t_PFT) calls under the short name PF, for the signed-in
''' user (theRole).
''' </summary>
Public Module PF
    ''' <summary>
    ''' The entries directly in Folder with their active versions (t_PFT.dtGetDirectSubFiles), the
    ''' table the upload comparison matches local names against.
    ''' </summary>
    Public Function dtGetFile(Folder As t_PFT) As DataTable
        Return Folder.dtGetDirectSubFiles()
    End Function
    ''' <summary>
    ''' Whether the signed-in user may delete (and so overwrite) the entry.
    ''' </summary>
    Public Function CheckFileAccess_Deletable(PFT As t_PFT) As Boolean
        Return PFT.Is_Accessible_For_HR(theRole.HR_ID, File_Access.Delete)
    End Function
End Module

''' <summary>
''' The kinds of file library (File_Lib.File_Lib_Type_ID). The owner of a library (File_Lib.Owner_ID)
''' is read by its kind: an HR_ID, a Department_ID or a Program_ID.
''' </summary>
Public Class t_File_Lib_Type
    Public Enum File_Lib_Type
        ''' <summary>A person's own library; Owner_ID is the HR_ID (Role.File_Lib).</summary>
        FHR = 1
        ''' <summary>A department's library; Owner_ID is the Department_ID (Get_Dep_File_Lib).</summary>
        Department = 2
        ''' <summary>A program's (project's) library; Owner_ID is the Program_ID (Get_Pro_File_Lib).</summary>
        Program = 3
    End Enum
End Class

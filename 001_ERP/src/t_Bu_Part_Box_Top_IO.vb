''' <summary>Table: Bu_Part_Box_Top_IO (t_Bu_Part_Box_Top_IO)
''' A stock movement of a top box (pallet) in a business unit's box IO table (name per unit,
''' t_Bu_Part_Box_Definition.f_Bu_Part_Box_Top_IO); the columns are those of t_Bu_Part_Box_IO_Base.
''' </summary>
Public Class t_Bu_Part_Box_Top_IO
    Inherits t_Bu_Part_Box_IO_Base

    Public Sub New(UserDefineTableName As String, Dr As DataRow)
        MyBase.New(UserDefineTableName, Dr)
    End Sub
End Class

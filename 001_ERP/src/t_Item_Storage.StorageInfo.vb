''' <summary>
''' The rest of t_Item_Storage: members that take a business unit (Bu).
''' </summary>
Partial Public Class t_Item_Storage
    ''' <summary>
    ''' The storage places of an item in a unit's books of one kind, as one line
    ''' ("area.unit qty; ..."): the storage-area stock (Account_Storage_Part2_Definition) rows of
    ''' the unit (Bu_ID, the key of its definition) whose quantity is not zero.
    ''' </summary>
    Public Shared Function Get_Item_Storage_Info(Bu_ID As Integer, Ac As Ac_Book_Type, Item_ID As Integer) As String
        Dim Def As New t_Account_Storage_Part2_Definition(CLng(Bu_ID))
        If DC.NotNull(Def.f_Table_Storage_Inv) = "" Then Return ""
        Dim dt As DataTable = ERP_Sql.PTable("Select S.Ist_No, S.Ist_Name, SS.Ist_Name As Sub_Name, Sum(V.Qty) As Qty " &
            "From [" & Def.f_Table_Storage_Inv & "] As V " &
            "Inner Join Item_Storage As S On S.Ist_ID=V.Ist_ID " &
            "Left Join Item_Storage_Sub As SS On SS.Sub_Ist_ID=V.Sub_Ist_ID " &
            "Where V.Item_ID=@p0 And S.Ac_Type=@p1" &
            " Group By S.Ist_No, S.Ist_Name, SS.Ist_Name Having Sum(V.Qty)<>0 Order By S.Ist_No", Item_ID, CInt(Ac))
        Dim L As New List(Of String)
        For Each dr As DataRow In dt.Rows
            Dim N As String = (DC.NotNull(dr("Ist_No")) & " " & DC.NotNull(dr("Ist_Name"))).Trim
            If DC.NotNull(dr("Sub_Name")) <> "" Then N &= "." & dr("Sub_Name")
            L.Add(N & " " & DC.FormatDot4(dr("Qty")))
        Next
        Return String.Join("; ", L)
    End Function
End Class

Imports ERP

''' <summary>
''' The incoming-goods record (DS_Item_Income) a dialog works on, shown read-only beside it:
''' supplier, date, item, lot and quantity, packing, destination, who handed it to inspection and
''' the inspection result. The host sets II, then calls Ini.
''' </summary>
Public Class ucII

    ''' <summary>The record shown; Nothing shows an empty list.</summary>
    Public Property II As t_DS_Item_Income

    ''' <summary>
    ''' Fills the list from II, one caption and value a row.
    ''' </summary>
    Public Sub Ini()
        fgII.Rows.Count = 1
        fgII.Cols.Count = 2
        fgII.Rows.Fixed = 1
        fgII.Cols.Fixed = 1
        fgII(0, 0) = "项目"
        fgII(0, 1) = "内容"
        If II Is Nothing Then
            lblTitle.Text = "来料记录"
            Exit Sub
        End If

        lblTitle.Text = "来料记录 DII" & II.IDValue
        Dim Im As t_Item = II.objItem_ID
        Dim VRD As t_Item_Version = II.objIV_ID
        Add_Row("供应商", II.f_Supplier_ID & " " & II.f_Supplier_Name)
        Add_Row("日期", II.f_DII_Date.ToShortDateString)
        Add_Row("Item_ID", II.f_Item_ID)
        If Im IsNot Nothing Then
            Add_Row("名称", Im.f_Item_Name & " " & Im.f_Item_Spec2)
            Add_Row("物料编码", Im.f_Item & If(VRD Is Nothing, "", " " & VRD.f_Item_Version))
        End If
        Add_Row("批次:数量", II.f_DII_LotNo & " : " & DataControl.DC.FormatDot4(II.f_DII_Qty) & II.f_DII_Unit)
        Add_Row("包装", DataControl.DC.FormatDot4(II.f_DII_Package_Qty))
        Add_Row("去向", II.Destination())
        Add_Row("交检", II.Get_Commit_To_Check_Info())
        If II.f_Income_Check_Report_Commited Then
            Add_Row("检验", II.f_Income_Check_Report_Commited_By_Who_Name & " " & II.f_Income_Check_Result_Good_Description)
        End If
        fgII.AutoSizeCols()
    End Sub

    Private Sub Add_Row(ByVal Caption As String, ByVal Value As Object)
        Dim R As C1.Win.C1FlexGrid.Row = fgII.Rows.Add()
        fgII(R.Index, 0) = Caption
        fgII(R.Index, 1) = Value
    End Sub

End Class

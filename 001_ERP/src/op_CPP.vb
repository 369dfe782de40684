''' <summary>
''' Operations on customers, programs, prices and sales that the sale office and logistics start: the program
''' a facility buys a product under, the sale lines entered by hand (opening balance, tooling, other receipts,
''' quality fees, other deductions) and their edits, pricing sales from their contracts, and the carriers (LC).
''' Each returns the Op it ran, or Nothing when the user cancelled or the job failed.
''' </summary>
Public Class op_CPP

    ''' <summary>
    ''' The program under which facility CF_ID buys product Product_ID: a program of the product (PM_PD) that the
    ''' facility takes (Cu_PM), else the product's own program; 0 when neither is known.
    ''' </summary>
    Public Shared Function Get_Program_ID_By_Product_ID_CF_ID(ByVal Product_ID As Object, ByVal CF_ID As Object) As Integer
        Dim P As Integer = CInt(DC.Isnull(Product_ID, 0))
        Dim C As Integer = CInt(DC.Isnull(CF_ID, 0))
        Dim r As DataRow = ERP_Sql.PRow("Select Top 1 PM_PD.Program_ID From PM_PD Inner Join Cu_PM On Cu_PM.Program_ID=PM_PD.Program_ID" &
                                        " Where PM_PD.Product_ID=@p0 And Cu_PM.CF_ID=@p1 Order By PM_PD.Program_ID", P, C)
        If r IsNot Nothing Then Return CInt(DC.Isnull(r("Program_ID"), 0))
        r = ERP_Sql.PRow("Select Program_ID From Product Where Product_ID=@p0", P)
        If r IsNot Nothing Then Return CInt(DC.Isnull(r("Program_ID"), 0))
        Return 0
    End Function

    ''' <summary>
    ''' Enters a sale line of title Title (2300 opening balance, 2305 tooling, 2349 other receipt, 2351 quality
    ''' fee, 2399 other deduction) for facility CF_ID of unit B, in the sale value dialog; Book, when given, is
    ''' the account book the line is booked to. The line is saved when the dialog is confirmed.
    ''' </summary>
    Public Shared Function op_Sale_Value_Other_Input(ByVal B As Bu, ByVal CF_ID As Integer, ByVal Title As Integer, Optional ByVal Book As Ac_Book = Nothing) As Op
        Dim CF As New t_Customer_Facility(CLng(CF_ID))
        Dim SV As New t_sale_value With {.Bu = B}
        SV.f_Bu_ID = B.ID
        SV.f_Company_ID = B.Company.ID
        SV.f_CF_ID = CF_ID
        SV.f_Customer_ID = CF.f_Customer_ID
        SV.f_CF_Name = CF.GetShowName
        SV.f_Currency = CF.f_CF_Currency
        SV.f_Ac_Title_ID = Title
        SV.f_Ac_IO = 1
        SV.f_S_Date = DC.Get_Db_Today
        If Book IsNot Nothing Then SV.f_Ac_Book_ID = Book.ID
        SV.f_S_TaxRate = ERP_RALDATEC.ConstTaxRate
        Return Edit_And_Save(SV)
    End Function

    ''' <summary>
    ''' Enters a new hand-entered sale line as a copy of SV (same unit, facility, title, product and prices, dated
    ''' today, not reconciled, not invoiced).
    ''' </summary>
    Public Shared Function op_Sale_Value_Other_Input_Copy(ByVal SV As t_sale_value) As Op
        Dim N As New t_sale_value With {.Bu = SV.Bu}
        For Each C As String In New String() {t_sale_value.c_Bu_ID, t_sale_value.c_Company_ID, t_sale_value.c_CF_ID, t_sale_value.c_Customer_ID,
                                              t_sale_value.c_CF_Name, t_sale_value.c_Currency, t_sale_value.c_Ac_Title_ID, t_sale_value.c_Ac_IO,
                                              t_sale_value.c_Ac_Book_ID, t_sale_value.c_Program_ID, t_sale_value.c_Product_ID, t_sale_value.c_PS_ID,
                                              t_sale_value.c_Item_ID, t_sale_value.c_IV_ID, t_sale_value.c_S_Qty, t_sale_value.c_S_Price,
                                              t_sale_value.c_S_TaxRate, t_sale_value.c_Invoice_Item_No, t_sale_value.c_Invoice_Item_Name,
                                              t_sale_value.c_Invoice_Item_Spec, t_sale_value.c_SV_Remark}
            If SV.GetValue(C) IsNot Nothing Then N.SetValue_Dirty(C, SV.GetValue(C))
        Next
        N.f_S_Date = DC.Get_Db_Today
        N.Recal_Value_By_Price()
        Return Edit_And_Save(N)
    End Function

    ''' <summary>
    ''' Edits the hand-entered sale line SV_ID in the sale value dialog.
    ''' </summary>
    Public Shared Function op_Sale_Value_Other_Input_Update(ByVal SV_ID As Long) As Op
        Return Edit_And_Save(New t_sale_value(SV_ID))
    End Function

    ''' <summary>
    ''' Edits the price of sale SV_ID in the sale value dialog.
    ''' </summary>
    Public Shared Function op_Sale_Value_Update(ByVal SV_ID As Long) As Op
        Return Edit_And_Save(New t_sale_value(SV_ID))
    End Function

    Private Shared Function Edit_And_Save(ByVal SV As t_sale_value) As Op
        Dim F As New frmSaleValue(SV)
        If F.ShowDialog() <> DialogResult.OK Then Return Nothing
        Return F.Saved_Op
    End Function

    ''' <summary>
    ''' Deletes the hand-entered sale line SV_ID after confirmation; a line already linked to an invoice is refused.
    ''' </summary>
    Public Shared Function op_Sale_Value_Other_Input_Delete(ByVal SV_ID As Long) As Op
        Dim r As DataRow = ERP_Sql.PRow("Select Count(*) As N From SV_CII Where SV_ID=@p0", SV_ID)
        If r IsNot Nothing AndAlso CInt(r("N")) > 0 Then
            MsgBox("该销售项已开票，不能删除。")
            Return Nothing
        End If
        If MsgBox("确定删除该销售项吗？", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(op_Code.销售价格, "删除销售项", True, True, "")
            Dim SV As New t_sale_value(mop, SV_ID)
            SV.Delete(mop)
            mop.Commit()
            mop.OP_Result = SV_ID
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("删除失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Prices the sales of the list (SV_IDs) from their contracts (t_sale_value.Update_Price_Value_By_Contract)
    ''' in one transaction; reconciled sales and sales without a contract are left as they are. The number of
    ''' sales priced is the Op's OP_Result and is shown.
    ''' </summary>
    Public Shared Function op_Sale_Value_Input_By_Contract(ByVal List As ArrayList) As Op
        Dim mop As Op = Nothing
        Dim N As Integer = 0
        Try
            mop = New Op(op_Code.销售价格, "按合同价格计算销售金额", True, True, "")
            For Each X As Object In List
                If X Is Nothing OrElse IsDBNull(X) Then Continue For
                Dim SV As New t_sale_value(mop, CLng(X))
                If SV.IDValue <= 0 OrElse SV.f_Checked Then Continue For
                If t_Cu_Pr.Try_To_Get_Price_For_Sale(SV) Is Nothing Then Continue For
                SV.Update_Price_Value_By_Contract()
                SV.Update_DirtyCols(mop)
                N += 1
            Next
            mop.Commit()
            mop.OP_Result = N
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("按合同计算价格失败：" & ex.Message)
            Return Nothing
        End Try
        MsgBox("已按合同价格更新 " & N & " 条销售记录。")
        Return mop
    End Function

    ''' <summary>
    ''' Adds a carrier (LC) under the name the user types; Nothing when no name is given.
    ''' </summary>
    Public Shared Function op_Delivery_Company_New() As Op
        Dim Name As String = InputBox("物流公司名称：", "新的物流公司").Trim
        If Name = "" Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "新的物流公司", True, True, "")
            mop.OP_Result = mop.Insert("LC", "LC_Name", New Object() {Name}, "LC_ID")
            mop.Commit()
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function

    ''' <summary>
    ''' Renames carrier LC_ID to the name the user types; Nothing when the name is empty or unchanged.
    ''' </summary>
    Public Shared Function op_Delivery_Company_Update(ByVal LC_ID As Object) As Op
        Dim r As DataRow = ERP_Sql.PRow("Select LC_Name From LC Where LC_ID=@p0", CLng(LC_ID))
        If r Is Nothing Then Return Nothing
        Dim Old As String = DC.NotNull(r("LC_Name"))
        Dim Name As String = InputBox("物流公司名称：", "修改物流公司信息", Old).Trim
        If Name = "" OrElse Name = Old Then Return Nothing
        Dim mop As Op = Nothing
        Try
            mop = New Op(0, "修改物流公司信息", True, True, "")
            mop.Update("LC", "LC_Name", New Object() {Name}, "LC_ID", CLng(LC_ID))
            mop.Commit()
            mop.OP_Result = LC_ID
        Catch ex As Exception
            If mop IsNot Nothing Then Op.AfterFail(mop)
            MsgBox("保存失败：" & ex.Message)
            Return Nothing
        End Try
        Return mop
    End Function
End Class

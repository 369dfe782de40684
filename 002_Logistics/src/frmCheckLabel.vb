' Checks a scanned label's storage status when Enter is pressed in the text box. The trimmed text
' is tried as a lot item label, a middle box label and a top box label. Each kind that decodes is
' looked up and its box inventory info fetched, and Check_Box_Storage_Info_Oneness_Status decides
' the result. The result text goes to LabelResult, in green when the data is normal and in red
' otherwise. Lookup failures are shown in a message box and stop processing for that label kind.
Imports DataControl
Imports ERP
Public Class frmCheckLabel
    Private Sub txtBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBox.KeyPress
        ' Only Enter (Chr(13)) starts processing; other keystrokes just build up the text.
        If e.KeyChar = Chr(13) Then
            Dim x As String = txtBox.Text.Trim
            Call Process_Input_Load(x)
        End If
    End Sub

    Private Sub Process_Input_Load(ByVal X As String)
        Dim MLi As t_Supplier_Manu_Lot_Item
        Dim LM As t_Supplier_Manu_Middle_Box
        Dim LT As t_Supplier_Manu_Top_Box
        ' The same text goes to all three decoders. If more than one returns an object, each is
        ' processed in turn below, and the last one to reach the check sets LabelResult.
        MLi = RaldatecBarcode.DeCode_Supplier_Manu_Lot_Package(X)
        LM = RaldatecBarcode.DeCode_Supplier_Manu_Middle_Box(X)
        LT = RaldatecBarcode.DeCode_Supplier_Manu_Top_Box(X)
        '判断是否合法
        If MLi Is Nothing And LM Is Nothing And LT Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_A_Legal_Label), , "发货选择包装")
            Me.txtBox.Text = ""
            Exit Sub
        End If

        ' The box is cleared before processing, so the next scan starts from empty text even when
        ' a later step fails.
        Me.txtBox.Text = ""
        If MLi IsNot Nothing Then
            Process_Mi_Load(MLi)
        End If
        If LM IsNot Nothing Then
            Process_MM_Load(LM)
        End If

        If LT IsNot Nothing Then
            Process_MT_Load(LT)
        End If
    End Sub

    Private Sub Process_Mi_Load(ByVal Li As t_Supplier_Manu_Lot_Item)
        '1.判断是否存在
        If Not Li.IDExistAndFill(Li.f_SMLI_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Me.txtBox.Focus()
            Exit Sub

        End If
        '4.获取Item的字段,看有无已入中包装或者大包装,有则不能再入
        Dim tdiii As t_DS_Item_Income_Item = Li.Get_DIII_And_Everything
        ' A lot item is refused if it is already in a middle box or a top box; an ID of zero or
        ' less means not boxed.
        If tdiii.f_SMM_ID > 0 Or tdiii.f_SMT_ID > 0 Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Already_In_Box), , "选择包装")
            Exit Sub
        End If

        '5.获取库存
        Dim tInfo As t_Bu_Part_Box_Basic
        ' The income record supplies the Bu ID, which selects the Bu whose part box definition
        ' returns the inventory info.
        Dim tdii As New t_DS_Item_Income(Li.f_DII_ID)
        tInfo = ERP_RALDATEC.RALDATEC.GetBu(tdii.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(Li)
        If tInfo Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Inv_Info_Null))
            Exit Sub
        End If

        Dim Err As t_Bu_Part_Box_Definition.Label_Err = t_DS_Item_Income.Check_Box_Storage_Info_Oneness_Status(tInfo)
        Me.LabelResult.Text = t_Bu_Part_Box_Definition.Get_Label_Err(Err)
        ' Only 资料正常 shows green (0, 192, 0); any other error code shows red.
        If Err = t_Bu_Part_Box_Definition.Label_Err.资料正常 Then
            Me.LabelResult.ForeColor = Color.FromArgb(0, 192, 0)
        Else
            Me.LabelResult.ForeColor = Color.Red
        End If
    End Sub

    Private Sub Process_MM_Load(ByVal LM As t_Supplier_Manu_Middle_Box)
        '1.判断是否存在
        If Not LM.IDExistAndFill(LM.f_SMM_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        '4.获取MM的字段
        If LM.Get_DIII_And_Everything.f_SMT_ID > 0 Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Already_In_Box), , "选择包装")
            Exit Sub
        End If
        '5.获取库存
        Dim tInfo As t_Bu_Part_Box_Middle
        Dim tdii As New t_DS_Item_Income(LM.f_DII_ID)
        tInfo = ERP_RALDATEC.RALDATEC.GetBu(tdii.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LM)
        If tInfo Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Inv_Info_Null))
            Exit Sub
        End If

        Dim Err As t_Bu_Part_Box_Definition.Label_Err = t_DS_Item_Income.Check_Box_Storage_Info_Oneness_Status(tInfo)
        Me.LabelResult.Text = t_Bu_Part_Box_Definition.Get_Label_Err(Err)
        If Err = t_Bu_Part_Box_Definition.Label_Err.资料正常 Then
            Me.LabelResult.ForeColor = Color.FromArgb(0, 192, 0)
        Else
            Me.LabelResult.ForeColor = Color.Red
        End If

    End Sub

    Private Sub Process_MT_Load(ByVal LT As t_Supplier_Manu_Top_Box)
        '1.判断是否存在
        If Not LT.IDExistAndFill(LT.f_SMT_ID) Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Not_Exist), , "选择包装")
            Me.txtBox.Focus()
            Exit Sub
        End If
        '4.获取大包装的字段
        LT.Get_DIII()
        '5.获取库存
        Dim tInfo As t_Bu_Part_Box_Top
        Dim tdii As New t_DS_Item_Income(LT.f_DII_ID)
        tInfo = ERP_RALDATEC.RALDATEC.GetBu(tdii.f_Bu_ID).Part_Box_Definition.Get_Box_Inv_Info(LT)
        If tInfo Is Nothing Then
            MsgBox(t_Bu_Part_Box_Definition.Get_Label_Err(t_Bu_Part_Box_Definition.Label_Err.Inv_Info_Null))
            Exit Sub
        End If

        ' All three label kinds end in this same check routine and colouring step.
        Dim Err As t_Bu_Part_Box_Definition.Label_Err = t_DS_Item_Income.Check_Box_Storage_Info_Oneness_Status(tInfo)
        Me.LabelResult.Text = t_Bu_Part_Box_Definition.Get_Label_Err(Err)
        If Err = t_Bu_Part_Box_Definition.Label_Err.资料正常 Then
            Me.LabelResult.ForeColor = Color.FromArgb(0, 192, 0)
        Else
            Me.LabelResult.ForeColor = Color.Red
        End If

    End Sub

End Class

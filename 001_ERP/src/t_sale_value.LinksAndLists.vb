' Gives a sale-value record lazy-loaded links to its related delivery, company, item,
' customer-facility and version records, and turns arrays of en_Sale_Value members into column
' names for assigning and updating. It also fills the record from one long argument list and loads
' matching rows into lists or ID-keyed dictionaries of new instances. A one-way form binding is
' built by registering field/control pairs in Dic_Field_Control and Dic_Field_RadioButton.
' Fill_Control_By_Object then pushes each registered field's current value into its controls.
' ClearControlPair empties both registries so a different set can be registered.
Imports DataControl
Imports System.Data.SqlClient
Partial Public Class t_sale_value
    Inherits BaseTable
    ''' <summary>
    ''' 对象:t_Account_Delivery;外键:f_Delivery_ID
    ''' </summary> 
    Public Property objDelivery_ID As t_Account_Delivery
        Get
            ' The first check loads only when nothing is cached and the key is positive; a failed
            ' load is swallowed and leaves the cache at Nothing. With a key of 0 or less nothing
            ' is loaded, and whatever is cached, including a value given to the setter, is
            ' returned unchanged.
            if _objDelivery_ID Is Nothing AndAlso f_Delivery_ID >0 Then
                Try
                    _objDelivery_ID = New t_Account_Delivery(Op,f_Delivery_ID)
                Catch ex As Exception

                End Try
            End If 
            ' The second check keeps the cache in step with the key. For example, if delivery 5
            ' was loaded and f_Delivery_ID is later changed to 8, IDValue 5 <> 8 triggers a
            ' reload. If that reload fails the cache is cleared, so the getter returns Nothing
            ' rather than the old delivery 5.
            if Not _objDelivery_ID Is Nothing AndAlso f_Delivery_ID > 0 AndAlso _objDelivery_ID.IDValue <> f_Delivery_ID Then
                Try
                    _objDelivery_ID = New t_Account_Delivery(Op,f_Delivery_ID)
                Catch ex As Exception
                    _objDelivery_ID = Nothing
                End Try
            End If 
            return _objDelivery_ID
        End Get 
        Set(value As t_Account_Delivery)
            ' Storing an object leaves f_Delivery_ID untouched, so on the next Get the object is
            ' replaced if its IDValue differs from a positive f_Delivery_ID.
            _objDelivery_ID = Value
        End Set 
    End Property 
    ''' <summary>
    ''' 对象:t_Company;外键:f_Company_ID
    ''' </summary> 
    Public Property objCompany_ID As t_Company
        Get
            ' Same cache-then-recheck pattern as objDelivery_ID, driven by f_Company_ID.
            if _objCompany_ID Is Nothing AndAlso f_Company_ID >0 Then
                Try
                    _objCompany_ID = New t_Company(Op,f_Company_ID)
                Catch ex As Exception

                End Try
            End If 
            if Not _objCompany_ID Is Nothing AndAlso f_Company_ID > 0 AndAlso _objCompany_ID.IDValue <> f_Company_ID Then
                Try
                    _objCompany_ID = New t_Company(Op,f_Company_ID)
                Catch ex As Exception
                    _objCompany_ID = Nothing
                End Try
            End If 
            return _objCompany_ID
        End Get 
        Set(value As t_Company)
            _objCompany_ID = Value
        End Set 
    End Property 
    ''' <summary>
    ''' 对象:t_Item;外键:f_Item_ID
    ''' </summary> 
    Public Property objItem_ID As t_Item
        Get
            ' Same cache-then-recheck pattern, driven by f_Item_ID; a key of 0 leaves any cached
            ' item in place.
            if _objItem_ID Is Nothing AndAlso f_Item_ID >0 Then
                Try
                    _objItem_ID = New t_Item(Op,f_Item_ID)
                Catch ex As Exception

                End Try
            End If 
            if Not _objItem_ID Is Nothing AndAlso f_Item_ID > 0 AndAlso _objItem_ID.IDValue <> f_Item_ID Then
                Try
                    _objItem_ID = New t_Item(Op,f_Item_ID)
                Catch ex As Exception
                    _objItem_ID = Nothing
                End Try
            End If 
            return _objItem_ID
        End Get 
        Set(value As t_Item)
            _objItem_ID = Value
        End Set 
    End Property 
    ''' <summary>
    ''' 对象:t_Customer_Facility;外键:f_CF_ID
    ''' </summary> 
    Public Property objCF_ID As t_Customer_Facility
        Get
            ' Same cache-then-recheck pattern, driven by f_CF_ID.
            if _objCF_ID Is Nothing AndAlso f_CF_ID >0 Then
                Try
                    _objCF_ID = New t_Customer_Facility(Op,f_CF_ID)
                Catch ex As Exception

                End Try
            End If 
            if Not _objCF_ID Is Nothing AndAlso f_CF_ID > 0 AndAlso _objCF_ID.IDValue <> f_CF_ID Then
                Try
                    _objCF_ID = New t_Customer_Facility(Op,f_CF_ID)
                Catch ex As Exception
                    _objCF_ID = Nothing
                End Try
            End If 
            return _objCF_ID
        End Get 
        Set(value As t_Customer_Facility)
            _objCF_ID = Value
        End Set 
    End Property 
    ''' <summary>
    ''' 对象:t_Ps_Version;外键:f_PS_ID
    ''' </summary> 
    Public Property objPS_ID As t_Ps_Version
        Get
            ' Same cache-then-recheck pattern, driven by f_PS_ID.
            if _objPS_ID Is Nothing AndAlso f_PS_ID >0 Then
                Try
                    _objPS_ID = New t_Ps_Version(Op,f_PS_ID)
                Catch ex As Exception

                End Try
            End If 
            if Not _objPS_ID Is Nothing AndAlso f_PS_ID > 0 AndAlso _objPS_ID.IDValue <> f_PS_ID Then
                Try
                    _objPS_ID = New t_Ps_Version(Op,f_PS_ID)
                Catch ex As Exception
                    _objPS_ID = Nothing
                End Try
            End If 
            return _objPS_ID
        End Get 
        Set(value As t_Ps_Version)
            _objPS_ID = Value
        End Set 
    End Property 
    ''' <summary>
    ''' F and FV are parallel arrays: FV(i) is the value for column F(i).
    ''' </summary>
    Public Overloads Sub SetValue(ByVal F As en_Sale_Value(),ByVal FV As Object())
        ' Mismatched lengths are rejected before anything is assigned, so a short FV cannot leave
        ' trailing fields silently unset.
        If F.GetLength(0) <> FV.GetLength(0) Then
            Throw New Exception("赋值列个数与值个数不等。")
        End If
        ' An error on one pair stops the loop and is passed on to the caller. Pairs before it stay
        ' assigned.
        Try
            For i As Integer = 0 To F.GetLength(0) - 1
                ' Each enum member becomes its column name, and the pair goes to the string-keyed
                ' SetValue, which is a different overload from this one.
                SetValue(GetColName(F(i)), FV(i))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Every array overload joins the fields with FS and hands the resulting column list to the
    ''' inherited update, with or without a transaction or Op.
    ''' </summary>
    Public Overloads Sub Update(ByVal F As en_Sale_Value())
        MyBase.Update(FS(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlTransaction, ByVal F As en_Sale_Value())
        MyBase.update(T,FS(F))
    End Sub
    Public Overloads Sub Update( mop As Op,ByVal F As en_Sale_Value())
        MyBase.update(mop,FS(F))
    End Sub
    ''' <summary>
    ''' The single-field overloads pass one column name to the inherited string-taking Update, so
    ''' they share the base class's behaviour for a named column.
    ''' </summary>
    Public Overloads Sub Update(ByVal F As en_Sale_Value)
        Update(GetColName(F))
    End Sub
    Public Overloads Sub Update(ByVal T As SqlTransaction, ByVal F As en_Sale_Value)
        Update(T,GetColName(F))
    End Sub
    Public Overloads Sub Update( mop As Op,ByVal F As en_Sale_Value)
        update(mop,GetColName(F))
    End Sub
    ''' <summary>
    ''' Builds a comma-separated column list, e.g. {f1, f2, f3} gives "col1,col2,col3" with no
    ''' spaces and no trailing comma.
    ''' </summary>
    Public Function FS(F As en_Sale_Value()) As String
        Dim Fstring As String
        ' An empty array yields an empty string; a Nothing array throws at F.Length.
        If F.Length =0 Then
            Fstring = ""
        ElseIf F.Length= 1
            Fstring = GetColName(F(0))
        Else
            Fstring = GetColName(F(0))
            For i As Integer = 1 To F.Length - 1
                Fstring = Fstring & "," & GetColName(F(i))
            Next
        End If
        Return FString
    End Function
    ''' <summary>
    ''' Every parameter is written to its field, so a call naming only a few arguments resets all
    ''' the others to 0, "" or False. Only the date fields behave differently: they keep their
    ''' current values when left at the default.
    ''' </summary>
    Public Sub Fill_All(Optional p_Customer_ID As Integer = 0,Optional p_CF_ID As Integer = 0,Optional p_CF_Name As String = "",Optional p_CPO_ID As Integer = 0,Optional p_CPOI_ID As Integer = 0,Optional p_Item_ID As Integer = 0,Optional p_IV_ID As Integer = 0,Optional p_PS_ID As Integer = 0,Optional p_Program_ID As Integer = 0,Optional p_Product_ID As Integer = 0,Optional p_CPOI_Qty As Decimal = 0,Optional p_Ac_Title_ID As Long = 0,Optional p_Ac_IO As Short = 0,Optional p_S_Date As Date = #1/1/1900#,Optional p_Pallet_ID As String = "",Optional p_Delivery_Qty As Decimal = 0,Optional p_Left_Qty As Decimal = 0,Optional p_S_Qty_Invoice As Byte = 0,Optional p_S_Invoice As Byte = 0,Optional p_S_Real_Invoiced_Qty As Integer = 0,Optional p_RID As Integer = 0,Optional p_S_Qty As Integer = 0,Optional p_S_Price As Decimal = 0,Optional p_S_Value As Decimal = 0,Optional p_S_TaxRate As Decimal = 0,Optional p_S_PricePlusTax As Decimal = 0,Optional p_S_ValuePlusTax As Decimal = 0,Optional p_S_PriceTax As Decimal = 0,Optional p_S_ValueTax As Decimal = 0,Optional p_Invoice_Item_No As String = "",Optional p_Invoice_Item_Name As String = "",Optional p_Invoice_Item_Spec As String = "",Optional p_Bu_ID As Integer = 0,Optional p_Company_ID As Integer = 0,Optional p_Ac_Book_ID As Integer = 0,Optional p_Ac_ID As Long = 0,Optional p_RecDate As Date = #1/1/1900#,Optional p_opDate As Date = #1/1/1900#,Optional p_SID As Long = 0,Optional p_SV_Remark As String = "",Optional p_Delivery_ID As Long = 0,Optional p_Currency As Integer = 0,Optional p_PayDate As Date = #1/1/1900#,Optional p_Payed As Byte = 0,Optional p_Account_Sheet_Table As String = "",Optional p_AW_ID As Integer = 0,Optional p_Editor As Integer = 0,Optional p_Editor_Name As String = "",Optional p_Checked As Boolean = False,Optional p_Check_OP_Editor As Integer = 0,Optional p_Check_OP_Editor_Name As String = "",Optional p_Check_OP_Time As Date = #1/1/1900#,Optional p_Sub_Entity_ID As Integer = 0,Optional p_Sub_Entity_Name As String = "",Optional p_IsTemp As Boolean = False,Optional p_SV_LotTable As String = "",Optional p_SV_LotID As Long = 0)
            f_Customer_ID= p_Customer_ID
            f_CF_ID= p_CF_ID
            f_CF_Name= p_CF_Name
            f_CPO_ID= p_CPO_ID
            f_CPOI_ID= p_CPOI_ID
            f_Item_ID= p_Item_ID
            f_IV_ID= p_IV_ID
            f_PS_ID= p_PS_ID
            f_Program_ID= p_Program_ID
            f_Product_ID= p_Product_ID
            f_CPOI_Qty= p_CPOI_Qty
            f_Ac_Title_ID= p_Ac_Title_ID
            f_Ac_IO= p_Ac_IO
            ' #1/1/1900# is the "not given" marker for dates; passing exactly that date can never
            ' set the field.
            If p_S_Date <> #1/1/1900# Then f_S_Date =  p_S_Date
            f_Pallet_ID= p_Pallet_ID
            f_Delivery_Qty= p_Delivery_Qty
            f_Left_Qty= p_Left_Qty
            f_S_Qty_Invoice= p_S_Qty_Invoice
            f_S_Invoice= p_S_Invoice
            f_S_Real_Invoiced_Qty= p_S_Real_Invoiced_Qty
            f_RID= p_RID
            f_S_Qty= p_S_Qty
            f_S_Price= p_S_Price
            f_S_Value= p_S_Value
            f_S_TaxRate= p_S_TaxRate
            f_S_PricePlusTax= p_S_PricePlusTax
            f_S_ValuePlusTax= p_S_ValuePlusTax
            f_S_PriceTax= p_S_PriceTax
            f_S_ValueTax= p_S_ValueTax
            f_Invoice_Item_No= p_Invoice_Item_No
            f_Invoice_Item_Name= p_Invoice_Item_Name
            f_Invoice_Item_Spec= p_Invoice_Item_Spec
            f_Bu_ID= p_Bu_ID
            f_Company_ID= p_Company_ID
            f_Ac_Book_ID= p_Ac_Book_ID
            f_Ac_ID= p_Ac_ID
            If p_RecDate <> #1/1/1900# Then f_RecDate =  p_RecDate
            If p_opDate <> #1/1/1900# Then f_opDate =  p_opDate
            f_SID= p_SID
            f_SV_Remark= p_SV_Remark
            ' Changing foreign-key fields such as f_Delivery_ID here makes the linked-object
            ' getters reload on their next access.
            f_Delivery_ID= p_Delivery_ID
            f_Currency= p_Currency
            If p_PayDate <> #1/1/1900# Then f_PayDate =  p_PayDate
            f_Payed= p_Payed
            f_Account_Sheet_Table= p_Account_Sheet_Table
            f_AW_ID= p_AW_ID
            f_Editor= p_Editor
            f_Editor_Name= p_Editor_Name
            f_Checked= p_Checked
            f_Check_OP_Editor= p_Check_OP_Editor
            f_Check_OP_Editor_Name= p_Check_OP_Editor_Name
            If p_Check_OP_Time <> #1/1/1900# Then f_Check_OP_Time =  p_Check_OP_Time
            f_Sub_Entity_ID= p_Sub_Entity_ID
            f_Sub_Entity_Name= p_Sub_Entity_Name
            f_IsTemp= p_IsTemp
            f_SV_LotTable= p_SV_LotTable
            f_SV_LotID= p_SV_LotID
    End Sub 
    ''' <summary>
    ''' Runs SmartQuery for all columns filtered on WhereField, then wraps each returned row in a
    ''' new instance through the DataRow constructor. No matches gives an empty list.
    ''' </summary>
    Public Function ListMe(ByVal WhereField As String,ByVal WhereFieldValue As Object) As List(Of t_sale_value)
         Dim F As New List(Of t_sale_value)
         Dim dt As DataTable = SmartQuery("*",WhereField,WhereFieldValue)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' The same as the single-value ListMe, except that the value array goes to SmartQuery's array
    ''' overload.
    ''' </summary>
    Public Function ListMe(ByVal WhereField As String,ByVal WhereFieldValue As Object()) As List(Of t_sale_value)
         Dim F As New List(Of t_sale_value)
         Dim dt As DataTable = SmartQuery("*",WhereField,WhereFieldValue)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' Selects rows by the given IDs. Row order follows the returned DataTable, not the order of
    ''' IDList.
    ''' </summary>
    Public Function ListMe(ByVal IDList As List(Of Long)) As List(Of t_sale_value)
         Dim F As New List(Of t_sale_value)
         Dim dt As DataTable = SmartQuery("*",IDList)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' The rows are keyed by IDValue. Dictionary.Add throws ArgumentException on a repeated key, so
    ''' two rows sharing an ID abort the whole call.
    ''' </summary>
    Public Function DictionaryMe(ByVal WhereField As String,ByVal WhereFieldValue As Object) As Dictionary(Of Long,t_sale_value)
         Dim F As New Dictionary(Of Long,t_sale_value)
         Dim dt As DataTable = SmartQuery("*",WhereField,WhereFieldValue)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj.IDValue, obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' The same keying and duplicate rule as the single-value DictionaryMe, but with an array of
    ''' filter values.
    ''' </summary>
    Public Function DictionaryMe(ByVal WhereField As String,ByVal WhereFieldValue As Object()) As Dictionary(Of Long,t_sale_value)
         Dim F As New Dictionary(Of Long,t_sale_value)
         Dim dt As DataTable = SmartQuery("*",WhereField,WhereFieldValue)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj.IDValue, obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' The same keying and duplicate rule, with the rows chosen by ID list.
    ''' </summary>
    Public Function DictionaryMe(ByVal IDList As List(Of Long)) As Dictionary(Of Long,t_sale_value)
         Dim F As New Dictionary(Of Long,t_sale_value)
         Dim dt As DataTable = SmartQuery("*",IDList)

         For i As Integer = 0 To dt.Rows.Count - 1
             Dim obj As New t_sale_value(dt.Rows(i))
             F.Add(obj.IDValue, obj)
         Next
         Return F
    End Function
    ''' <summary>
    ''' Call this before registering a fresh set of controls; both registries use Dictionary.Add,
    ''' which rejects a field already present.
    ''' </summary>
    Public Sub ClearControlPair()
         Dic_Field_Control.Clear()
         Dic_Field_RadioButton.Clear()
    End Sub
    ''' <summary>
    ''' A field can be bound to only one control; registering it a second time throws.
    ''' </summary>
    Public Sub Add_ControlPair(Field As en_Sale_Value,Ctrl As Control)
         Dic_Field_Control.Add(Field, Ctrl)
    End Sub
    ''' <summary>
    ''' Item1 is checked when the field is True and Item2 otherwise.
    ''' </summary>
    Public Sub Add_RadioButtonPair(Field As en_Sale_Value,RadioTrue As RadioButton,RadioFalse As RadioButton)
        Dim RotationBarEnable As Tuple(Of RadioButton, RadioButton)
        RotationBarEnable = New Tuple(Of RadioButton, RadioButton)(RadioTrue, RadioFalse)
        Dic_Field_RadioButton.Add(Field, RotationBarEnable)
    End Sub
    Public Sub Fill_Control_By_Object()
        For Each Field As en_Sale_Value In Dic_Field_Control.Keys
            Dim ctrl As Control = Dic_Field_Control(Field)
            ' Each control type is handled in its own empty-Catch block, so a value that fails to
            ' convert leaves that control as it was and the loop goes on. Controls of any other
            ' type are skipped.
            If TypeOf ctrl Is Label Then
                Try
                    DirectCast(ctrl, Label).Text = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If
            If TypeOf ctrl Is TextBox Then
                Try
                    DirectCast(ctrl, TextBox).Text = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If

            If TypeOf ctrl Is ComboBox Then
                Try
                    ' A ComboBox without a DataSource shows the value as text. A bound ComboBox
                    ' instead selects the item whose value member matches.
                    If DirectCast(ctrl, ComboBox).DataSource Is Nothing Then
                        DirectCast(ctrl, ComboBox).Text = GetValue(GetColName(Field))
                    Else
                        DirectCast(ctrl, ComboBox).SelectedValue = GetValue(GetColName(Field))
                    End If

                Catch ex As Exception

                End Try
            End If
            If TypeOf ctrl Is DateTimePicker Then
                Try
                    ' A Date.MinValue field is treated as unset and skipped. Assigning it would
                    ' also be rejected, because DateTimePicker.Value cannot go below MinDate.
                    If Not GetValue(GetColName(Field)) = Date.MinValue Then
                        DirectCast(ctrl, DateTimePicker).Value = GetValue(GetColName(Field))
                    End If
                Catch ex As Exception

                End Try
            End If
            If TypeOf ctrl Is CheckBox Then
                Try
                    DirectCast(ctrl, CheckBox).Checked = GetValue(GetColName(Field))
                Catch ex As Exception

                End Try
            End If
        Next

        ' This loop has no Try, so a field value that cannot be compared with True throws out of
        ' the method after the plain controls are filled.
        For Each Field As en_Sale_Value In Dic_Field_RadioButton.Keys
            Dim RotationBarEnable As Tuple(Of RadioButton, RadioButton)
            RotationBarEnable = Dic_Field_RadioButton(Field)
            ' Both buttons are set explicitly, so the pair stays mutually exclusive even when the
            ' two buttons are not in the same container group.
            If GetValue(GetColName(Field)) = True Then
                RotationBarEnable.Item1.Checked = True
                RotationBarEnable.Item2.Checked = False
            Else
                RotationBarEnable.Item1.Checked = False
                RotationBarEnable.Item2.Checked = True
            End If
        Next
    End Sub 
End Class

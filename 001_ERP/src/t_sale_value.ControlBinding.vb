' Moves values between WinForms controls and the properties of a sale-value record, and binds a
' C1FlexGrid to a table of these records so that each cell edit is saved at once. The shared state
' is Dic_Field_Control and Dic_Field_RadioButton, keyed by en_Sale_Value. The fill methods walk
' these dictionaries, and GetColName turns each key into the column to set. The grid path loads a
' DataTable through DC and hooks AfterEdit, which updates or inserts the record for the edited row
' and then raises Object_AfterEdit.
Imports C1.Win.C1FlexGrid
Imports C1_Common
Imports DataControl

Partial Public Class t_sale_value
    Inherits DataControl.BaseTable

    ''' <summary>
    ''' Clears labels and text boxes, and clears a combo box only when it has no DataSource, so a
    ''' bound combo keeps its list and selection. Each control's error is swallowed, so one failure
    ''' does not stop the loop. Date pickers, check boxes and radio buttons are left unchanged.
    ''' </summary>
    Public Sub Fill_Control_By_EmptyObject()
        For Each FieldName As en_Sale_Value In Dic_Field_Control.Keys
            Dim C As Control
            C = Dic_Field_Control(FieldName)
            If TypeOf C Is Label Then
                Try
                    DirectCast(C, Label).Text = ""
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is TextBox Then
                Try
                    DirectCast(C, TextBox).Text = ""
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is ComboBox Then
                Try

                    If DirectCast(C, ComboBox).DataSource Is Nothing Then
                        DirectCast(C, ComboBox).Text = ""
                    End If
                Catch ex As Exception

                End Try
            End If

        Next

    End Sub

    ''' <summary>
    ''' Copies each mapped control's value into the property named by GetColName for its key. Errors
    ''' from labels, date pickers and check boxes are ignored.
    ''' </summary>
    Public Sub Fill_Object_By_Control()
        For Each FieldName As en_Sale_Value In Dic_Field_Control.Keys
            Dim C As Control
            C = Dic_Field_Control(FieldName)
            If TypeOf C Is Label Then
                Try
                    Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, Label).Text)
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is TextBox Then
                Try
                    Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, TextBox).Text)
                Catch ex As Exception
                    ' Typed text that does not convert to the field's type is passed on to the
                    ' caller, so the entry is not taken as accepted while the field keeps its old value.
                    Throw
                End Try
            End If

            ' A data-bound combo supplies SelectedValue, the bound key, and an unbound one
            ' supplies its typed Text.
            If TypeOf C Is ComboBox Then
                Try
                    If DirectCast(C, ComboBox).DataSource Is Nothing Then
                        Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, ComboBox).Text)
                    Else
                        Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, ComboBox).SelectedValue)
                    End If
                Catch ex As Exception
                    ' As for a text box: a value that does not convert is passed on to the caller.
                    Throw
                End Try
            End If

            If TypeOf C Is DateTimePicker Then
                Try
                    Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, DateTimePicker).Value)
                Catch ex As Exception

                End Try
            End If

            If TypeOf C Is CheckBox Then
                Try
                    Me.SetPropertyValue(GetColName(FieldName), DirectCast(C, CheckBox).Checked)
                Catch ex As Exception

                End Try
            End If


        Next

        ' Only Item1 is read, so the field becomes True when the first button of the pair is
        ' checked and False otherwise.
        For Each FieldName As en_Sale_Value In Dic_Field_RadioButton.Keys
            Dim R As Tuple(Of RadioButton, RadioButton)
            R = Dic_Field_RadioButton(FieldName)

            Try
                Me.SetPropertyValue(GetColName(FieldName), R.Item1.Checked)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Builds the query from Get_Simple_SQL with an empty argument and passes it through
    ''' Translate_SQL_Alias before loading it into the grid.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1FlexGrid)
        Dim S As String
        S = Me.Get_Simple_SQL("")
        S = Translate_SQL_Alias(S)

        Dim T As DataTable
        T = DC.GetTable(S, True)
        fg.DataSource = T

        CCommon.cfg_Hide_Columns(fg, c_SV_ID, False)

        ' From here on, every cell edit in this grid is saved through BindFlexGrid_AfterEdit.
        AddHandler fg.AfterEdit, AddressOf BindFlexGrid_AfterEdit


    End Sub


    ''' <summary>
    ''' Same binding, but the caller's SQL is used as given without alias translation, so its
    ''' columns must include the one at TMP.IDCol that the edit handler reads.
    ''' </summary>
    Public Sub BindFlexGrid(fg As C1FlexGrid, ByVal S As String)

        Dim T As DataTable
        T = DC.GetTable(S, True)
        fg.DataSource = T

        CCommon.cfg_Hide_Columns(fg, c_SV_ID, False)

        AddHandler fg.AfterEdit, AddressOf BindFlexGrid_AfterEdit


    End Sub


    ''' <summary>
    ''' Saves one edited cell through a fresh record. A null ID cell counts as 0. When the ID is
    ''' positive, the record is reloaded, only the edited field is marked dirty, and only dirty
    ''' columns are updated. If the record no longer exists, nothing is saved and no event is
    ''' raised. Otherwise a new record holding only this field is inserted. Example: editing a
    ''' quantity on a new row inserts a record; if it receives ID 57, 57 is written into the row's
    ''' ID cell, so the row's next edit takes the update path instead of inserting again.
    ''' </summary>
    Private Sub BindFlexGrid_AfterEdit(sender As Object, e As RowColEventArgs)
        Dim fg As C1FlexGrid = sender
        Dim Col As String = fg.Cols(e.Col).Name
        Dim ColValue As Object
        ColValue = fg(e.Row, e.Col)

        Dim FieldName As String
        ' Maps the grid column name to the field name handed to SetValue_Dirty and to the event.
        FieldName = TryGetFieldName(Col)

        Dim TMP As New t_sale_value
        Dim ID As Long
        ID = DC.Isnull(fg(e.Row, TMP.IDCol), 0)
        If (ID > 0) Then
            If TMP.IDExistAndFill(ID) Then
                TMP.SetValue_Dirty(FieldName, ColValue)
                TMP.Update_DirtyCols()
                RaiseEvent Object_AfterEdit(TMP, FieldName)
            End If
        Else
            TMP.SetValue_Dirty(FieldName, ColValue)
            TMP.Insert()
            fg(e.Row, TMP.IDCol) = TMP.IDValue
            RaiseEvent Object_AfterEdit(TMP, FieldName)

        End If

    End Sub

    ''' <summary>
    ''' Matches what RaiseEvent passes to Object_AfterEdit: the saved temporary record and the name
    ''' of the edited field.
    ''' </summary>
    Public Delegate Sub Object_AfterEditEventHandler(sender As Object, FieldName As String)

    ''' <summary>
    ''' Keys of the field-control dictionaries, numbered 0 to 57 in sequence. GetColName turns each
    ''' key into its column name.
    ''' </summary>
    Public Enum en_Sale_Value As Integer
        e_SV_ID = 0
        e_Customer_ID = 1
        e_CF_ID = 2
        e_CF_Name = 3
        e_CPO_ID = 4
        e_CPOI_ID = 5
        e_Item_ID = 6
        e_IV_ID = 7
        e_PS_ID = 8
        e_Program_ID = 9
        e_Product_ID = 10
        e_CPOI_Qty = 11
        e_Ac_Title_ID = 12
        e_Ac_IO = 13
        e_S_Date = 14
        e_Pallet_ID = 15
        e_Delivery_Qty = 16
        e_Left_Qty = 17
        e_S_Qty_Invoice = 18
        e_S_Invoice = 19
        e_S_Real_Invoiced_Qty = 20
        e_RID = 21
        e_S_Qty = 22
        e_S_Price = 23
        e_S_Value = 24
        e_S_TaxRate = 25
        e_S_PricePlusTax = 26
        e_S_ValuePlusTax = 27
        e_S_PriceTax = 28
        e_S_ValueTax = 29
        e_Invoice_Item_No = 30
        e_Invoice_Item_Name = 31
        e_Invoice_Item_Spec = 32
        e_Bu_ID = 33
        e_Company_ID = 34
        e_Ac_Book_ID = 35
        e_Ac_ID = 36
        e_RecDate = 37
        e_opDate = 38
        e_SID = 39
        e_SV_Remark = 40
        e_Delivery_ID = 41
        e_Currency = 42
        e_PayDate = 43
        e_Payed = 44
        e_Account_Sheet_Table = 45
        e_AW_ID = 46
        e_Editor = 47
        e_Editor_Name = 48
        e_Checked = 49
        e_Check_OP_Editor = 50
        e_Check_OP_Editor_Name = 51
        e_Check_OP_Time = 52
        e_Sub_Entity_ID = 53
        e_Sub_Entity_Name = 54
        e_IsTemp = 55
        e_SV_LotTable = 56
        e_SV_LotID = 57
    End Enum

End Class

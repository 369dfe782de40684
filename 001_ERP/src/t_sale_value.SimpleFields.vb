' Maps one row of the Sale_Value table, or of a table named at construction, onto typed properties
' of t_sale_value, a BaseTable subclass. Each f_ property reads through GetValue and writes
' through SetValue followed by NewDirtyCol on the same column constant, so every assignment both
' stores the value and records that column. The constructors forward to BaseTable to load by ID,
' DataRow, transaction or a where field, and some also replace the table name or set Op. A
' serialization constructor uses reflection to restore the f_ fields and any extra listed
' properties. The obj properties lazily build related records from their ID fields and rebuild
' them when the ID no longer matches.
Imports DataControl

Partial Public Class t_sale_value
    Inherits BaseTable

    ''' <summary>
    ''' Defaults to Sale_Value. Constructors that take UserDefineTableName overwrite it after
    ''' MyBase.New. VB runs this initializer only after the base constructor returns, so the
    ''' overwrite is what makes the custom name stick.
    ''' </summary>
    Public mTable As String = "Sale_Value"

#Region "字段定义"
    ''' <summary>
    ''' Maps each en_Sale_Value member to a control. Because the keys are enum members, a field can
    ''' map to at most one control at a time.
    ''' </summary>
    Public Dic_Field_Control As New Dictionary(Of t_sale_value.en_Sale_Value, Control)
    ''' <summary>
    ''' For a field shown as two radio buttons, holds both buttons as one Tuple keyed by the
    ''' en_Sale_Value member, with one pair per field.
    ''' </summary>
    Public Dic_Field_RadioButton As New Dictionary(Of t_sale_value.en_Sale_Value, Tuple(Of RadioButton, RadioButton))
#Region "简单字段"
    ''' <summary>
    ''' All f_ properties follow this pattern. The getter returns GetValue for the column constant.
    ''' The setter calls SetValue and then NewDirtyCol with the same constant, so any assignment
    ''' records the column, even one that writes the same value again.
    ''' </summary>
    Public Property f_RID() As Integer
        Get
            Return GetValue(c_RID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_RID, Value)
            NewDirtyCol(c_RID)
        End Set
    End Property

    Public Property f_Delivery_ID() As Long
        Get
            Return GetValue(c_Delivery_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Delivery_ID, Value)
            NewDirtyCol(c_Delivery_ID)
        End Set
    End Property

    Public Property f_Account_Sheet_Table() As String
        Get
            Return GetValue(c_Account_Sheet_Table)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Account_Sheet_Table, Value)
            NewDirtyCol(c_Account_Sheet_Table)
        End Set
    End Property

    Public Property f_SV_LotID() As Long
        Get
            Return GetValue(c_SV_LotID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SV_LotID, Value)
            NewDirtyCol(c_SV_LotID)
        End Set
    End Property

    Public Property f_SV_LotTable() As String
        Get
            Return GetValue(c_SV_LotTable)
        End Get
        Set(ByVal Value As String)
            SetValue(c_SV_LotTable, Value)
            NewDirtyCol(c_SV_LotTable)
        End Set
    End Property

    Public Property f_SID() As Long
        Get
            Return GetValue(c_SID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_SID, Value)
            NewDirtyCol(c_SID)
        End Set
    End Property

    Public Property f_Invoice_Item_No() As String
        Get
            Return GetValue(c_Invoice_Item_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Invoice_Item_No, Value)
            NewDirtyCol(c_Invoice_Item_No)
        End Set
    End Property

    Public Property f_Invoice_Item_Name() As String
        Get
            Return GetValue(c_Invoice_Item_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Invoice_Item_Name, Value)
            NewDirtyCol(c_Invoice_Item_Name)
        End Set
    End Property

    Public Property f_Invoice_Item_Spec() As String
        Get
            Return GetValue(c_Invoice_Item_Spec)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Invoice_Item_Spec, Value)
            NewDirtyCol(c_Invoice_Item_Spec)
        End Set
    End Property

    Public Property f_Bu_ID() As Integer
        Get
            Return GetValue(c_Bu_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Bu_ID, Value)
            NewDirtyCol(c_Bu_ID)
        End Set
    End Property

    Public Property f_Company_ID() As Integer
        Get
            Return GetValue(c_Company_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Company_ID, Value)
            NewDirtyCol(c_Company_ID)
        End Set
    End Property

    Public Property f_Ac_Book_ID() As Integer
        Get
            Return GetValue(c_Ac_Book_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Book_ID, Value)
            NewDirtyCol(c_Ac_Book_ID)
        End Set
    End Property

    Public Property f_Ac_ID() As Long
        Get
            Return GetValue(c_Ac_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_Ac_ID, Value)
            NewDirtyCol(c_Ac_ID)
        End Set
    End Property

    Public Property f_RecDate() As Date
        Get
            Return GetValue(c_RecDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_RecDate, Value)
            NewDirtyCol(c_RecDate)
        End Set
    End Property

    Public Property f_opDate() As Date
        Get
            Return GetValue(c_opDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_opDate, Value)
            NewDirtyCol(c_opDate)
        End Set
    End Property

    Public Property f_S_PricePlusTax() As Decimal
        Get
            Return GetValue(c_S_PricePlusTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_PricePlusTax, Value)
            NewDirtyCol(c_S_PricePlusTax)
        End Set
    End Property

    Public Property f_S_ValuePlusTax() As Decimal
        Get
            Return GetValue(c_S_ValuePlusTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_ValuePlusTax, Value)
            NewDirtyCol(c_S_ValuePlusTax)
        End Set
    End Property

    Public Property f_S_Price() As Decimal
        Get
            Return GetValue(c_S_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_Price, Value)
            NewDirtyCol(c_S_Price)
        End Set
    End Property

    Public Property f_S_Value() As Decimal
        Get
            Return GetValue(c_S_Value)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_Value, Value)
            NewDirtyCol(c_S_Value)
        End Set
    End Property

    Public Property f_S_ValueTax() As Decimal
        Get
            Return GetValue(c_S_ValueTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_ValueTax, Value)
            NewDirtyCol(c_S_ValueTax)
        End Set
    End Property

    Public Property f_S_PriceTax() As Decimal
        Get
            Return GetValue(c_S_PriceTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_PriceTax, Value)
            NewDirtyCol(c_S_PriceTax)
        End Set
    End Property

    Public Property f_S_TaxRate() As Decimal
        Get
            Return GetValue(c_S_TaxRate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_S_TaxRate, Value)
            NewDirtyCol(c_S_TaxRate)
        End Set
    End Property

    Public Property f_S_Qty() As Integer
        Get
            Return GetValue(c_S_Qty)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_S_Qty, Value)
            NewDirtyCol(c_S_Qty)
        End Set
    End Property

    Public Property f_SV_Remark() As String
        Get
            Return GetValue(c_SV_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_SV_Remark, Value)
            NewDirtyCol(c_SV_Remark)
        End Set
    End Property

    Public Property f_Currency() As Integer
        Get
            Return GetValue(c_Currency)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Currency, Value)
            NewDirtyCol(c_Currency)
        End Set
    End Property

    Public Property f_PayDate() As Date
        Get
            Return GetValue(c_PayDate)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_PayDate, Value)
            NewDirtyCol(c_PayDate)
        End Set
    End Property

    ''' <summary>
    ''' Typed as Byte, unlike f_Checked and f_IsTemp, which are Boolean, so callers work with a
    ''' numeric value here.
    ''' </summary>
    Public Property f_Payed() As Byte
        Get
            Return GetValue(c_Payed)
        End Get
        Set(ByVal Value As Byte)
            SetValue(c_Payed, Value)
            NewDirtyCol(c_Payed)
        End Set
    End Property

    Public Property f_AW_ID() As Integer
        Get
            Return GetValue(c_AW_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_AW_ID, Value)
            NewDirtyCol(c_AW_ID)
        End Set
    End Property

    Public Property f_Editor() As Integer
        Get
            Return GetValue(c_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Editor, Value)
            NewDirtyCol(c_Editor)
        End Set
    End Property

    Public Property f_Editor_Name() As String
        Get
            Return GetValue(c_Editor_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Editor_Name, Value)
            NewDirtyCol(c_Editor_Name)
        End Set
    End Property

    Public Property f_Checked() As Boolean
        Get
            Return GetValue(c_Checked)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_Checked, Value)
            NewDirtyCol(c_Checked)
        End Set
    End Property

    Public Property f_Check_OP_Editor() As Integer
        Get
            Return GetValue(c_Check_OP_Editor)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Check_OP_Editor, Value)
            NewDirtyCol(c_Check_OP_Editor)
        End Set
    End Property

    Public Property f_Check_OP_Editor_Name() As String
        Get
            Return GetValue(c_Check_OP_Editor_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Check_OP_Editor_Name, Value)
            NewDirtyCol(c_Check_OP_Editor_Name)
        End Set
    End Property

    Public Property f_Check_OP_Time() As Date
        Get
            Return GetValue(c_Check_OP_Time)
        End Get
        Set(ByVal Value As Date)
            SetValue(c_Check_OP_Time, Value)
            NewDirtyCol(c_Check_OP_Time)
        End Set
    End Property

    Public Property f_Sub_Entity_ID() As Integer
        Get
            Return GetValue(c_Sub_Entity_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Sub_Entity_ID, Value)
            NewDirtyCol(c_Sub_Entity_ID)
        End Set
    End Property

    Public Property f_Sub_Entity_Name() As String
        Get
            Return GetValue(c_Sub_Entity_Name)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Sub_Entity_Name, Value)
            NewDirtyCol(c_Sub_Entity_Name)
        End Set
    End Property

    Public Property f_IsTemp() As Boolean
        Get
            Return GetValue(c_IsTemp)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(c_IsTemp, Value)
            NewDirtyCol(c_IsTemp)
        End Set
    End Property
#End Region
#End Region
    ''' <summary>
    ''' Uses BaseTable's parameterless constructor. mTable keeps its Sale_Value default and Op is
    ''' not set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The base constructor gets no table name here. mTable is replaced only after it returns, so
    ''' only code that reads mTable later sees the custom name.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String)

        MyBase.New()
        mTable = UserDefineTableName

    End Sub

    ''' <summary>
    ''' Hands the row to BaseTable as is, with no table-name override.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow)

        MyBase.New(Dr)

    End Sub

    Public Sub New(ByVal mop As Op, ByVal Dr As DataRow)

        MyBase.New(mop, Dr)

    End Sub

    ''' <summary>
    ''' Forwards only the ID. No name is passed and mTable ends at its Sale_Value default.
    ''' </summary>
    Public Sub New(ByVal ID As Long)

        MyBase.New(ID)

    End Sub

    ''' <summary>
    ''' Unlike the String-only overload, the name also goes to the base constructor. mTable is then
    ''' set to the same name, so both agree.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String, ByVal ID As Long)

        MyBase.New(UserDefineTableName, ID)
        mTable = UserDefineTableName

    End Sub

    ''' <summary>
    ''' Same order as the (String, Long) overload: the base constructor gets the name with the row,
    ''' then mTable is set to match it.
    ''' </summary>
    Public Sub New(ByVal UserDefineTableName As String, ByVal Dr As DataRow)

        MyBase.New(UserDefineTableName, Dr)
        mTable = UserDefineTableName

    End Sub

    ''' <summary>
    ''' Loads by ID within the given SqlTransaction. The table name is not overridden.
    ''' </summary>
    Public Sub New(ByVal T As SqlClient.SqlTransaction, ByVal ID As Long)

        MyBase.New(T, ID)

    End Sub

    Public Sub New(ByVal mop As Op)

        MyBase.New()

        ' Op is assigned only after default base construction. Overload (Op, Long) passes it into
        ' the base constructor instead, so the base constructor here runs without this Op.
        Op = mop

    End Sub

    Public Sub New(ByVal mop As Op, ByVal UserDefineTableName As String)

        MyBase.New()
        ' Op and mTable are both set after the parameterless base constructor. Neither value
        ' reaches BaseTable's own construction.
        Op = mop
        mTable = UserDefineTableName

    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)

        MyBase.New(mop, ID)

    End Sub

    Public Sub New(ByVal mop As Op, ByVal UserDefineTableName As String, ByVal ID As Long)

        MyBase.New(mop, UserDefineTableName, ID)
        mTable = UserDefineTableName

    End Sub

    Public Sub New(ByVal WhereField As String, ByVal WhereFieldValue() As Object)

        ' Selects the record by a field name and an array of values rather than by ID, passing
        ' both to BaseTable unchanged.
        MyBase.New(WhereField, WhereFieldValue)

    End Sub

    Public Sub New(ByVal mop As Op, ByVal WhereField As String, ByVal WhereFieldValue() As Object)

        MyBase.New(mop, WhereField, WhereFieldValue)

    End Sub


#Region "序列化"
    '二进制序列号中的自定义非数据库字段的序列化设定
    ''' <summary>
    ''' 二进制序列号中需要序列化的非字段属性（数据库字段自动处理）
    ''' </summary>    
    ''' <remarks></remarks>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        ' Base deserialization completes before the reflection loop below reads Cols and
        ' SerializableProperty.
        MyBase.New(info, context)

        ' GetProperties is called on the runtime type. A derived class's public properties are
        ' therefore visited too, not only those declared here.
        Dim mPr() As Reflection.PropertyInfo = Me.GetType.GetProperties
        For Each P As Reflection.PropertyInfo In mPr
            Dim mPropertyName As String = P.Name
            Dim Serializable As Boolean = False
            ' BoundDataRow is handled separately. It was stored as a DataTable and its first row
            ' is taken. A missing entry or an empty table throws, the exception is ignored, and
            ' BoundDataRow is left as construction set it.
            If mPropertyName.ToLower = "bounddatarow" Then
                Try
                    Dim Dt As DataTable = info.GetValue(mPropertyName, New DataTable().GetType)
                    BoundDataRow = Dt.Rows(0)
                Catch ex As Exception
                End Try
                ' Skips the checks below so BoundDataRow is never restored a second time through
                ' the general path.
                Continue For
            End If

            ' An f_ property qualifies only if its lowercased name minus the prefix is found in
            ' Cols. For example, f_Invoice_Item_No is looked up as invoice_item_no.
            If mPropertyName.ToLower.StartsWith("f_") AndAlso Cols.Contains(mPropertyName.ToLower.Substring(2)) Then
                Serializable = True
            Else
                '二进制序列号中手工添加的需要序列化的非字段属性
                If SerializableProperty IsNot Nothing Then
                    ' Otherwise the property qualifies when any SerializableProperty entry equals
                    ' its name, ignoring case. A Nothing list simply means there are no extra
                    ' properties.
                    For Each SerPro As String In SerializableProperty
                        If SerPro.ToLower = mPropertyName.ToLower Then
                            Serializable = True
                            Exit For
                        End If
                    Next
                End If
            End If
            If Serializable Then
                Dim ov As Object
                Try
                    ' Reads the entry as the property's declared type. An absent or unconvertible
                    ' entry throws, and that property is skipped, keeping whatever value
                    ' construction gave it.
                    ov = info.GetValue(mPropertyName, P.PropertyType)
                Catch ex As Exception
                    Continue For
                End Try
                ' Read-only properties are skipped. For f_ properties, SetValue here goes through
                ' the setter, so each restored field also passes through NewDirtyCol.
                If P.CanWrite Then
                    P.SetValue(Me, ov, Nothing)
                End If
            End If
        Next

    End Sub
#End Region
#Region "常用外键关联"
    ''' <summary>
    ''' Cached warehouse record for f_AW_ID. The obj properties below all use this same
    ''' load-then-revalidate pattern, differing only in the ID field and record type.
    ''' </summary>
    Public Property objAW_ID As t_Awarehouse
        Get
            ' Loads only when nothing is cached and the ID is positive. The new record gets this
            ' object's Op. A failure is swallowed, so the cache stays Nothing and the next read
            ' tries again.
            If _objAW_ID Is Nothing AndAlso f_AW_ID > 0 Then
                Try
                    _objAW_ID = New t_Awarehouse(Op, f_AW_ID)
                Catch ex As Exception
                End Try
            End If
            ' Revalidates the cache against the current ID. For example, if warehouse 3 was cached
            ' and f_AW_ID is then set to 7, this rebuilds for 7. If that rebuild throws, the
            ' property returns Nothing rather than the stale record 3.
            If _objAW_ID IsNot Nothing AndAlso f_AW_ID > 0 AndAlso _objAW_ID.IDValue <> f_AW_ID Then
                Try
                    _objAW_ID = New t_Awarehouse(Op, f_AW_ID)
                Catch ex As Exception
                    _objAW_ID = Nothing
                End Try
            End If
            ' When f_AW_ID is 0 or less, neither block runs, so whatever was cached or assigned is
            ' returned unchanged.
            Return _objAW_ID
        End Get
        Set(ByVal value As t_Awarehouse)
            ' Stores the object without touching f_AW_ID. On the next read, a positive f_AW_ID
            ' that differs from the object's IDValue causes it to be replaced.
            _objAW_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy load and ID check, keyed on f_Currency and building a t_Currency with this
    ''' object's Op.
    ''' </summary>
    Public Property objCurrency As t_Currency
        Get
            If _objCurrency Is Nothing AndAlso f_Currency > 0 Then
                Try
                    _objCurrency = New t_Currency(Op, f_Currency)
                Catch ex As Exception
                End Try
            End If
            If _objCurrency IsNot Nothing AndAlso f_Currency > 0 AndAlso _objCurrency.IDValue <> f_Currency Then
                Try
                    _objCurrency = New t_Currency(Op, f_Currency)
                Catch ex As Exception
                    _objCurrency = Nothing
                End Try
            End If
            Return _objCurrency
        End Get
        Set(ByVal value As t_Currency)
            _objCurrency = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for the t_Bu_ac record named by f_Ac_Book_ID. A failed rebuild after an ID
    ''' change leaves the property Nothing.
    ''' </summary>
    Public Property objAc_Book_ID As t_Bu_ac
        Get
            If _objAc_Book_ID Is Nothing AndAlso f_Ac_Book_ID > 0 Then
                Try
                    _objAc_Book_ID = New t_Bu_ac(Op, f_Ac_Book_ID)
                Catch ex As Exception
                End Try
            End If
            If _objAc_Book_ID IsNot Nothing AndAlso f_Ac_Book_ID > 0 AndAlso _objAc_Book_ID.IDValue <> f_Ac_Book_ID Then
                Try
                    _objAc_Book_ID = New t_Bu_ac(Op, f_Ac_Book_ID)
                Catch ex As Exception
                    _objAc_Book_ID = Nothing
                End Try
            End If
            Return _objAc_Book_ID
        End Get
        Set(ByVal value As t_Bu_ac)
            _objAc_Book_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern keyed on f_IV_ID, producing a t_Item_Version. A non-positive f_IV_ID returns
    ''' whatever is cached or assigned.
    ''' </summary>
    Public Property objIV_ID As t_Item_Version
        Get
            If _objIV_ID Is Nothing AndAlso f_IV_ID > 0 Then
                Try
                    _objIV_ID = New t_Item_Version(Op, f_IV_ID)
                Catch ex As Exception
                End Try
            End If
            If _objIV_ID IsNot Nothing AndAlso f_IV_ID > 0 AndAlso _objIV_ID.IDValue <> f_IV_ID Then
                Try
                    _objIV_ID = New t_Item_Version(Op, f_IV_ID)
                Catch ex As Exception
                    _objIV_ID = Nothing
                End Try
            End If
            Return _objIV_ID
        End Get
        Set(ByVal value As t_Item_Version)
            _objIV_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for the t_Account_Sheet identified by f_SID. Note that f_SID is a Long while
    ''' some other keys here are Integer.
    ''' </summary>
    Public Property objSID As t_Account_Sheet
        Get
            If _objSID Is Nothing AndAlso f_SID > 0 Then
                Try
                    _objSID = New t_Account_Sheet(Op, f_SID)
                Catch ex As Exception
                End Try
            End If
            If _objSID IsNot Nothing AndAlso f_SID > 0 AndAlso _objSID.IDValue <> f_SID Then
                Try
                    _objSID = New t_Account_Sheet(Op, f_SID)
                Catch ex As Exception
                    _objSID = Nothing
                End Try
            End If
            Return _objSID
        End Get
        Set(ByVal value As t_Account_Sheet)
            _objSID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for t_Bu via f_Bu_ID. An assigned object survives only while f_Bu_ID is
    ''' non-positive or matches its IDValue.
    ''' </summary>
    Public Property objBu_ID As t_Bu
        Get
            If _objBu_ID Is Nothing AndAlso f_Bu_ID > 0 Then
                Try
                    _objBu_ID = New t_Bu(Op, f_Bu_ID)
                Catch ex As Exception
                End Try
            End If
            If _objBu_ID IsNot Nothing AndAlso f_Bu_ID > 0 AndAlso _objBu_ID.IDValue <> f_Bu_ID Then
                Try
                    _objBu_ID = New t_Bu(Op, f_Bu_ID)
                Catch ex As Exception
                    _objBu_ID = Nothing
                End Try
            End If
            Return _objBu_ID
        End Get
        Set(ByVal value As t_Bu)
            _objBu_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern keyed on f_Customer_ID, building a t_Customer with this object's Op.
    ''' </summary>
    Public Property objCustomer_ID As t_Customer
        Get
            If _objCustomer_ID Is Nothing AndAlso f_Customer_ID > 0 Then
                Try
                    _objCustomer_ID = New t_Customer(Op, f_Customer_ID)
                Catch ex As Exception
                End Try
            End If
            If _objCustomer_ID IsNot Nothing AndAlso f_Customer_ID > 0 AndAlso _objCustomer_ID.IDValue <> f_Customer_ID Then
                Try
                    _objCustomer_ID = New t_Customer(Op, f_Customer_ID)
                Catch ex As Exception
                    _objCustomer_ID = Nothing
                End Try
            End If
            Return _objCustomer_ID
        End Get
        Set(ByVal value As t_Customer)
            _objCustomer_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern keyed on f_Program_ID for t_Program. A first-load failure is silent and is
    ''' retried on the next read.
    ''' </summary>
    Public Property objProgram_ID As t_Program
        Get
            If _objProgram_ID Is Nothing AndAlso f_Program_ID > 0 Then
                Try
                    _objProgram_ID = New t_Program(Op, f_Program_ID)
                Catch ex As Exception
                End Try
            End If
            If _objProgram_ID IsNot Nothing AndAlso f_Program_ID > 0 AndAlso _objProgram_ID.IDValue <> f_Program_ID Then
                Try
                    _objProgram_ID = New t_Program(Op, f_Program_ID)
                Catch ex As Exception
                    _objProgram_ID = Nothing
                End Try
            End If
            Return _objProgram_ID
        End Get
        Set(ByVal value As t_Program)
            _objProgram_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern keyed on f_Ac_Title_ID for t_Ac_Title.
    ''' </summary>
    Public Property objAc_Title_ID As t_Ac_Title
        Get
            If _objAc_Title_ID Is Nothing AndAlso f_Ac_Title_ID > 0 Then
                Try
                    _objAc_Title_ID = New t_Ac_Title(Op, f_Ac_Title_ID)
                Catch ex As Exception
                End Try
            End If
            If _objAc_Title_ID IsNot Nothing AndAlso f_Ac_Title_ID > 0 AndAlso _objAc_Title_ID.IDValue <> f_Ac_Title_ID Then
                Try
                    _objAc_Title_ID = New t_Ac_Title(Op, f_Ac_Title_ID)
                Catch ex As Exception
                    _objAc_Title_ID = Nothing
                End Try
            End If
            Return _objAc_Title_ID
        End Get
        Set(ByVal value As t_Ac_Title)
            _objAc_Title_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern keyed on f_Product_ID for t_Product. Setting the object does not change
    ''' f_Product_ID.
    ''' </summary>
    Public Property objProduct_ID As t_Product
        Get
            If _objProduct_ID Is Nothing AndAlso f_Product_ID > 0 Then
                Try
                    _objProduct_ID = New t_Product(Op, f_Product_ID)
                Catch ex As Exception
                End Try
            End If
            If _objProduct_ID IsNot Nothing AndAlso f_Product_ID > 0 AndAlso _objProduct_ID.IDValue <> f_Product_ID Then
                Try
                    _objProduct_ID = New t_Product(Op, f_Product_ID)
                Catch ex As Exception
                    _objProduct_ID = Nothing
                End Try
            End If
            Return _objProduct_ID
        End Get
        Set(ByVal value As t_Product)
            _objProduct_ID = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Table: CII. One line of a customer invoice (Cu_Invoice, CI_ID): the goods invoiced (item, version, product,
''' parts-list version), the name, code, spec and unit printed on the invoice, quantity, price, amounts and tax.
''' Its links to the sale values it invoices (SV_CII) are ListOf_SV_CII.
''' </summary>
Public Class t_CII
    Inherits BaseTable

    ''' <summary>
    ''' These names are the keys given to GetValue, SetValue and NewDirtyCol by the typed properties
    ''' below. The key column CII_ID has no constant of its own.
    ''' </summary>
    Public Const c_CI_ID As String = "CI_ID"
    Public Const c_PS_ID As String = "PS_ID"
    Public Const c_Product_ID As String = "Product_ID"
    Public Const c_Item_ID As String = "Item_ID"
    Public Const c_IV_ID As String = "IV_ID"
    Public Const c_Abstract As String = "Abstract"
    Public Const c_Invoice_Item_Name As String = "Invoice_Item_Name"
    Public Const c_Invoice_Item_No As String = "Invoice_Item_No"
    Public Const c_Invoice_Item_Spec As String = "Invoice_Item_Spec"
    Public Const c_Item_Unit As String = "Item_Unit"
    Public Const c_Qty As String = "Qty"
    Public Const c_Price As String = "Price"
    Public Const c_Money As String = "Money"
    Public Const c_TaxRate As String = "TaxRate"
    Public Const c_Tax As String = "Tax"
    Public Const c_MoneyPlusTax As String = "MoneyPlusTax"
    Public Const c_Currency As String = "Currency"
    Public Const c_Remark As String = "Remark"

    ''' <summary>
    ''' Shared, so every line reports CII_ID as its key column through IDCol.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "CII_ID"
    ''' <summary>
    ''' Holds nineteen lower-case names: cii_id first, then the eighteen c_ columns in declaration
    ''' order. Because the list is shared, the one instance is handed to every t_CII through Cols,
    ''' and changing it would change it for all of them.
    ''' </summary>
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cii_id", "ci_id", "ps_id", "product_id", "item_id", "iv_id", "abstract", "invoice_item_name", "invoice_item_no", "invoice_item_spec", "item_unit", "qty", "price", "money", "taxrate", "tax", "moneyplustax", "currency", "remark"
        })
    Dim mTable As String = "CII"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CII.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' A Nothing string also equals "" in Visual Basic, so the uninitialised field is
            ' caught here too.
            If mTable = "" Then mTable = "CII"
            Return mTable
        End Get
    End Property
    Public Overrides ReadOnly Property IDCol As String
        Get
            Return mIDCol
        End Get
    End Property
    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

    ''' <summary>
    ''' Typed Long, while the other ID columns here are Integer. Like every setter in this class, it
    ''' stores the value first and then marks the column dirty.
    ''' </summary>
    Public Property f_CI_ID() As Long
        Get
            Return GetValue(c_CI_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_CI_ID, Value)
            NewDirtyCol(c_CI_ID)
        End Set
    End Property
    Public Property f_PS_ID() As Integer
        Get
            Return GetValue(c_PS_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_PS_ID, Value)
            NewDirtyCol(c_PS_ID)
        End Set
    End Property
    Public Property f_Product_ID() As Integer
        Get
            Return GetValue(c_Product_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Product_ID, Value)
            NewDirtyCol(c_Product_ID)
        End Set
    End Property
    Public Property f_Item_ID() As Integer
        Get
            Return GetValue(c_Item_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Item_ID, Value)
            NewDirtyCol(c_Item_ID)
        End Set
    End Property
    Public Property f_IV_ID() As Integer
        Get
            Return GetValue(c_IV_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_IV_ID, Value)
            NewDirtyCol(c_IV_ID)
        End Set
    End Property
    Public Property f_Abstract() As String
        Get
            Return GetValue(c_Abstract)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Abstract, Value)
            NewDirtyCol(c_Abstract)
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
    Public Property f_Invoice_Item_No() As String
        Get
            Return GetValue(c_Invoice_Item_No)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Invoice_Item_No, Value)
            NewDirtyCol(c_Invoice_Item_No)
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
    Public Property f_Item_Unit() As String
        Get
            Return GetValue(c_Item_Unit)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Item_Unit, Value)
            NewDirtyCol(c_Item_Unit)
        End Set
    End Property
    ''' <summary>
    ''' Qty, Price, Money, TaxRate, Tax and MoneyPlusTax are each set on their own. Nothing here
    ''' derives Money from Qty and Price, or Tax from Money and TaxRate, so whoever fills the line
    ''' has to keep the six figures consistent with each other.
    ''' </summary>
    Public Property f_Qty() As Decimal
        Get
            Return GetValue(c_Qty)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Qty, Value)
            NewDirtyCol(c_Qty)
        End Set
    End Property
    Public Property f_Price() As Decimal
        Get
            Return GetValue(c_Price)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Price, Value)
            NewDirtyCol(c_Price)
        End Set
    End Property
    Public Property f_Money() As Decimal
        Get
            Return GetValue(c_Money)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Money, Value)
            NewDirtyCol(c_Money)
        End Set
    End Property
    Public Property f_TaxRate() As Decimal
        Get
            Return GetValue(c_TaxRate)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_TaxRate, Value)
            NewDirtyCol(c_TaxRate)
        End Set
    End Property
    Public Property f_Tax() As Decimal
        Get
            Return GetValue(c_Tax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_Tax, Value)
            NewDirtyCol(c_Tax)
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as given. It is never recomputed from f_Money and f_Tax.
    ''' </summary>
    Public Property f_MoneyPlusTax() As Decimal
        Get
            Return GetValue(c_MoneyPlusTax)
        End Get
        Set(ByVal Value As Decimal)
            SetValue(c_MoneyPlusTax, Value)
            NewDirtyCol(c_MoneyPlusTax)
        End Set
    End Property
    ''' <summary>
    ''' Currency.CID of the line.
    ''' </summary>
    Public Property f_Currency() As Integer
        Get
            Return GetValue(c_Currency)
        End Get
        Set(ByVal Value As Integer)
            ' The Currency.CID is stored as an Integer. It is not compared with the currency of
            ' other lines of the same invoice.
            SetValue(c_Currency, Value)
            NewDirtyCol(c_Currency)
        End Set
    End Property
    Public Property f_Remark() As String
        Get
            Return GetValue(c_Remark)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Remark, Value)
            NewDirtyCol(c_Remark)
        End Set
    End Property

#Region "Constructors"
    ''' <summary>
    ''' Unlike t_CC, there is no constructor taking only an ID. A stored line is built either from a
    ''' DataRow or from an Op together with its ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ByVal mop As Op, ByVal ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region

    ''' <summary>
    ''' What op_Customer_Invoice_Update does with the line: "Insert", "Update", or "" (unchanged).
    ''' </summary>
    Public Property EditState As String = ""

    ''' <summary>
    ''' Stays Nothing until ListOf_SV_CII is first read or assigned. A Nothing value is what
    ''' triggers a load on the next read.
    ''' </summary>
    Private mListOf_SV_CII As List(Of t_SV_CII)

    ''' <summary>
    ''' The line's links to sale values; read from SV_CII the first time when the line is stored.
    ''' </summary>
    Public Property ListOf_SV_CII As List(Of t_SV_CII)
        Get
            ' Loaded only once. After the first read the same list is kept, so SV_CII rows added
            ' to the database later are not seen until the property is set to Nothing.
            If mListOf_SV_CII Is Nothing Then
                mListOf_SV_CII = New List(Of t_SV_CII)
                ' A line whose IDValue is 0 or less is treated as not yet stored and gets an empty
                ' list without a query. That empty list is then kept even after the line is saved.
                If IDValue > 0 Then
                    ' For example, a line with CII_ID 12 and SV_CII rows 40 and 41 yields a list
                    ' of two objects, 40 before 41, each built from its own DataRow.
                    Dim dt As DataTable = ERP_Sql.PTable("Select * From SV_CII Where CII_ID=@p0 Order By SV_CII_ID", IDValue)
                    For Each r As DataRow In dt.Rows
                        mListOf_SV_CII.Add(New t_SV_CII(r))
                    Next
                End If
            End If
            ' The cached instance itself is returned, so items a caller adds or removes change
            ' what later reads see.
            Return mListOf_SV_CII
        End Get
        Set(ByVal value As List(Of t_SV_CII))
            ' Replaces the cache without touching the database. Assigning Nothing makes the next
            ' read query SV_CII again.
            mListOf_SV_CII = value
        End Set
    End Property
End Class

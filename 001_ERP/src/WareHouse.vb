Imports DataControl

''' <summary>
''' A warehouse of a company (a row of Warehouse). An outside warehouse of a sale office is also a
''' Warehouse row, linked to its AWarehouse row (AW_ID); the account books kept in a warehouse are
''' listed in Bu_W_Ac.
''' </summary>
<Serializable()> _
Public Class WareHouse
    Private mID As Integer
    Private mName As String
    Private mAW_ID As Integer
    Private mAc_Table As String
    Private mIs_Wujin As Boolean
    Private mCompany As Company
    Private mCF_ID As Integer = -1
    <NonSerialized()> Private mAc_Books As Ac_Books

    ''' <summary>
    ''' A warehouse of company C from its Warehouse row. AW_ID is 0 for a warehouse that is not an
    ''' outside one; Ac_Table is "" where the row names no ledger table.
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dr As DataRow)
        mCompany = C
        mID = CInt(dr("Warehouse_ID"))
        mName = DC.NotNull(dr("Warehouse_Name"))
        mAW_ID = CInt(ColValue(dr, "AW_ID", 0))
        mAc_Table = CStr(ColValue(dr, "Ac_Table", ""))
        mIs_Wujin = CBool(ColValue(dr, "Is_Wujin", False))
    End Sub

    ''' <summary>
    ''' The value of a column of the row, or Default when the row has no such column or it is null.
    ''' </summary>
    Private Shared Function ColValue(ByVal dr As DataRow, ByVal Col As String, ByVal [Default] As Object) As Object
        If Not dr.Table.Columns.Contains(Col) Then Return [Default]
        Return DC.Isnull(dr(Col), [Default])
    End Function

    ''' <summary>Warehouse_ID.</summary>
    Public ReadOnly Property ID As Integer
        Get
            Return mID
        End Get
    End Property

    ''' <summary>Warehouse_Name.</summary>
    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

    ''' <summary>The AWarehouse row of an outside warehouse (0 for the others).</summary>
    Public ReadOnly Property AW_ID As Integer
        Get
            Return mAW_ID
        End Get
    End Property

    ''' <summary>The ledger table the Warehouse row names (Warehouse.Ac_Table), "" when none.</summary>
    Public ReadOnly Property Ac_Table As String
        Get
            Return mAc_Table
        End Get
    End Property

    ''' <summary>The company that owns the warehouse.</summary>
    Public ReadOnly Property Company As Company
        Get
            Return mCompany
        End Get
    End Property

    ''' <summary>
    ''' The customer facility that stands for the outside warehouse on sheets (the first facility,
    ''' by CF_ID, that CF_AW links to its AW_ID); 0 when it serves none. Read once.
    ''' </summary>
    Public ReadOnly Property CF_ID As Integer
        Get
            If mCF_ID < 0 Then
                Dim R As DataRow = PRow("Select Top 1 CF_ID From CF_AW Where AW_ID=@p0 Order By CF_ID", mAW_ID)
                mCF_ID = If(R Is Nothing, 0, CInt(DC.Isnull(R("CF_ID"), 0)))
            End If
            Return mCF_ID
        End Get
    End Property

    ''' <summary>
    ''' The account books kept in the warehouse (Bu_W_Ac), in Ac_Book_ID order; Nothing until
    ''' Load_Ac_Book has run.
    ''' </summary>
    Public ReadOnly Property Ac_Books As Ac_Books
        Get
            Return mAc_Books
        End Get
    End Property

    ''' <summary>
    ''' Reads (again) the books kept in the warehouse: every Bu_Ac row linked to it in Bu_W_Ac, each
    ''' as a book of its own business unit.
    ''' </summary>
    Public Sub Load_Ac_Book()
        Dim dt As DataTable = PTable("Select Bu_Ac.* From Bu_W_Ac Inner Join Bu_Ac On Bu_Ac.Ac_Book_ID=Bu_W_Ac.Ac_Book_ID " &
                                     "Where Bu_W_Ac.Warehouse_ID=@p0 Order By Bu_Ac.Ac_Book_ID", mID)
        mAc_Books = New Ac_Books(mCompany, dt)
    End Sub

    ''' <summary>
    ''' The books kept in the warehouse, loaded on first use.
    ''' </summary>
    Public Function Get_Warehouse_Ac_Books() As List(Of Ac_Book)
        If mAc_Books Is Nothing Then Load_Ac_Book()
        Return mAc_Books
    End Function

    ''' <summary>
    ''' The business units that keep a book in the warehouse, each once, in the order of their
    ''' first book.
    ''' </summary>
    Public Function Get_Warehouse_Bu() As List(Of Bu)
        Dim L As New List(Of Bu)
        For Each B As Ac_Book In Get_Warehouse_Ac_Books
            If B.Bu IsNot Nothing AndAlso Not L.Contains(B.Bu) Then L.Add(B.Bu)
        Next
        Return L
    End Function

    Public Overrides Function ToString() As String
        Return mName
    End Function
End Class

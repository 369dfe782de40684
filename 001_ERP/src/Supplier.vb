''' <summary>
''' A supplier as held in Company.Suppliers (a row of table Supplier).
''' </summary>
<Serializable()> _
Public Class Supplier
    Private mID As Integer
    Private mName As String
    Private mBriefName As String

    ''' <summary>
    ''' The supplier of a Supplier row.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        mID = CInt(dr("Supplier_ID"))
        mName = DC.NotNull(dr("Name"))
        If dr.Table.Columns.Contains("BriefName") Then mBriefName = DC.NotNull(dr("BriefName"))
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property BriefName() As String
        Get
            Return mBriefName
        End Get
    End Property
    ''' <summary>
    ''' The company whose supplier list holds this supplier (set by Company.Load_Suppliers).
    ''' </summary>
    Public Property Company() As Company
End Class

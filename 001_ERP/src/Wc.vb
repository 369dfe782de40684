''' <summary>
''' A work centre of a company (a row of P_WC), as held in Company.Wcs.
''' </summary>
<Serializable()> _
Public Class Wc
    Private mCompany As Company
    Private mID As Integer
    Private mWC_Name As String
    Private mBu_ID As Integer

    ''' <summary>
    ''' Work centre of company C from its P_WC row.
    ''' </summary>
    Public Sub New(ByVal C As Company, ByVal dr As DataRow)
        mCompany = C
        mID = CInt(dr("WC_ID"))
        mWC_Name = DC.NotNull(dr("WC_Name"))
        If dr.Table.Columns.Contains("Bu_ID") Then mBu_ID = DC.Isnull(dr("Bu_ID"), 0)
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return mID
        End Get
    End Property
    Public ReadOnly Property WC_Name() As String
        Get
            Return mWC_Name
        End Get
    End Property
    Public ReadOnly Property Bu_ID() As Integer
        Get
            Return mBu_ID
        End Get
    End Property
    Public ReadOnly Property Company() As Company
        Get
            Return mCompany
        End Get
    End Property
End Class

''' <summary>
''' Table: SMR (t_SMR). A company's supplier monthly report (供应商月报) of one month; its lines
''' (one per supplier) are SMR_Item rows.
''' </summary>
Public Class t_SMR
    Inherits t_SMR_Base

    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mr_id", "company_id", "year", "month", "title"
        })

    Public Overrides ReadOnly Property Table As String
        Get
            Return "SMR"
        End Get
    End Property

    Public Overrides ReadOnly Property Cols As List(Of String)
        Get
            Return mCols
        End Get
    End Property

#Region "9.Constructors"
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
#End Region
End Class

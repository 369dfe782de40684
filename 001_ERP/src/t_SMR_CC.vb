''' <summary>
''' Table: SMR_CC (t_SMR_CC). The supplier monthly report of one month for one cost centre (主体,
''' CC_ID); its lines are SMR_CC_Item rows.
''' </summary>
Public Class t_SMR_CC
    Inherits t_SMR_Base

    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "mr_id", "cc_id", "company_id", "year", "month", "title"
        })

    Public Overrides ReadOnly Property Table As String
        Get
            Return "SMR_CC"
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

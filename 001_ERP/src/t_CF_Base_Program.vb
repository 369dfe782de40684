''' <summary>
''' Table: CF_Base_Program. A program (Program_ID) made at a production base (CFB_ID) of a customer facility.
''' </summary>
Public Class t_CF_Base_Program
    Inherits BaseTable

    Private Shared ReadOnly mIDCol As String = "CFBP_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cfbp_id", "cfb_id", "program_id"
        })
    Dim mTable As String = "CF_Base_Program"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to CF_Base_Program.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "CF_Base_Program"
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


#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

#End Region
End Class

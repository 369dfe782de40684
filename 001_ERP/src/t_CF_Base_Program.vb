''' <summary>
''' Table: CF_Base_Program. A program (Program_ID) made at a production base (CFB_ID) of a customer facility.
''' </summary>
Public Class t_CF_Base_Program
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols, so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_CF_Base_Program
        e_CFBP_ID
        e_CFB_ID
        e_Program_ID
    End Enum
    Public Const c_CFBP_ID As String = "CFBP_ID"
    Public Const c_CFB_ID As String = "CFB_ID"
    Public Const c_Program_ID As String = "Program_ID"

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

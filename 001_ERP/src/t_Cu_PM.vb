''' <summary>
''' Table: Cu_PM. A program (Program_ID) that a customer facility (CF_ID) takes, with its place in the
''' facility's list of programs (CF_PM_NO).
''' </summary>
Public Class t_Cu_PM
    Inherits BaseTable

    Public Const c_CF_PM_NO As String = "CF_PM_NO"

    Private Shared ReadOnly mIDCol As String = "Cu_PM_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "cu_pm_id", "cf_id", "program_id", "cf_pm_no"
        })
    Dim mTable As String = "Cu_PM"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Cu_PM.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            If mTable = "" Then mTable = "Cu_PM"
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
    ''' Place of the program in the facility's list (项目排序).
    ''' </summary>
    Public Property f_CF_PM_NO() As Integer
        Get
            Return GetValue(c_CF_PM_NO)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_CF_PM_NO, Value)
            NewDirtyCol(c_CF_PM_NO)
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

#End Region
End Class

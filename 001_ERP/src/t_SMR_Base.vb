''' <summary>
''' Base of the supplier monthly reports (供应商月报) of one month: t_SMR (of a company) and t_SMR_CC (of one
''' cost centre, 主体). Both tables are keyed by MR_ID and carry the report's Year and Month; each class gives
''' its table and columns.
''' </summary>
Public MustInherit Class t_SMR_Base
    Inherits BaseTable

    Public Const c_MR_ID As String = "MR_ID"
    Public Const c_Year As String = "Year"
    Public Const c_Month As String = "Month"

    Public Overrides ReadOnly Property IDCol As String
        Get
            Return c_MR_ID
        End Get
    End Property

    Public Property f_Year() As Integer
        Get
            Return GetValue(c_Year)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Year, Value)
            NewDirtyCol(c_Year)
        End Set
    End Property
    Public Property f_Month() As Integer
        Get
            Return GetValue(c_Month)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Month, Value)
            NewDirtyCol(c_Month)
        End Set
    End Property

#Region "9.Constructors"
    Protected Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub
#End Region
End Class

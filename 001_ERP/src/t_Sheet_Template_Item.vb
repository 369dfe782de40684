''' <summary>
''' Table: Sheet_Template_Item. One product version (PS_ID) listed in a sheet template (ST_ID), at place No.
''' </summary>
Public Class t_Sheet_Template_Item
    Inherits BaseTable

    Public Const c_ST_ID As String = "ST_ID"
    Public Const c_No As String = "No"
    Public Const c_PS_ID As String = "PS_ID"

    ''' <summary>
    ''' STI_ID keys each item row; ST_ID links it to t_Sheet_Template, whose ID constructor also
    ''' takes a Long, so f_ST_ID holds that ID as it stands.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = "STI_ID"
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "sti_id", "st_id", "no", "ps_id"
        })
    Dim mTable As String = "Sheet_Template_Item"

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Sheet_Template_Item.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' Nothing equals "" in a Visual Basic string comparison, so a field left unset while
            ' the base constructor runs also takes the fallback.
            If mTable = "" Then mTable = "Sheet_Template_Item"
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

    Public Property f_ST_ID() As Long
        Get
            Return GetValue(c_ST_ID)
        End Get
        Set(ByVal Value As Long)
            SetValue(c_ST_ID, Value)
            NewDirtyCol(c_ST_ID)
        End Set
    End Property
    ''' <summary>
    ''' No is the item's place within its template; nothing in this class keeps it unique or without
    ''' gaps across the template's items.
    ''' </summary>
    Public Property f_No() As Integer
        Get
            Return GetValue(c_No)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_No, Value)
            NewDirtyCol(c_No)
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

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passes the ID straight to the base constructor, as t_Sheet_Template does.
    ''' </summary>
    Public Sub New(ByVal ID As Long)
        MyBase.New(ID)
    End Sub

#End Region
End Class

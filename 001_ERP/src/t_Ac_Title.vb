Imports DataControl

''' <summary>
''' Table: Ac_Title (t_Ac_Title). One account title: its name and the direction (Ac_IO, 1 in, -1 out) of
''' the ledger entries booked under it.
''' </summary>
Public Class t_Ac_Title
    Inherits BaseTable

    ''' <summary>
    ''' Each value is an index into Cols (GetColName), so the order must stay that of mCols.
    ''' </summary>
    Public Enum en_Ac_Title
        e_Ac_Title_ID
        e_Ac_Title
        e_Ac_IO
    End Enum
    ''' <summary>
    ''' These mixed-case names are the keys passed to GetValue, SetValue and NewDirtyCol, while
    ''' mCols holds the same names in lower case.
    ''' </summary>
    Public Const c_Ac_Title_ID As String = "Ac_Title_ID"
    Public Const c_Ac_Title As String = "Ac_Title"
    Public Const c_Ac_IO As String = "Ac_IO"

    ''' <summary>
    ''' Both lists name the same three columns in the same order as mCols, and s_F and s_F_C return
    ''' the same text.
    ''' </summary>
    Public Const cl_Field As String = "Ac_Title_ID,Ac_Title,Ac_IO"
    Public Const cl_Field_C As String = "Ac_Title_ID,Ac_Title,Ac_IO"

    Dim mDefault_ConnectionString As String
    Dim mDefault_DataBase As String
    Dim mTable As String = "Ac_Title"

    ''' <summary>
    ''' Shared, so every instance uses one ID column name and one column list; Cols hands out that
    ''' single list, so a change made through it is seen by all instances.
    ''' </summary>
    Private Shared ReadOnly mIDCol As String = c_Ac_Title_ID
    Private Shared ReadOnly mCols As New List(Of String)(New String() {
        "ac_title_id", "ac_title", "ac_io"
        })

#Region "3.Field lists"
    ''' <summary>
    ''' The eight group lists from here to s_FSum_C all return an empty string, so this table puts
    ''' no column in any of those groups.
    ''' </summary>
    Public Overrides ReadOnly Property s_FDot2 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot2_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot4_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10 As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FDot10_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_FSum_C As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property s_F As String
        Get
            Return "Ac_Title_ID,Ac_Title,Ac_IO"
        End Get
    End Property
    Public Overrides ReadOnly Property s_F_C As String
        Get
            Return "Ac_Title_ID,Ac_Title,Ac_IO"
        End Get
    End Property
#End Region

    Public Overrides Property Default_ConnectionString() As String
        Get
            Return mDefault_ConnectionString
        End Get
        Set(ByVal Value As String)
            mDefault_ConnectionString = Value
        End Set
    End Property

    Public Overrides Property Default_DataBase() As String
        Get
            Return mDefault_DataBase
        End Get
        Set(ByVal Value As String)
            mDefault_DataBase = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty name (the base constructors run before mTable is initialised) falls back to Ac_Title.
    ''' </summary>
    Public Overrides ReadOnly Property Table As String
        Get
            ' After the first read the field holds the name, so later reads skip the fallback.
            If mTable = "" Then
                mTable = "Ac_Title"
            End If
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
    ''' The enum value is used directly as the list index: GetColName(e_Ac_IO) takes index 2 and
    ''' returns "ac_io". The result is in lower case, unlike c_Ac_IO.
    ''' </summary>
    Public Function GetColName(index As en_Ac_Title) As String
        Return Cols(index)
    End Function

    ''' <summary>
    ''' Each setter stores the value first and then records the column with NewDirtyCol. Writing
    ''' with SetValue alone would leave that column out of the dirty record.
    ''' </summary>
    Public Property f_Ac_Title_ID() As Integer
        Get
            Return GetValue(c_Ac_Title_ID)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_Title_ID, Value)
            NewDirtyCol(c_Ac_Title_ID)
        End Set
    End Property
    Public Property f_Ac_Title() As String
        Get
            Return GetValue(c_Ac_Title)
        End Get
        Set(ByVal Value As String)
            SetValue(c_Ac_Title, Value)
            NewDirtyCol(c_Ac_Title)
        End Set
    End Property
    ''' <summary>
    ''' The setter does not check the value, so any Integer is stored, not only 1 or -1.
    ''' </summary>
    Public Property f_Ac_IO() As Integer
        Get
            Return GetValue(c_Ac_IO)
        End Get
        Set(ByVal Value As Integer)
            SetValue(c_Ac_IO, Value)
            NewDirtyCol(c_Ac_IO)
        End Set
    End Property

#Region "9.Constructors"
    ''' <summary>
    ''' Every constructor only forwards its arguments to BaseTable. New(ID) and New(mop, ID) hand
    ''' the Long ID to the base constructors, which run before mTable's initialiser.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Dr As DataRow)
        MyBase.New(Dr)
    End Sub

    Public Sub New(ID As Long)
        MyBase.New(ID)
    End Sub

    Public Sub New(mop As Op, ID As Long)
        MyBase.New(mop, ID)
    End Sub

#End Region

End Class

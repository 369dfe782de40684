''' <summary>
''' User holds plain values for one user: a numeric ID plus name, password, department and position
''' as strings. It has no behaviour and no link to the database; Department here is text rather than
''' a Department object, so nothing ties it to the Department table's rows.
''' </summary>
Public Class User
    Private mID As Long
    Private mName As String
    Private mPassword As String
    Private mDepartment As String
    Private mPosition As String

    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(ByVal Value As Long)
            mID = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property


    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property


    Public Property Department() As String
        Get
            Return mDepartment
        End Get
        Set(ByVal Value As String)
            mDepartment = Value
        End Set
    End Property


    Public Property Position() As String
        Get
            Return mPosition
        End Get
        Set(ByVal Value As String)
            mPosition = Value
        End Set
    End Property

End Class

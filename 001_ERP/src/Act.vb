''' <summary>
''' Holds one record's values in read-write properties that pass straight through to their own
''' private fields without checks, so every value is stored and returned unchanged.
''' </summary>
Public Class Act
    ''' <summary>
    ''' Until its setter runs, each numeric field reads 0.
    ''' </summary>
    Private mID As Long
    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property
    Private mMT As Integer
    Public Property MT() As Integer
        Get
            Return mMT
        End Get
        Set(ByVal value As Integer)
            mMT = value
        End Set
    End Property
    Private mAct_No As Long
    Public Property Act_no() As Long
        Get
            Return mAct_No
        End Get
        Set(ByVal value As Long)
            mAct_No = value
        End Set
    End Property
    Private mIO As Integer
    Public Property IO() As Integer
        Get
            Return mIO
        End Get
        Set(ByVal value As Integer)
            mIO = value
        End Set
    End Property
    ''' <summary>
    ''' Until set, this string reads Nothing rather than an empty string, so callers must handle
    ''' both.
    ''' </summary>
    Private mRemark As String
    Public Property Remark() As String
        Get
            Return mRemark
        End Get
        Set(ByVal value As String)
            mRemark = value
        End Set
    End Property
    ''' <summary>
    ''' Like Remark, this starts as Nothing and accepts any string unchanged.
    ''' </summary>
    Private mACT As String
    Public Property Act() As String
        Get
            Return mACT
        End Get
        Set(ByVal value As String)
            mACT = value
        End Set
    End Property
End Class

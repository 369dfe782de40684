' Stand-in for RALDATEC_Communication.Raldatec_Serv and the services built on it (SamePage,
' P2PFile, RecMsg, Andon_Comm). The group's message server can't be had: the services are only
' marked as started or stopped, and MyIP/MyMac are this machine's real address.
Imports System.Net
Imports System.Net.NetworkInformation

''' <summary>
''' The PC's connection to the group's message server and the services it runs.
''' </summary>
Public Class Raldatec_Serv
    Private ReadOnly mRunning As New HashSet(Of String)

    ''' <summary>
    ''' This machine's LAN IPv4 address (the loopback address when it has none).
    ''' </summary>
    Public Shared ReadOnly Property MyIP As IPAddress
        Get
            Dim NI As NetworkInterface = Nothing
            Return Local_Address(NI)
        End Get
    End Property

    ''' <summary>
    ''' The MAC address of the network card that holds MyIP, as "00:11:22:AA:BB:CC"; "" when
    ''' there is none.
    ''' </summary>
    Public Shared ReadOnly Property MyMac As String
        Get
            Dim NI As NetworkInterface = Nothing
            Local_Address(NI)
            If NI Is Nothing Then Return ""
            Dim B() As Byte = NI.GetPhysicalAddress().GetAddressBytes()
            Return String.Join(":", B.Select(Function(x) x.ToString("X2")))
        End Get
    End Property

    Private Shared Function Local_Address(ByRef Card As NetworkInterface) As IPAddress
        Try
            For Each NI As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If NI.OperationalStatus <> OperationalStatus.Up OrElse NI.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                For Each UA As UnicastIPAddressInformation In NI.GetIPProperties().UnicastAddresses
                    If UA.Address.AddressFamily = Sockets.AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(UA.Address) Then
                        Card = NI
                        Return UA.Address
                    End If
                Next
            Next
        Catch ex As NetworkInformationException
        End Try
        Card = Nothing
        Return IPAddress.Loopback
    End Function

    ''' <summary>Starts the connection; the other services need it.</summary>
    Public Sub START()
        mRunning.Add("START")
    End Sub

    Private Sub Start_Service(ByVal Name As String)
        If Not mRunning.Contains("START") Then Throw New InvalidOperationException("Raldatec_Serv.START must run before " & Name & ".")
        mRunning.Add(Name)
    End Sub

    Public Sub Start_P2P()
        Start_Service("P2P")
    End Sub

    Public Sub Start_HeartBeat()
        Start_Service("HeartBeat")
    End Sub

    Public Sub Start_SamePage()
        Start_Service("SamePage")
    End Sub

    Public Sub Start_Msg()
        Start_Service("Msg")
    End Sub

    Public Sub Start_SamePageServer()
        Start_Service("SamePageServer")
    End Sub

    ''' <summary>
    ''' Loads the data the services share; with no message server there is none to load.
    ''' </summary>
    Public Sub Ini_Comm_Data()
        Start_Service("CommData")
    End Sub

    ''' <summary>Closes the connection to the server.</summary>
    Public Sub Close()
        mRunning.Remove("START")
    End Sub

    Public Sub Stop_Msg()
        mRunning.Remove("Msg")
    End Sub

    Public Sub Stop_SamePage()
        mRunning.Remove("SamePage")
    End Sub

    Public Sub Stop_SamePageServer()
        mRunning.Remove("SamePageServer")
    End Sub
End Class

''' <summary>
''' Pages shared between the PCs of one user, over a Raldatec_Serv.
''' </summary>
Public Class SamePage
    Private ReadOnly mEU As Object
    Private ReadOnly mServ As Raldatec_Serv

    Public Sub New(ByVal EU As Object, ByVal Serv As Raldatec_Serv)
        mEU = EU
        mServ = Serv
    End Sub
End Class

''' <summary>
''' File transfer between PCs, over a Raldatec_Serv.
''' </summary>
Public Class P2PFile
    Private ReadOnly mEU As Object
    Private ReadOnly mServ As Raldatec_Serv
    Private mStarted As Boolean

    Public Sub New(ByVal EU As Object, ByVal Serv As Raldatec_Serv)
        mEU = EU
        mServ = Serv
    End Sub

    Public Sub Start()
        mStarted = True
    End Sub
End Class

''' <summary>
''' The messages a role has received.
''' </summary>
Public Class RecMsg
End Class

''' <summary>
''' The connection to the Andon (line signal) system.
''' </summary>
Public Class Andon_Comm
End Class

Imports System.Net
Imports System.Net.Sockets
Imports DataControl

''' <summary>
''' The end user of this running program: who signed in, from which address and PC. The
''' messaging services (SamePage, P2PFile) are given EU.EU, and the sign-in fills it through
''' Login_In.
''' </summary>
Public Module EU
    ''' <summary>
    ''' The end user of this program; made by Ini_EU.
    ''' </summary>
    Public EU As EndUser
    Private HourWatch As Threading.Timer

    ''' <summary>
    ''' Makes EU for this PC (address and name), with nobody signed in yet.
    ''' </summary>
    Public Sub Ini_EU()
        EU = New EndUser(GetMyIP2(), Environment.MachineName)
    End Sub
    ''' <summary>
    ''' The first IPv4 address of this PC that is not a loopback one; "127.0.0.1" when there is none.
    ''' </summary>
    Public Function GetMyIP2() As String
        Try
            For Each A As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
                If A.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(A) Then Return A.ToString
            Next
        Catch ex As Exception
        End Try
        Return IPAddress.Loopback.ToString
    End Function
    ''' <summary>
    ''' True when this PC is registered as a program (development) PC: its LoginPC row by address
    ''' has Program_PC set. In a Debug build such a PC signs in without the department and
    ''' password checks of Company.Login.
    ''' </summary>
    Public ReadOnly Property Is_Evtetix_Program_PC As Boolean
        Get
            Dim dr As DataRow = PRow("Select Count(*) As N From LoginPC Where IP=@p0 And Program_PC=1", Op.MyIP.ToString)
            Return dr IsNot Nothing AndAlso CInt(dr("N")) > 0
        End Get
    End Property
    ''' <summary>
    ''' Keeps the user's active sign-in (LoginActive) stamped with the time every hour while the
    ''' program runs, so it shows who is still working. A later call replaces the watch.
    ''' </summary>
    Public Sub Do_The_Hour_Watch(ByVal HR_ID As Integer, ByVal HR_Name As String)
        If EU Is Nothing Then Ini_EU()
        EU.HR_Name = HR_Name
        If HourWatch IsNot Nothing Then HourWatch.Dispose()
        Dim IP As String = Op.MyIP.ToString
        HourWatch = New Threading.Timer(Sub(state)
                                            Try
                                                PExec("Update LoginActive Set LoginTime=GETDATE() Where HR_ID=@p0 And IP=@p1 And Active=1", HR_ID, IP)
                                            Catch ex As Exception
                                            End Try
                                        End Sub, Nothing, TimeSpan.FromHours(1), TimeSpan.FromHours(1))
    End Sub
End Module

''' <summary>
''' The person using this program instance and the PC it runs on.
''' </summary>
Public Class EndUser
    Public ReadOnly Property IP As String
    Public ReadOnly Property PC As String
    Public Property HR_ID As Integer
    Public Property HR_Name As String
    Public Property Login_Time As Date

    Public Sub New(ByVal IP As String, ByVal PC As String)
        Me.IP = IP
        Me.PC = PC
    End Sub
    ''' <summary>
    ''' Records that HR_ID signed in now.
    ''' </summary>
    Public Sub Login_In(ByVal HR_ID As Integer)
        Me.HR_ID = HR_ID
        Me.Login_Time = Now
    End Sub
End Class

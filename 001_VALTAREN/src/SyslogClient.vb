Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Listens for the phones' syslog datagrams on a UDP port and raises onDataArrival for each.
''' </summary>
Public Class SyslogClient
    ''' <summary>
    ''' Raised once per datagram. TotalBytes counts bytes, not decoded characters.
    ''' </summary>
    Public Event onDataArrival(ByVal Data As String, ByVal TotalBytes As Integer)
    Public Event onSyslogSocketError(ByVal Data As String, ByVal IntError As Integer)
    ''' <summary>
    ''' ErrNum is text; the non-socket path below always sends 13000.
    ''' </summary>
    Public Event onError(ByVal Description As String, ByVal ErrNum As String)

    Private wsUdp As UdpClient

    Public Sub Connect(ByVal iPort As Integer)
        Try
            ' Binds the port on every local interface. If the port is already taken, the
            ' SocketException is reported with the port number appended.
            wsUdp = New UdpClient(iPort)
            wsUdp.BeginReceive(AddressOf ReceiveCallback, Nothing)
        Catch ex As SocketException
            RaiseEvent onSyslogSocketError(ex.Message & " port " & iPort, ex.ErrorCode)
        End Try
    End Sub

    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim remote As IPEndPoint = Nothing
        Try
            ' The sender's endpoint is filled in here but is not passed on with the event.
            Dim Data() As Byte = wsUdp.EndReceive(ar, remote)
            ' The next receive is started before the event is raised. Datagrams that arrive while
            ' a handler runs are then still picked up, and handlers can run on more than one
            ' thread at once.
            wsUdp.BeginReceive(AddressOf ReceiveCallback, Nothing)
            ' Syslog text is decoded as UTF-8, unlike the telnet link's ASCII.
            RaiseEvent onDataArrival(Encoding.UTF8.GetString(Data), Data.Length)
        Catch ex As SocketException
            RaiseEvent onSyslogSocketError(ex.Message, ex.ErrorCode)
        Catch ex As Exception
            RaiseEvent onError(ex.Message, "13000")
        End Try
    End Sub
End Class

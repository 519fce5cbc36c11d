Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The telnet link to the phone. Received data arrives asynchronously, chunk by chunk, as text through
''' onDataArrival; bolSocketConnected is True from Connect until the phone closes the link or it fails.
''' </summary>
Public Class SocketClient
    Public Shared strHostName As String = ""
    Public Shared strIpAdress As String = ""
    Public Shared bolTryIpConnection As Boolean
    ''' <summary>
    ''' Shared by every SocketClient instance and read by other classes. Connect sets it True once
    ''' the blocking connect succeeds. It goes False when Connect fails, when a receive reports zero
    ''' bytes or when a receive throws.
    ''' </summary>
    Public Shared bolSocketConnected As Boolean

    ''' <summary>
    ''' Raised from the receive callback on a pool thread, not on the thread that called Connect.
    ''' Handlers that touch the window have to marshal the text, as MainForm.SetText does.
    ''' </summary>
    Public Event onDataArrival(ByVal Data As String, ByVal totBytes As Integer)
    Public Event onError(ByVal Description As String, ByVal Errornum As Integer)

    Private wsSocket As Socket

    Public Sub Connect(ByVal sHost As String, ByVal iPort As Integer)
        Try
            Dim address As IPAddress = Nothing
            If Not IPAddress.TryParse(sHost, address) Then
                ' Takes the first IPv4 entry of the lookup, to match the InterNetwork socket
                ' created below.
                address = Array.Find(Dns.GetHostAddresses(sHost), Function(a) a.AddressFamily = AddressFamily.InterNetwork)
            End If
            wsSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            wsSocket.Connect(address, iPort)
            bolSocketConnected = True
            Dim state As New StateObject
            state.workSocket = wsSocket
            ' Starts the receive chain. Each completed receive starts the next one, so a single
            ' call keeps the link read until it closes.
            wsSocket.BeginReceive(state.buffer, 0, state.BufferSize, SocketFlags.None, AddressOf ReceiveCallback, state)
        Catch ex As SocketException
            bolSocketConnected = False
            RaiseEvent onError(ex.Message & " " & sHost, ex.ErrorCode)
        End Try
    End Sub

    Public Sub SendData(ByVal Data As Byte())
        Try
            wsSocket.Send(Data)
        Catch ex As SocketException
            RaiseEvent onError(ex.Message, ex.ErrorCode)
        End Try
    End Sub

    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Try
            ' EndReceive gives the byte count of this chunk; zero means the phone closed the link
            ' in an orderly way.
            Dim totBytes As Integer = state.workSocket.EndReceive(ar)
            If totBytes > 0 Then
                ' Each chunk is decoded on its own, so one prompt or reply can arrive split over
                ' two events.
                RaiseEvent onDataArrival(Encoding.ASCII.GetString(state.buffer, 0, totBytes), totBytes)
                ' The next receive starts only after the handlers return, so events for one link
                ' never overlap.
                state.workSocket.BeginReceive(state.buffer, 0, state.BufferSize, SocketFlags.None, AddressOf ReceiveCallback, state)
            Else
                ' The phone closed the link.
                state.workSocket.Close()
                bolSocketConnected = False
            End If
        Catch ex As SocketException
            state.workSocket.Close()
            bolSocketConnected = False
            RaiseEvent onError(ex.Message, ex.ErrorCode)
        End Try
    End Sub
End Class

Imports System
Imports System.Text
Imports System.Net.Sockets
Imports System.Net.Mime

Public Class StateObject
    ' State information for receive operation.
    Public workSocket As Socket = Nothing


    ''' <summary>
    ''' The array below is declared with upper bound BufferSize, so it holds BufferSize + 1 bytes.
    ''' </summary>
    Public BufferSize As Integer = 8092

    ' Receive buffer.
    Public buffer(BufferSize) As Byte

    ' Collection of Message Strings
    Public sb As New StringBuilder()
End Class

' Picks up phone job files from the configured outbound folder, connects to the phone each one
' names, and relays traffic between that socket, the syslog listener and the parser objects. A
' poll timer calls CheckforXMLFile, which takes the first file in sorted order, reads its address
' with XMLReadFile, opens a TCP connection, then archives the file or moves it to the error
' folder. Socket data goes to DataParse, whose parsed output is raised as onCientDataArrival and
' whose send requests go back out through Send; syslog text passes through ParseSyslog and is
' raised as onDataArrival. State is shared through SocketClient's and RegistryFunc's shared
' fields, so RegistryFunc.regOptions has to run before any folder is scanned.
Imports VOIPPhoneLibrary
Imports System
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Security.Cryptography
Imports System.IO


Public Class ReadXML


    Private WithEvents wsClient As SocketClient = New SocketClient
    Private WithEvents wsSyslogClient As SyslogClient = New SyslogClient
    Private WithEvents wsParseSyslog As ParseSyslog = New ParseSyslog
    Private WithEvents wsDataParse As DataParse = New DataParse
    Private WithEvents wsDataValidation As DataValidation = New DataValidation
    Private ASCII As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()

    Public Event onDataArrival(ByVal Data As String)
    Public Event onCientDataArrival(ByVal Data As String)
    Public Event onSyslogSocketError(ByVal sError As String, ByVal intError As Integer)

    Public WithEvents tmrPoll As New System.Timers.Timer()
    Private CreateXMLError As New VOIPPhoneLibrary.VOIPPhone
    ''' <summary>
    ''' Shared by every instance; while True, the poll timer does not scan for new job files.
    ''' </summary>
    Public Shared isPolling As Boolean

    ''' <summary>
    ''' While True, a PTType 99 job only clears this flag instead of exiting the application;
    ''' finding an empty folder also clears it.
    ''' </summary>
    Public isFirstMainFormload As Boolean
    '---------------------------------------------------------------------------
    Public Sub XMLReadFile(ByVal strFileName As String)
        ' The shared address fields are cleared first so a file without Address or HostName
        ' elements cannot reuse the previous job's target.
        SocketClient.strHostName = ""
        SocketClient.strIpAdress = ""
        DataParse.strRecievedData = ""

        Try
            ' The job file is opened from the folder set by RegistryFunc.regOptions, joined with a
            ' backslash.
            Using reader As XmlReader = XmlReader.Create(RegistryFunc.VOIPXMLOUTPath + "\" + strFileName)
                Do While (reader.Read())
                    If (reader.IsStartElement()) Then


                        If reader.Name = "ProcessType" Then
                            Dim strPType As String = reader.GetAttribute("PTType")
                            ' A PTType of 99 deletes the job file without connecting; it ends the
                            ' application unless this is the first load, which only consumes the
                            ' flag.
                            If strPType = "99" Then
                                ' The reader must be closed before Kill, because the open file
                                ' handle would block the delete.
                                reader.Close()
                                Kill(RegistryFunc.VOIPXMLOUTPath + "\" + strFileName)
                                If Not isFirstMainFormload Then
                                    Application.Exit()
                                    Exit Sub
                                Else
                                    isFirstMainFormload = False
                                    Exit Sub
                                End If

                            End If
                        End If
                        If reader.Name = "Address" Then
                            ' Read advances to the element's text node, so Value is the text
                            ' inside Address rather than the element name.
                            If reader.Read Then
                                SocketClient.strIpAdress = reader.Value.Trim
                            End If
                        End If
                        If reader.Name = "HostName" Then
                            If (reader.Read) Then
                                SocketClient.strHostName = reader.Value.Trim
                            End If
                        End If

                    End If
                Loop
            End Using

            ' A dotted IPv4 address is preferred; anything else, including an empty address, falls
            ' back to the host name, and bolTryIpConnection records which one was used. Port 23 is
            ' the Telnet port.
            If IsValidIP(SocketClient.strIpAdress) Then
                wsClient.Connect(SocketClient.strIpAdress, 23)
                SocketClient.bolTryIpConnection = True
            Else
                wsClient.Connect(SocketClient.strHostName, 23)
                SocketClient.bolTryIpConnection = False
            End If
        Catch ex As Exception
            ' Parse, delete and connect failures all land here and are logged under code 13002
            ' with the target that was being tried.
            wsDataParse.Writexml(ex.Message & " " & "XMLREADFILE," & SocketClient.strIpAdress & "," & SocketClient.strHostName, "13002") 'UCIO 13002 User Defined Error

        End Try
    End Sub
    Public Sub CheckforXMLFile()
        Dim DirInfo As DirectoryInfo
        Dim files() As FileInfo
        Dim strFile As String = ""
        Dim strFileType As String
        Dim iFileCount As Integer

        DirInfo = New DirectoryInfo(RegistryFunc.VOIPXMLOUTPath)
        files = DirInfo.GetFiles("*.xml")

        Array.Sort(files, New clsCompareFileInfo()) ' Sort by date

        iFileCount = files.Length
        ' An empty folder clears the first-load flag, so a later PTType 99 job exits the
        ' application.
        If iFileCount = 0 Then
            isFirstMainFormload = False
            Exit Sub
        End If

        ' Only one file is handled per call; the next timer tick picks up the next one.
        strFile = files(0).Name 'get 1st XMLL FILE in list
        Try
            If strFile <> "." And strFile <> ".." Then
                ' Characters 5 to 7 of the name select the job kind; for example, "ABCD008x.xml"
                ' gives "008" and is processed, while any other value is treated as an error.
                strFileType = Mid(strFile, 5, 3)
                If strFileType = "008" Then
                    XMLReadFile(strFile)
                    Thread.Sleep(250) 'if we read too many files at once - os crashes.
                    'add this in so we do not hammer the os.
                    ' A PTType 99 job is already deleted by XMLReadFile.
                    If System.IO.File.Exists(RegistryFunc.VOIPXMLOUTPath + "\" + strFile) Then MovePhoneDoc(RegistryFunc.VOIPXMLOUTPath + "\" + strFile, RegistryFunc.sXMLPath + RegistryFunc.sXMLArchive + "\" + strFile)
                ElseIf System.IO.File.Exists(RegistryFunc.VOIPXMLOUTPath + "\" + strFile) Then

                    ' Files of any other kind are moved to the error folder without being read.
                    MovePhoneDoc(RegistryFunc.VOIPXMLOUTPath + "\" + strFile, RegistryFunc.sXMLPath + RegistryFunc.sXMLError + "\" + strFile)


                    Exit Sub


                End If
            End If

        Catch ex As Exception
             wsDataParse.Writexml(ex.Message & "CheckForXml," & SocketClient.strIpAdress & "," & SocketClient.strHostName, "13002") 'UCIO 13002 User Defined Error

        End Try
    End Sub
    Public Sub MovePhoneDoc(Source As String, Dest As String)
        Try
            ' The file is copied and then deleted rather than moved; the delete is skipped on the
            ' one machine name checked, so files stay in place there.
            FileCopy(Source, Dest)
            If Environment.MachineName <> "DEVBOX.example" Then
                Kill(Source)
            End If


        Catch ex As Exception
             wsDataParse.Writexml(ex.Message & " MovePhoneDoc," & SocketClient.strIpAdress & "," & SocketClient.strHostName, "13002") 'UCIO 13002 User Defined Error
        End Try
    End Sub
    Private Sub Send(ByVal Input As String)
        ' A CR LF is appended to each command, and ASCIIEncoding turns any non-ASCII character
        ' into "?".
        Dim Data As Byte() = ASCII.GetBytes(Input & vbCrLf)
        wsClient.SendData(Data)
    End Sub
    ''' <summary>
    ''' Appends one "name = value" line to Config.txt in the process's current directory; for
    ''' example, writefile("Port", "514") adds "Port = 514".
    ''' </summary>
    Public Shared Sub writefile(ByVal Contents As String, ByVal sValue As String)
        Dim sAssign As String = " = " 'this is the string to write
        Dim temp As String = System.IO.Directory.GetCurrentDirectory() 'get current dir
        Dim p As String 'declare path
        Dim ostream As StreamWriter
        p = temp & "\Config.txt" 'add file name to end of path
        ostream = File.AppendText(p) ' create stream to open file
        ostream.WriteLine(Contents & sAssign & sValue)
        ostream.Flush()
        ostream.Close()
    End Sub
    ''' <summary>
    ''' Removes the same Config.txt that writefile appends to.
    ''' </summary>
    Private Sub deletefile()
        Dim temp As String = System.IO.Directory.GetCurrentDirectory() 'get current dir
        Dim p As String 'declare path
        p = temp & "\Config.txt" 'add file name to end of path
        System.IO.File.Delete(p)
    End Sub
    'Handles events for host com port & syslog port.
    Private Sub wsClient_onDataArrival(ByVal Data As String, ByVal totBytes As Integer) Handles wsClient.onDataArrival
        ' Raw socket text is handed to DataParse, which answers through onParsedData or
        ' onSendData.
        wsDataParse.GetSocketData(Data)
    End Sub
    Private Sub wsParseSyslog_onDataArrival(ByVal Data As String) Handles wsParseSyslog.onDataArrival
        RaiseEvent onDataArrival(Data)

    End Sub
    Private Sub wsParseSyslog_onSyslogSocketError(Data As String, intError As Integer) Handles wsParseSyslog.onSyslogSocketError
        RaiseEvent onSyslogSocketError(Data, intError)
    End Sub
    Private Sub wsClient_onError(ByVal Description As String, ByVal Errornum As Integer) Handles wsClient.onError
        wsDataParse.Writexml(Description, CStr(Errornum))
    End Sub

    Private Sub wsSyslogClient_onSyslogSocketError(Data As String, IntError As Integer) Handles wsSyslogClient.onSyslogSocketError
        wsParseSyslog.SyslogSocError(Data, IntError)
    End Sub

    ''' <summary>
    ''' Syslog traffic runs SyslogClient, then ParseSyslog, then this class's onDataArrival event.
    ''' </summary>
    Private Sub wsSyslogClient_onDataArrival(Data As String, TotalBytes As Integer) Handles wsSyslogClient.onDataArrival
        wsParseSyslog.ParseSysLog(Data)

    End Sub

    Private Sub wsParseSyslog_onError(Description As String) Handles wsParseSyslog.onError
        wsDataParse.Writexml(Description, Description)
    End Sub
    Private Sub wsDataParse_onError(Description As String) Handles wsDataParse.onError
        wsDataParse.Writexml(Description, Description)
    End Sub

    Private Sub wsDataParse_onParsedData(Data As String) Handles wsDataParse.onParsedData
        If Data.IndexOf("uit") > 0 Then

        End If
        RaiseEvent onCientDataArrival(Data)

    End Sub
    ''' <summary>
    ''' DataParse's replies go back out to the phone over the same socket.
    ''' </summary>
    Private Sub wsDataParse_onSendData(Data As String) Handles wsDataParse.onSendData
        Send(Data)
    End Sub

    Private Sub wsSyslogClient_onError(Description As String, ErrNum As String) Handles wsSyslogClient.onError
        wsDataParse.Writexml(Description, ErrNum)
    End Sub
    Private Sub wsDataValidation_onError(Description As String) Handles wsDataValidation.onError
        wsDataParse.Writexml(Description, Description)
    End Sub

    Public Sub StartSyslog()
        wsSyslogClient.Connect(RegistryFunc.SyslogPort)
    End Sub

    ''' <summary>
    ''' Busy-waits until the wall-clock time passes the start plus PMillseconds, calling DoEvents on
    ''' each pass so the UI message queue keeps being processed.
    ''' </summary>
    Public Sub Wait(PMillseconds As Integer)
        Dim EndTime As Date
        Dim StartTime As Date = Now()
        Dim bolcontinue As Boolean
        Dim TmpStime As Date

        EndTime = StartTime.AddMilliseconds(PMillseconds)
        bolcontinue = False
        While bolcontinue = False
            TmpStime = Now()
            If TmpStime > EndTime Then
                bolcontinue = True
            End If
            'This allows the que to clear
            Application.DoEvents()
        End While

        TmpStime = Nothing
        EndTime = Nothing
        StartTime = Nothing
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so the scan runs off the UI
    ''' thread, and only when no phone socket is connected.
    ''' </summary>
    Private Sub tmrPoll_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles tmrPoll.Elapsed
        If SocketClient.bolSocketConnected = False And isPolling = False Then
            CheckforXMLFile()
        End If
    End Sub

    ''' <summary>
    ''' Fills a shared VOIPPhone with process type 4 and the given result code and description, then
    ''' calls Add on the result.
    ''' </summary>
    Public Sub CreateError(ErrMessage As String, ErrNum As String)
        CreateXMLError.EventProperties.ProcessType.PTType = "4"
        CreateXMLError.EventProperties.ProcessResult.PRResult = ErrNum
        CreateXMLError.EventProperties.ProcessResult.PRDescription = ErrMessage
        CreateXMLError.EventProperties.ProcessResult.Add()

    End Sub
    Public Delegate Sub SetMessageCallback(ByVal [text] As String)
    Public Delegate Sub SetClearTextCallback(ByVal [text] As String)
    Public Delegate Sub SetTextCallback(ByVal [text] As String)
    Public Delegate Sub SetDataGridCallback(ByVal obj As DataTable)
    Public Delegate Sub OneStringDelegate(ByVal Data As String)

    Public Function IsAddressValid(ByVal addrString As String) As Boolean
        'getting rid of addrString can be empty ""
        Dim address As IPAddress = Nothing
        ' TryParse also accepts forms the IsValidIP regex rejects, IPv6 among them; the parsed
        ' address is discarded.
        Return System.Net.IPAddress.TryParse(addrString, address)
    End Function


    Public Function IsValidIP(ByVal addr As String) As Boolean
        'create  our Regular Expression object
        Dim ValidIpAddressRegex As String = _
           "^((25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9][0-9]|[0-9])\.){3}(25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9][0-9]|[0-9])$"
        Dim Reg As New Regex(ValidIpAddressRegex)
        'Check for empty string
        If addr = "" Then
            Return False
        End If
        'Return true if ip is valid 
        Return Reg.IsMatch(addr, 0)
    End Function
End Class

' Drives a scripted command-line session with a device over a text socket and turns its replies
' into name/value pairs. GetSocketData receives each incoming chunk and appends it to a shared
' buffer. It answers prompts and end-of-listing markers by raising onSendData with the next
' command, so the caller's handler must write that text to the socket. When the final status
' listing arrives it requests Quit and passes the whole buffer to ParseSocketData, which cuts out
' each section and feeds it to Parsedata. Parsedata breaks a section into lines, and adddata
' splits each line into a name and value that go to DataValid.CheckData and the onSendDataGrid2
' event.
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports System.Data
Imports System.Text.ASCIIEncoding
Imports VOIPPhoneLibrary
Imports System.IO

Public Class DataParse
    ''' <summary>
    ''' Sent in reply to the login and password prompts in GetSocketData; being Shared, they are the
    ''' same for every instance.
    ''' </summary>
    Public Shared strUserName As String = "service"
    Public Shared strPassword As String = "<PASSWORD>"
    ''' <summary>
    ''' Holds every chunk received since the last full run. It is Shared, so all instances append to
    ''' one buffer, and it is only cleared after the Registration 4 status marker triggers parsing,
    ''' so text from a session that stops early stays in front of the next session's text.
    ''' </summary>
    Public Shared strRecievedData As String = ""
    Dim ASCII As New System.Text.ASCIIEncoding
    Public ConfigPath As String
    Public TFTPAddress As String
    Public bolSendUpdate As Boolean
    ''' <summary>
    ''' When True, GetSocketData does not send led show all on a Network reply, and ParseSocketData
    ''' skips the CreateProcessType and WriteData calls after the status section.
    ''' </summary>
    Public bolGetStatus As Boolean
    ''' <summary>
    ''' Raised through SetText with every raw chunk, before any prompt handling.
    ''' </summary>
    Public Event onParsedData(ByVal Data As String)
    ''' <summary>
    ''' Raised by send for each command; the handler is what actually transmits it.
    ''' </summary>
    Public Event onSendData(ByVal Data As String)
    Public Event onSendValidateData(ByVal Data As String, ByVal sParse As String, ByVal sSection As String)
    Public Event onSendDataGrid(ByVal Data As DataTable)
    ''' <summary>
    ''' Raised once per parsed line with its name and value, after DataValid.CheckData has been
    ''' given the same pair.
    ''' </summary>
    Public Event onSendDataGrid2(ByVal Context As String, ByVal sparse As String)
    ''' <summary>
    ''' Raised by adddata when splitting a line throws; the line is still passed on afterwards.
    ''' </summary>
    Public Event onError(ByVal Description As String)
    Private intAlarmCounter As Integer
    ''' <summary>
    ''' Receives every parsed name/value pair and every error record; its strDHCP value also decides
    ''' whether the gateway is read in the Netmask block.
    ''' </summary>
    Dim DataValid As New DataValidation

    Private intStart As Integer
    Private strSavedData As String
    ''' <summary>
    ''' Scratch slice of the transcript for the section being parsed; each block below overwrites
    ''' it.
    ''' </summary>
    Private strSplitdata As String


    ''' <summary>
    ''' Expects the whole session transcript. Each block tests for a marker showing that a section's
    ''' output is present, takes the text from that section's first key up to the next [, and hands
    ''' it to Parsedata with the separator and split mode that section uses. The blocks run in order
    ''' and do not depend on each other, so one call parses every section found.
    ''' </summary>
    Public Sub ParseSocketData(ByVal data As String)

        Dim strSection As String = ""

        intStart = 0
        ' One Try covers every section: if a start key or the closing [ is missing, IndexOf
        ' returns -1 and Substring throws, which ends parsing of all later sections and logs the
        ' exception.
        Try

            ' Banner lines are name: value pairs, so this section splits on colons; Board type
            ' must also appear past index 20.
            If data.IndexOf("CONFIGACTIVATOR") > 0 And data.IndexOf("Board type") > 20 Then '1 
                Dim intBoardtype As Integer = data.IndexOf("Board type")
                Const iMap As Integer = 1
                strSection = "WELCOME"
                strSplitdata = data.Substring(intBoardtype)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")

                ' intEnd - 1 drops the [ and the character before it from the slice.
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, ":", iMap, strSection)
            End If

            If data.IndexOf("File") > 0 Then '3
                Const iMap As Integer = 3
                ' The start key is searched in the whole transcript, so its first occurrence
                ' anywhere sets where this slice begins.
                Dim intACCESS As Integer = data.IndexOf("USERNAME")
                strSplitdata = data.Substring(intACCESS)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                strSection = "ACCESS"
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("ALARM1=REPORT") > 0 Then '2
                strSection = "ALARM"
                intAlarmCounter = intAlarmCounter + 1
                intAlarmCounter = 0

                Dim intRecord As Integer = data.IndexOf("ALARM1=REPORT")
                Const iMap As Integer = 2
                strSplitdata = data.Substring(intRecord)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")

                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            ' The section is detected by SIDETONELEVEL but read from CODEC onward; split mode 4
            ' later strips ms and fpp units because the section is AUDIO.
            If data.IndexOf("SIDETONELEVEL") > 0 Then '4

                Dim intAudio As Integer = data.IndexOf("CODEC")
                Const iMap As Integer = 4
                strSection = "AUDIO"
                strSplitdata = data.Substring(intAudio)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("DST=ENDTIME") > 0 Then '4

                Dim intSNTP As Integer = data.IndexOf("SNTP")
                Const iMap As Integer = 4
                strSection = "CLOCK"
                strSplitdata = data.Substring(intSNTP)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("CALLFAIL") > 0 Then '4

                Dim intMEMORY1 As Integer = data.IndexOf("MEMORY=1")
                Const iMap As Integer = 4
                strSection = "DIALPLAN"
                strSplitdata = data.Substring(intMEMORY1)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("RECALL") > 0 Then '1

                Dim intINHIBIT As Integer = data.IndexOf("INHIBIT")
                Const iMap As Integer = 1
                strSection = "KEY"
                strSplitdata = data.Substring(intINHIBIT)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("STUN") > 0 Then '3

                Dim intDHCP As Integer = data.IndexOf("DHCP")
                Const iMap As Integer = 3
                strSection = "IP"
                strSplitdata = data.Substring(intDHCP)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("Netmask:") > 0 Then '3

                Dim intDomain As Integer = data.IndexOf("Domain:")
                Const iMap As Integer = 3
                strSection = "IP"
                strSplitdata = data.Substring(intDomain)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                ' Splits on the first character of Environment.NewLine only, so any other
                ' line-break character stays inside the pieces.
                Dim strArray() As String = strSplitdata.Split(CChar(Environment.NewLine))
                Dim strArray2() As String
                ' With DHCP on, the gateway is read here as the 21st space-separated token of
                ' piece 16, or of piece 14 when piece 16 is the Static IP settings heading, and is
                ' checked directly rather than through adddata.
                If DataValid.strDHCP = "ON" Then

                    If strArray(16).Trim = "Static IP settings:" Then
                        strArray2 = strArray(14).Split(" "c)
                        DataValid.CheckData("Gateway:", strArray2(20), strSection)

                    Else
                        strArray2 = strArray(16).Split(" "c)
                        DataValid.CheckData("Gateway:", strArray2(20), strSection)

                    End If
                End If
                ' The whole slice is still parsed afterwards, splitting on colons.
                Parsedata(strSplitdata, 0, ":", iMap, strSection)


            End If

            If data.IndexOf("LED2=CADENCE") > 0 Then '2

                Dim intLED1 As Integer = data.IndexOf("LED1")
                Const iMap As Integer = 2
                strSection = "LED"
                strSplitdata = data.Substring(intLED1)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            ' Only sets the section name; the SPEED output itself is not parsed here.
            If data.IndexOf("SPEED") > 0 Then


                strSection = "LOCAL"
            End If

            ' SIP output is read in two parts: settings from LOCALPORT up to the SIP Proxy/ table,
            ' split at the first = (mode 1), then the table itself up to the [, split at the first
            ' space (mode 2).
            If data.IndexOf("REGTIMEOUT") > 0 Then '2

                Dim intLOCAL As Integer = data.IndexOf("LOCALPORT")

                strSection = "SIP"
                strSplitdata = data.Substring(intLOCAL)
                Dim intEnd As Integer = strSplitdata.IndexOf("SIP Proxy/")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", 1, strSection)

                'Parse register data
                intLOCAL = data.IndexOf("SIP Proxy/")

                strSplitdata = data.Substring(intLOCAL)
                Dim sindex As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, sindex - 1)
                Parsedata(strSplitdata, 0, "=", 2, strSection)
            End If

            If data.IndexOf("SUBJECT") > 0 Then '1

                Dim intSMTP As Integer = data.IndexOf("SERVER1")
                Const iMap As Integer = 1
                strSection = "SMTP"
                strSplitdata = data.Substring(intSMTP)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)

            End If

            If data.IndexOf("OUTPUT2") > 0 Then '2

                Dim intINPUT As Integer = data.IndexOf("INPUT1")
                Const iMap As Integer = 2
                strSection = "LOGIC"
                strSplitdata = data.Substring(intINPUT)

                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("TONE7") > 0 Then '4

                Dim intTONE1 As Integer = data.IndexOf("TONE1")
                Const iMap As Integer = 4
                strSection = "TONES"
                strSplitdata = data.Substring(intTONE1)

                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            If data.IndexOf("ANI") > 0 Then '4

                Dim intANI As Integer = data.IndexOf("HOSTNAME")
                Const iMap As Integer = 4
                strSection = "UNIT"
                strSplitdata = data.Substring(intANI)
                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, "=", iMap, strSection)
            End If

            ' The status section is parsed last and, unless bolGetStatus is set, then asks
            ' DataValid to create the process type and write out everything collected.
            If data.IndexOf("Registration 1") > 0 Then '3

                Dim intCall As Integer = data.IndexOf("Call status:")
                Const iMap As Integer = 3
                strSection = "Current Status"
                strSplitdata = data.Substring(intCall)

                Dim intEnd As Integer = strSplitdata.IndexOf("[")
                strSplitdata = strSplitdata.Substring(0, intEnd - 1)
                Parsedata(strSplitdata, 0, ":", iMap, strSection)
                If bolGetStatus = False Then
                    DataValid.CreateProcessType()
                    DataValid.WriteData()

                End If
            End If


        Catch ex As Exception

            ' Exceptions are logged through Writexml with code 13025 rather than rethrown.
            Writexml(ex.ToString + "Parse socket data", "13025")
        End Try

    End Sub

    ''' <summary>
    ''' Only raises onSendData; nothing is sent unless a handler is attached.
    ''' </summary>
    Public Sub send(ByVal Input As String)
        RaiseEvent onSendData(Input)
    End Sub

    ''' <summary>
    ''' Walks Data one character at a time using 1-based Mid positions, collecting characters into
    ''' line until a carriage return, then passes the line to adddata. A run of CR and LF characters
    ''' counts as one break, so blank lines are skipped; a lone LF stays in the line, and text after
    ''' the last CR is never passed on. Example: A=1 CR LF CR LF B=2 CR gives adddata A=1, then B=2.
    ''' </summary>
    Private Sub Parsedata(ByVal Data As String, ByVal iIndex As Integer, ByVal sSeperator As String, ByVal iMap As Integer, ByVal sSection As String)
        Dim line As String = ""
        Dim p As Integer = 0
        Dim sCharacter As String = ""
        Try
            Dim length As Integer = Len(Data)
            For p = iIndex + 1 To length

                If p > 0 Then
                    ' Asc below only looks at the first character of this remainder.
                    sCharacter = Mid(Data, p, Len(Data))
                Else
                    Exit Sub
                End If


                Select Case Asc(sCharacter) 'convert to number
                    Case 13 ' CR

                        ' Consumes the whole run of CR/LF characters. On the first other character
                        ' p is stepped back one so that Next p lands on it again; past the end Mid
                        ' returns an empty string and the loop stops.
                        While (Asc(sCharacter) = 10 Or Asc(sCharacter) = 13)

                            sCharacter = Mid(Data, p, 1)

                            If sCharacter.Length = 0 Then
                                Exit While
                            End If

                            If Not (Asc(sCharacter) = 10) And Not (Asc(sCharacter) = 13) Then
                                p = p - 1
                                Exit While
                            End If
                            p = p + 1
                        End While

                        adddata(line, sSeperator, iMap, sSection)
                        line = ""
                    Case Else
                        line = line + Mid(Data, p, 1)


                End Select

            Next p
        Catch ex As Exception
            Writexml(ex.ToString + "Parse data", "13025")
        End Try
    End Sub

    ''' <summary>
    ''' Splits one line into a name (context) and a value (sValue) and hands both to validation
    ''' and the grid. This always happens, even if the Try failed or no split took place. In that
    ''' case the value is empty and the name is the whole line.
    ''' </summary>
    Private Sub adddata(ByVal context As String, ByVal sSeperator As String, ByVal iMap As Integer, ByVal sSection As String)
        Dim pos As Integer = 0
        Dim sValue As String = ""
        Try
            ' With : the split is keyed to the first colon; with = the iMap value picks one of
            ' four rules.
            If Len(sSeperator) > 0 Then
                Select Case sSeperator
                    Case ":"
                        ' Both colon branches use the same arithmetic: for Board type: X,
                        ' IndexOf(":") is 10 and pos is 13, so the value is X and the name is
                        ' Board type: with its colon kept.
                        If context.IndexOf("::") > 0 Then
                            pos = context.IndexOf(":") + 3
                            sValue = Mid(context, pos)
                            context = context.Substring(0, pos - 2)
                        ElseIf (context.IndexOf("GAICLI") > 0 Or context.IndexOf("CONFIGACTIVATOR") > 0 Or context.IndexOf("GAIUISERVER") > 0 Or context.IndexOf("GAIGW") > 0 Or context.IndexOf("GAIPHONE") > 0) _
                   And context.IndexOf(".") > 0 Then
                            ' Lines that contain one of these five tokens and a dot are split the
                            ' other way round: the first word, with its trailing space, becomes
                            ' the value and the rest the name, so 1.0.3 GAICLI gives value 1.0.3
                            ' and name GAICLI.
                            pos = context.IndexOf(" ") + 1
                            sValue = Strings.Left(context, pos)
                            context = Mid(context, pos + 1)
                        Else
                            pos = context.IndexOf(":") + 3
                            sValue = Mid(context, pos)
                            context = context.Substring(0, pos - 2)
                        End If

                    Case "="

                        Select Case iMap
                            ' Splits at the first =: LEVEL=5 gives name LEVEL and value 5. A line
                            ' with no = keeps the whole line as name and an empty value.
                            Case 1
                                If context.IndexOf("=") > 0 Then
                                    pos = context.IndexOf("=") + 1 ' put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos + 1) ' put the data into the sValue variable
                                    context = context.Substring(0, pos - 1)
                                    context = context.Replace("=", " ")
                                End If

                            ' Splits at the first space, then turns = in the name into a space:
                            ' ALARM1=REPORT ON gives name ALARM1 REPORT and value ON.
                            Case 2
                                If context.IndexOf(" ") > 0 Then
                                    pos = context.IndexOf(" ") + 1 ' put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos + 1) ' put the data into the sValue variable     
                                    context = context.Substring(0, pos - 1)
                                    If context.IndexOf("=") > 0 Then
                                        context = context.Replace("=", " ")
                                    End If
                                End If

                            Case 3

                                ' A colon takes priority over =; the value starts right after the
                                ' colon, so it keeps any leading space.
                                If context.IndexOf(":") > 0 Then
                                    pos = context.IndexOf(":") + 2 ' put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos) ' put the data into the sValue variable
                                    context = context.Substring(0, pos - 2)
                                ElseIf context.IndexOf("=") > 0 Then
                                    pos = context.IndexOf("=") + 1 ' put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos + 1) ' put the data into the sValue variable     
                                    ' With =, only the first word of the value is kept: DHCP=ON
                                    ' extra gives value ON.
                                    If sValue.IndexOf(" ") > 0 Then
                                        Dim intSpace As Integer = 0
                                        intSpace = sValue.IndexOf(" ")
                                        sValue = sValue.Substring(0, intSpace)
                                    End If
                                    context = context.Substring(0, pos - 1)
                                    context = context.Replace("=", " ")

                                End If

                            Case 4
                                ' Splits at the first space unless the line has none or mentions
                                ' TIMEZONE, in which case the Else below splits at the first =
                                ' instead.
                                If context.IndexOf(" ") > 0 And context.IndexOf("TIMEZONE") = -1 Then
                                    pos = context.IndexOf(" ") + 1 ' put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos + 1) ' put the data into the sValue variable
                                    If sSection = "AUDIO" Then

                                        ' Unit suffixes are removed along with the character
                                        ' before them: in 20 ms, ms is at index 3, so Substring(0,
                                        ' 2) leaves 20.
                                        If sValue.IndexOf("ms") > 0 Then

                                            Dim intAudio As Integer = sValue.IndexOf("ms")
                                            sValue = sValue.Substring(0, intAudio - 1)

                                        End If
                                        If sValue.IndexOf("fpp") > 0 Then

                                            Dim intAudio As Integer = sValue.IndexOf("fpp")
                                            sValue = sValue.Substring(0, intAudio - 1)

                                        End If
                                    End If

                                    ' Anything from a * onward is dropped from the value.
                                    If sValue.IndexOf("*") > 0 Then

                                        Dim sindex As Integer = sValue.IndexOf("*")
                                        sValue = sValue.Substring(0, sindex)
                                    End If
                                    context = context.Substring(0, pos - 1)
                                    If context.IndexOf("=") > 0 Then
                                        context = context.Replace("=", " ")
                                    End If
                                Else
                                    ' If there is no = here, pos is 0, so the value becomes the
                                    ' whole line and the name also stays the whole line.
                                    pos = context.IndexOf("=") + 1 '// put the name of the parameter into the context voriable
                                    sValue = Mid(context, pos + 1) ' // put the data into the sValue variable
                                    If pos > 0 Then

                                        context = context.Substring(0, pos - 1)
                                        ' // replace = and put back a space                          
                                        context = context.Replace("=", " ")
                                    End If

                                End If

                        End Select
                End Select
            End If
        Catch ex As Exception

            RaiseEvent onError(ex.ToString + " TMA Call Add Data  Error")
        End Try

        ' Runs even after an exception above, using whatever split was reached.
        DataValid.CheckData(context, sValue, sSection)

        RaiseEvent onSendDataGrid2(context, sValue)


    End Sub


    Private Sub SetText(ByVal data As String)

        RaiseEvent onParsedData(data)
    End Sub

    ''' <summary>
    ''' Records the message with its code in DataValid and writes it out at once.
    ''' </summary>
    Public Sub Writexml(ByVal Errormsg As String, ByVal ErrorNum As String)
        DataValid.CreateError(Errormsg, ErrorNum)
        DataValid.WriteData()
    End Sub

    ''' <summary>
    ''' Called for each received chunk. The chunk is reported through onParsedData and appended to
    ''' the shared buffer. Then the first matching marker below picks the single reply to send, and
    ''' the method returns. Each marker ends one command's output, so the commands form a fixed
    ''' chain from login to Quit. Order matters when a chunk holds several markers, and because each
    ''' test is IndexOf &gt; 0, a marker at index 0 is not matched.
    ''' </summary>
    Public Sub GetSocketData(ByVal data As String)
        intStart = 0

        SetText(data)

        strRecievedData = strRecievedData + data
        Try
            If data.IndexOf("login:") > 0 Then
                send(strUserName)
                Thread.Sleep(500)
                Exit Sub
            End If

            If data.IndexOf("assword:") > 0 Then
                send(strPassword)
                intStart = 0
                Exit Sub
            End If

            ' A busy-server reply is logged with code 12000 and nothing is sent, so the chain
            ' stops here.
            If data.IndexOf("CLI server. Please try again later") > 0 Then
                Writexml(data, "12000")
                Exit Sub
            End If

            If data.IndexOf("PAGEMODE") > 0 Then

                send("Status show all")

                Exit Sub
            End If
            If data.IndexOf("CONFIGACTIVATOR") > 0 Then

                ' These Sleep calls block the calling thread before the next command is raised.
                Thread.Sleep(500)
                send("Access show all")
                Exit Sub
            End If

            If data.IndexOf("File") > 0 Then
                Thread.Sleep(250)

                send("Alarms show all")
                Exit Sub
            End If
            If data.IndexOf("ALARM20=MSG") > 0 Then

                Thread.Sleep(500)
                send("Audio show all")
                Exit Sub
            End If
            If data.IndexOf("SIDETONELEVEL") > 0 Then

                Thread.Sleep(250)
                send("Clock show all")
                Exit Sub
            End If

            If data.IndexOf("DST=ENDTIME") > 0 Then

                Thread.Sleep(250)
                send("DialPlan show all")
                Exit Sub
            End If

            If data.IndexOf("LOCALALERTINGTIMEOUTCAUSECODE") > 0 Then


                Thread.Sleep(250)
                send("Key show all")
                Exit Sub
            End If

            If data.IndexOf("RELAY2PULSELEN") > 0 Then

                send("IP show all")
                Exit Sub
            End If

            If data.IndexOf("STUN") > 0 Then

                send("ip show ip")
                Exit Sub
            End If


            If data.IndexOf("Network") > 0 Then

                ' When bolGetStatus is True this test does not exit, so the chunk falls through to
                ' the later markers.
                If Not bolGetStatus Then

                    send("led show all")
                    Exit Sub
                End If
            End If

            If data.IndexOf("LED3=CADENCE") > 0 Then

                Thread.Sleep(250)
                send("Local show all")
                Exit Sub
            End If

            If data.IndexOf("SPEED") > 0 Then

                Thread.Sleep(250)
                send("Sip show all")
                Exit Sub
            End If


            If data.IndexOf("ENDPOINT=4") > 0 Then

                send("Smtp show all")
                Exit Sub
            End If


            If data.IndexOf("SUBJECT") > 0 Then

                send("logic show all")
                Exit Sub
            End If

            If data.IndexOf("OUTPUT2=GENERATE") > 0 Then

                Thread.Sleep(250)
                send("Tones show all")
                Exit Sub
            End If

            If data.IndexOf("TONE10=OFF3") > 0 Then

                send("Unit show all")
                Exit Sub
            End If

            ' The last status marker ends the chain: Quit is requested, then the whole buffered
            ' transcript is parsed and the buffer cleared for the next session.
            If data.IndexOf("Registration 4 status") > 0 Then
                Thread.Sleep(250)

                send("Quit")

                ParseSocketData(strRecievedData)
                strRecievedData = ""
                Exit Sub
            End If
        Catch ex As Exception
            ' Exceptions are logged with code 13025 and the chunk is otherwise ignored.
            Writexml(ex.ToString + "Get socket data", "13025")
        End Try


    End Sub


End Class

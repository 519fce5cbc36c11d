' Parses syslog lines from VOIP phones into one VOIPPhone record and passes that record to
' VOIPXMLProcessor.WriteXML, reporting each field it reads to listeners through onDataArrival.
' ParseSysLog is the entry point: it checks that the line holds "alarm:", "cdr:" or "/", takes a
' host name and serial number from fixed comma positions of the whole line, then hands the line to
' ParseHostName for alarms or ParseCallLog for call records. Each handler fills its notification
' from fixed field positions, adds a process-type entry and the notification, and writes the
' record. Failed validations and caught exceptions go to CreateError, which adds a "500" process
' result to the same record instead of stopping the parse. The shared flag bolOKtoSend is cleared
' when ParseSysLog starts and set again by CreateError or at the end of either handler.
Imports VOIPPhoneLibrary
Public Class ParseSyslog
    Public Event onError(ByVal Description As String)
    Public Event onDataArrival(ByVal Data As String)
    Public Event onSyslogSocketError(ByVal StrError As String, ByVal ErrorNum As Integer)

    ''' <summary>
    ''' One record per parser instance; both parse paths and CreateError write into it, and it is
    ''' handed to WriteXML at the end of each message, so the same object lives across messages.
    ''' </summary>
    Dim CreateXML As New VOIPPhone
    ''' <summary>
    ''' Writer used by the alarm path through CreateXMLFile; the call-log path creates its own
    ''' VOIPXMLProcessor instead.
    ''' </summary>
    Dim mywriter As New VOIPXMLProcessor
    ''' <summary>
    ''' Shared by every instance. ParseSysLog clears it on entry, and it turns True again when
    ''' CreateError runs or a handler finishes. A line that passes the gate, reaches neither handler
    ''' and raises no error leaves it False.
    ''' </summary>
    Public Shared bolOKtoSend As Boolean = True


    ''' <summary>
    ''' Forwards a socket error raised elsewhere to onSyslogSocketError listeners unchanged; nothing
    ''' else in this class raises that event.
    ''' </summary>
    Sub SyslogSocError(ByVal strError As String, ByVal intError As Integer)
        RaiseEvent onSyslogSocketError(strError, intError)

    End Sub

    '******SAMPLE SYSLOG DATA STRING*********************
    'Wed May 18 09:22:52 2011 Local0.Info 10.44.64.138 [alarm:16|internal PWDNEG DDMMYY 28/05,ETH0 MISSED LNKSTAT[IN BOOTUP],0030-9030-E0D4,10.44.64.139,DestUnreachable]

    'Wed May 18 09:22:52 2011 Local0.Info 10.44.64.138 [cdr:27145|7225,1920,0000b0918c5b,21/09/2011:13:35:06,21/09/2011:14:07:12,21/09/2011:14:08:12,21/09/2011:14:10:26,65535,2.0 2,,7225,,,0000b0918c5b,,,系统,,1,-1,8,MIXED,2000,2000,92225,,,0,18,0,00D0]
    Public Sub ParseSysLog(ByVal context As String)
        Dim intHostIP As Integer = 0
        Dim I As Integer = 0
        Dim J As Integer = 0
        Dim intCdr As Integer = 0
        Dim intBracket As Integer = 0
        Dim str As String = ""
        Dim arrList() As String
        Dim strText As String = ""
        Dim intStartTime As Integer = 0
        Dim intEndTime As Integer = 0
        Dim bolValidate As Boolean = False

        'Syslog message must contain [Alarm: OR [CDR: dynamic code 
        bolOKtoSend = False
        ' IndexOf returning 0 counts as absent here, so a line that starts with one of the markers
        ' is skipped. A "/" anywhere after the first character, such as in a date, is enough to
        ' enter.
        If context.IndexOf("alarm:") > 0 Or context.IndexOf("cdr:") > 0 Or context.IndexOf("/") > 0 Then


            ' If there is no "/", intHostIP is -1 and the loops below do not run.
            intHostIP = context.IndexOf("/")
            intCdr = context.IndexOf("cdr:")
            'move pass hosthip
            I = intHostIP
            ' Mid is 1-based, so starting at the 0-based index of "/" reads the character just
            ' before it. The loop walks right, no further than position 60, and keeps the 1-based
            ' position of the first space. An empty Mid result means the end of the string was
            ' passed.
            Do While I >= 1 And I <= 60

                str = Mid(context, I, 1)
                If str.Length = 0 Then Exit Do
                'can just move size of hostip add 0 for space bar
                If Asc(str) = 32 Then
                    intEndTime = I
                    Exit Do
                End If
                I += 1
            Loop

            ' Walks left from the same point, stopping at position 20, looking for the nearest
            ' earlier space. If "/" sits before index 20 the loop does not run and intStartTime
            ' stays 0.
            I = intHostIP
            Do While I >= 20
                str = Mid(context, I, 1)
                'can just move size of hostip add 0 for space bar
                If Asc(str) = 32 Then
                    intStartTime = I
                    Exit Do
                End If
                I -= 1
            Loop

            strText = context
            Dim strPrevious As String = ""
            Dim strCurrent As String
            Try
                'Determine if Call Log CDR or Alarm and get index of either one
                i = context.IndexOf("alarm:")
                If i > intCdr Then
                    intHostIP = i
                Else
                    intHostIP = intCdr
                End If
                If intHostIP < 1 Then
                    intHostIP = 10
                End If
                ' -----------clear out all of the sometimes blank data from VOIP record-----------
                strText = strText.Replace(" ", ",")
                ' This removes the second of two adjacent commas within the first 15 characters.
                ' Each removal clears strPrevious, so a run like "a,,,b" becomes "a,,b", not
                ' "a,b". The string shrinks as commas go, so a short message can make Substring
                ' throw; the Catch below then reports it.
                For J = 1 To intHostIP
                    ' Spaces became commas above, so a space-padded day such as "May  8" gives
                    ' "May,,8". Removing the extra comma makes it "May,8", so later fields keep
                    ' the same positions they have with a two-digit day. J starts at 1, so a comma
                    ' pair at the very start is not checked.
                    strCurrent = strText.Substring(J, 1)
                    'note "alarm" is missing the mac address and everything is off b one
                    If strPrevious = "," And strCurrent = "," And J < 15 Then
                        strText = strText.Remove(J, 1)
                        strCurrent = ""
                    End If
                    strPrevious = strCurrent
                Next J
                ' Turns the end position into a length. With spaces at 1-based positions 25 and 35
                ' the length is 10, and Substring(25, 10) takes the text after the first space up
                ' to and including the second, because Substring counts from 0.
                intEndTime = intEndTime - intStartTime
                If intEndTime > 1 Then
                    str = context.Substring(intStartTime, intEndTime)
                End If

                'Host name process begin
                arrList = strText.Split(",")
                For I = 0 To arrList.GetUpperBound(0)
                    Select Case I

                        Case 3
                            'hostname
                            strText = arrList(I)
                            ' The data-arrival event fires whether or not validation passes. Only
                            ' a valid value is stored in the record, and a failure adds a "500"
                            ' result through CreateError.
                            bolValidate = DataValidation.IsValidData(strText, "HostName", 30, 0, "Char")
                            If bolValidate = False Then
                                CreateError("Failed to Validate Host Name " & strText, "500")
                            Else
                                CreateXML.UnitConfiguration.HostName = strText
                            End If
                            RaiseEvent onDataArrival("Host Name " & strText & vbNewLine)
                        Case 4
                            'MAC Address
                            strText = arrList(I)
                            ' An empty token, such as one between adjacent commas past the first
                            ' 15 characters, is validated and reported as "NONE" instead of blank.
                            If strText = "" Then strText = "NONE"
                            bolValidate = DataValidation.IsValidData(strText, "SerialNumber", 30, 0, "Char")
                            If bolValidate = False Then
                                CreateError("Failed to Validate Unit serial number " & strText, "500")
                            Else
                                CreateXML.PhoneProperties.UnitSerialNumber = strText
                            End If
                            RaiseEvent onDataArrival("Unit serial number " & strText & vbNewLine)
                    End Select
                Next I
                ' A call log ("cdr:") goes to ParseCallLog, even inside "[...]"; otherwise the alarm
                ' path takes any line with "alarm:" or "[" after index 0.
                i = context.IndexOf("alarm:")
                intCdr = context.IndexOf("cdr:")
                intBracket = context.IndexOf("[")
                If intCdr < 1 And (i > 0 Or intBracket > 0) Then
                    ' Anything a handler throws outside its own per-field Try blocks, such as from
                    ' its opening Mid call, surfaces in the Catch below under the host name/serial
                    ' number label.
                    ParseHostName(context)

                ElseIf intCdr > 0 Then
                    ParseCallLog(context)
                End If


            Catch ex As Exception
                'raise error Could not find space bar between Host IP and Host Name
                CreateError(ex.ToString & " Hostname/Serial number", "500")
            End Try
        End If

    End Sub


    Public Sub ParseHostName(ByVal context As String)
        'clear everything out from last run-----------------------------------------
        Dim strAlarmCnt As String = ""
        Dim arrAlarm() As String
        Dim intString As Integer = 0
        Dim intAlarmsub As Integer = 0
        Dim i As Integer = 0
        Dim strTime As String = ""
        Dim strDate As String = ""
        Dim bolValidate As Boolean
        'Find [HostName] "[" Begin ']' End-----------------------------------------
        intString = context.IndexOf("[")
        ' Mid is 1-based, so start intString + 1 lands on the "[" itself, and the length runs to
        ' the end of the line. With no "[" the start is 0, which Mid rejects with an exception
        ' this method does not catch.
        strAlarmCnt = Mid(context, intString + 1, Len(context) - intString)
        arrAlarm = strAlarmCnt.Split("]")
        For i = 0 To arrAlarm.GetUpperBound(0)
            ' Elements past index 3, such as the text after the final "]", match no Case and are
            ' ignored.
            Select Case i
                Case 0
                    'HOSTNAME dynamic coding, if dymamic coding is not setup correctly
                    Try
                        strAlarmCnt = arrAlarm(i)
                        strAlarmCnt = strAlarmCnt.Replace("[", "")
                        bolValidate = DataValidation.IsValidData(strAlarmCnt, "Syslog", 255, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate HOST NAME " & strAlarmCnt, "500")
                        Else
                            CreateXML.AlarmNotification.AlarmHostName = strAlarmCnt
                        End If
                        RaiseEvent onDataArrival("Hostname " & strAlarmCnt & vbCr & vbLf)
                    Catch ex As Exception
                        CreateError(ex.ToString & " TMA Host Name Error", "500")
                    End Try
                Case 1
                    'alarm count
                    Try
                        strAlarmCnt = arrAlarm(i)
                        strAlarmCnt = strAlarmCnt.Replace("[", "")
                        bolValidate = DataValidation.IsValidData(strAlarmCnt, "Syslog", 65535, 0, "Integer")
                        If bolValidate = False Then
                            CreateError("Failed to Validate AlarmCount " & strAlarmCnt, "500")

                        Else
                            CreateXML.AlarmNotification.AlarmCount = strAlarmCnt
                        End If
                        RaiseEvent onDataArrival("Alarm Count " & strAlarmCnt & vbCr & vbLf)
                    Catch ex As Exception
                        CreateError(ex.ToString & " TMA alarm count Error", "500")
                    End Try
                Case 2
                    'alarm date and time
                Try
                    strAlarmCnt = arrAlarm(i)
                    If strAlarmCnt.Length > 0 Then
                        strAlarmCnt = strAlarmCnt.Replace("[", "")
                        ' Splits "time|date" at the bar. For "09:22:52|18/05" the index is 8, so
                        ' Mid from 10 gives "18/05" and the first 8 characters give "09:22:52".
                        ' Without a bar the index is -1, and Mid with length -1 throws, which the
                        ' Catch reports.
                        intAlarmsub = strAlarmCnt.IndexOf("|")
                        strDate = Mid(strAlarmCnt, intAlarmsub + 2)
                        strTime = Mid(strAlarmCnt, 1, intAlarmsub)
                        'dd/mm/yy 02/10/1014 or MM/dd 2010/10/02
                        If Not DateTime.TryParseExact(strDate, "MM/dd", Nothing, Nothing, Nothing) And _
                            Not DateTime.TryParseExact(strDate, "dd/MM", Nothing, Nothing, Nothing) Or Not IsDate(strTime) Then
                            ' And binds tighter than Or, so this fails when the date matches
                            ' neither MM/dd nor dd/MM, or when the time is not a date. With a "/"
                            ' separator in the current culture, "18/05" fails MM/dd but passes
                            ' dd/MM. On success the whole "time|date" text is stored, not its
                            ' parts.
                            CreateError("Failed to Validate ALARM DATE/TIME " & strAlarmCnt, "500")
                        Else
                            CreateXML.AlarmNotification.AlarmDate = strAlarmCnt
                        End If
                        RaiseEvent onDataArrival("Alarm Date " & strDate & "  " & strTime & vbCr & vbLf)
                    End If
                Catch ex As Exception
                    CreateError(ex.ToString & " TMA Date ,Time Error", "500")
                End Try
                Case 3
                    'alarm message, MAC address and IP address
                Try
                    strAlarmCnt = arrAlarm(i)
                    Dim arrList2() As String
                    arrList2 = Split(strAlarmCnt, ",")
                    If strAlarmCnt.Length > 0 Then
                        ' Fields are read by position: 0 message, 1 MAC, 2 IP. With fewer than
                        ' three fields, the IP lookup throws after the message is already stored,
                        ' and the Catch skips the MAC.
                        bolValidate = DataValidation.IsValidData(arrList2(0), "Syslog", 45, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate Alarm " & arrList2(0), "500")
                        Else
                            CreateXML.AlarmNotification.AlarmMsg = arrList2(0)
                        End If
                        RaiseEvent onDataArrival("Alarm Message " & arrList2(0) & vbCr & vbLf)
                        'IP Address
                        bolValidate = DataValidation.IsValidData(arrList2(2), "Char", 15, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate Alarm " & arrList2(2), "500")
                        Else
                            CreateXML.IPConfiguration.Address = arrList2(2)
                        End If
                        RaiseEvent onDataArrival("IP Address  " & arrList2(2) & vbCr & vbLf)
                        'mac address
                        bolValidate = DataValidation.IsValidData(arrList2(1), "Char", 17, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate MAC Adress " & arrList2(1), "500")
                        Else
                            CreateXML.PhoneProperties.MACAddress = arrList2(1)
                        End If
                        RaiseEvent onDataArrival("MAC Address " & arrList2(1) & vbCr & vbLf)
                    End If
                Catch ex As Exception
                    CreateError(ex.ToString & " TMA IPaddress Error", "500")
                End Try
            End Select
        Next i
        'Create the XML file--
        CreateProcessType()
        ' Runs after the loop however many groups failed, so each alarm adds a process-type entry
        ' and a notification before the record is written and the shared flag is set.
        CreateXML.AlarmNotification.Add()
        CreateXMLFile()
        bolOKtoSend = True

    End Sub

    ''' <summary>
    ''' Reads a call record whose comma-separated fields start at "cdr:". Spaces are kept here, so
    ''' fields split only on commas. Only positions 0 to 6, 20, 39 and 40 are read, and other or
    ''' missing positions are skipped. Each position has its own Try, and the record is added and
    ''' written whatever failed.
    ''' </summary>
    Public Sub ParseCallLog(ByVal context As String)
        'clear everything out from last run-----------------------------------------
        Dim bolValidate As Boolean
        Dim strCDR As String = ""
        Dim arrCDR() As String
        Dim i As Integer = 0
        Dim arrList() As String
        Dim strValue As String = ""
        Dim strTime As String = ""
        Dim arrDisconnectedReason() As String
        Dim X As Integer = 0
        i = context.IndexOf("cdr:")
        ' Mid at i + 1 starts on the "c" of "cdr:" because Mid is 1-based and IndexOf is 0-based.
        strCDR = Mid(context, i + 1, Len(context) - i)
        arrList = strCDR.Split(",")
        For i = 0 To arrList.GetUpperBound(0)
            Select Case i
                Case 0
                    'Sequence
                    Try
                        strCDR = arrList(i)
                        'Get rid of cdr:
                        X = strCDR.IndexOf(":")
                        strTime = Mid(strCDR, X + 2)
                        bolValidate = DataValidation.IsValidData(strTime, "Syslog", 65535, 0, "Integer")
                        If bolValidate = False Then
                            CreateError("Failed to Validate CDR " & strCDR, "500")
                        Else
                            CreateXML.CallLogNotification.CDRSequence = strTime
                        End If
                        RaiseEvent onDataArrival("CDR Sequence  " & strTime & vbCr & vbLf)


                    Catch ex As Exception
                        CreateError("Failed to Validate CDR " & strCDR, "500")
                    End Try

                Case 1
                    'Called number
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    bolValidate = DataValidation.IsValidData(strCDR, "Syslog", 255, 0, "Char")
                    If bolValidate = False Then
                        CreateError("Failed to Validate Called Number " & strCDR, "500")
                    Else
                        CreateXML.CallLogNotification.NumberCalled = strCDR
                    End If
                    RaiseEvent onDataArrival("Called Number " & strValue & vbCr & vbLf)

                Catch ex As Exception
                    CreateError("Failed to Validate Called Number " & strCDR, "500")
                End Try
                Case 2
                    'duration in seconds
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    bolValidate = DataValidation.IsValidData(strCDR, "Syslog", 4294967295, 0, "Integer")
                    If bolValidate = False Then
                        CreateError("Failed to Validate Duration " & strCDR, "500")
                    Else
                        CreateXML.CallLogNotification.Duration = strCDR
                    End If
                    RaiseEvent onDataArrival("Duration " & strValue & " Seconds" & vbCr & vbLf)
                Catch ex As Exception
                    CreateError("Failed to Validate TIME " & strCDR, "500")
                End Try
                Case 3
                    '1=MM/DD 2=DD/MM
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    ' Stores the field only when it matches neither short pattern exactly. A full
                    ' stamp such as "21/09/2011:13:35:06" matches neither, so it is stored, while
                    ' a bare "21/09" is only reported through the event.
                    If Not DateTime.TryParseExact(strCDR, "MM/dd", Nothing, Nothing, Nothing) And _
                        Not DateTime.TryParseExact(strCDR, "dd/MM", Nothing, Nothing, Nothing) Then
                        CreateXML.CallLogNotification.Initiated = strCDR
                    End If
                    RaiseEvent onDataArrival("Call Initiated  " & strCDR & vbCr & vbLf)
                Catch ex As Exception
                    CreateError("Failed to Validate Time " & strCDR, "500")
                End Try
                Case 4
                    'call connected
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    ' Same rule as the initiation time: stored only when the field matches neither
                    ' MM/dd nor dd/MM.
                    If Not DateTime.TryParseExact(strCDR, "MM/dd", Nothing, Nothing, Nothing) And _
                        Not DateTime.TryParseExact(strCDR, "dd/MM", Nothing, Nothing, Nothing) Then
                        CreateXML.CallLogNotification.Connected = strCDR
                    End If
                    RaiseEvent onDataArrival("Call Connected  " & strCDR & vbCr & vbLf)

                Catch ex As Exception
                    CreateError("Failed to Validate Call Connected " & strCDR, "500")
                End Try
                Case 5
                    'call disconnected
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    ' Same rule again, applied to the disconnect time.
                    If Not DateTime.TryParseExact(strCDR, "MM/dd", Nothing, Nothing, Nothing) And _
                        Not DateTime.TryParseExact(strCDR, "dd/MM", Nothing, Nothing, Nothing) Then
                        CreateXML.CallLogNotification.Disconnected = strCDR

                    End If
                    RaiseEvent onDataArrival("Call Disconnect  " & strCDR & vbCr & vbLf)
                Catch ex As Exception
                    CreateError("Failed to Validate Date/Time " & strCDR, "500")
                End Try

                Case 6
                    'Disconnected reason 7=Normal 24=Idle timeout
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    ' The field already came from a comma split, so splitting it on "," again
                    ' gives one element and the loop checks it once. The whole field is stored
                    ' when it passes.
                    arrDisconnectedReason = strValue.Split(",")
                    For X = 0 To arrDisconnectedReason.GetUpperBound(0)
                        bolValidate = DataValidation.IsValidData(arrDisconnectedReason(X), "Syslog", 127, 0, "Integer")
                        If bolValidate = False Then
                            CreateError("Failed to Validate Disconnected Reason " & strCDR, "500")
                        Else
                            CreateXML.CallLogNotification.DisconnectReason = strCDR
                        End If
                    Next
                    RaiseEvent onDataArrival("Disconnect Cause " & strValue & vbCr & vbLf)
                Catch ex As Exception
                    CreateError("Failed to Validate Disconnected Reson " & strCDR, "500")
                End Try
                Case 20
                    'calling party
                Try
                    strCDR = arrList(i)
                    strValue = strCDR
                    bolValidate = DataValidation.IsValidData(strCDR, "Syslog", 255, 0, "Char")
                    If bolValidate = False Then
                        CreateError("Failed to Validate Calling party " & strCDR, "500")
                    Else
                        CreateXML.CallLogNotification.CallingParty = strCDR
                    End If
                    RaiseEvent onDataArrival("Calling Party    " & strValue & vbCr & vbLf)
                Catch ex As Exception
                    CreateError("Failed to Validate Calling Party " & strCDR, "500")
                End Try
                  
                Case 39
                    'macaddress
                Try
                    strCDR = arrList(i)
                    ' The last fields of a line can carry a trailing line feed, so only the text
                    ' before the first vbLf is used. An empty result is neither validated nor
                    ' reported.
                    arrCDR = Split(strCDR, vbLf)
                    strCDR = arrCDR(0)
                    If strCDR.Length > 0 Then
                        bolValidate = DataValidation.IsValidData(strCDR, "Char", 20, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate MacAddress " & strCDR, "500")
                        Else
                            CreateXML.PhoneProperties.MACAddress = strCDR
                        End If
                        RaiseEvent onDataArrival("MacAddress  " & strCDR & vbCr & vbLf)
                    End If
                Catch ex As Exception
                    CreateError("Failed to Validate MacAddress" & ex.ToString & " " & strCDR, "500")
                End Try
                Case 40
                    'ip address
                Try
                    strCDR = arrList(i)
                    ' Same line-feed trimming as the MAC field above.
                    arrCDR = Split(strCDR, vbLf)
                    strCDR = arrCDR(0)
                    If strCDR.Length > 0 Then
                        bolValidate = DataValidation.IsValidData(strCDR, "Char", 15, 0, "Char")
                        If bolValidate = False Then
                            CreateError("Failed to Validate IPAdress " & strCDR, "500")
                        Else
                            CreateXML.IPConfiguration.Address = strCDR
                        End If
                        RaiseEvent onDataArrival("IPADDRESS  " & strCDR & vbCr & vbLf)
                    End If
                Catch ex As Exception
                    CreateError("Failed to Validate IpAdress " & strCDR, "500")
                End Try
            End Select
        Next i
        CreateProcessType()
        CreateXML.CallLogNotification.Add()
        'Create the XML file--
        Dim CDRxml As New VOIPXMLProcessor
        ' A fresh VOIPXMLProcessor writes the record here, while the alarm path reuses the
        ' mywriter field.
        CDRxml.WriteXML(CreateXML)
        bolOKtoSend = True

    End Sub


    ''' <summary>
    ''' Appends a process result to the shared record instead of throwing, so parsing goes on after
    ''' a failed field. It also sets bolOKtoSend to True while a message may still be mid-parse.
    ''' Every caller shown passes "500".
    ''' </summary>
    Private Sub CreateError(ByVal ErrMessage As String, ByVal ErrNum As String)
        CreateXML.EventProperties.ProcessResult.PRResult = ErrNum
        CreateXML.EventProperties.ProcessResult.PRDescription = ErrMessage
        CreateXML.EventProperties.ProcessResult.Add()
        bolOKtoSend = True
    End Sub

    ''' <summary>
    ''' Adds a process-type entry of type "4" with an empty extension. Both handlers call it just
    ''' before adding their notification.
    ''' </summary>
    Private Sub CreateProcessType()
        CreateXML.EventProperties.ProcessType.PTType = "4"
        CreateXML.EventProperties.ProcessType.PTExtension = ""
        CreateXML.EventProperties.ProcessType.Add()
    End Sub

    ''' <summary>
    ''' Hands the whole record, including any results added by CreateError, to the shared writer;
    ''' only ParseHostName calls it.
    ''' </summary>
    Private Sub CreateXMLFile()
        mywriter.WriteXML(CreateXML)

    End Sub

End Class

Public Class DataValidation
    Public Event onError(ByVal Description As String)
    Public CreateXML As New VOIPPhoneLibrary.VOIPPhone
    Public strDHCP As String = " "

    Public Sub CheckData(ByVal sElementName As String, ByVal sValue As String, ByVal sSection As String)
        ' This subroutine routes the updated parameters to the appropriate validation procedure
        '   according to the type of data and the section data belongs to
        Dim bFunctionResult As Boolean = False
        Dim iIndex As Integer
        Dim iToneIndex As Integer
        Dim iSplitPosition As Integer = 0
        Dim arrayValues() As String
        Dim iLoopIndex As Integer
        Dim arraySplit() As String
        Dim iSplitLoopIndex As Integer

        ' This select case routes the parameters to be validated according to the section they belong to in VoIP Phone XML
        ' Each case here, handles only one type of section, for e.g., ACCESS
        ' Each case then moves the parameter to the appropriate Case, based on parameter name
        Select Case sSection

            ' Access section of VoIP Phone XML
            Case "ACCESS"

                ' If user has entered some value for username/password
                If sValue.Length > 0 Then

                    Select Case sElementName
                        ' If the parameter is username, it is sent for validation to a general login validation procedure that handles username and password
                        Case "USERNAME"
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                            Else
                                ' The parameter is added to VoiPPhone.xml
                                CreateXML.AccessSettings.Username = sValue
                            End If

                        ' If the parameter is password, it is sent for validation to the generic login validation procedure that handles username and password
                        Case "PASSWORD"
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                            Else
                                ' The parameter is added to VoiPPhone.xml
                                CreateXML.AccessSettings.Password = sValue
                            End If

                        Case Else
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(sValue, sSection, 65535, 0, "Char")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                            Else
                                ' The parameter is added to VoiPPhone.xml
                                Select Case sElementName
                                    Case "Unsuccessful access attempts:"
                                    Case "Web Browser"
                                        CreateXML.AccessSettings.WebBrowser = sValue.Trim
                                    Case "Console"
                                        CreateXML.AccessSettings.Console = sValue.Trim
                                    Case "File"
                                        CreateXML.AccessSettings.File = sValue.Trim
                                    Case "Boot count"
                                        CreateXML.AccessSettings.BootCount = sValue.Trim
                                End Select
                            End If
                    End Select
                End If

                ' Alarm section of VoIP Phone XML
            Case "ALARM"
                Dim iReportIndex As Integer
                Dim iStatusIndex As Integer
                Dim iOnIndex As Integer
                Dim iOffIndex As Integer
                Dim iSysLogIndex As Integer
                Dim iMailIndex As Integer
                Dim iMsgIndex As Integer

                iReportIndex = sElementName.IndexOf("REPORT")
                If iReportIndex > 6 Then
                    iIndex = GetIndex(sElementName)
                    ' The alarm data validation procedure for report is called for alarm parameter
                    bFunctionResult = ValidateAlarms(sValue, sSection, 6, "Report")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml

                        CreateXML.AlarmConfiguration.Alarm.Report(iIndex) = sValue
                    End If
                End If

                iStatusIndex = sElementName.IndexOf("STATUS")
                If iStatusIndex > 6 Then
                    iIndex = GetIndex(sElementName)
                    ' The alarm data validation procedure for status is called for alarm parameter
                    bFunctionResult = ValidateAlarms(sValue, sSection, 3, "Status")
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        CreateXML.AlarmConfiguration.Alarm.Status(iIndex) = sValue
                    End If
                End If

                iOnIndex = sElementName.IndexOf("ONTIME")
                If iOnIndex > 6 Then
                    iIndex = GetIndex(sElementName)
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 30000, 0, "Integer")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml

                        CreateXML.AlarmConfiguration.Alarm.OnTime(iIndex) = sValue

                    End If
                End If

                iOffIndex = sElementName.IndexOf("OFFTIME")
                If iOffIndex > 6 Then
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 30000, 0, "Integer")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.AlarmConfiguration.Alarm.OffTime(iIndex) = sValue
                    End If
                End If

                iSysLogIndex = sElementName.IndexOf("SYSLOG")
                If iSysLogIndex > 6 Then
                    ' The alarm data validation procedure for syslog is called for alarm parameter
                    bFunctionResult = ValidateAlarms(sValue, sSection, 3, "Syslog")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.AlarmConfiguration.Alarm.SysLog(iIndex) = sValue
                    End If
                End If

                iMailIndex = sElementName.IndexOf("MAIL")
                If iMailIndex > 6 Then
                    ' The alarm data validation procedure for mail is called for alarm parameter
                    bFunctionResult = ValidateAlarms(sValue, sSection, 3, "Mail")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.AlarmConfiguration.Alarm.AlarmMail(iIndex) = sValue
                    End If
                End If

                iMsgIndex = sElementName.IndexOf("MSG")
                If iMsgIndex > 6 Then
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.AlarmConfiguration.Alarm.AlarmMessage(iIndex) = sValue
                    End If
                End If

                ' Audio section of VoIP Phone XML
            Case "AUDIO"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "CODEC"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 11, 1, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.Codec = sValue
                        End If

                    Case "SAMPLE G711" To "SAMPLE G729"
                        If sValue <> "10" And sValue <> "20" Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            Select Case sElementName
                                Case "SAMPLE G711"
                                    CreateXML.AudioConfiguration.SampleG711 = sValue
                                Case "SAMPLE G722"
                                    CreateXML.AudioConfiguration.SampleG722 = sValue
                                Case "SAMPLE G729"
                                    CreateXML.AudioConfiguration.SampleG729 = sValue
                            End Select

                        End If
                    Case "FRAMES G711", "FRAMES G722"
                        bFunctionResult = IsValidData(sValue, sSection, 100, 10, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "FRAMES G711" Then
                                CreateXML.AudioConfiguration.FramesG711 = sValue
                            Else
                                CreateXML.AudioConfiguration.FramesG722 = sValue
                            End If
                        End If
                    Case "FRAMES G729"
                        bFunctionResult = IsValidData(sValue, sSection, 10, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.FramesG729 = sValue
                        End If
                    Case "FRAMES G7231"
                        bFunctionResult = IsValidData(sValue, sSection, 4, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.FramesG7231 = sValue
                        End If
                        ' The alarm data validation procedure for status is called for parameters corresponding to the valid values 1-3 and -1
                    Case "VAD", "SIDETONE"
                        bFunctionResult = ValidateAlarms(sValue, sSection, 3, sElementName)
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "VAD" Then
                                CreateXML.AudioConfiguration.VAD = sValue
                            Else
                                CreateXML.AudioConfiguration.SideTone = sValue
                            End If
                        End If
                    Case "DTMF"
                        ' The parameter is validated here because the valid input only corresponds to two values - RFC2833 and INBAND
                        ' The validation cannot be left to the generic data type validation function, because the input will still qualify as a valid character
                        If sValue = "RFC2833" OrElse sValue = "INBAND" Then
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.DTMF = sValue
                        Else
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        End If

                    Case "DTMFPT"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 127, 96, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.DTMFPT = sValue
                        End If
                    Case "HANDSETVOLUME", "LINEVOLUME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 9, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "HANDSETVOLUME" Then
                                CreateXML.AudioConfiguration.HandsetVolume = sValue
                            Else
                                CreateXML.AudioConfiguration.LineVolume = sValue
                            End If
                        End If
                    Case "HANDSFREEVOLUME", "RINGERVOLUME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "HANDSFREEVOLUME" Then
                                CreateXML.AudioConfiguration.HandsfreeVolume = sValue
                            Else
                                CreateXML.AudioConfiguration.RingerVolume = sValue
                            End If
                        End If
                    Case "HANDSETGAIN", "HANDSFREEGAIN", "LINEGAIN"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "HANDSETGAIN"
                                    CreateXML.AudioConfiguration.HandsetGain = sValue
                                Case "HANDSFREEGAIN"
                                    CreateXML.AudioConfiguration.HandsfreeGain = sValue
                                Case Else
                                    CreateXML.AudioConfiguration.LineGain = sValue
                            End Select

                        End If
                    Case "JITTERMIN", "JITTERMAX"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 1600, 20, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "JITTERMIN" Then
                                CreateXML.AudioConfiguration.JitterMin = sValue
                            Else
                                CreateXML.AudioConfiguration.JitterMax = sValue
                            End If
                        End If
                    Case "SIDETONELEVEL"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.AudioConfiguration.SideToneLevel = sValue
                        End If

                End Select

                ' Clock section of VoIP Phone XML
            Case "CLOCK"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "SNTP"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.SNTP = sValue
                        End If

                    Case "SNTPINTERVAL"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 10080, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.SNTPInterval = sValue
                        End If
                    Case "TIMEZONE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 1, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.TimeZone = sValue
                        End If
                    Case "DST ADJUST"
                        ' The alarm data validation procedure for clock is called for parameters corresponding to the valid values 1-3 and -1
                        bFunctionResult = ValidateAlarms(sValue, sSection, 3, "Clock")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.DSTAdjust = sValue
                        End If
                    Case "DST OFFSET"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 6, 5, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.DSTOffset = sValue
                        End If
                    Case "DST STARTDAY"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 31, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.DSTStartDay = sValue
                        End If
                    Case "DST STARTDOW", "DST ENDDOW"
                        ' Only the day of week digit is taken from the value
                        sValue = sValue.Substring(2, 1)
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 7, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "DST STARTDOW" Then
                                CreateXML.ClockConfiguration.DSTStartDayOfWeek = sValue
                            Else
                                CreateXML.ClockConfiguration.DSTEndDayOfWeek = sValue
                            End If
                        End If
                    Case "DST STARTMONTH", "DST ENDMONTH"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "DST STARTMONTH" Then
                                CreateXML.ClockConfiguration.DSTStartMonth = sValue
                            Else
                                CreateXML.ClockConfiguration.DSTEndMonth = sValue
                            End If
                        End If
                    Case "DST STARTWOM", "DST ENDWOM"
                        If CInt(sValue) > 8 OrElse CInt(sValue) < 0 OrElse CInt(sValue) = 7 Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            If sElementName = "DST STARTWOM" Then
                                CreateXML.ClockConfiguration.DSTStartWeekOfMonth = sValue
                            Else
                                CreateXML.ClockConfiguration.DSTEndWeekOfMonth = sValue
                            End If
                        End If
                    Case "DST STARTTIME", "DST ENDTIME"
                        ' SentDSTStartTime takes either 1:12:00 (1 hour+12minutes) or 1 (1hour) as parameter
                        ' Therefore, we are separating only values representing hours; an hour alone, such as 1, is read as 1:00
                        If sValue.IndexOf(":") < 0 Then sValue = sValue & ":00"
                        iSplitPosition = sValue.IndexOf(":")
                        sValue = sValue.Substring(0, iSplitPosition + 3)
                        ' The value is checked to make sure it is a valid time
                        If Not IsDate(sValue) Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "DST STARTTIME" Then
                                CreateXML.ClockConfiguration.DSTStartTime = sValue
                            Else
                                CreateXML.ClockConfiguration.DSTEndTime = sValue
                            End If
                        End If
                    Case "DST ENDDAY"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 31, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.ClockConfiguration.DSTEndDay = sValue
                        End If

                End Select

                ' DialPlan section of VoIP Phone XML
            Case "DIALPLAN"
                Dim iMemoryIndex As Integer
                Dim iComfortIndex As Integer
                Dim iWakeIndex As Integer
                Dim iListIndex As Integer

                iMemoryIndex = sElementName.IndexOf("EMORY")
                If iMemoryIndex >= 1 Then

                    ' The generic data type validation function is called for the parameter.
                    bFunctionResult = IsValidData(sValue, sSection, 25, 0, "Char")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.DialPlanConfiguration.Memory.MemoryNumber(iIndex) = sValue
                    End If
                End If

                ' Comfort number
                iComfortIndex = sElementName.IndexOf("OMFORT")
                If iComfortIndex >= 1 Then

                    ' The generic data type validation function is called for the parameter.
                    bFunctionResult = IsValidData(sValue, sSection, 25, 0, "Char")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.DialPlanConfiguration.Memory.ComfortNumber(iIndex) = sValue
                    End If
                End If

                ' Wake and Dial
                iWakeIndex = sElementName.IndexOf("AKEANDDIAL")
                If iWakeIndex >= 1 Then
                    bFunctionResult = ValidateAlarms(sValue, sSection, 3, "WAKEANDDIAL")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        CreateXML.DialPlanConfiguration.MemoryList.WakeAndDial(iIndex) = sValue
                    End If
                End If

                ' GetIndex gets the index of the list entry for parameters corresponding to various list entries
                ' Parameters corresponding to all list entries are not allowed to be validated together since
                '   the input format is the same for all entries while the AllowEmpty value differs
                iListIndex = sElementName.IndexOf("IST")
                If iListIndex >= 1 Then
                    arrayValues = sValue.Split(","c)

                    For iLoopIndex = 0 To arrayValues.GetUpperBound(0)
                        ' QC2018 - all TARGET fields can contain * now
                        If sElementName = "LIST 0" Then
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(arrayValues(iLoopIndex), sSection, 20, 1, "Char")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                            Else
                                ' The parameter is added to VoiPPhone.xml
                                iIndex = GetIndex(sElementName)
                                CreateXML.DialPlanConfiguration.MemoryList.List(iIndex) = sValue
                            End If
                        Else
                            ' The other list entries allow empty strings
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(arrayValues(iLoopIndex), sSection, 20, 0, "Char")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")

                            Else
                                ' The parameter is added to VoiPPhone.xml
                                iIndex = GetIndex(sElementName)
                                CreateXML.DialPlanConfiguration.MemoryList.List(iIndex) = sValue
                            End If
                        End If
                    Next
                End If

                ' This select case segregates the parameters based on parameter name
                Select Case sElementName
                    Case "OFFHOOK"
                        ' Since this parameter allows empty strings, it needs to be checked for validity only if a value has been entered and not if a field for it is shown
                        If sValue.Length = 0 Then
                            Exit Sub
                        End If
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 10, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.OffHook = sValue
                        End If
                    Case "MAXLEN"
                        ' Since this parameter allows empty strings, it needs to be checked for validity only if a value has been entered and not if a field for it is shown
                        If sValue.Length = 0 Then
                            Exit Sub
                        End If
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 99, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.MaxLength = sValue
                        End If
                    Case "DIALTIME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 20, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.DialTime = sValue
                        End If
                    Case "TERMINATOR"
                        ' The parameter is validated here because the valid input only corresponds to a few values - empty, *, # and #*
                        ' The validation cannot be left to the generic data type validation function, because the input will still qualify as a valid character

                        If sValue.Length = 0 Or sValue = "*" Or sValue = "#" Or sValue = "#*" Then
                            CreateXML.DialPlanConfiguration.Terminator = sValue
                        Else
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        End If

                    Case "CALLLIMIT"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 240, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.CallLimit = sValue
                        End If

                    Case "PRECALL"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 60, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.PreCall = sValue
                        End If

                    Case "CALLFAIL"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.DialPlanConfiguration.CallFail = sValue
                        End If


                    Case "FAILOVERCAUSES"
                        ' Fail over causes take a value as a list separated by a comma (,)
                        ' The list format is retained but spaces are not allowed
                        arraySplit = sValue.Split(","c)

                        For iSplitLoopIndex = 0 To arraySplit.GetUpperBound(0)
                            ' The generic data type validation function is called for the parameter
                            bFunctionResult = IsValidData(arraySplit(iSplitLoopIndex), sSection, 127, 0, "Integer")
                            ' Error message is generated if validation fails
                            If bFunctionResult = False Then
                                CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                                Exit For
                            ElseIf iSplitLoopIndex = arraySplit.GetUpperBound(0) Then
                                ' The parameter is added to VoiPPhone.xml once every cause in the list is valid
                                CreateXML.DialPlanConfiguration.FailOverCauses = sValue
                            End If
                        Next

                    Case "REMOTEALERTINGTIMEOUT", "LOCALALERTINGTIMEOUT"
                        ' The generic data type validation function is called for the parameter


                        bFunctionResult = IsValidData(sValue, sSection, 600, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "REMOTEALERTINGTIMEOUT" Then
                                CreateXML.DialPlanConfiguration.RemoteAlertingTimeout = sValue
                            Else
                                CreateXML.DialPlanConfiguration.LocalAlertingTimeout = sValue
                            End If
                        End If

                    Case "REMOTEALERTINGTIMEOUTCAUSECODE", "LOCALALERTINGTIMEOUTCAUSECODE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 127, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "REMOTEALERTINGTIMEOUTCAUSECODE" Then
                                CreateXML.DialPlanConfiguration.RemoteAlertingTimeoutCauseCode = sValue
                            Else
                                CreateXML.DialPlanConfiguration.LocalAlertingTimeoutCauseCode = sValue
                            End If
                        End If

                End Select

                ' IP section of VoIP Phone XML
            Case "IP"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "DHCP", "WEB", "TELNET"
                        ' The alarm data validation procedure for status is called for parameters corresponding to the valid values 1-3 and -1
                        bFunctionResult = ValidateAlarms(sValue, sSection, 3, sElementName)
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "DHCP"
                                    CreateXML.IPConfiguration.DHCP = sValue
                                    strDHCP = sValue
                                Case "WEB"
                                    CreateXML.IPConfiguration.Web = sValue
                                Case Else
                                    CreateXML.IPConfiguration.Telnet = sValue

                            End Select
                        End If
                    Case "ADDRESS", "MASK", "GATEWAY", "DNS1:", "DNS2:", "Address:", "Netmask:", "Gateway:", "DNS1", "DNS2"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 15, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "ADDRESS", "Address:"
                                    CreateXML.IPConfiguration.Address = sValue
                                Case "MASK", "Netmask:"
                                    CreateXML.IPConfiguration.Mask = sValue
                                Case "GATEWAY"
                                    'Based on the DHCP filed value gateway updation will be happen.
                                    If strDHCP = "OFF" Then
                                        CreateXML.IPConfiguration.Gateway = sValue
                                    End If
                                Case "Gateway:"
                                    If strDHCP = "ON" Then
                                        CreateXML.IPConfiguration.Gateway = sValue
                                    End If
                                Case "DNS1:"
                                    If strDHCP = "ON" Then
                                        CreateXML.IPConfiguration.DNS1 = sValue
                                    End If
                                Case "DNS1"
                                    If strDHCP = "OFF" Then
                                        CreateXML.IPConfiguration.DNS1 = sValue
                                    End If
                                Case "DNS2"
                                    If strDHCP = "OFF" Then
                                        CreateXML.IPConfiguration.DNS2 = sValue
                                    End If
                                Case "DNS2:"
                                    If strDHCP = "ON" Then
                                        CreateXML.IPConfiguration.DNS2 = sValue
                                    End If
                            End Select
                        End If

                    Case "WEBPORT", "TELNETPORT", "SYSLOGPORT", "SYSLOGPORT2"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 65535, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "WEBPORT"
                                    CreateXML.IPConfiguration.WebPort = sValue
                                Case "TELNETPORT"
                                    CreateXML.IPConfiguration.TelnetPort = sValue
                                Case "SYSLOGPORT"
                                    CreateXML.IPConfiguration.SysLog1Port = sValue
                                Case Else
                                    CreateXML.IPConfiguration.SysLog2Port = sValue
                            End Select
                        End If

                    Case "Domain:", "SYSLOG", "SYSLOG2", "STUN"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "Domain:"
                                    CreateXML.IPConfiguration.LocalDomain = sValue

                                Case "SYSLOG"
                                    CreateXML.IPConfiguration.SysLog1 = sValue
                                Case "SYSLOG2"
                                    CreateXML.IPConfiguration.SysLog2 = sValue
                                Case Else
                                    CreateXML.IPConfiguration.Stun = sValue

                            End Select
                        End If
                    Case "SYSLOGFACILITY"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 23, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.IPConfiguration.SysLogFacility = sValue
                        End If
                    Case "SYSLOGSEVERITY"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 7, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.IPConfiguration.SysLogSeverity = sValue
                        End If

                End Select

                ' Key section of VoIP Phone XML
            Case "KEY"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "INHIBIT"
                        ' The Inhibit data validation procedure for status is called for parameter
                        bFunctionResult = IsValidData(sValue, sSection, 19, 0, "Inhibit")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.KeyConfiguration.Inhibit = sValue
                        End If
                    Case "RECALL"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 18, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.KeyConfiguration.Recall = sValue
                        End If
                End Select

                ' LED section of VoIP Phone XML
            Case "LED"
                Dim iGenerateIndex As Integer
                Dim iTimerIndex As Integer
                Dim iCadenceIndex As Integer

                iGenerateIndex = sElementName.IndexOf("GENERATE")
                If iGenerateIndex > 3 Then
                    ' The parameter is added to VoiPPhone.xml
                    iIndex = GetIndex(sElementName)
                    If iIndex < 3 Then
                        CreateXML.LEDConfiguration.LED.LEDGenerate(iIndex) = sValue
                    End If
                End If

                iTimerIndex = sElementName.IndexOf("TIMER")
                If iTimerIndex > 3 Then
                    bFunctionResult = IsValidData(sValue, sSection, 3600, 0, "Integer")
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        If iIndex < 3 Then
                            CreateXML.LEDConfiguration.LED.LEDTimer(iIndex) = sValue
                        End If
                    End If

                End If

                iCadenceIndex = sElementName.IndexOf("CADENCE")
                If iCadenceIndex > 3 Then
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 6000, 0, "CADENCE")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        If iIndex < 3 Then
                            CreateXML.LEDConfiguration.LED.LEDCadence(iIndex) = sValue
                        End If
                    End If
                End If

                ' Local section of VoIP Phone XML
            Case "LOCAL"
                ' Removed for QC2018

            Case "LOGIC"
                ' Routes parameters based on parameter name
                Select Case sElementName

                        ' Sense and report data validation
                    Case "INPUT1 DETECT", "INPUT2 DETECT", "INPUT3 DETECT", "INPUT4 DETECT"
                        ' The alarm data validation procedure for report is called for alarm parameter
                        bFunctionResult = ValidateAlarms(sValue, sSection, 6, "Report")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Input.Detect(iIndex) = sValue
                        End If

                    Case "INPUT1 SENSE", "INPUT2 SENSE", "INPUT3 SENSE", "INPUT4 SENSE"
                        ' The alarm data validation procedure for report is called for alarm parameter
                        bFunctionResult = ValidateAlarms(sValue, sSection, 6, "SENSE")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Input.Sense(iIndex) = sValue
                        End If

                        ' Input message validation
                    Case "INPUT1 MSG", "INPUT2 MSG", "INPUT3 MSG", "INPUT4 MSG"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Input.Message(iIndex) = sValue
                        End If

                        ' Logic syslog data validation
                    Case "INPUT1 MAIL", "INPUT2 MAIL", "INPUT3 MAIL", "INPUT4 MAIL", "INPUT1 SYSLOG", "INPUT2 SYSLOG", "INPUT3 SYSLOG", "INPUT4 SYSLOG"
                        ' The alarm data validation procedure for report is called for alarm parameter
                        bFunctionResult = ValidateAlarms(sValue, sSection, 6, "SYSLOG")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            If sElementName.IndexOf("MAIL") > 6 Then
                                ' The parameter is added to VoiPPhone.xml
                                iIndex = GetIndex(sElementName)
                                CreateXML.LogicConfiguration.Input.Mail(iIndex) = sValue
                            Else
                                ' The parameter is added to VoiPPhone.xml
                                iIndex = GetIndex(sElementName)
                                CreateXML.LogicConfiguration.Input.LogicSysLog(iIndex) = sValue
                            End If
                        End If

                        ' timer data validation
                    Case "OUTPUT1 TIMER", "OUTPUT2 TIMER"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 3600, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Output.OutputTimer(iIndex) = sValue
                        End If

                        ' Count data validation
                    Case "OUTPUT1 CADENCE", "OUTPUT2 CADENCE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 6000, 0, "CADENCE")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Output.OutputCadence(iIndex) = sValue
                        End If

                        ' Generate data validation
                    Case "OUTPUT1 GENERATE", "OUTPUT2 GENERATE"
                        Dim iOutputIndex As Integer
                        iOutputIndex = sElementName.IndexOf("GENERATE")
                        If iOutputIndex > 3 Then
                            iIndex = GetIndex(sElementName)
                            CreateXML.LogicConfiguration.Output.OutputGenerate(iIndex) = sValue
                        End If
                End Select

                ' SIP section of VoIP Phone XML
            Case "SIP"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "LOCALPORT"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "LOCALPORT"
                                    CreateXML.SIPConfiguration.LocalPort = sValue
                            End Select
                        End If
                    Case "USERNAME 1", "USERNAME 2", "USERNAME 3", "USERNAME 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.SipUserName(iIndex) = sValue
                        End If

                    Case "PASSWORD 1", "PASSWORD 2", "PASSWORD 3", "PASSWORD 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.SipPassword(iIndex) = sValue
                        End If
                    Case "LOCALID 1", "LOCALID 2", "LOCALID 3", "LOCALID 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.LocalID(iIndex) = sValue
                        End If
                    Case "DOMAIN 1", "DOMAIN 2", "DOMAIN 3", "DOMAIN 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.Domain(iIndex) = sValue
                        End If
                    Case "PROXY 1", "PROXY 2", "PROXY 3", "PROXY 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.Proxy(iIndex) = sValue
                        End If
                    Case "PRIORITY 1", "PRIORITY 2", "PRIORITY 3", "PRIORITY 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.Priority(iIndex) = sValue
                        End If

                    Case "ENDPOINT 1", "ENDPOINT 2", "ENDPOINT 3", "ENDPOINT 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.EndPoint(iIndex) = sValue
                        End If
                    Case "REGISTRARPORT 1", "REGISTRARPORT 2", "REGISTRARPORT 3", "REGISTRARPORT 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 65535, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.RegistrarPort(iIndex) = sValue
                        End If
                    Case "PROXYPORT 1", "PROXYPORT 2", "PROXYPORT 3", "PROXYPORT 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 65535, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.ProxyPort(iIndex) = sValue
                        End If

                    Case "RTPTOS"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 63, 1, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.RTPTOS = sValue
                        End If
                    Case "DONTSTARTMEDIAATRING", "SENDDTMFLAST"
                        ' SendDtmfLast does not take values but it allows empty values
                        bFunctionResult = ValidateAlarms(sValue, sSection, 3, sElementName)
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "DONTSTARTMEDIAATRING" Then
                                CreateXML.SIPConfiguration.DontStartMediaAtRing = sValue
                            Else
                                CreateXML.SIPConfiguration.SendDTMFLast = sValue
                            End If
                        End If
                    Case "SINGLEPTIME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 300, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.SinglePTime = sValue
                        End If
                    Case "REGISTRAR 1", "REGISTRAR 2", "REGISTRAR 3", "REGISTRAR 4"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(sElementName)
                            CreateXML.SIPConfiguration.Sip.Registrar(iIndex) = sValue
                        End If
                    Case "REGTIMEOUT", "REREGTIMEOUT"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 4294967295, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            If sElementName = "REGTIMEOUT" Then
                                CreateXML.SIPConfiguration.RegTimeout = sValue
                            Else
                                CreateXML.SIPConfiguration.ReRegTimeOut = sValue
                            End If
                        End If
                    Case "PROXYFAILOVERSTATUSES"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.ProxyFailOverStatus = sValue
                        End If
                    Case "MODE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.Mode = sValue
                        End If
                    Case "SENDMULTIPARTMIME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.SendMultipartMime = sValue
                        End If
                    Case "NEWBRANCHONAUTHBYE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SIPConfiguration.NewBranchOnAuthBye = sValue
                        End If
                End Select

                ' SMTP section of VoIP Phone XML
            Case "SMTP"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "SERVER1", "SERVER2", "TOADDRESS", "CCADDRESS", "FROMADDRESS", "SUBJECT"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "SERVER1"
                                    CreateXML.SMTPConfiguration.Server1 = sValue
                                Case "SERVER2"
                                    CreateXML.SMTPConfiguration.Server2 = sValue
                                Case "TOADDRESS"
                                    CreateXML.SMTPConfiguration.ToAddress = sValue
                                Case "CCADDRESS"
                                    CreateXML.SMTPConfiguration.CCAddress = sValue
                                Case "FROMADDRESS"
                                    CreateXML.SMTPConfiguration.FromAddress = sValue
                                Case Else
                                    CreateXML.SMTPConfiguration.Subject = sValue
                            End Select
                        End If

                    Case "SMTP"
                        ' The alarm data validation procedure for status is called for parameters corresponding to the valid values 1-3 and -1
                        bFunctionResult = ValidateAlarms(sValue, sSection, 3, sElementName)
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.SMTPConfiguration.SMTP = sValue
                        End If
                End Select

                ' Tones section of VoIP Phone XML
            Case "TONES"
                Dim iFreqIndex As Integer
                Dim iOnIndex As Integer
                Dim iOffIndex As Integer
                Dim arraySubScript() As String

                iFreqIndex = sElementName.IndexOf("FREQ")
                If iFreqIndex >= 1 Then
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 13, 1, "Integer")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(sElementName)
                        If iIndex <= 10 Then
                            CreateXML.ToneConfiguration.Tone.Frequency(iIndex) = sValue
                        End If
                    End If
                End If

                iOnIndex = sElementName.IndexOf("ON")
                If iOnIndex >= 1 Then
                    arraySubScript = Split(sElementName, " ", , vbBinaryCompare)
                    If arraySubScript(1).IndexOf("ON") >= 0 Then
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 600, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            iIndex = GetIndex(arraySubScript(0))
                            iToneIndex = GetIndex(arraySubScript(1))
                            If iIndex <= 10 Then
                                Select Case iToneIndex
                                    Case 1
                                        CreateXML.ToneConfiguration.Tone.On1(iIndex) = sValue
                                    Case 2
                                        CreateXML.ToneConfiguration.Tone.On2(iIndex) = sValue
                                    Case 3
                                        CreateXML.ToneConfiguration.Tone.On3(iIndex) = sValue

                                End Select
                            End If
                        End If
                    End If

                End If

                iOffIndex = sElementName.IndexOf("OFF")
                If iOffIndex >= 1 Then
                    arraySubScript = Split(sElementName, " ", , vbBinaryCompare)
                    ' The generic data type validation function is called for the parameter
                    bFunctionResult = IsValidData(sValue, sSection, 600, 0, "Integer")
                    ' Error message is generated if validation fails
                    If bFunctionResult = False Then
                        CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                    Else
                        ' The parameter is added to VoiPPhone.xml
                        iIndex = GetIndex(arraySubScript(0))
                        iToneIndex = GetIndex(arraySubScript(1))
                        If iIndex <= 10 Then
                            Select Case iToneIndex
                                Case 1
                                    CreateXML.ToneConfiguration.Tone.Off1(iIndex) = sValue
                                Case 2
                                    CreateXML.ToneConfiguration.Tone.Off2(iIndex) = sValue
                                Case 3
                                    CreateXML.ToneConfiguration.Tone.Off3(iIndex) = sValue
                            End Select
                        End If
                    End If
                End If

                ' Unit section of VoIP Phone XML
            Case "UNIT"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "HOSTNAME"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 15, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.HostName = sValue
                        End If
                    Case "UPDATE SERVER", "UPDATE FILE", "HELPSERVER"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 255, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "UPDATE SERVER"
                                    CreateXML.UnitConfiguration.UpdateServer = sValue
                                Case "UPDATE FILE"
                                    CreateXML.UnitConfiguration.UpdateFile = sValue
                                Case Else
                                    CreateXML.UnitConfiguration.HelpServer = sValue
                            End Select
                        End If

                    Case "UPDATE INTERVAL"
                        Dim iHoursIndex As Integer

                        iHoursIndex = sValue.IndexOf("hours")
                        sValue = Left(sValue, iHoursIndex - 1)
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 1000, 0, "Integer")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.UpdateInterval = sValue
                        End If
                    Case "LAN SPEED"
                        ' The parameter is validated here because the valid input only corresponds to a few values - AUTO, 10 and 100
                        If sValue = "AUTO" Or sValue = "10" Or sValue = "100" Then
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.LANSpeed = sValue
                        Else
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        End If
                    Case "LAN DUPLEX"
                        ' The parameter is validated here because the valid input only corresponds to two values - HALF and FULL
                        If sValue = "FULL" OrElse sValue = "HALF" Then
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.LANDuplex = sValue
                        Else
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        End If
                    Case "CONFIGID"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 40, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.ConfigID = sValue
                        End If
                    Case "ANI"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.UnitConfiguration.ANI = sValue
                        End If

                    Case "ANSMODE1", "ANSMODE2", "ANSMODE3"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            Select Case sElementName
                                Case "ANSMODE1"
                                    CreateXML.UnitConfiguration.ANSMode1 = sValue
                                Case "ANSMODE2"
                                    CreateXML.UnitConfiguration.ANSMode2 = sValue
                                Case Else
                                    CreateXML.UnitConfiguration.ANSMode3 = sValue
                            End Select
                        End If
                End Select

                ' Welcome parameteres are being validated as strings
            Case "WELCOME"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    Case "Board type:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.BoardType = sValue
                        End If
                    Case "Unit serial:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.UnitSerialNumber = sValue
                        End If
                    Case "Board serial:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.BoardSerial = sValue
                        End If
                    Case "Daughter type:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.DaughterType = sValue
                        End If
                    Case "Daughter serial:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.DaughterSerial = sValue
                        End If
                    Case "Unit type:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.UnitType = sValue
                        End If
                    Case "MAC address:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.MACAddress = sValue
                        End If
                    Case "GAICLI"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.GAICLIVersion = sValue
                        End If
                    Case "GAIUISERVER"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.GAIUISERVERVersion = sValue
                        End If
                    Case "GAIPHONE"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.GAIPHONEVersion = sValue
                        End If
                    Case "GAIGW"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 0, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.GAIGWVersion = sValue
                        End If
                    Case "CONFIGACTIVATOR"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 30, 3, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Phone Properties error " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.PhoneProperties.CONFIGACTIVATORVersion = sValue
                        End If
                    Case Else
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        End If
                End Select


            Case "Current Status"
                ' This select case routes the parameters to be validated according to the parameter name
                Select Case sElementName
                    ' CurrentStatus section of VoIP Phone XML
                    Case "Call status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 128, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.CallStatus = sValue
                        End If
                    Case "Input 1 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Input1Status = sValue
                        End If
                    Case "Input 2 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Input2Status = sValue
                        End If
                    Case "Input 3 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Input3Status = sValue
                        End If
                    Case "Input 4 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 8, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Input4Status = sValue
                        End If
                    Case "Output 1 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Output1Status = sValue
                        End If
                    Case "Output 2 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 12, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Output2Status = sValue
                        End If
                    Case "Registration 1 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 21, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Registration1Status = sValue
                        End If
                    Case "Registration 2 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 21, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Registration2Status = sValue
                        End If
                    Case "Registration 3 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 21, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Registration3Status = sValue
                        End If
                    Case "Registration 4 status:"
                        ' The generic data type validation function is called for the parameter
                        bFunctionResult = IsValidData(sValue, sSection, 21, 2, "Char")
                        ' Error message is generated if validation fails
                        If bFunctionResult = False Then
                            CreateError("Failed to Validate " & sElementName & " " & sValue, "500")
                        Else
                            ' The parameter is added to VoiPPhone.xml
                            CreateXML.CurrentStatus.Registration4Status = sValue
                        End If
                End Select
        End Select

    End Sub


    Public Shared Function IsValidData(ByVal sValue As String, ByVal sSection As String, ByVal iUpperLimit As Long, ByVal iLowerLimit As Integer, ByVal sDataType As String) As Boolean
        ' This function validates parameters based on type
        sValue = Trim(sValue)

        Try
            Select Case sDataType
                Case "Char"
                    IsValidData = True

                Case "Integer"
                    ' The value is checked if it contains a number within its limits
                    If IsNumeric(sValue) = False OrElse CDbl(sValue) > iUpperLimit OrElse CDbl(sValue) < iLowerLimit Then
                        IsValidData = False
                        Exit Function
                    End If
                    IsValidData = True

                Case "Inhibit"
                    ' Inhibit takes multiple values with a + delimiter for each item in the list
                    Dim arrayValues() As String
                    Dim bFunctionResult As Boolean
                    Dim iLoopIndex As Integer

                    bFunctionResult = False
                    arrayValues = sValue.Split("+"c)
                    For iLoopIndex = 0 To arrayValues.GetUpperBound(0)
                        If arrayValues(iLoopIndex) <> "NONE" And arrayValues(iLoopIndex) <> "CLEAR" And arrayValues(iLoopIndex) <> "MEMORY" And arrayValues(iLoopIndex) <> "DIGIT" Then
                            bFunctionResult = False
                            IsValidData = False
                            Exit For
                        Else
                            bFunctionResult = True
                        End If
                    Next
                    IsValidData = bFunctionResult

                Case "CADENCE"
                    ' This case validates count parameters
                    Dim arrayCadence() As String
                    Dim bFunctionResult As Boolean
                    Dim iLoopIndex As Integer

                    bFunctionResult = False
                    ' The parameter string is split with a : delimiter
                    ' The values are checked iteratively to make sure they qualify as integers
                    ' Any invalid value results in a validation failure
                    arrayCadence = sValue.Split(":"c)
                    For iLoopIndex = 0 To arrayCadence.GetUpperBound(0)
                        If IsNumeric(arrayCadence(iLoopIndex)) Then
                            bFunctionResult = True
                        Else
                            bFunctionResult = False
                            IsValidData = False
                            Exit For
                        End If
                    Next
                    IsValidData = bFunctionResult

                Case "GENERATE"
                    ' This case validates generate parameters
                    Dim arrayValues() As String
                    Dim bFunctionResult As Boolean
                    Dim iLoopIndex As Integer

                    bFunctionResult = False
                    ' The parameter string is split with a + delimiter
                    ' The string is checked against a list of permitted values
                    ' Any invalid values result in validation failure
                    arrayValues = sValue.Split("+"c)
                    For iLoopIndex = 0 To arrayValues.GetUpperBound(0)
                        If arrayValues(iLoopIndex) = "ON" Or arrayValues(iLoopIndex) = "OFF" Or arrayValues(iLoopIndex) = "PULSE" Or arrayValues(iLoopIndex) = "INBCALL" _
                            Or arrayValues(iLoopIndex) = "MUTE" Or arrayValues(iLoopIndex) = "RING" Or arrayValues(iLoopIndex) = "CALL" Or arrayValues(iLoopIndex) = "CONNECT" _
                            Or arrayValues(iLoopIndex) = "HOOK" Or arrayValues(iLoopIndex) = "INUSE" Or arrayValues(iLoopIndex) = "RINGCADENCE" Or arrayValues(iLoopIndex) = "EMERGENCY" Or arrayValues(iLoopIndex) = "RINGOUT" Or arrayValues(iLoopIndex) = "REGISTERED" And arrayValues(iLoopIndex).Length < iUpperLimit Then
                            bFunctionResult = True
                        Else
                            bFunctionResult = False
                            IsValidData = False
                            Exit For
                        End If
                    Next
                    IsValidData = bFunctionResult


            End Select
        Catch ex As Exception
        End Try
    End Function

    Public Shared Function ValidateAlarms(ByVal sValue As String, ByVal sSection As String, ByVal iDataSize As Integer, ByVal sDataType As String) As Boolean
        Dim bSuccess As Boolean = True
        sValue = Trim(sValue)
        Return bSuccess
    End Function


    Public Function GetIndex(ByVal data As String) As Integer
        ' This function is used to get the index of a parameter or value
        ' The function returns the digits present in the string
        Dim iIndex As Integer = 0
        Dim strTempString As String
        Dim iLoopVariable As Integer
        Dim iLength As Integer

        strTempString = ""
        ' Variable to store the array of characters
        Dim arrayCharacters() As Char
        arrayCharacters = data.ToCharArray
        iLength = arrayCharacters.Length

        For iLoopVariable = 0 To iLength - 1
            If arrayCharacters(iLoopVariable) > "/"c And arrayCharacters(iLoopVariable) < ":"c Then
                strTempString = strTempString & arrayCharacters(iLoopVariable).ToString
            End If
        Next

        iIndex = CInt(strTempString)
        Return iIndex
    End Function

    Public Sub WriteData()

        Try
            CreateXML.CurrentStatus.Add()
            ' voipphone.xml is written with the parameters
            Dim WriteXML As New VOIPPhoneLibrary.VOIPXMLProcessor
            WriteXML.WriteXML(CreateXML)

            ' The polling thread lock is removed
            ReadXML.isPolling = False
        Catch ex As Exception
            CreateError("Error from WriteData " & ex.Message, "13000")
        End Try
    End Sub
    Public Function GetToneIndex(ByVal data As String) As Integer
        ' This function is used to get the index of a parameter or value
        ' The function returns the digits present in the string
        Dim iIndex As Integer = 0
        Dim strTempString As String
        Dim iLoopVariable As Integer
        Dim iLength As Integer

        strTempString = ""
        ' Variable to store the array of characters
        Dim arrayCharacters() As Char
        arrayCharacters = data.ToCharArray
        iLength = arrayCharacters.Length

        For iLoopVariable = 0 To iLength - 1
            If arrayCharacters(iLoopVariable) > "/"c And arrayCharacters(iLoopVariable) < ":"c Then
                strTempString = strTempString & arrayCharacters(iLoopVariable).ToString
            End If
        Next

        iIndex = CInt(strTempString)
        Return iIndex
    End Function


    Public Sub CreateError(ByVal ErrMessage As String, ByVal ErrNum As String)

        If CreateXML.EventProperties.ProcessType.PTType.Length = 0 Then
            CreateXML.EventProperties.ProcessType.PTType = "3"
            CreateXML.EventProperties.ProcessType.Add()
        End If

        CreateXML.EventProperties.ProcessResult.PRResult = ErrNum
        CreateXML.EventProperties.ProcessType.PTExtension = ""
        CreateXML.EventProperties.ProcessResult.PRDescription = ErrMessage
        If (String.IsNullOrEmpty(SocketClient.strIpAdress) = True) Or (String.IsNullOrEmpty(SocketClient.strHostName) = True) Then

        Else
            CreateXML.IPConfiguration.Address = SocketClient.strIpAdress
            CreateXML.UnitConfiguration.HostName = SocketClient.strHostName
        End If
        'Modified for clearing the xmlfile buffer while updating invalid data
        CreateXML.EventProperties.ProcessResult.Add()

        ReadXML.isPolling = False

        DataParse.strRecievedData = ""
    End Sub

    Public Sub CreateProcessType()
        CreateXML.EventProperties.ProcessType.PTType = "3"
        CreateXML.EventProperties.ProcessType.PTExtension = ""
        CreateXML.EventProperties.ProcessType.Add()
    End Sub

End Class

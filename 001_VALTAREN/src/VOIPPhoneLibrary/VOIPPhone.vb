Imports System.Collections.Generic
Imports System.Reflection

Namespace Global.VOIPPhoneLibrary

    ''' <summary>
    ''' One VoIP phone, or one event from it, as the VoIP Phone XML holds it: each configuration section,
    ''' the notifications and the current status. Arrays are indexed by the number in the phone's
    ''' parameter name, as DataValidation.GetIndex reads it.
    ''' </summary>
    Public Class VOIPPhone
        ''' <summary>
        ''' Comes from outside this library and is handled apart from the other sections: WriteXML
        ''' writes it first, with its process rows, and skips it in the section loop.
        ''' </summary>
        Public EventProperties As CreateXMLFile.VOIPPhoneEventProperties
        Public PhoneProperties As PhoneProperties
        Public AccessSettings As AccessSettings
        Public AlarmConfiguration As AlarmConfiguration
        Public AudioConfiguration As AudioConfiguration
        Public ClockConfiguration As ClockConfiguration
        Public DialPlanConfiguration As DialPlanConfiguration
        Public KeyConfiguration As KeyConfiguration
        Public IPConfiguration As IPConfiguration
        Public LEDConfiguration As LEDConfiguration
        Public SIPConfiguration As SIPConfiguration
        Public SMTPConfiguration As SMTPConfiguration
        Public LogicConfiguration As LogicConfiguration
        Public ToneConfiguration As ToneConfiguration
        Public UnitConfiguration As UnitConfiguration
        Public AlarmNotification As AlarmNotification
        Public CallLogNotification As CallLogNotification
        Public CurrentStatus As CurrentStatus

        ''' <summary>
        ''' Leaves no section Nothing, which both WriteXML's reflection and DataValidation rely on.
        ''' </summary>
        Public Sub New()
            Clear()
        End Sub

        ''' <summary>
        ''' Empties every section, so the phone holds only what is set next.
        ''' </summary>
        Public Sub Clear()
            ' Each public field gets a new instance of its declared type, so every section type
            ' needs a parameterless constructor. Nested sections such as Alarm or Sip are rebuilt
            ' by their owner's field initialisers. Stored notification rows are dropped because
            ' each EventRows object is replaced.
            For Each field As FieldInfo In GetType(VOIPPhone).GetFields()
                field.SetValue(Me, Activator.CreateInstance(field.FieldType))
            Next
            ' DataValidation.CreateError reads PTType.Length before anything is set.
            EventProperties.ProcessType.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A notification or status: Add stores the current values as a row and clears them.
    ''' </summary>
    Public Class EventRows
        ''' <summary>
        ''' One String array per Add; each position lines up with the field at the same index of
        ''' ValueFields.
        ''' </summary>
        Public Rows As New List(Of String())

        ''' <summary>
        ''' Only String fields count, so the Rows list itself is left out. Section relies on this
        ''' same order to name each column.
        ''' </summary>
        Public Function ValueFields() As FieldInfo()
            Return Array.FindAll(Me.GetType().GetFields(), Function(f) f.FieldType Is GetType(String))
        End Function

        ''' <summary>
        ''' Snapshots the values and then sets them to "", so the next event starts empty. A field
        ''' never set is stored as Nothing, which Section skips just like "". An alarm with all four
        ''' values set gives one row of four strings in declaration order.
        ''' </summary>
        Public Sub Add()
            Dim fields() As FieldInfo = ValueFields()
            Rows.Add(Array.ConvertAll(fields, Function(f) CStr(f.GetValue(Me))))
            For Each field As FieldInfo In fields
                field.SetValue(Me, "")
            Next
        End Sub
    End Class

    Public Class AlarmNotification
        Inherits EventRows
        ''' <summary>
        ''' Declaration order sets the column order of a row: host name, count, date, message.
        ''' </summary>
        Public AlarmHostName, AlarmCount, AlarmDate, AlarmMsg As String
    End Class

    Public Class CallLogNotification
        Inherits EventRows
        ''' <summary>
        ''' A call record fills one row. Fields the record leaves empty are not written.
        ''' </summary>
        Public CDRSequence, NumberCalled, Duration, Initiated, Connected, Disconnected, DisconnectReason, CallingParty As String
    End Class

    Public Class CurrentStatus
        Inherits EventRows
        ''' <summary>
        ''' One row per status read; the transcript test reads Registration4Status from the first
        ''' row.
        ''' </summary>
        Public CallStatus, Input1Status, Input2Status, Input3Status, Input4Status, Output1Status, Output2Status As String
        Public Registration1Status, Registration2Status, Registration3Status, Registration4Status As String
    End Class

    Public Class PhoneProperties
        Public BoardType, UnitSerialNumber, BoardSerial, DaughterType, DaughterSerial, UnitType, MACAddress As String
        Public GAICLIVersion, GAIUISERVERVersion, GAIPHONEVersion, GAIGWVersion, CONFIGACTIVATORVersion As String
    End Class

    Public Class AccessSettings
        Public Username, Password, WebBrowser, Console, File, BootCount As String
    End Class

    Public Class AlarmConfiguration
        Public Alarm As New Alarm
    End Class

    ''' <summary>ALARM1 to ALARM20.</summary>
    Public Class Alarm
        ''' <summary>
        ''' Declaring (20) gives slots 0 to 20. The number from ALARM1 to ALARM20 is used directly
        ''' as the index, so slot 0 stays empty and is never written.
        ''' </summary>
        Public Report(20), Status(20), OnTime(20), OffTime(20), SysLog(20), AlarmMail(20), AlarmMessage(20) As String
    End Class

    Public Class AudioConfiguration
        Public Codec, SampleG711, SampleG722, SampleG729, FramesG711, FramesG722, FramesG729, FramesG7231 As String
        Public VAD, SideTone, SideToneLevel, DTMF, DTMFPT, HandsetVolume, LineVolume, HandsfreeVolume, RingerVolume As String
        Public HandsetGain, HandsfreeGain, LineGain, JitterMin, JitterMax As String
    End Class

    Public Class ClockConfiguration
        Public SNTP, SNTPInterval, TimeZone, DSTAdjust, DSTOffset As String
        Public DSTStartMonth, DSTStartWeekOfMonth, DSTStartDayOfWeek, DSTStartDay, DSTStartTime As String
        Public DSTEndMonth, DSTEndWeekOfMonth, DSTEndDayOfWeek, DSTEndDay, DSTEndTime As String
    End Class

    Public Class DialPlanConfiguration
        Public Memory As New Memory
        Public MemoryList As New MemoryList
        Public OffHook, MaxLength, DialTime, Terminator, CallLimit, PreCall, CallFail, FailOverCauses As String
        Public RemoteAlertingTimeout, LocalAlertingTimeout, RemoteAlertingTimeoutCauseCode, LocalAlertingTimeoutCauseCode As String
    End Class

    ''' <summary>MEMORY and COMFORT numbers 0 to 99.</summary>
    Public Class Memory
        ''' <summary>
        ''' Declaring (99) gives 100 slots, 0 to 99, so here every slot can be used.
        ''' </summary>
        Public MemoryNumber(99), ComfortNumber(99) As String
    End Class

    ''' <summary>LIST and WAKEANDDIAL numbers 0 to 99.</summary>
    Public Class MemoryList
        Public List(99), WakeAndDial(99) As String
    End Class

    Public Class KeyConfiguration
        Public Inhibit, Recall As String
    End Class

    Public Class IPConfiguration
        Public DHCP, Address, Mask, Gateway, DNS1, DNS2, LocalDomain, Stun, Web, WebPort, Telnet, TelnetPort As String
        Public SysLog1, SysLog1Port, SysLog2, SysLog2Port, SysLogFacility, SysLogSeverity As String
    End Class

    Public Class LEDConfiguration
        Public LED As New LED
    End Class

    ''' <summary>LED1 to LED3.</summary>
    Public Class LED
        ''' <summary>
        ''' Slots 0 to 3 for LED1 to LED3; slot 0 stays empty.
        ''' </summary>
        Public LEDGenerate(3), LEDTimer(3), LEDCadence(3) As String
    End Class

    Public Class SIPConfiguration
        Public Sip As New Sip
        Public LocalPort, RTPTOS, DontStartMediaAtRing, SendDTMFLast, SinglePTime, RegTimeout, ReRegTimeOut As String
        Public ProxyFailOverStatus, Mode, SendMultipartMime, NewBranchOnAuthBye As String
    End Class

    ''' <summary>SIP accounts 1 to 4.</summary>
    Public Class Sip
        ''' <summary>
        ''' Slots 0 to 4 for accounts 1 to 4; slot 0 stays empty.
        ''' </summary>
        Public SipUserName(4), SipPassword(4), LocalID(4), Domain(4), Proxy(4), Priority(4), EndPoint(4) As String
        Public Registrar(4), RegistrarPort(4), ProxyPort(4) As String
    End Class

    Public Class SMTPConfiguration
        Public Server1, Server2, ToAddress, CCAddress, FromAddress, Subject, SMTP As String
    End Class

    Public Class LogicConfiguration
        Public Input As New Input
        Public Output As New Output
    End Class

    ''' <summary>INPUT1 to INPUT4.</summary>
    Public Class Input
        ''' <summary>
        ''' Slots 0 to 4 for INPUT1 to INPUT4; slot 0 stays empty.
        ''' </summary>
        Public Detect(4), Sense(4), Message(4), Mail(4), LogicSysLog(4) As String
    End Class

    ''' <summary>OUTPUT1 and OUTPUT2.</summary>
    Public Class Output
        ''' <summary>
        ''' Slots 0 to 2 for OUTPUT1 and OUTPUT2.
        ''' </summary>
        Public OutputTimer(2), OutputCadence(2), OutputGenerate(2) As String
    End Class

    Public Class ToneConfiguration
        Public Tone As New Tone
    End Class

    ''' <summary>TONE1 to TONE10.</summary>
    Public Class Tone
        ''' <summary>
        ''' Slots 0 to 10 for TONE1 to TONE10; the transcript test reads Off3 at index 10.
        ''' </summary>
        Public Frequency(10), On1(10), Off1(10), On2(10), Off2(10), On3(10), Off3(10) As String
    End Class

    Public Class UnitConfiguration
        Public HostName, UpdateServer, UpdateFile, HelpServer, UpdateInterval, LANSpeed, LANDuplex As String
        Public ConfigID, ANI, ANSMode1, ANSMode2, ANSMode3 As String
    End Class

End Namespace

Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports VOIPPhoneLibrary
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets its own XMLIn, job, archive and error folders.
''' </summary>
Public MustInherit Class VoipTestBase
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh, uniquely named
    ''' folder.
    ''' </summary>
    Protected ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "voiptest" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        For Each sFolder As String In {"XMLIn", "jobs", "TMA/Archive", "TMA/Error"}
            Directory.CreateDirectory(Path.Combine(sDir, sFolder))
        Next
        ' These settings are shared, so tests running at the same time would overwrite each
        ' other's paths. The assembly attribute above runs the tests one at a time.
        RegistryFunc.sXMLIn = Path.Combine(sDir, "XMLIn")
        RegistryFunc.VOIPXMLOUTPath = Path.Combine(sDir, "jobs")
        ' The reader tests expect moved jobs under TMA/Archive and TMA/Error, which is where these
        ' three values point.
        RegistryFunc.sXMLPath = Path.Combine(sDir, "TMA") & "/"
        RegistryFunc.sXMLArchive = "Archive"
        RegistryFunc.sXMLError = "Error"
        ' The flag is shared, so it is reset here. That way the connection test checks only its
        ' own connect.
        SocketClient.bolSocketConnected = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the folder with everything the test wrote or moved into it.
        Directory.Delete(sDir, True)
    End Sub

    Protected Function WrittenXML() As XElement()
        ' File names carry the time and then a counter, so name order is write order. The
        ' two-record syslog test relies on this.
        Return Directory.GetFiles(Path.Combine(sDir, "XMLIn")).OrderBy(Function(f) f).Select(Function(f) XDocument.Load(f).Root).ToArray()
    End Function

    Protected Shared Function Results(ByVal xPhone As XElement) As String()
        ' Returns an empty array when every value passed validation.
        Return xPhone.Element("EventProperties").Elements("ProcessResult").Select(Function(x) x.Attribute("PRResult").Value).ToArray()
    End Function
End Class

Public Class DataParseTests
    Inherits VoipTestBase

    ''' <summary>
    ''' The replies of the shipped phone transcript, by the command that asks for them.
    ''' </summary>
    Public Shared Function Replies() As Dictionary(Of String, String)
        Dim dReplies As New Dictionary(Of String, String)
        ' The transcript is a series of blocks, each starting with "=== " and a header line that
        ' names the command.
        For Each sBlock As String In File.ReadAllText("voip_phone_transcript.txt").Split(New String() {"=== "}, StringSplitOptions.RemoveEmptyEntries)
            Dim iEnd As Integer = sBlock.IndexOf(vbCrLf)
            ' The reply starts at the line break after the header and drops the block's last two
            ' characters. For "Quit" CRLF "Bye" CRLF, iEnd is 4 and the length is 11, so the reply
            ' is CRLF "Bye". Every block must therefore end with CRLF.
            dReplies(sBlock.Substring(0, iEnd)) = sBlock.Substring(iEnd, sBlock.Length - iEnd - 2)
        Next
        Return dReplies
    End Function

    <Fact>
    Public Sub PhoneRepliesGiveOneXMLInCommandSequence()
        Dim dReplies As Dictionary(Of String, String) = Replies()
        Dim parse As New DataParse
        Dim lSent As New List(Of String)
        ' Records each command DataParse sends, in order.
        AddHandler parse.onSendData, Sub(sData) lSent.Add(sData)

        parse.GetSocketData(vbCrLf & "login: ")
        parse.GetSocketData(vbCrLf & "Password: ")
        ' The welcome text ends the login. From then on, each reply is looked up by the command
        ' just sent.
        parse.GetSocketData(dReplies("welcome"))
        ' The limit of 40 ends the loop if the parser never sends Quit.
        Do While lSent.Last() <> "Quit" And lSent.Count < 40
            parse.GetSocketData(dReplies(lSent.Last()))
        Loop

        ' The whole session gives exactly this sequence; "ip show ip" follows "IP show all".
        Assert.Equal({"service", DataParse.strPassword, "Status show all", "Access show all", "Alarms show all", "Audio show all",
                      "Clock show all", "DialPlan show all", "Key show all", "IP show all", "ip show ip", "led show all",
                      "Local show all", "Sip show all", "Smtp show all", "logic show all", "Tones show all", "Unit show all", "Quit"}, lSent)
        ' The whole session gives exactly one file, with process type 3 and no failed values.
        Dim xPhone As XElement = WrittenXML().Single()
        Assert.Equal("3", xPhone.Element("EventProperties").Element("ProcessType").Attribute("PTType").Value)
        Assert.Empty(Results(xPhone))
        Assert.Equal("VP200", xPhone.Element("PhoneProperties").Element("BoardType").Value)
        ' The version arrives with surrounding white space, so it is trimmed before the
        ' comparison.
        Assert.Equal("1.0.4", xPhone.Element("PhoneProperties").Element("CONFIGACTIVATORVersion").Value.Trim())
        Assert.Equal("Enabled", xPhone.Element("AccessSettings").Element("WebBrowser").Value)
        Assert.Equal("Power low", xPhone.Element("AlarmConfiguration").Element("Alarm").Elements("AlarmMessage").Single(Function(x) x.Attribute("Index").Value = "20").Value)
        Assert.Equal("20", xPhone.Element("AudioConfiguration").Element("SampleG711").Value)
        Assert.Equal("02:00", xPhone.Element("ClockConfiguration").Element("DSTEndTime").Value)
        Assert.Equal("0987654321", xPhone.Element("DialPlanConfiguration").Element("Memory").Elements("MemoryNumber").Single(Function(x) x.Attribute("Index").Value = "2").Value)
        Assert.Equal("192.168.1.20", xPhone.Element("IPConfiguration").Element("Address").Value)
        Assert.Equal("192.168.1.1", xPhone.Element("IPConfiguration").Element("Gateway").Value)
        Assert.Equal("1004", xPhone.Element("SIPConfiguration").Element("Sip").Elements("EndPoint").Single(Function(x) x.Attribute("Index").Value = "4").Value)
        Assert.Equal("0", xPhone.Element("ToneConfiguration").Element("Tone").Elements("Off3").Single(Function(x) x.Attribute("Index").Value = "10").Value)
        Assert.Equal("24", xPhone.Element("UnitConfiguration").Element("UpdateInterval").Value)
        Assert.Equal("Unused", xPhone.Element("CurrentStatus").Element("Row").Element("Registration4Status").Value)
    End Sub

    <Fact>
    Public Sub ValueOutOfRangeGivesResult500()
        Dim validation As New DataValidation
        ' SAMPLE G711 30 and DST STARTMONTH 13 fail, while SAMPLE G729 20 passes. The expected
        ' result is two 500 results, G729 written, G711 missing, and no clock section at all.
        validation.CheckData("SAMPLE G711", "30", "AUDIO")
        validation.CheckData("SAMPLE G729", "20", "AUDIO")
        validation.CheckData("DST STARTMONTH", "13", "CLOCK")
        validation.WriteData()
        Dim xPhone As XElement = WrittenXML().Single()
        Assert.Equal({"500", "500"}, Results(xPhone))
        Assert.Equal("Failed to Validate SAMPLE G711 30", xPhone.Element("EventProperties").Element("ProcessResult").Attribute("PRDescription").Value)
        Assert.Equal("20", xPhone.Element("AudioConfiguration").Element("SampleG729").Value)
        Assert.Null(xPhone.Element("AudioConfiguration").Element("SampleG711"))
        Assert.Null(xPhone.Element("ClockConfiguration"))
    End Sub

    <Fact>
    Public Sub EveryFailedValueKeepsItsRow()
        Dim validation As New DataValidation
        ' Months 13 to 34 are 22 values, all out of range. Each must get its own ProcessType and
        ' ProcessResult, none overwriting another.
        For iMonth As Integer = 13 To 34
            validation.CheckData("DST STARTMONTH", CStr(iMonth), "CLOCK")
        Next
        validation.WriteData()
        Dim xEvent As XElement = WrittenXML().Single().Element("EventProperties")
        Assert.Equal(22, xEvent.Elements("ProcessType").Count())
        Assert.Equal(Enumerable.Range(13, 22).Select(Function(i) "Failed to Validate DST STARTMONTH " & i), xEvent.Elements("ProcessResult").Select(Function(x) x.Attribute("PRDescription").Value))
    End Sub

    <Fact>
    Public Sub ClockAndIPValuesLandInTheirOwnFields()
        Dim validation As New DataValidation
        ' A bare hour of 2 is expected back as 2:00. TELNET and TELNETPORT must land in separate
        ' fields despite the shared prefix.
        validation.CheckData("DST STARTTIME", "2", "CLOCK")
        validation.CheckData("ADDRESS", "192.168.1.20", "IP")
        validation.CheckData("TELNETPORT", "23", "IP")
        validation.CheckData("TELNET", "ON", "IP")
        validation.WriteData()
        Dim xPhone As XElement = WrittenXML().Single()
        Assert.Empty(Results(xPhone))
        Assert.Equal("2:00", xPhone.Element("ClockConfiguration").Element("DSTStartTime").Value)
        Assert.Equal({"192.168.1.20", "ON", "23"}, {"Address", "Telnet", "TelnetPort"}.Select(Function(s) xPhone.Element("IPConfiguration").Element(s).Value))
    End Sub
End Class

Public Class ParseSyslogTests
    Inherits VoipTestBase

    <Fact>
    Public Sub AlarmGivesAlarmNotification()
        Dim parse As New ParseSyslog
        ' Priority, time, host and serial come first. The bracketed host, count and time follow,
        ' then the message, MAC address and IP address. This is expected to give one alarm row
        ' with type 4.
        parse.ParseSysLog("<134>May 18 09:22:52 phone1 0030-9030-E0D4 [phone1][16][09:22|28/05]Power fail,00:30:90:30:E0:D4,10.44.64.139")
        Dim xPhone As XElement = WrittenXML().Single()
        Assert.Empty(Results(xPhone))
        Assert.Equal("4", xPhone.Element("EventProperties").Element("ProcessType").Attribute("PTType").Value)
        Dim xRow As XElement = xPhone.Element("AlarmNotification").Element("Row")
        Assert.Equal({"phone1", "16", "09:22|28/05", "Power fail"}, xRow.Elements().Select(Function(x) x.Value))
        Assert.Equal("10.44.64.139", xPhone.Element("IPConfiguration").Element("Address").Value)
        Assert.Equal("0030-9030-E0D4", xPhone.Element("PhoneProperties").Element("UnitSerialNumber").Value)
    End Sub

    <Fact>
    Public Sub CallRecordGivesCallLogNotification()
        ' Slots 0 to 40 joined by commas give a 41-field call record, with empty fields in
        ' between. The trailing line feed on the address must not reach the written Address.
        Dim sFields(40) As String
        sFields(0) = "cdr:27145"
        sFields(1) = "7225"
        sFields(2) = "1920"
        sFields(3) = "21/09/2011 13:35:06"
        sFields(4) = "21/09/2011 13:35:10"
        sFields(5) = "21/09/2011 14:07:12"
        sFields(6) = "16"
        sFields(20) = "1001"
        sFields(39) = "00:30:90:30:E0:D4"
        sFields(40) = "10.44.64.139" & vbLf
        Dim parse As New ParseSyslog
        parse.ParseSysLog("May 18 09:22:52 phone1 0030-9030-E0D4 " & String.Join(",", sFields))
        Dim xPhone As XElement = WrittenXML().Single()
        Assert.Empty(Results(xPhone))
        Dim xRow As XElement = xPhone.Element("CallLogNotification").Element("Row")
        Assert.Equal("7225", xRow.Element("NumberCalled").Value)
        Assert.Equal("1920", xRow.Element("Duration").Value)
        Assert.Equal("21/09/2011 14:07:12", xRow.Element("Disconnected").Value)
        Assert.Equal("1001", xRow.Element("CallingParty").Value)
        Assert.Equal("10.44.64.139", xPhone.Element("IPConfiguration").Element("Address").Value)
    End Sub

    <Fact>
    Public Sub CallRecordInBracketsOrWithoutSlashGivesCallLogNotification()
        Dim parse As New ParseSyslog
        ' A bracketed record after a different header, and a short record with empty fields, must
        ' both be read as call records and never as alarms.
        parse.ParseSysLog("Wed May 18 09:22:52 2011 Local0.Info 10.44.64.138 [cdr:27145,7225,1920,21/09/2011 13:35:06,21/09/2011 13:35:10,21/09/2011 14:07:12,16]")
        parse.ParseSysLog("May 18 09:22:52 phone1 0030-9030-E0D4 cdr:27146,7226,60,,,,16")
        Dim xPhones() As XElement = WrittenXML()
        Assert.Equal({"7225", "7226"}, xPhones.Select(Function(x) x.Element("CallLogNotification").Element("Row").Element("NumberCalled").Value))
        Assert.All(xPhones, Sub(x) Assert.Null(x.Element("AlarmNotification")))
    End Sub
End Class

Public Class ReadXMLTests
    Inherits VoipTestBase

    <Fact>
    Public Sub FileThatIsNoVoipJobMovesToErrorFolder()
        ' The name's characters 5 to 7 are 011, not the 008 of the job accepted below, and the
        ' content is bare.
        File.WriteAllText(Path.Combine(sDir, "jobs", "JOBS011a.xml"), "<Job/>")
        Dim reader As New ReadXML
        reader.CheckforXMLFile()
        Assert.False(File.Exists(Path.Combine(sDir, "jobs", "JOBS011a.xml")))
        Assert.True(File.Exists(Path.Combine(sDir, "TMA", "Error", "JOBS011a.xml")))
    End Sub

    <Fact>
    Public Sub EmptyJobFolderIsNoError()
        Dim ops As New FileOps
        ops.CheckforXMLFile()
        ' The folders exist but GetFiles lists files only, so the result is empty only if nothing
        ' was written or moved.
        Assert.Empty(Directory.GetFiles(sDir, "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub JobConnectsToThePhoneAndWalksTheLogin()
        Dim listener As New TcpListener(IPAddress.Loopback, 23)
        listener.Start()
        Try
            ' Connect blocks, but the listener's backlog completes the handshake before
            ' AcceptTcpClient runs. CheckforXMLFile can therefore return first.
            File.WriteAllText(Path.Combine(sDir, "jobs", "ABCD008x.xml"), "<Job><ProcessType PTType=""3""/><Address>127.0.0.1</Address></Job>")
            Dim reader As New ReadXML
            reader.CheckforXMLFile()
            Assert.True(File.Exists(Path.Combine(sDir, "TMA", "Archive", "ABCD008x.xml")))
            Using phone As TcpClient = listener.AcceptTcpClient()
                ' A missing reply fails the test after five seconds instead of hanging it.
                phone.ReceiveTimeout = 5000
                Dim phoneIn As New StreamReader(phone.GetStream())
                Dim phoneOut As New StreamWriter(phone.GetStream()) With {.AutoFlush = True}
                phoneOut.Write(vbCrLf & "login: ")
                ' ReadLine only returns once the client ends each command with a line break.
                Assert.Equal("service", phoneIn.ReadLine())
                phoneOut.Write(vbCrLf & "Password: ")
                Assert.Equal(DataParse.strPassword, phoneIn.ReadLine())
                ' This passes only once the client's blocking connect has completed.
                Assert.True(SocketClient.bolSocketConnected)
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub
End Class

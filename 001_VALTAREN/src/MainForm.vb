''' <summary>
''' The start window: reads the settings, polls the job folder, listens for syslog and shows what the
''' phones send.
''' </summary>
Public Class MainForm
    Inherits Form

    Private WithEvents XMLReader As ReadXML
    Private txtLog As New TextBox

    Public Sub New()
        Text = "VALTAREN"
        Width = 640
        Height = 420
        txtLog.Multiline = True
        txtLog.ReadOnly = True
        txtLog.ScrollBars = ScrollBars.Vertical
        txtLog.Dock = DockStyle.Fill
        Controls.Add(txtLog)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        RegistryFunc.regOptions()
        XMLReader = New ReadXML
        XMLReader.isFirstMainFormload = True
        XMLReader.CheckforXMLFile()
        XMLReader.tmrPoll.Interval = 1000
        XMLReader.tmrPoll.Start()
        XMLReader.StartSyslog()
    End Sub

    ''' <summary>
    ''' The events arrive on socket and timer threads, so the text is handed to the window's thread.
    ''' </summary>
    Private Sub SetText(ByVal [text] As String)
        If txtLog.InvokeRequired Then
            BeginInvoke(New ReadXML.SetTextCallback(AddressOf SetText), [text])
        Else
            txtLog.AppendText([text])
        End If
    End Sub

    Private Sub XMLReader_onCientDataArrival(ByVal Data As String) Handles XMLReader.onCientDataArrival
        SetText(Data)
    End Sub

    Private Sub XMLReader_onDataArrival(ByVal Data As String) Handles XMLReader.onDataArrival
        SetText(Data)
    End Sub

    Private Sub XMLReader_onSyslogSocketError(ByVal sError As String, ByVal intError As Integer) Handles XMLReader.onSyslogSocketError
        SetText("Syslog error " & intError & ": " & sError & vbCrLf)
    End Sub
End Class

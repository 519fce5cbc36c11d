' Holds the application's settings as shared fields loaded from the current user's registry. The
' key fields open or create their subkeys when the class is first used, and regOptions reads the
' job folder, the archive and error folder names, and the syslog port into shared strings that
' ReadXML uses to build file paths.
Imports System.Security
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports VOIPPhoneLibrary
Public Class RegistryFunc

    Public Shared regSoftware As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
    Public Shared regCompany As RegistryKey = RegistryFunc.regSoftware.CreateSubKey("SydaVex")
    Public Shared regProduct As RegistryKey = RegistryFunc.regCompany.CreateSubKey("VOIPSPI")
    Public Shared regVersion As RegistryKey

    Public Shared regXMLError As RegistryKey = RegistryFunc.regCompany.CreateSubKey("XMLError")
    ''' <summary>
    ''' Holds a single space until regOptions replaces it with the registry value.
    ''' </summary>
    Public Shared VOIPXMLOUTPath As String = " "
    Public Shared sXMLError As String = ""
    Public Shared sXMLArchive As String = ""
    Public Shared sXMLDrive As String = ""
    Public Shared sTMAParent As String = ""
    Public Shared sXMLPath As String = ""
    ' The folder VOIPXMLProcessor writes the phones' XML into.
    Public Shared sXMLIn As String = "C:\Tmaxml\XMLIn"

    Public Shared SyslogPort As Integer


    Public Shared Sub regOptions()

        ' Settings are read from HKCU\SOFTWARE\SydaVex\GTCTMS. On first run the key is created
        ' with only the job folder path set.
        regVersion = Registry.CurrentUser.OpenSubKey("SOFTWARE\\SydaVex\\GTCTMS", True)
        If regVersion Is Nothing Then
            regVersion = Registry.CurrentUser.CreateSubKey("SOFTWARE\\SydaVex\\GTCTMS")
            regVersion.SetValue("VOIPXMLOUTPath", "C:\Tmaxml\XMLOUT\VOIP")
        End If
        ' A missing value converts to 0, which triggers the default of 514; the default is stored
        ' as a string.
        SyslogPort = regVersion.GetValue("SysLogPort")
        If SyslogPort = 0 Then
            regVersion.SetValue("SysLogPort", "514")
            SyslogPort = 514

        End If
        VOIPXMLOUTPath = regVersion.GetValue("VOIPXMLOUTPath")

        sXMLError = regVersion.GetValue("XMLError")
        sXMLArchive = regVersion.GetValue("XMLArchive")
        sXMLDrive = regVersion.GetValue("XMLDrive")
        sTMAParent = regVersion.GetValue("TMAparent")
        ' Keeps the built-in folder when the registry has no XMLIn value.
        sXMLIn = regVersion.GetValue("XMLIn", sXMLIn)
        ' For example, XMLDrive "D:" and TMAparent "Tma" give "D:\Tma\", which ReadXML then joins
        ' with the archive or error folder name.
        sXMLPath = sXMLDrive + "\" + sTMAParent + "\"

    End Sub


End Class

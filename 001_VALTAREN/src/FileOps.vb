' Checks the outbound XML folder and handles one file per call, the first after sorting with
' clsCompareFileInfo. A name whose fifth to seventh characters read "008" goes to the ReadXML
' reader; any other name is moved into the error folder. A move copies the file and then deletes
' the source, and a failure is recorded through the VOIPPhone process result.
Option Explicit On
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Xml

Imports VOIPPhoneLibrary


Public Class FileOps
    Dim CreateXMLError As New VOIPPhone
    Dim WithEvents XMLProcess As New ReadXML
    Public Shared bolFlagProcessing As Boolean
    Public Shared bolTmrPoll As Boolean
    Public Sub CheckforXMLFile()

        Dim files() As FileInfo
        Dim MyDir As DirectoryInfo
        Dim sFileName As String = ""
        Dim sOrderNumber As String
        sOrderNumber = ""

        MyDir = New DirectoryInfo(RegistryFunc.VOIPXMLOUTPath)

        files = MyDir.GetFiles("*.xml")
        If files.Length = 0 Then Exit Sub
        ' Which file is handled first depends only on clsCompareFileInfo's ordering.
        Array.Sort(files, New clsCompareFileInfo)
        sFileName = files(0).Name
        If sFileName <> "." And sFileName <> ".." Then
            ' Mid is 1-based, so "ABCD008.xml" yields "008".
            sOrderNumber = Mid(sFileName, 5, 3)
            If sOrderNumber = "008" Then
                XMLProcess.XMLReadFile(sFileName)
                sFileName = ""
            Else
                If System.IO.File.Exists(RegistryFunc.VOIPXMLOUTPath & "\" & sFileName) Then
                    Call MovePhoneDoc(RegistryFunc.VOIPXMLOUTPath & "\" & sFileName, RegistryFunc.sXMLPath & RegistryFunc.sXMLError & "\" & sFileName)
                    Exit Sub
                End If
            End If

        End If
    End Sub
    Public Sub MovePhoneDoc(ByVal Source As String, ByVal Dest As String)
        Try
            FileCopy(Source, Dest)
            ' Kill runs only after FileCopy succeeds, so a failed copy leaves the source in place.
            Kill(Source)

        Catch ex As Exception
            Call CreateError("Move file " & ex.Message, "13000")
        End Try

    End Sub
    Public Sub CreateError(ByVal ErrMessage As String, ByVal ErrNum As String)

        CreateXMLError.EventProperties.ProcessResult.PRResult = "13000"
        CreateXMLError.EventProperties.ProcessResult.PRDescription = ErrMessage
        CreateXMLError.EventProperties.ProcessResult.Add()

    End Sub

End Class

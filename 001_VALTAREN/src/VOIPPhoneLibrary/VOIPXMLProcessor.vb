Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Linq

Namespace Global.VOIPPhoneLibrary

    ''' <summary>
    ''' Writes a VOIPPhone as one VoIP Phone XML file in the XMLIn folder, then empties the phone.
    ''' </summary>
    Public Class VOIPXMLProcessor
        ''' <summary>
        ''' Shared across instances and raised with Interlocked. Two files written in the same
        ''' millisecond still get different names; the third file of a run ends in _000003.
        ''' </summary>
        Private Shared intFileCount As Integer

        Public Sub WriteXML(ByVal phone As VOIPPhone)
            ' EventProperties is always the first child and is added even when it holds nothing
            ' else.
            Dim xPhone As New XElement("VOIPPhone", EventProperties(phone.EventProperties))
            For Each field As FieldInfo In GetType(VOIPPhone).GetFields()
                If field.Name <> "EventProperties" Then
                    ' A section is added only if it got at least one value. A section whose every
                    ' value failed validation is therefore missing from the file, not present and
                    ' empty.
                    AddFilled(xPhone, Section(field.Name, field.GetValue(phone)))
                End If
            Next

            ' The type code stands at characters 5 to 7 of the name, as in the job files; the time and a
            ' counter keep every name apart.
            Dim sFileName As String = "VOIP" & "008" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & "_" & _
                Interlocked.Increment(intFileCount).ToString("D6") & ".xml"
            ' The folder comes from shared settings, which the tests point at a temporary XMLIn
            ' folder.
            xPhone.Save(Path.Combine(Global.VALTAREN.RegistryFunc.sXMLIn, sFileName))
            ' The phone is emptied only after Save returns. If the save throws, the values stay in
            ' the phone.
            phone.Clear()
        End Sub

        Private Function EventProperties(ByVal properties As CreateXMLFile.VOIPPhoneEventProperties) As XElement
            Dim xEvent As XElement = Section("EventProperties", properties)
            Dim i As Integer
            ' Only rows whose type column is filled are written. Each row becomes a ProcessType
            ' element, in array order.
            For i = 0 To properties.ProcessType.ProcessTypeArray.GetUpperBound(0)
                If Not String.IsNullOrEmpty(properties.ProcessType.ProcessTypeArray(i, 0)) Then
                    xEvent.Add(New XElement("ProcessType", _
                        New XAttribute("PTType", properties.ProcessType.ProcessTypeArray(i, 0)), _
                        New XAttribute("PTExtension", properties.ProcessType.ProcessTypeArray(i, 1) & "")))
                End If
            Next
            For i = 0 To properties.ProcessResult.ProcessResultArray.GetUpperBound(0)
                ' Result rows follow the same rule: the first column must be filled, and columns 1
                ' to 3 become extension, document and description.
                If Not String.IsNullOrEmpty(properties.ProcessResult.ProcessResultArray(i, 0)) Then
                    xEvent.Add(New XElement("ProcessResult", _
                        New XAttribute("PRResult", properties.ProcessResult.ProcessResultArray(i, 0)), _
                        New XAttribute("PRExtension", properties.ProcessResult.ProcessResultArray(i, 1) & ""), _
                        New XAttribute("PRDocument", properties.ProcessResult.ProcessResultArray(i, 2) & ""), _
                        New XAttribute("PRDescription", properties.ProcessResult.ProcessResultArray(i, 3) & "")))
                End If
            Next
            Return xEvent
        End Function

        ''' <summary>
        ''' The filled values of one section: a value by its name, an array's values with their index,
        ''' a nested section, and each stored row of a notification or status.
        ''' </summary>
        Private Function Section(ByVal sName As String, ByVal value As Object) As XElement
            Dim xSection As New XElement(sName)
            ' Notification and status objects are written from their stored rows, not from their
            ' current fields, which Add has already reset to "".
            If TypeOf value Is EventRows Then
                Dim fields() As FieldInfo = CType(value, EventRows).ValueFields()
                For Each row As String() In CType(value, EventRows).Rows
                    Dim xRow As New XElement("Row")
                    For i As Integer = 0 To fields.GetUpperBound(0)
                        ' Column i is named after field i of ValueFields, and empty cells are left
                        ' out. A row with no filled cell is dropped by AddFilled.
                        If Not String.IsNullOrEmpty(row(i)) Then xRow.Add(New XElement(fields(i).Name, row(i)))
                    Next
                    AddFilled(xSection, xRow)
                Next
                Return xSection
            End If
            For Each field As FieldInfo In value.GetType().GetFields()
                Dim fieldValue As Object = field.GetValue(value)
                If TypeOf fieldValue Is String Then
                    ' In VB, comparing Nothing with "" gives equal, so unset fields are skipped
                    ' along with empty ones.
                    If CStr(fieldValue) <> "" Then xSection.Add(New XElement(field.Name, fieldValue))
                ElseIf TypeOf fieldValue Is String() Then
                    Dim values() As String = CType(fieldValue, String())
                    For i As Integer = 0 To values.GetUpperBound(0)
                        If Not String.IsNullOrEmpty(values(i)) Then
                            ' The Index attribute is the array slot, which is the number from the
                            ' phone's parameter name. MemoryNumber 2 is written with Index="2".
                            xSection.Add(New XElement(field.Name, New XAttribute("Index", i), values(i)))
                        End If
                    Next
                ElseIf field.FieldType.Namespace = "VOIPPhoneLibrary" Then
                    AddFilled(xSection, Section(field.Name, fieldValue))
                End If
            Next
            Return xSection
        End Function

        Private Sub AddFilled(ByVal xParent As XElement, ByVal xChild As XElement)
            ' Counts child elements only. A section holding just text or attributes would be
            ' dropped.
            If xChild.HasElements Then xParent.Add(xChild)
        End Sub
    End Class

End Namespace

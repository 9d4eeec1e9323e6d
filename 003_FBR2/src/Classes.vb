Imports System.IO
Imports System.Xml
Imports Autodesk
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.ExtensibleStorage

''' <summary>
''' Orders strings by runs of digits or non-digits, so "a9" comes before "a10" because chunk "a"
''' ties, then 9 &lt; 10.
''' </summary>
Public Class AlphanumComparator
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim s1 As String = CStr(x)
        ' Only a missing string makes this return 0; an empty string is compared by length below.
        If s1 Is Nothing Then
            Return 0
        End If
        Dim s2 As String = CStr(y)
        If s2 Is Nothing Then
            Return 0
        End If

        Dim len1 As Integer = s1.Length
        Dim len2 As Integer = s2.Length
        Dim marker1 As Integer = 0
        Dim marker2 As Integer = 0

        ' walk through two the strings with two markers.
        While marker1 < len1 And marker2 < len2
            Dim ch1 As Char = s1(marker1)
            Dim ch2 As Char = s2(marker2)

            ' some buffers we can build up characters in for each chunk.
            Dim space1(len1) As Char
            Dim loc1 As Integer = 0
            Dim space2(len2) As Char
            Dim loc2 As Integer = 0

            ' walk through all following characters that are digits or
            ' characters in BOTH strings starting at the appropriate marker.
            ' collect char arrays.
            Do
                space1(loc1) = ch1
                loc1 += 1
                marker1 += 1

                If marker1 < len1 Then
                    ch1 = s1(marker1)
                Else
                    Exit Do
                End If
            Loop While Char.IsDigit(ch1) = Char.IsDigit(space1(0))

            Do
                space2(loc2) = ch2
                loc2 += 1
                marker2 += 1

                If marker2 < len2 Then
                    ch2 = s2(marker2)
                Else
                    Exit Do
                End If
            Loop While Char.IsDigit(ch2) = Char.IsDigit(space2(0))

            ' convert to strings and to compare.
            Dim str1 As String = New String(space1)
            Dim str2 As String = New String(space2)

            Dim thisResult As Integer
            ' if both numbers then compare numbers.
            If Char.IsDigit(space1(0)) And Char.IsDigit(space2(0)) Then
                ' Digit runs of any length are compared by significant digit count, then digit by digit.
                Dim thisNumericChunk As String = New String(space1, 0, loc1).TrimStart("0"c)
                Dim thatNumericChunk As String = New String(space2, 0, loc2).TrimStart("0"c)
                thisResult = thisNumericChunk.Length.CompareTo(thatNumericChunk.Length)
                If thisResult = 0 Then
                    thisResult = String.CompareOrdinal(thisNumericChunk, thatNumericChunk)
                End If
            Else
                ' otherwise compare as strings.
                thisResult = str1.CompareTo(str2)
            End If

            If thisResult <> 0 Then
                Return thisResult
            End If
        End While
        ' When every compared chunk ties, the shorter string sorts first.
        Return len1 - len2
    End Function
End Class


Public Class ExtEvent
    Implements IExternalEventHandler

    Public command As String = ""

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Set command before raising the event; any other value does nothing.
        Select Case command
            Case "cmdBrowserOrganization"
                Dim cmdId As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.BrowserOrganization)
                ' PostCommand only queues the command, which runs after this handler returns.
                app.PostCommand(cmdId)
            Case "saveTabData"
                saveTabData(app)
        End Select
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return Nothing
    End Function

    Public Sub saveTabData(uiapp As UIApplication)
        Dim dataSchema As Schema = Schema.Lookup(New Guid("0f003a81-4b7f-42cf-a49b-26985a4cef07"))
        ' With no schema yet, blank tab data stands in for the stored data.
        If dataSchema Is Nothing Then
            dataSchema = dataStore.createDataSchema()
            'load blank tab data
            sharedVars.writeblankTabData()
        Else
            dataStore.getDataFromPI(Path.GetTempPath() & "\kcpb_tabData.xml", uiapp.ActiveUIDocument.Document, dataSchema)
        End If

        sharedVars.writeTabXML()
        dataStore.saveDataToPI(Path.GetTempPath() & "\kcpb_tabData.xml", uiapp.ActiveUIDocument.Document, dataSchema)

        ' The temp file only carries data between the calls above and is removed after saving.
        System.IO.File.Delete(Path.GetTempPath() & "\kcpb_tabData.xml")
    End Sub
End Class

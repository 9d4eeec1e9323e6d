' Stand-in for Microsoft Word's interop assembly (Microsoft.Office.Interop.Word): Word is not installed
' here, so an application starts but opening a document fails as it does where Word is missing.
Namespace Microsoft.Office.Interop.Word

    Public Enum WdSaveFormat
        wdFormatDocument = 0
        wdFormatHTML = 8
    End Enum

    Public Enum WdAlertLevel
        wdAlertsNone = 0
        wdAlertsAll = -1
    End Enum

    Partial Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Public ReadOnly Property Documents As New Documents
        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' An empty body that ignores saveChanges, where Word would quit, saving or discarding
        ''' documents as asked.
        ''' </summary>
        Public Sub Quit(Optional saveChanges As Object = Nothing)
        End Sub
    End Class

    Partial Public Class Documents
        Friend Const NoWord As String = "Microsoft Word is not installed on this machine."
        Public Function Add(Optional template As Object = Nothing, Optional newTemplate As Object = Nothing, Optional documentType As Object = Nothing, Optional visible As Object = Nothing) As Document
            Throw New System.Runtime.InteropServices.COMException(NoWord)
        End Function
        Public Function Open(fileName As Object, ParamArray more As Object()) As Document
            Throw New System.Runtime.InteropServices.COMException(NoWord)
        End Function
    End Class

    Partial Public Class Document
        Public Sub SaveAs(Optional fileName As Object = Nothing, Optional fileFormat As Object = Nothing)
            Throw New System.Runtime.InteropServices.COMException(Documents.NoWord)
        End Sub
        Public Sub SaveAs2(Optional fileName As Object = Nothing, Optional fileFormat As Object = Nothing)
            Throw New System.Runtime.InteropServices.COMException(Documents.NoWord)
        End Sub
    End Class

End Namespace

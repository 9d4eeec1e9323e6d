''' <summary>
''' Holds three string settings, ByPassDBCopy, ByPassFileCheck and ShowAnalyticsButton, as plain
''' properties that start as empty strings. Unlike cl_GlobalSettings, which has the same three
''' names, it raises no change events and carries no serialization attributes.
''' </summary>
Public Class cl_CloudSettings

#Region "Properties"
    Private vByPassDBCopy As String = ""
    Private vByPassFileCheck As String = ""
    Private vShowAnalyticsButton As String = ""

    Public Property ByPassDBCopy() As String
        Get
            Return vByPassDBCopy
        End Get
        Set(ByVal vData As String)
            vByPassDBCopy = vData
        End Set
    End Property
    Public Property ByPassFileCheck() As String
        Get
            Return vByPassFileCheck
        End Get
        Set(ByVal vData As String)
            vByPassFileCheck = vData
        End Set
    End Property
    Public Property ShowAnalyticsButton() As String
        Get
            Return vShowAnalyticsButton
        End Get
        Set(ByVal vData As String)
            vShowAnalyticsButton = vData
        End Set
    End Property
#End Region

End Class

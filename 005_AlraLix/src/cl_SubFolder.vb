''' <summary>
''' Describes one subfolder entry with its path, name, its own ID, a tab ID, a ParantID and a Live
''' value, all stored as strings that start empty and are set without checks.
''' </summary>
Public Class cl_SubFolder
    Private vPath As String = ""
    Private vName As String = ""
    Private vSubFolderID As String = ""
    Private vTabID As String = ""
    Private vParantID As String = ""
    Private vLive As String = ""

    ''' <summary>
    ''' Returning Path means list controls that label items through ToString show the full path
    ''' rather than Name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Path
    End Function


    Public Property Path As String
        Get
            Return vPath
        End Get
        Set(value As String)
            vPath = value
        End Set
    End Property


    Public Property Name As String
        Get
            Return vName
        End Get
        Set(value As String)
            vName = value
        End Set
    End Property


    ''' <summary>
    ''' The IDs are strings; nothing here checks that they are numeric or that ParantID matches any
    ''' SubFolderID.
    ''' </summary>
    Public Property SubFolderID As String
        Get
            Return vSubFolderID
        End Get
        Set(value As String)
            vSubFolderID = value
        End Set
    End Property

    Public Property TabID As String
        Get
            Return vTabID
        End Get
        Set(value As String)
            vTabID = value
        End Set
    End Property

    Public Property ParantID As String
        Get
            Return vParantID
        End Get
        Set(value As String)
            vParantID = value
        End Set
    End Property

    ''' <summary>
    ''' Live accepts any string, and the class gives no value of it a special meaning.
    ''' </summary>
    Public Property Live As String
        Get
            Return vLive
        End Get
        Set(value As String)
            vLive = value
        End Set
    End Property

End Class

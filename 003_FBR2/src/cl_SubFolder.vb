''' <summary>
''' Describes one subfolder by path, name, its own id, a tab id, a parent id and a live value, all
''' strings that start empty. ToString returns Path, so list controls show the path rather than
''' Name. No property validates its value or links it to another, and Live is text, not a Boolean
''' like cl_Family.FamilyIsLive.
''' </summary>
Public Class cl_SubFolder
#Region "Properties"
    Private vPath As String = ""
    Private vName As String = ""
    Private vSubFolderID As String = ""
    Private vTabID As String = ""
    Private vParantID As String = ""
    Private vLive As String = ""

    Public Overrides Function ToString() As String
        Return Path
    End Function
    Public Property Path() As String
        Get
            Return vPath
        End Get
        Set(ByVal vData As String)
            vPath = vData
        End Set
    End Property
    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal vData As String)
            vName = vData
        End Set
    End Property
    Public Property SubFolderID() As String
        Get
            Return vSubFolderID
        End Get
        Set(ByVal vData As String)
            vSubFolderID = vData
        End Set
    End Property

    Public Property TabID() As String
        Get
            Return vTabID
        End Get
        Set(ByVal vData As String)
            vTabID = vData
        End Set
    End Property
    Public Property ParantID() As String
        Get
            Return vParantID
        End Get
        Set(ByVal vData As String)
            vParantID = vData
        End Set
    End Property

    Public Property Live() As String
        Get
            Return vLive
        End Get
        Set(ByVal vData As String)
            vLive = vData
        End Set
    End Property


#End Region
End Class

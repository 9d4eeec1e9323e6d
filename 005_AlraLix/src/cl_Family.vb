''' <summary>
''' Holds the descriptive data of one family as plain read-write properties: names, several path
''' strings, group, collection, tab and version text, and flags. There is no logic between the
''' properties, and nothing here derives one value from another, so a caller that sets FamilyPath,
''' FamilyPathName or FamilyDirectoryName must keep them consistent itself. String fields start as
''' empty strings and flags as False, so an object that is only constructed reads as blank rather
''' than as Nothing.
''' </summary>
Public Class cl_Family
    Private vFamilyName As String = ""
    Private vFamilyPathName As String = ""
    Private vFamilyImagePathName As String = ""
    Private vFamilyPath As String = ""
    Private vFamilyDirectoryName As String = ""
    Private vFamilyHasMultipleTypes As Boolean = False
    Private vFamilyCollection As String = ""
    Private vFamilyTab As String = ""
    Private vFamilySystemFamily As String = ""
    ''' <summary>
    ''' vVisable, vFamilyLink and vFamilyDWF have no initializer, but as Boolean fields they still
    ''' start False, like the initialized flags.
    ''' </summary>
    Private vVisable As Boolean
    Private vFamilyLink As Boolean
    Private vFamilyDWF As Boolean
    Private vFamilyGUID As String = ""
    Private vFamilyGroupNameID As String = ""
    Private vFamilyGroupName As String = ""
    Private vFamilyGroupPathName As String = ""
    Private vFamilyCollectionPathName As String = ""
    Private vFamilyMetadataPathName As String = ""
    Private vFamilyCatalogPathName As String = ""
    Private vFamilyIsLive As Boolean = False
    Private vFamilyVer As String = ""

    ''' <summary>
    ''' Controls that label items through ToString, such as a WinForms ListBox or ComboBox with no
    ''' DisplayMember set, show the family's name; an empty FamilyName gives a blank entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FamilyName
    End Function

    ''' <summary>
    ''' The setters below store whatever they are given without checks; assigning Nothing replaces
    ''' the empty-string default, so readers of these strings must allow for Nothing once any caller
    ''' sets it.
    ''' </summary>
    Public Property FamilyGUID As String
        Get
            Return vFamilyGUID
        End Get
        Set(value As String)
            vFamilyGUID = value
        End Set
    End Property

    Public Property FamilyVer As String
        Get
            Return vFamilyVer
        End Get
        Set(value As String)
            vFamilyVer = value
        End Set
    End Property

    Public Property FamilyCatalogPathName As String
        Get
            Return vFamilyCatalogPathName
        End Get
        Set(value As String)
            vFamilyCatalogPathName = value
        End Set
    End Property

    Public Property FamilyMetadataPathName As String
        Get
            Return vFamilyMetadataPathName
        End Get
        Set(value As String)
            vFamilyMetadataPathName = value
        End Set
    End Property


    Public Property FamilyGroupNameID As String
        Get
            Return vFamilyGroupNameID
        End Get
        Set(value As String)
            vFamilyGroupNameID = value
        End Set
    End Property


    Public Property FamilyGroupName As String
        Get
            Return vFamilyGroupName
        End Get
        Set(value As String)
            vFamilyGroupName = value
        End Set
    End Property

    Public Property FamilyGroupPathName As String
        Get
            Return vFamilyGroupPathName
        End Get
        Set(value As String)
            vFamilyGroupPathName = value
        End Set
    End Property

    Public Property FamilyCollectionPathName As String
        Get
            Return vFamilyCollectionPathName
        End Get
        Set(value As String)
            vFamilyCollectionPathName = value
        End Set
    End Property

    ''' <summary>
    ''' FamilyName is also what ToString returns, so changing it changes the label of this object
    ''' wherever it is displayed that way.
    ''' </summary>
    Public Property FamilyName As String
        Get
            Return vFamilyName
        End Get
        Set(value As String)
            vFamilyName = value
        End Set
    End Property

    Public Property FamilyPathName As String
        Get
            Return vFamilyPathName
        End Get
        Set(value As String)
            vFamilyPathName = value
        End Set
    End Property


    ''' <summary>
    ''' SystemFamily is text, not a flag; any string is accepted, including an empty one.
    ''' </summary>
    Public Property SystemFamily As String
        Get
            Return vFamilySystemFamily
        End Get
        Set(value As String)
            vFamilySystemFamily = value
        End Set
    End Property


    Public Property FamilyImagePathName As String
        Get
            Return vFamilyImagePathName
        End Get
        Set(value As String)
            vFamilyImagePathName = value
        End Set
    End Property

    Public Property FamilyPath As String
        Get
            Return vFamilyPath
        End Get
        Set(value As String)
            vFamilyPath = value
        End Set
    End Property

    Public Property FamilyDirectoryName As String
        Get
            Return vFamilyDirectoryName
        End Get
        Set(value As String)
            vFamilyDirectoryName = value
        End Set
    End Property

    ''' <summary>
    ''' None of the flag setters touches another field, so FamilyLink, FamilyDWF,
    ''' FamilyHasMultipleTypes and FamilyIsLive can be set in any combination and in any order.
    ''' </summary>
    Public Property FamilyLink As Boolean
        Get
            Return vFamilyLink
        End Get
        Set(value As Boolean)
            vFamilyLink = value
        End Set
    End Property

    Public Property FamilyDWF As Boolean
        Get
            Return vFamilyDWF
        End Get
        Set(value As Boolean)
            vFamilyDWF = value
        End Set
    End Property

    Public Property FamilyHasMultipleTypes As Boolean
        Get
            Return vFamilyHasMultipleTypes
        End Get
        Set(value As Boolean)
            vFamilyHasMultipleTypes = value
        End Set
    End Property

    Public Property FamilyIsLive As Boolean
        Get
            Return vFamilyIsLive
        End Get
        Set(value As Boolean)
            vFamilyIsLive = value
        End Set
    End Property


    Public Property FamilyCollection As String
        Get
            Return vFamilyCollection
        End Get
        Set(value As String)
            vFamilyCollection = value
        End Set
    End Property

    Public Property FamilyTab As String
        Get
            Return vFamilyTab
        End Get
        Set(value As String)
            vFamilyTab = value
        End Set
    End Property

    ''' <summary>
    ''' frmVisable reads and writes vVisable, even though its name does not follow the Family prefix
    ''' of the other properties.
    ''' </summary>
    Public Property frmVisable As Boolean
        Get
            Return vVisable
        End Get
        Set(value As Boolean)
            vVisable = value
        End Set
    End Property

End Class

''' <summary>
''' Holds one family record: names, several path strings (file, image, directory, group, collection,
''' metadata, catalog), GUIDs, a group id, version, category and Boolean flags, each a plain
''' property over a private field with no checks. ToString returns FamilyName, so list controls
''' display that name. Most strings start empty, but FamilyTypeName starts as Nothing, so readers
''' must allow for null there, and every Boolean starts False. frmVisable reads and writes vVisable.
''' The comment on vObjectType lists codes such as GR for group or TB for table, but the setter
''' accepts any string.
''' </summary>
Public Class cl_Family

#Region "Properties"
    Private vFamilyName As String = ""
    Private vFamilyPathName As String = ""
    Private vFamilyImagePathName As String = ""
    Private vFamilyPath As String = ""
    Private vFamilyDirectoryName As String = ""
    Private vFamilyHasMultipleTypes As Boolean = False
    Private vFamilyCollection As String = ""
    Private vFamilyTab As String = ""
    Private vFamilySystemFamily As String = ""
    Private vVisable As Boolean
    Private vFamilyLink As Boolean
    Private vFamilyDWF As Boolean
    Private vFamilyGUID As String = ""
    Private vFamilyTypeGUID As String = ""
    Private vFamilyTypeName As String
    Private vFamilyGroupNameID As String = ""
    Private vFamilyGroupName As String = ""
    Private vFamilyGroupPathName As String = ""
    Private vFamilyCollectionPathName As String = ""
    Private vFamilyMetadataPathName As String = ""
    Private vFamilyCatalogPathName As String = ""
    Private vFamilyVer As String = ""
    Private vFamilyIsLive As Boolean = False
    Private vObjectType As String = "" 'group :(GR), detail group(DG), Batch annotation (BA), Grouped Annotation (GA), Grouped Elevation(GE), grouped callout (GC), Table (TB), Batch 3D Add(3D)
    Private vNonRFAEleID As String = ""
    Private vsysFamCat As String = ""
    Public Overrides Function ToString() As String
        Return FamilyName
    End Function
#End Region

    Public Property sysFamCat As String
        Get
            Return vsysFamCat
        End Get
        Set(value As String)
            vsysFamCat = value
        End Set
    End Property
    Public Property NonRFAEleID As String
        Get
            Return vNonRFAEleID
        End Get
        Set(value As String)
            vNonRFAEleID = value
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
    Public Property ObjectType As String
        Get
            Return vObjectType
        End Get
        Set(value As String)
            vObjectType = value
        End Set
    End Property
    Public Property FamilyGUID As String
        Get
            Return vFamilyGUID
        End Get
        Set(value As String)
            vFamilyGUID = value
        End Set
    End Property
    Public Property FamilyTypeGUID As String
        Get
            Return vFamilyTypeGUID
        End Get
        Set(value As String)
            vFamilyTypeGUID = value
        End Set
    End Property
    Public Property FamilyTypeName As String
        Get
            Return vFamilyTypeName
        End Get
        Set(value As String)
            vFamilyTypeName = value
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
#Region "FamilySettings"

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
    Public Property FamilyName() As String
        Get
            Return vFamilyName
        End Get
        Set(value As String)
            vFamilyName = value
        End Set
    End Property
    Public Property FamilyPathName() As String
        Get
            Return vFamilyPathName
        End Get
        Set(value As String)
            vFamilyPathName = value
        End Set
    End Property
    Public Property SystemFamily() As String
        Get
            Return vFamilySystemFamily
        End Get
        Set(value As String)
            vFamilySystemFamily = value
        End Set
    End Property
    Public Property FamilyImagePathName() As String
        Get
            Return vFamilyImagePathName
        End Get
        Set(value As String)
            vFamilyImagePathName = value
        End Set
    End Property
    Public Property FamilyPath() As String
        Get
            Return vFamilyPath
        End Get
        Set(value As String)
            vFamilyPath = value
        End Set
    End Property
    Public Property FamilyDirectoryName() As String
        Get
            Return vFamilyDirectoryName
        End Get
        Set(value As String)
            vFamilyDirectoryName = value
        End Set
    End Property
    Public Property FamilyLink() As Boolean
        Get
            Return vFamilyLink
        End Get
        Set(value As Boolean)
            vFamilyLink = value
        End Set
    End Property
    Public Property FamilyDWF() As Boolean
        Get
            Return vFamilyDWF
        End Get
        Set(value As Boolean)
            vFamilyDWF = value
        End Set
    End Property
    Public Property FamilyHasMultipleTypes() As Boolean
        Get
            Return vFamilyHasMultipleTypes
        End Get
        Set(value As Boolean)
            vFamilyHasMultipleTypes = value
        End Set
    End Property
    Public Property FamilyIsLive() As Boolean
        Get
            Return vFamilyIsLive
        End Get
        Set(value As Boolean)
            vFamilyIsLive = value
        End Set
    End Property
    Public Property FamilyCollection() As String
        Get
            Return vFamilyCollection
        End Get
        Set(value As String)
            vFamilyCollection = value
        End Set
    End Property
    Public Property FamilyTab() As String
        Get
            Return vFamilyTab
        End Get
        Set(value As String)
            vFamilyTab = value
        End Set
    End Property

#End Region
    Public Property frmVisable As Boolean
        Get
            Return vVisable
        End Get
        Set(value As Boolean)
            vVisable = value
        End Set
    End Property
End Class

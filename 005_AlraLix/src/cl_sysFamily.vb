''' <summary>
''' Holds one family record: a path, type, category, ID and GUID as strings that start empty, plus
''' an image that starts as Nothing.
''' </summary>
Public Class cl_sysFamily
    Private vPath As String = ""
    Private vFamilyType As String = ""
    Private vFamilyCat As String = ""
    Private vFamilyID As String = ""
    Private vFamilyGUID As String = ""
    Private vFamilyImage As Drawing.Image = Nothing
    ''' <summary>
    ''' ToString returns Path, so a control that labels items by ToString shows the path.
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

    Public Property FamilyType As String
        Get
            Return vFamilyType
        End Get
        Set(value As String)
            vFamilyType = value
        End Set
    End Property


    Public Property FamilyCat As String
        Get
            Return vFamilyCat
        End Get
        Set(value As String)
            vFamilyCat = value
        End Set
    End Property

    Public Property FamilyID As String
        Get
            Return vFamilyID
        End Get
        Set(value As String)
            vFamilyID = value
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

    ''' <summary>
    ''' The setter keeps the reference it is given rather than a copy, so disposing that image
    ''' elsewhere also invalidates FamilyImage here; this class never disposes it itself.
    ''' </summary>
    Public Property FamilyImage As Drawing.Image
        Get
            Return vFamilyImage
        End Get
        Set(value As Drawing.Image)
            vFamilyImage = value
        End Set
    End Property
End Class

''' <summary>
''' Describes one family type by name, type GUID string, object type and a multiple-types flag, each
''' a plain property over a private field with no validation. ToString returns Name, so list
''' controls that show these objects display the name. Strings start empty and FamHasMultiTypes
''' starts True, whereas the matching flag in cl_Family starts False.
''' </summary>
Public Class cl_FamTypes
#Region "Properties"
    Private vName As String = ""
    Private vFamTypeGUID As String = ""
    Private vFamHasMultiTypes As Boolean = True
    Private vObjectType As String = ""
    Public Overrides Function ToString() As String
        Return Name
    End Function
#End Region
    Public Property Name As String
        Get
            Return vName
        End Get
        Set(value As String)
            vName = value
        End Set
    End Property
    Public Property FamTypeGUID As String
        Get
            Return vFamTypeGUID
        End Get
        Set(value As String)
            vFamTypeGUID = value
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
    Public Property FamHasMultiTypes() As Boolean
        Get
            Return vFamHasMultiTypes
        End Get
        Set(ByVal vData As Boolean)
            vFamHasMultiTypes = vData
        End Set
    End Property
End Class

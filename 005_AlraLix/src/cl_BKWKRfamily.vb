''' <summary>
''' Holds a family's name, type and count, all as strings set to "" in the constructor so none
''' starts as Nothing. ToString returns Name, so controls that show items by ToString display the
''' family name.
''' </summary>
Public Class cl_BKWKRfamily
    Sub New()
        vName = ""
        vType = ""
        vCount = ""
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Private vName As String
    Public Property Name() As String
        Get
            Return vName
        End Get
        Set(ByVal value As String)
            vName = value
        End Set
    End Property
    Private vType As String
    Public Property Type() As String
        Get
            Return vType
        End Get
        Set(ByVal value As String)
            vType = value
        End Set
    End Property
    Private vCount As String
    Public Property Count() As String
        Get
            Return vCount
        End Get
        Set(ByVal value As String)
            vCount = value
        End Set
    End Property
End Class

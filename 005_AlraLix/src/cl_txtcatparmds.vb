''' <summary>
''' Holds a parameter's name, unit and type as three strings that start empty, with ToString
''' returning PName so list controls show the name.
''' </summary>
Public Class cl_txtcatparmds
    Private vPName As String = ""
    Private vPUnit As String = ""
    Private vPType As String = ""


    Public Overrides Function ToString() As String
        Return PName
    End Function

    Public Property PName As String
        Get
            Return vPName
        End Get
        Set(value As String)
            vPName = value
        End Set
    End Property


    ''' <summary>
    ''' PUnit and PType are free text; no check ties a unit to a type.
    ''' </summary>
    Public Property PUnit As String
        Get
            Return vPUnit
        End Get
        Set(value As String)
            vPUnit = value
        End Set
    End Property


    Public Property PType As String
        Get
            Return vPType
        End Get
        Set(value As String)
            vPType = value
        End Set
    End Property

End Class

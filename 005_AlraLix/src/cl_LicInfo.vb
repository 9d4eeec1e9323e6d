''' <summary>
''' Carries licence and version details as plain properties with no logic: five strings that start
''' empty and one flag, IsItPro, that starts False.
''' </summary>
Public Class cl_LicInfo
    Private vLocalVerNo As String = ""
    Private vServerVerNo As String = ""
    Private vActivationType As String = ""
    Private vIsItPro As Boolean = False
    Private vDayLeft As String = ""
    Private vXMLPath As String = ""

    ''' <summary>
    ''' Both version numbers are held as strings, and this class never compares them.
    ''' </summary>
    Public Property LocalVerNo As String
        Get
            Return vLocalVerNo
        End Get
        Set(value As String)
            vLocalVerNo = value
        End Set
    End Property

    Public Property ServerVerNo As String
        Get
            Return vServerVerNo
        End Get
        Set(value As String)
            vServerVerNo = value
        End Set
    End Property


    Public Property ActivationType As String
        Get
            Return vActivationType
        End Get
        Set(value As String)
            vActivationType = value
        End Set
    End Property


    ''' <summary>
    ''' DayLeft is held as text, so a day count must be turned into a string before it is stored,
    ''' and a reader that needs a number must parse it back; the default is an empty string.
    ''' </summary>
    Public Property DayLeft As String
        Get
            Return vDayLeft
        End Get
        Set(value As String)
            vDayLeft = value
        End Set
    End Property


    Public Property XMLPath As String
        Get
            Return vXMLPath
        End Get
        Set(value As String)
            vXMLPath = value
        End Set
    End Property


    Public Property IsItPro As Boolean
        Get
            Return vIsItPro
        End Get
        Set(value As Boolean)
            vIsItPro = value
        End Set
    End Property


End Class

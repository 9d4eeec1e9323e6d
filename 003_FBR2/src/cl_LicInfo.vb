''' <summary>
''' Holds licence state as plain properties: local and server version numbers, activation type and
''' key, computer key and id, days left, an XML path and an expiry date. Every value except the two
''' flags is a string, so days left and the expiry date are stored as text and callers must parse
''' them. A new instance starts with IsItTrial True and IsItPro False, so an object never filled in
''' reads as a trial. No property checks its value or ties it to another; for example, setting
''' IsItPro does not clear IsItTrial.
''' </summary>
Public Class cl_LicInfo
#Region "Properties"
    Private vLocalVerNo As String = ""
    Private vServerVerNo As String = ""
    Private vActivationType As String = ""
    Private vActivationKey As String = ""
    Private vComputerKey As String = ""
    Private vComputerID As String = ""
    Private vIsItPro As Boolean = False
    Private vIsItTrial As Boolean = True
    Private vDayLeft As String = ""
    Private vXMLPath As String = ""
    Private vExpiryDate As String = ""

    Public Property ComputerKey() As String
        Get
            Return vComputerKey
        End Get
        Set(value As String)
            vComputerKey = value
        End Set
    End Property
    Public Property ComputerID() As String
        Get
            Return vComputerID
        End Get
        Set(value As String)
            vComputerID = value
        End Set
    End Property
    Public Property ExpiryDate() As String
        Get
            Return vExpiryDate
        End Get
        Set(ByVal vData As String)
            vExpiryDate = vData
        End Set
    End Property
    Public Property LocalVerNo() As String
        Get
            Return vLocalVerNo
        End Get
        Set(ByVal vData As String)
            vLocalVerNo = vData
        End Set
    End Property
    Public Property ServerVerNo() As String
        Get
            Return vServerVerNo
        End Get
        Set(ByVal vData As String)
            vServerVerNo = vData
        End Set
    End Property
    Public Property ActivationType() As String
        Get
            Return vActivationType
        End Get
        Set(ByVal vData As String)
            vActivationType = vData
        End Set
    End Property
    Public Property ActivationKey() As String
        Get
            Return vActivationKey
        End Get
        Set(value As String)
            vActivationKey = value
        End Set
    End Property
    Public Property DayLeft() As String
        Get
            Return vDayLeft
        End Get
        Set(ByVal vData As String)
            vDayLeft = vData
        End Set
    End Property
    Public Property XMLPath() As String
        Get
            Return vXMLPath
        End Get
        Set(ByVal vData As String)
            vXMLPath = vData
        End Set
    End Property


    Public Property IsItPro() As Boolean
        Get
            Return vIsItPro
        End Get
        Set(ByVal vData As Boolean)
            vIsItPro = vData
        End Set
    End Property
    Public Property IsItTrial() As Boolean
        Get
            Return vIsItTrial
        End Get
        Set(ByVal vData As Boolean)
            vIsItTrial = vData
        End Set
    End Property
#End Region
End Class

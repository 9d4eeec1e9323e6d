' Defines the message body types exchanged with a remote service: each class is one request or
' response body, and each public field becomes one element of that body under the data contract
' serializer. A caller fills a request body, either field by field or through the constructor that
' takes every field, and reads the Boolean or object result and returned strings or XML from the
' matching response body. The Order values fix the element sequence on the wire, so reordering
' fields in source does not change the message. String, XElement and object fields marked
' EmitDefaultValue false are left out of the message when they hold Nothing, while Boolean and
' Integer fields carry no such setting and are always written. Names such as ret, returnStr and
' retMsg appear in both a request body and its response body, so one slot is sent out and another
' comes back.
Imports System.Xml.Serialization

Namespace Svr
    
    ''' <summary>
    ''' Request body for the floating licence call; the explicit contract Name keeps the wire
    ''' element name fixed even if the VB class is renamed, and DebuggerStepThrough makes the
    ''' debugger step over its constructors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FloatingLicenseInfoRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class FloatingLicenseInfoRequestBody
        
        ''' <summary>
        ''' Order 0 puts this first in the body; with EmitDefaultValue false a Nothing value writes
        ''' no element, and IsRequired false lets an incoming message without it deserialize to
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public userName As String
        
        ''' <summary>
        ''' No EmitDefaultValue setting, so False is still written as an element; a receiver always
        ''' sees an explicit value for this flag.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public newSession As Boolean
        
        ''' <summary>
        ''' Left out of the message when Nothing, so a caller with no session identifier yet can
        ''' send the body without this element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public floatingLicSessionID As String
        
        ''' <summary>
        ''' Omitted when Nothing, like the other string members of this body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public storedActivationKey As String
        
        ''' <summary>
        ''' Integer members are written even when 0, because only members with EmitDefaultValue
        ''' false are suppressed at their default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nolic As Integer
        
        ''' <summary>
        ''' Always written, 0 included, directly after nolic because of its Order value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public actLic As Integer
        
        ''' <summary>
        ''' Last element of the request body; the response body also has a ret member, so a string
        ''' can travel in both directions under the same name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=6, EmitDefaultValue:=false)>  _
        Public ret As String
        
        ''' <summary>
        ''' Leaves strings Nothing, newSession False and both integers 0; serialized that way the
        ''' body holds only newSession, nolic and actLic, in that order, with false, 0 and 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each parameter shadows the field of the same name, so Me. is what makes the assignment
        ''' reach the field; passing Nothing for any string parameter removes that element from the
        ''' sent message.
        ''' </summary>
        Public Sub New(ByVal userName As String, ByVal newSession As Boolean, ByVal floatingLicSessionID As String, ByVal storedActivationKey As String, ByVal nolic As Integer, ByVal actLic As Integer, ByVal ret As String)
            MyBase.New
            Me.userName = userName
            Me.newSession = newSession
            Me.floatingLicSessionID = floatingLicSessionID
            Me.storedActivationKey = storedActivationKey
            Me.nolic = nolic
            Me.actLic = actLic
            Me.ret = ret
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for the floating licence call, named explicitly so the serializer matches the
    ''' incoming element regardless of the VB class name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FloatingLicenseInfoResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class FloatingLicenseInfoResponseBody
        
        ''' <summary>
        ''' Boolean result at Order 0, always present in a serialized response, so False on the wire
        ''' is distinct from a missing element only through IsRequired checks, which are off here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public FloatingLicenseInfoResult As Boolean
        
        ''' <summary>
        ''' Optional returned text; when the message lacks it the field stays Nothing, so readers
        ''' must allow for a Nothing value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public ret As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets both members; mainly useful for building a response in tests, since deserialization
        ''' fills fields without calling this constructor.
        ''' </summary>
        Public Sub New(ByVal FloatingLicenseInfoResult As Boolean, ByVal ret As String)
            MyBase.New
            Me.FloatingLicenseInfoResult = FloatingLicenseInfoResult
            Me.ret = ret
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body carrying a Boolean outcome and an optional string, with the same layout as the
    ''' other Boolean-result responses here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="logInFromRevitResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class logInFromRevitResponseBody
        
        ''' <summary>
        ''' Written even when False, at Order 0 ahead of returnStr.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public logInFromRevitResult As Boolean
        
        ''' <summary>
        ''' Nothing when the incoming message has no returnStr element, because IsRequired is false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public returnStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal logInFromRevitResult As Boolean, ByVal returnStr As String)
            MyBase.New
            Me.logInFromRevitResult = logInFromRevitResult
            Me.returnStr = returnStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body whose first member is a string passed through as-is; nothing in this class
    ''' checks or changes its content.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="addFamilyInfoRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class addFamilyInfoRequestBody
        
        ''' <summary>
        ''' Omitted from the message when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public sqlStr As String
        
        ''' <summary>
        ''' Present in both this request and its response body, so callers can send a value and read
        ''' one back.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public returnStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies both arguments into the fields; Me. is needed because the parameter names match
        ''' the field names.
        ''' </summary>
        Public Sub New(ByVal sqlStr As String, ByVal returnStr As String)
            MyBase.New
            Me.sqlStr = sqlStr
            Me.returnStr = returnStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for the add-family call, with a Boolean result followed by an optional string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="addFamilyInfoResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class addFamilyInfoResponseBody
        
        ''' <summary>
        ''' Always written, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public addFamilyInfoResult As Boolean
        
        ''' <summary>
        ''' Nothing after deserialization if the element is absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public returnStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal addFamilyInfoResult As Boolean, ByVal returnStr As String)
            MyBase.New
            Me.addFamilyInfoResult = addFamilyInfoResult
            Me.returnStr = returnStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body with one Integer among optional strings; Order runs 0 to 3 as sqlStr,
    ''' searchRes, searchTimeStr, returnStr.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="addSearchInfoRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class addSearchInfoRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public sqlStr As String
        
        ''' <summary>
        ''' Integer with no EmitDefaultValue setting, so a value of 0 is still sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public searchRes As Integer
        
        ''' <summary>
        ''' Carried as a string rather than a date type, so its format is whatever the caller
        ''' builds; the serializer does no date conversion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public searchTimeStr As String
        
        ''' <summary>
        ''' Omitted when Nothing; mirrors returnStr in the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public returnStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all four members in declaration order; Nothing for any string argument drops
        ''' that element from the message.
        ''' </summary>
        Public Sub New(ByVal sqlStr As String, ByVal searchRes As Integer, ByVal searchTimeStr As String, ByVal returnStr As String)
            MyBase.New
            Me.sqlStr = sqlStr
            Me.searchRes = searchRes
            Me.searchTimeStr = searchTimeStr
            Me.returnStr = returnStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for the add-search call, with the same Boolean-plus-string layout as the
    ''' add-family response.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="addSearchInfoResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class addSearchInfoResponseBody
        
        ''' <summary>
        ''' Always written, False included.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public addSearchInfoResult As Boolean
        
        ''' <summary>
        ''' Stays Nothing if the response has no returnStr element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public returnStr As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal addSearchInfoResult As Boolean, ByVal returnStr As String)
            MyBase.New
            Me.addSearchInfoResult = addSearchInfoResult
            Me.returnStr = returnStr
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body that returns an XML fragment as well as a Boolean result and a message string.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="setGlobalSettingsResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class setGlobalSettingsResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public setGlobalSettingsResult As Boolean
        
        ''' <summary>
        ''' An XElement member is serialized as its XML subtree inside this member's element; when
        ''' Nothing, the element is left out entirely.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Order 2 places this after xmlDoc; Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given XElement reference directly; the constructor makes no copy of it here.
        ''' </summary>
        Public Sub New(ByVal setGlobalSettingsResult As Boolean, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.setGlobalSettingsResult = setGlobalSettingsResult
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for reading global settings; all members are optional except success, which is
    ''' always written.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="getGlobalSettingsRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class getGlobalSettingsRequestBody
        
        ''' <summary>
        ''' Omitted when Nothing, so a caller without a key can still send the body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public actkey As String
        
        ''' <summary>
        ''' Element name comes from the field name, revitVer with lower-case r, because no Name is
        ''' given on the member; other bodies here use RevitVer, and the two names are distinct
        ''' elements in XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public revitVer As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public userName As String
        
        ''' <summary>
        ''' Present in both this request and the response body under the same name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        ''' <summary>
        ''' Serialized as an XML subtree; omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=4, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Boolean at Order 5, written even when False, so it always closes the serialized body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public success As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each argument lands in the field of the same name through Me.; argument order matches
        ''' the Order values 0 to 5.
        ''' </summary>
        Public Sub New(ByVal actkey As String, ByVal revitVer As String, ByVal userName As String, ByVal retMsg As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal success As Boolean)
            MyBase.New
            Me.actkey = actkey
            Me.revitVer = revitVer
            Me.userName = userName
            Me.retMsg = retMsg
            Me.xmlDoc = xmlDoc
            Me.success = success
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body whose result is an object of type cl_GlobalSettings rather than a Boolean,
    ''' followed by message, XML and a success flag.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="getGlobalSettingsResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class getGlobalSettingsResponseBody
        
        ''' <summary>
        ''' Unlike the Boolean results elsewhere, this member is omitted when Nothing, so a response
        ''' without it leaves the field Nothing and callers must check before use.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public getGlobalSettingsResult As cl_GlobalSettings
        
        ''' <summary>
        ''' Optional message text; Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        ''' <summary>
        ''' Optional XML subtree at Order 2; Nothing when absent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Always written, so this flag, not the presence of the result object, is the member that
        ''' is sure to arrive with a value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public success As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the result object, message, XML and flag in the order of their Order values.
        ''' </summary>
        Public Sub New(ByVal getGlobalSettingsResult As cl_GlobalSettings, ByVal retMsg As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal success As Boolean)
            MyBase.New
            Me.getGlobalSettingsResult = getGlobalSettingsResult
            Me.retMsg = retMsg
            Me.xmlDoc = xmlDoc
            Me.success = success
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for reading favourites; it carries two XElement members, one at Order 3 and one
    ''' at Order 4.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="getFavouritesRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class getFavouritesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public actkey As String
        
        ''' <summary>
        ''' Element name RevitVer with upper-case R, taken from the field name; renaming the field
        ''' changes the element the other side must match.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public RevitVer As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public userName As String
        
        ''' <summary>
        ''' XElement sent as an XML subtree at Order 3, before xmlDoc; omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public exeLst As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Second XML member; Nothing leaves it out of the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=4, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Last element; also present in the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=5, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies all six arguments; both XElement arguments are stored as the references passed
        ''' in.
        ''' </summary>
        Public Sub New(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal exeLst As System.Xml.Linq.XElement, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.actkey = actkey
            Me.RevitVer = RevitVer
            Me.userName = userName
            Me.exeLst = exeLst
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for reading favourites: a Boolean result, an optional XML subtree and an
    ''' optional message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="getFavouritesResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class getFavouritesResponseBody
        
        ''' <summary>
        ''' Always written at Order 0, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public getFavouritesResult As Boolean
        
        ''' <summary>
        ''' Nothing if the response carries no xmlDoc element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Nothing if the response carries no retMsg element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets result, XML and message in their Order sequence.
        ''' </summary>
        Public Sub New(ByVal getFavouritesResult As Boolean, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.getFavouritesResult = getFavouritesResult
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for writing favourites; it identifies one entry through famGUID alongside key,
    ''' version and user strings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="setFavouritesRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class setFavouritesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public actkey As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public RevitVer As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public userName As String
        
        ''' <summary>
        ''' Carried as a plain string, not a Guid, so the serializer does not check its format; an
        ''' empty or malformed value is sent as given.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public famGUID As String
        
        ''' <summary>
        ''' Optional XML subtree at Order 4.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=4, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Optional message at Order 5, also found on the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=5, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all six members; Me. separates each field from the parameter that shares its
        ''' name.
        ''' </summary>
        Public Sub New(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.actkey = actkey
            Me.RevitVer = RevitVer
            Me.userName = userName
            Me.famGUID = famGUID
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body for writing favourites, with the same three members and order as the
    ''' favourites-read response.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="setFavouritesResponseBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class setFavouritesResponseBody
        
        ''' <summary>
        ''' Always written, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public setFavouritesResult As Boolean
        
        ''' <summary>
        ''' Nothing when the response has no xmlDoc element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        ''' <summary>
        ''' Nothing when the response has no retMsg element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the three values in the fields of the same names.
        ''' </summary>
        Public Sub New(ByVal setFavouritesResult As Boolean, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.setFavouritesResult = setFavouritesResult
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for deleting favourites; its members, types and Order values match
    ''' setFavouritesRequestBody one for one, but its own contract Name makes it a separate message
    ''' type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="deleteFavouritesRequestBody", [Namespace]:="https://analytics.priravia.net/WebSvr")>  _
    Public Class deleteFavouritesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=0, EmitDefaultValue:=false)>  _
        Public actkey As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=1, EmitDefaultValue:=false)>  _
        Public RevitVer As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=2, EmitDefaultValue:=false)>  _
        Public userName As String
        
        ''' <summary>
        ''' Plain string identifier, left out of the message when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=3, EmitDefaultValue:=false)>  _
        Public famGUID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=4, EmitDefaultValue:=false)>  _
        Public xmlDoc As System.Xml.Linq.XElement
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=false, Order:=5, EmitDefaultValue:=false)>  _
        Public retMsg As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same assignment sequence as the favourites-write request constructor, one argument per
        ''' field.
        ''' </summary>
        Public Sub New(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New
            Me.actkey = actkey
            Me.RevitVer = RevitVer
            Me.userName = userName
            Me.famGUID = famGUID
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class
End Namespace

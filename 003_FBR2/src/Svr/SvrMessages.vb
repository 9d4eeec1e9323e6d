' The request and response messages of the analytics service that AnalyticsSoap.vb and Reference.2.vb
' use and no other file defines, written in the pattern of SvrCalls.vb.
Namespace Svr

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class FloatingLicenseInfoRequest

    ''' <summary>
    ''' With IsWrapped:=False no wrapper element is added around the message. The object in this
    ''' field is written straight out as the FloatingLicenseInfo element in the service namespace
    ''' and makes up the whole SOAP body. Name and Namespace here are what the service matches the
    ''' body against, so changing either changes the message it receives.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="FloatingLicenseInfo", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As FloatingLicenseInfoRequestBody

    ''' <summary>
    ''' The parameterless constructor leaves Body as Nothing. The service framework can then create
    ''' the message empty and fill Body when it reads one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the given body as it is, with no null check. Passing Nothing gives a message whose
    ''' body member is unset.
    ''' </summary>
    Public Sub New(ByVal Body As FloatingLicenseInfoRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class FloatingLicenseInfoResponse

    ''' <summary>
    ''' Reply bodies use the operation name with Response appended as their element name. This name
    ''' and namespace are what an incoming reply is read against, so they must stay in step with the
    ''' service.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="FloatingLicenseInfoResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As FloatingLicenseInfoResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Lets a reply message be built around an existing body object, which is stored without
    ''' checks.
    ''' </summary>
    Public Sub New(ByVal Body As FloatingLicenseInfoResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class logInFromRevitRequest

    ''' <summary>
    ''' Order:=0 is the position of Body among this message's body members. It matters only once
    ''' more than one member is declared.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="logInFromRevit", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As logInFromRevitRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As logInFromRevitRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class logInFromRevitResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="logInFromRevitResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As logInFromRevitResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As logInFromRevitResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class addFamilyInfoRequest

    ''' <summary>
    ''' The request and response classes below all follow this shape: one unwrapped Body field,
    ''' named after the operation, in the same service namespace. Only the element name and the body
    ''' type change from one class to the next.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="addFamilyInfo", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As addFamilyInfoRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As addFamilyInfoRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class addFamilyInfoResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="addFamilyInfoResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As addFamilyInfoResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As addFamilyInfoResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class addSearchInfoRequest

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="addSearchInfo", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As addSearchInfoRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As addSearchInfoRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class addSearchInfoResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="addSearchInfoResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As addSearchInfoResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As addSearchInfoResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class setGlobalSettingsRequest

    ''' <summary>
    ''' Its body type, setGlobalSettingsRequestBody, is declared further down in this file with five
    ''' ordered fields.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="setGlobalSettings", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As setGlobalSettingsRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As setGlobalSettingsRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class setGlobalSettingsResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="setGlobalSettingsResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As setGlobalSettingsResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As setGlobalSettingsResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class getGlobalSettingsRequest

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getGlobalSettings", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As getGlobalSettingsRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As getGlobalSettingsRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class getGlobalSettingsResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getGlobalSettingsResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As getGlobalSettingsResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As getGlobalSettingsResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class getFavouritesRequest

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getFavourites", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As getFavouritesRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As getFavouritesRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class getFavouritesResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="getFavouritesResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As getFavouritesResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As getFavouritesResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class setFavouritesRequest

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="setFavourites", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As setFavouritesRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As setFavouritesRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class setFavouritesResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="setFavouritesResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As setFavouritesResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As setFavouritesResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class deleteFavouritesRequest

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="deleteFavourites", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As deleteFavouritesRequestBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As deleteFavouritesRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class deleteFavouritesResponse

    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="deleteFavouritesResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As deleteFavouritesResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As deleteFavouritesResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://analytics.priravia.net/WebSvr")> _
Partial Public Class HelloWorldResponseBody

    ''' <summary>
    ''' With EmitDefaultValue:=False, a HelloWorldResult that is Nothing is left out of the XML
    ''' rather than written as an empty or nil element. When a reply is read without that element,
    ''' the field stays Nothing.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
    Public HelloWorldResult As String

    Public Sub New()
        MyBase.New()
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://analytics.priravia.net/WebSvr")> _
Partial Public Class logInFromRevitRequestBody

    ''' <summary>
    ''' These fields have no Name argument, so each field name becomes its element name exactly as
    ''' spelled. The Order values 0, 1 and 2 fix the order in which actKey, userName and returnStr
    ''' are written. Renaming or reordering a field changes what the service receives.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
    Public actKey As String

    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
    Public userName As String

    ''' <summary>
    ''' Like the other fields, returnStr is only sent when it holds a value. Left as Nothing, it is
    ''' omitted from the request body.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
    Public returnStr As String

    Public Sub New()
        MyBase.New()
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://analytics.priravia.net/WebSvr")> _
Partial Public Class setGlobalSettingsRequestBody

    ''' <summary>
    ''' The element name here is actkey in lower case, while logInFromRevitRequestBody uses actKey.
    ''' XML names are case-sensitive, so each field must keep its own spelling to match its
    ''' operation.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
    Public actkey As String

    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
    Public RevitVer As String

    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
    Public userName As String

    ''' <summary>
    ''' An XElement member is written through its own XML serialization, as nested XML inside the
    ''' xmlDoc element rather than as an escaped text value.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
    Public xmlDoc As System.Xml.Linq.XElement

    ''' <summary>
    ''' retMsg comes last at Order 4. Data members are written in ascending Order, so a new field
    ''' needs a position that leaves the existing sequence of actkey, RevitVer, userName, xmlDoc and
    ''' retMsg as it is.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
    Public retMsg As String

    ''' <summary>
    ''' All five fields start as Nothing. Any field the caller does not set is therefore dropped
    ''' from the body by EmitDefaultValue:=False.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class

End Namespace

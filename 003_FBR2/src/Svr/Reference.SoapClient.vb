Namespace Svr

    ''' <summary>
    ''' Reply body of deleteFavourites: the fields travel in their Order values, and the two marked
    ''' EmitDefaultValue False are left out of the message when they are Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="https://analytics.priravia.net/WebSvr")>
    Public Class deleteFavouritesResponseBody

        ''' <summary>
        ''' Order 0 puts the result first, and since EmitDefaultValue is not switched off, a False
        ''' result is still sent as an element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
        Public deleteFavouritesResult As Boolean

        ''' <summary>
        ''' When a reply leaves this element out, deserialization keeps the field at Nothing, and
        ''' deleteFavourites then passes Nothing back through its xmlDoc argument.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public xmlDoc As System.Xml.Linq.XElement

        ''' <summary>
        ''' Text reply from the service; like xmlDoc it is omitted from the message when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
        Public retMsg As String

        ''' <summary>
        ''' Leaves the result False and both reference fields Nothing until the serializer or the
        ''' caller fills them.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Fills all three fields at once, matching the order in which the contract serializes
        ''' them.
        ''' </summary>
        Public Sub New(ByVal deleteFavouritesResult As Boolean, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String)
            MyBase.New()
            Me.deleteFavouritesResult = deleteFavouritesResult
            Me.xmlDoc = xmlDoc
            Me.retMsg = retMsg
        End Sub
    End Class

    ''' <summary>
    ''' WCF client for the AnalyticsSoap contract: ClientBase owns the channel, and each operation
    ''' comes as a message-typed call and a flattened call, each in blocking and Task-returning
    ''' form.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Class AnalyticsSoapClient
        Inherits System.ServiceModel.ClientBase(Of AnalyticsSoap)
        Implements AnalyticsSoap

        ''' <summary>
        ''' Uses the single endpoint configured for the AnalyticsSoap contract in the application
        ''' configuration file.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Picks a configured endpoint by name, needed when several endpoints are configured for
        ''' this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named configuration but replaces its address with the given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as above with an EndpointAddress object, which can also carry identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely in code from a binding and address, without reading
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Message-typed overload, hidden from IntelliSense by EditorBrowsable Advanced; it hands
        ''' the request unchanged to the channel and blocks until the reply arrives.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function HelloWorld(ByVal request As HelloWorldRequest) As HelloWorldResponse Implements AnalyticsSoap.HelloWorld
            Return MyBase.Channel.HelloWorld(request)
        End Function

        ''' <summary>
        ''' Wraps an empty body in a request, so callers only see the returned string.
        ''' </summary>
        Public Function HelloWorld() As String
            Dim inValue As HelloWorldRequest = New HelloWorldRequest()
            inValue.Body = New HelloWorldRequestBody()
            ' Casting Me to AnalyticsSoap selects the interface method, the message-typed overload
            ' above, rather than this parameterless one.
            Dim retVal As HelloWorldResponse = CType(Me, AnalyticsSoap).HelloWorld(inValue)
            Return retVal.Body.HelloWorldResult
        End Function

        ''' <summary>
        ''' Returns the channel's Task without awaiting it, so transport errors appear only when the
        ''' caller awaits it or reads Result.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function HelloWorldAsync(ByVal request As HelloWorldRequest) As System.Threading.Tasks.Task(Of HelloWorldResponse) Implements AnalyticsSoap.HelloWorldAsync
            Return MyBase.Channel.HelloWorldAsync(request)
        End Function

        ''' <summary>
        ''' Cannot unwrap the result because the reply arrives later; the caller reads
        ''' Body.HelloWorldResult from the completed task's response.
        ''' </summary>
        Public Function HelloWorldAsync() As System.Threading.Tasks.Task(Of HelloWorldResponse)
            Dim inValue As HelloWorldRequest = New HelloWorldRequest()
            inValue.Body = New HelloWorldRequestBody()
            Return CType(Me, AnalyticsSoap).HelloWorldAsync(inValue)
        End Function

        ''' <summary>
        ''' Raw request form used by the flattened overload below; nothing in the request is checked
        ''' before sending.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function FloatingLicenseInfo(ByVal request As FloatingLicenseInfoRequest) As FloatingLicenseInfoResponse Implements AnalyticsSoap.FloatingLicenseInfo
            Return MyBase.Channel.FloatingLicenseInfo(request)
        End Function

        ''' <summary>
        ''' Copies six inputs into the request body; ret is both input and output, so its current
        ''' value is sent and then replaced by the value in the reply.
        ''' </summary>
        Public Function FloatingLicenseInfo(ByVal userName As String, ByVal newSession As Boolean, ByVal floatingLicSessionID As String, ByVal storedActivationKey As String, ByVal nolic As Integer, ByVal actLic As Integer, ByRef ret As String) As Boolean
            Dim inValue As FloatingLicenseInfoRequest = New FloatingLicenseInfoRequest()
            inValue.Body = New FloatingLicenseInfoRequestBody()
            inValue.Body.userName = userName
            inValue.Body.newSession = newSession
            inValue.Body.floatingLicSessionID = floatingLicSessionID
            inValue.Body.storedActivationKey = storedActivationKey
            inValue.Body.nolic = nolic
            inValue.Body.actLic = actLic
            inValue.Body.ret = ret
            ' No Try here: timeouts, faults and communication errors propagate to the caller.
            Dim retVal As FloatingLicenseInfoResponse = CType(Me, AnalyticsSoap).FloatingLicenseInfo(inValue)
            ' ret is updated only after the call returns, so if the call throws the caller's ret
            ' keeps the value it had.
            ret = retVal.Body.ret
            Return retVal.Body.FloatingLicenseInfoResult
        End Function

        ''' <summary>
        ''' Task form of the license call; the response, including Body.ret, is available only once
        ''' the task completes.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function FloatingLicenseInfoAsync(ByVal request As FloatingLicenseInfoRequest) As System.Threading.Tasks.Task(Of FloatingLicenseInfoResponse) Implements AnalyticsSoap.FloatingLicenseInfoAsync
            Return MyBase.Channel.FloatingLicenseInfoAsync(request)
        End Function

        ''' <summary>
        ''' ret is ByVal here because a ByRef argument cannot be set after the method has returned;
        ''' read Body.ret from the task's result instead.
        ''' </summary>
        Public Function FloatingLicenseInfoAsync(ByVal userName As String, ByVal newSession As Boolean, ByVal floatingLicSessionID As String, ByVal storedActivationKey As String, ByVal nolic As Integer, ByVal actLic As Integer, ByVal ret As String) As System.Threading.Tasks.Task(Of FloatingLicenseInfoResponse)
            Dim inValue As FloatingLicenseInfoRequest = New FloatingLicenseInfoRequest()
            inValue.Body = New FloatingLicenseInfoRequestBody()
            inValue.Body.userName = userName
            inValue.Body.newSession = newSession
            inValue.Body.floatingLicSessionID = floatingLicSessionID
            inValue.Body.storedActivationKey = storedActivationKey
            inValue.Body.nolic = nolic
            inValue.Body.actLic = actLic
            inValue.Body.ret = ret
            Return CType(Me, AnalyticsSoap).FloatingLicenseInfoAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed login call, forwarding the request to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function logInFromRevit(ByVal request As logInFromRevitRequest) As logInFromRevitResponse Implements AnalyticsSoap.logInFromRevit
            Return MyBase.Channel.logInFromRevit(request)
        End Function

        ''' <summary>
        ''' returnStr works like ret above: sent with actKey and userName, then overwritten by the
        ''' reply's returnStr, while the Boolean return is the operation's own result.
        ''' </summary>
        Public Function logInFromRevit(ByVal actKey As String, ByVal userName As String, ByRef returnStr As String) As Boolean
            Dim inValue As logInFromRevitRequest = New logInFromRevitRequest()
            inValue.Body = New logInFromRevitRequestBody()
            inValue.Body.actKey = actKey
            inValue.Body.userName = userName
            inValue.Body.returnStr = returnStr
            Dim retVal As logInFromRevitResponse = CType(Me, AnalyticsSoap).logInFromRevit(inValue)
            returnStr = retVal.Body.returnStr
            Return retVal.Body.logInFromRevitResult
        End Function

        ''' <summary>
        ''' Task form taking the whole request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function logInFromRevitAsync(ByVal request As logInFromRevitRequest) As System.Threading.Tasks.Task(Of logInFromRevitResponse) Implements AnalyticsSoap.logInFromRevitAsync
            Return MyBase.Channel.logInFromRevitAsync(request)
        End Function

        ''' <summary>
        ''' Same fields as the blocking login overload, but returnStr is input only; the reply's
        ''' returnStr is in the awaited response body.
        ''' </summary>
        Public Function logInFromRevitAsync(ByVal actKey As String, ByVal userName As String, ByVal returnStr As String) As System.Threading.Tasks.Task(Of logInFromRevitResponse)
            Dim inValue As logInFromRevitRequest = New logInFromRevitRequest()
            inValue.Body = New logInFromRevitRequestBody()
            inValue.Body.actKey = actKey
            inValue.Body.userName = userName
            inValue.Body.returnStr = returnStr
            Return CType(Me, AnalyticsSoap).logInFromRevitAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of addFamilyInfo.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function addFamilyInfo(ByVal request As addFamilyInfoRequest) As addFamilyInfoResponse Implements AnalyticsSoap.addFamilyInfo
            Return MyBase.Channel.addFamilyInfo(request)
        End Function

        ''' <summary>
        ''' sqlStr goes into the body exactly as passed; returnStr is sent and then replaced by the
        ''' reply's value.
        ''' </summary>
        Public Function addFamilyInfo(ByVal sqlStr As String, ByRef returnStr As String) As Boolean
            Dim inValue As addFamilyInfoRequest = New addFamilyInfoRequest()
            inValue.Body = New addFamilyInfoRequestBody()
            inValue.Body.sqlStr = sqlStr
            inValue.Body.returnStr = returnStr
            Dim retVal As addFamilyInfoResponse = CType(Me, AnalyticsSoap).addFamilyInfo(inValue)
            returnStr = retVal.Body.returnStr
            Return retVal.Body.addFamilyInfoResult
        End Function

        ''' <summary>
        ''' Task form of addFamilyInfo taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function addFamilyInfoAsync(ByVal request As addFamilyInfoRequest) As System.Threading.Tasks.Task(Of addFamilyInfoResponse) Implements AnalyticsSoap.addFamilyInfoAsync
            Return MyBase.Channel.addFamilyInfoAsync(request)
        End Function

        ''' <summary>
        ''' Both strings are inputs here; the result and the reply's returnStr are in the response
        ''' body once the task finishes.
        ''' </summary>
        Public Function addFamilyInfoAsync(ByVal sqlStr As String, ByVal returnStr As String) As System.Threading.Tasks.Task(Of addFamilyInfoResponse)
            Dim inValue As addFamilyInfoRequest = New addFamilyInfoRequest()
            inValue.Body = New addFamilyInfoRequestBody()
            inValue.Body.sqlStr = sqlStr
            inValue.Body.returnStr = returnStr
            Return CType(Me, AnalyticsSoap).addFamilyInfoAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of addSearchInfo.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function addSearchInfo(ByVal request As addSearchInfoRequest) As addSearchInfoResponse Implements AnalyticsSoap.addSearchInfo
            Return MyBase.Channel.addSearchInfo(request)
        End Function

        ''' <summary>
        ''' Sends searchRes as an integer and searchTimeStr as a string, so any formatting of the
        ''' time is done by the caller before this call.
        ''' </summary>
        Public Function addSearchInfo(ByVal sqlStr As String, ByVal searchRes As Integer, ByVal searchTimeStr As String, ByRef returnStr As String) As Boolean
            Dim inValue As addSearchInfoRequest = New addSearchInfoRequest()
            inValue.Body = New addSearchInfoRequestBody()
            inValue.Body.sqlStr = sqlStr
            inValue.Body.searchRes = searchRes
            inValue.Body.searchTimeStr = searchTimeStr
            inValue.Body.returnStr = returnStr
            Dim retVal As addSearchInfoResponse = CType(Me, AnalyticsSoap).addSearchInfo(inValue)
            ' Only returnStr flows back to the caller; the other three arguments are one-way.
            returnStr = retVal.Body.returnStr
            Return retVal.Body.addSearchInfoResult
        End Function

        ''' <summary>
        ''' Task form of addSearchInfo taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function addSearchInfoAsync(ByVal request As addSearchInfoRequest) As System.Threading.Tasks.Task(Of addSearchInfoResponse) Implements AnalyticsSoap.addSearchInfoAsync
            Return MyBase.Channel.addSearchInfoAsync(request)
        End Function

        ''' <summary>
        ''' Task form with all four values as inputs; the reply's returnStr is read from the
        ''' response body.
        ''' </summary>
        Public Function addSearchInfoAsync(ByVal sqlStr As String, ByVal searchRes As Integer, ByVal searchTimeStr As String, ByVal returnStr As String) As System.Threading.Tasks.Task(Of addSearchInfoResponse)
            Dim inValue As addSearchInfoRequest = New addSearchInfoRequest()
            inValue.Body = New addSearchInfoRequestBody()
            inValue.Body.sqlStr = sqlStr
            inValue.Body.searchRes = searchRes
            inValue.Body.searchTimeStr = searchTimeStr
            inValue.Body.returnStr = returnStr
            Return CType(Me, AnalyticsSoap).addSearchInfoAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of setGlobalSettings.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function setGlobalSettings(ByVal request As setGlobalSettingsRequest) As setGlobalSettingsResponse Implements AnalyticsSoap.setGlobalSettings
            Return MyBase.Channel.setGlobalSettings(request)
        End Function

        ''' <summary>
        ''' xmlDoc and retMsg are both ByRef: each is sent in the request and afterwards replaced by
        ''' the reply's value.
        ''' </summary>
        Public Function setGlobalSettings(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByRef xmlDoc As System.Xml.Linq.XElement, ByRef retMsg As String) As Boolean
            Dim inValue As setGlobalSettingsRequest = New setGlobalSettingsRequest()
            inValue.Body = New setGlobalSettingsRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Dim retVal As setGlobalSettingsResponse = CType(Me, AnalyticsSoap).setGlobalSettings(inValue)
            ' The XElement from the reply replaces the caller's reference; the element passed in
            ' was only serialized into the request, not edited in place.
            xmlDoc = retVal.Body.xmlDoc
            retMsg = retVal.Body.retMsg
            Return retVal.Body.setGlobalSettingsResult
        End Function

        ''' <summary>
        ''' Task form of setGlobalSettings taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function setGlobalSettingsAsync(ByVal request As setGlobalSettingsRequest) As System.Threading.Tasks.Task(Of setGlobalSettingsResponse) Implements AnalyticsSoap.setGlobalSettingsAsync
            Return MyBase.Channel.setGlobalSettingsAsync(request)
        End Function

        ''' <summary>
        ''' Task form; xmlDoc and retMsg are inputs only, and the service's versions are read from
        ''' the response body.
        ''' </summary>
        Public Function setGlobalSettingsAsync(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String) As System.Threading.Tasks.Task(Of setGlobalSettingsResponse)
            Dim inValue As setGlobalSettingsRequest = New setGlobalSettingsRequest()
            inValue.Body = New setGlobalSettingsRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Return CType(Me, AnalyticsSoap).setGlobalSettingsAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of getGlobalSettings.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getGlobalSettings(ByVal request As getGlobalSettingsRequest) As getGlobalSettingsResponse Implements AnalyticsSoap.getGlobalSettings
            Return MyBase.Channel.getGlobalSettings(request)
        End Function

        ''' <summary>
        ''' Unlike the other flattened calls this returns a cl_GlobalSettings object, and the
        ''' success flag travels as a ByRef argument alongside retMsg and xmlDoc.
        ''' </summary>
        Public Function getGlobalSettings(ByVal actkey As String, ByVal revitVer As String, ByVal userName As String, ByRef retMsg As String, ByRef xmlDoc As System.Xml.Linq.XElement, ByRef success As Boolean) As cl_GlobalSettings
            Dim inValue As getGlobalSettingsRequest = New getGlobalSettingsRequest()
            inValue.Body = New getGlobalSettingsRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.revitVer = revitVer
            inValue.Body.userName = userName
            inValue.Body.retMsg = retMsg
            inValue.Body.xmlDoc = xmlDoc
            ' success is sent with its current value too, then overwritten from the reply.
            inValue.Body.success = success
            Dim retVal As getGlobalSettingsResponse = CType(Me, AnalyticsSoap).getGlobalSettings(inValue)
            ' All three ByRef values are copied back before the settings object is returned, so
            ' they are set even when that object is Nothing.
            retMsg = retVal.Body.retMsg
            xmlDoc = retVal.Body.xmlDoc
            success = retVal.Body.success
            Return retVal.Body.getGlobalSettingsResult
        End Function

        ''' <summary>
        ''' Task form of getGlobalSettings taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getGlobalSettingsAsync(ByVal request As getGlobalSettingsRequest) As System.Threading.Tasks.Task(Of getGlobalSettingsResponse) Implements AnalyticsSoap.getGlobalSettingsAsync
            Return MyBase.Channel.getGlobalSettingsAsync(request)
        End Function

        ''' <summary>
        ''' Task form; retMsg, xmlDoc and success are inputs only, and the settings object and flags
        ''' come from the completed response body.
        ''' </summary>
        Public Function getGlobalSettingsAsync(ByVal actkey As String, ByVal revitVer As String, ByVal userName As String, ByVal retMsg As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal success As Boolean) As System.Threading.Tasks.Task(Of getGlobalSettingsResponse)
            Dim inValue As getGlobalSettingsRequest = New getGlobalSettingsRequest()
            inValue.Body = New getGlobalSettingsRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.revitVer = revitVer
            inValue.Body.userName = userName
            inValue.Body.retMsg = retMsg
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.success = success
            Return CType(Me, AnalyticsSoap).getGlobalSettingsAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of getFavourites.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getFavourites(ByVal request As getFavouritesRequest) As getFavouritesResponse Implements AnalyticsSoap.getFavourites
            Return MyBase.Channel.getFavourites(request)
        End Function

        ''' <summary>
        ''' exeLst is an input-only XElement; xmlDoc and retMsg go out with the request and are
        ''' replaced by the reply's values.
        ''' </summary>
        Public Function getFavourites(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal exeLst As System.Xml.Linq.XElement, ByRef xmlDoc As System.Xml.Linq.XElement, ByRef retMsg As String) As Boolean
            Dim inValue As getFavouritesRequest = New getFavouritesRequest()
            inValue.Body = New getFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.exeLst = exeLst
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Dim retVal As getFavouritesResponse = CType(Me, AnalyticsSoap).getFavourites(inValue)
            xmlDoc = retVal.Body.xmlDoc
            retMsg = retVal.Body.retMsg
            Return retVal.Body.getFavouritesResult
        End Function

        ''' <summary>
        ''' Task form of getFavourites taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getFavouritesAsync(ByVal request As getFavouritesRequest) As System.Threading.Tasks.Task(Of getFavouritesResponse) Implements AnalyticsSoap.getFavouritesAsync
            Return MyBase.Channel.getFavouritesAsync(request)
        End Function

        ''' <summary>
        ''' Task form; read xmlDoc, retMsg and getFavouritesResult from the completed response body.
        ''' </summary>
        Public Function getFavouritesAsync(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal exeLst As System.Xml.Linq.XElement, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String) As System.Threading.Tasks.Task(Of getFavouritesResponse)
            Dim inValue As getFavouritesRequest = New getFavouritesRequest()
            inValue.Body = New getFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.exeLst = exeLst
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Return CType(Me, AnalyticsSoap).getFavouritesAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of setFavourites.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function setFavourites(ByVal request As setFavouritesRequest) As setFavouritesResponse Implements AnalyticsSoap.setFavourites
            Return MyBase.Channel.setFavourites(request)
        End Function

        ''' <summary>
        ''' famGUID is sent as a plain string with no format check in this client; the reply's
        ''' xmlDoc and retMsg replace the caller's values.
        ''' </summary>
        Public Function setFavourites(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByRef xmlDoc As System.Xml.Linq.XElement, ByRef retMsg As String) As Boolean
            Dim inValue As setFavouritesRequest = New setFavouritesRequest()
            inValue.Body = New setFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.famGUID = famGUID
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Dim retVal As setFavouritesResponse = CType(Me, AnalyticsSoap).setFavourites(inValue)
            xmlDoc = retVal.Body.xmlDoc
            retMsg = retVal.Body.retMsg
            Return retVal.Body.setFavouritesResult
        End Function

        ''' <summary>
        ''' Task form of setFavourites taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function setFavouritesAsync(ByVal request As setFavouritesRequest) As System.Threading.Tasks.Task(Of setFavouritesResponse) Implements AnalyticsSoap.setFavouritesAsync
            Return MyBase.Channel.setFavouritesAsync(request)
        End Function

        ''' <summary>
        ''' Task form; the caller's xmlDoc and retMsg are not changed, and the reply's values are in
        ''' the response body.
        ''' </summary>
        Public Function setFavouritesAsync(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String) As System.Threading.Tasks.Task(Of setFavouritesResponse)
            Dim inValue As setFavouritesRequest = New setFavouritesRequest()
            inValue.Body = New setFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.famGUID = famGUID
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Return CType(Me, AnalyticsSoap).setFavouritesAsync(inValue)
        End Function

        ''' <summary>
        ''' Message-typed form of deleteFavourites; its reply body is the
        ''' deleteFavouritesResponseBody class above.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function deleteFavourites(ByVal request As deleteFavouritesRequest) As deleteFavouritesResponse Implements AnalyticsSoap.deleteFavourites
            Return MyBase.Channel.deleteFavourites(request)
        End Function

        ''' <summary>
        ''' Unpacks deleteFavouritesResponseBody: if the reply leaves out xmlDoc or retMsg, those
        ''' fields deserialize as Nothing and the caller's arguments become Nothing.
        ''' </summary>
        Public Function deleteFavourites(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByRef xmlDoc As System.Xml.Linq.XElement, ByRef retMsg As String) As Boolean
            Dim inValue As deleteFavouritesRequest = New deleteFavouritesRequest()
            inValue.Body = New deleteFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.famGUID = famGUID
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Dim retVal As deleteFavouritesResponse = CType(Me, AnalyticsSoap).deleteFavourites(inValue)
            xmlDoc = retVal.Body.xmlDoc
            retMsg = retVal.Body.retMsg
            ' deleteFavouritesResult is always serialized, so a False reply arrives as an explicit
            ' value rather than a missing element.
            Return retVal.Body.deleteFavouritesResult
        End Function

        ''' <summary>
        ''' Task form of deleteFavourites taking the request message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function deleteFavouritesAsync(ByVal request As deleteFavouritesRequest) As System.Threading.Tasks.Task(Of deleteFavouritesResponse) Implements AnalyticsSoap.deleteFavouritesAsync
            Return MyBase.Channel.deleteFavouritesAsync(request)
        End Function

        ''' <summary>
        ''' Task form; the caller's xmlDoc and retMsg stay as they were, and the reply's values are
        ''' read from the response body.
        ''' </summary>
        Public Function deleteFavouritesAsync(ByVal actkey As String, ByVal RevitVer As String, ByVal userName As String, ByVal famGUID As String, ByVal xmlDoc As System.Xml.Linq.XElement, ByVal retMsg As String) As System.Threading.Tasks.Task(Of deleteFavouritesResponse)
            Dim inValue As deleteFavouritesRequest = New deleteFavouritesRequest()
            inValue.Body = New deleteFavouritesRequestBody()
            inValue.Body.actkey = actkey
            inValue.Body.RevitVer = RevitVer
            inValue.Body.userName = userName
            inValue.Body.famGUID = famGUID
            inValue.Body.xmlDoc = xmlDoc
            inValue.Body.retMsg = retMsg
            Return CType(Me, AnalyticsSoap).deleteFavouritesAsync(inValue)
        End Function
    End Class
End Namespace

' Declares the client-side WCF contract for a SOAP analytics web service: a greeting, floating
' license info, a login call, logging of family and search info, global settings get and set, and
' favourites get, set and delete. Each operation is declared twice, once blocking and once
' returning a Task, and both carry the same Action, so WCF treats the pair as one wire operation
' that the proxy can call either way. Each call sends a request wrapper type and gets back a
' matching response wrapper. The contract itself imposes no call order or shared state; each call
' is an independent request-reply exchange.
Namespace Svr

    ''' <summary>
    ''' The Namespace value becomes the XML namespace of the messages and prefixes every Action
    ''' below. ConfigurationName lets the endpoint config refer to the contract as Svr.AnalyticsSoap
    ''' regardless of the interface's full name, so the config's contract attribute must keep that
    ''' exact string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute([Namespace]:="https://analytics.vendor.example/WebSvr", ConfigurationName:="Svr.AnalyticsSoap")>
    Public Interface AnalyticsSoap

        ''' <summary>
        ''' ReplyAction "*" makes the proxy accept a reply whatever its action header. The blocking
        ''' form holds the calling thread until a reply, fault or timeout.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/HelloWorld", ReplyAction:="*")>
        Function HelloWorld(ByVal request As FBR2.Svr.HelloWorldRequest) As FBR2.Svr.HelloWorldResponse

        ''' <summary>
        ''' The Action string must stay identical to the blocking twin above; if the two differ, WCF
        ''' sees two distinct operations and the service has no handler for one of them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/HelloWorld", ReplyAction:="*")>
        Function HelloWorldAsync(ByVal request As FBR2.Svr.HelloWorldRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.HelloWorldResponse)

        ''' <summary>
        ''' The blocking and Task forms share one Action, as with every pair in this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/FloatingLicenseInfo", ReplyAction:="*")>
        Function FloatingLicenseInfo(ByVal request As FBR2.Svr.FloatingLicenseInfoRequest) As FBR2.Svr.FloatingLicenseInfoResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/FloatingLicenseInfo", ReplyAction:="*")>
        Function FloatingLicenseInfoAsync(ByVal request As FBR2.Svr.FloatingLicenseInfoRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.FloatingLicenseInfoResponse)

        ''' <summary>
        ''' Only the request and response wrapper types define what is sent and returned; the
        ''' contract adds no session, so a login result is not tied to later calls unless those
        ''' calls carry it themselves.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/logInFromRevit", ReplyAction:="*")>
        Function logInFromRevit(ByVal request As FBR2.Svr.logInFromRevitRequest) As FBR2.Svr.logInFromRevitResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/logInFromRevit", ReplyAction:="*")>
        Function logInFromRevitAsync(ByVal request As FBR2.Svr.logInFromRevitRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.logInFromRevitResponse)

        ''' <summary>
        ''' A reply still comes back even though this records info, because every operation here is
        ''' request-reply with a response type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/addFamilyInfo", ReplyAction:="*")>
        Function addFamilyInfo(ByVal request As FBR2.Svr.addFamilyInfoRequest) As FBR2.Svr.addFamilyInfoResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/addFamilyInfo", ReplyAction:="*")>
        Function addFamilyInfoAsync(ByVal request As FBR2.Svr.addFamilyInfoRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.addFamilyInfoResponse)

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/addSearchInfo", ReplyAction:="*")>
        Function addSearchInfo(ByVal request As FBR2.Svr.addSearchInfoRequest) As FBR2.Svr.addSearchInfoResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/addSearchInfo", ReplyAction:="*")>
        Function addSearchInfoAsync(ByVal request As FBR2.Svr.addSearchInfoRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.addSearchInfoResponse)

        ''' <summary>
        ''' Setting and reading global settings are separate operations; the contract does not tie a
        ''' later getGlobalSettings to an earlier setGlobalSettings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/setGlobalSettings", ReplyAction:="*")>
        Function setGlobalSettings(ByVal request As FBR2.Svr.setGlobalSettingsRequest) As FBR2.Svr.setGlobalSettingsResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/setGlobalSettings", ReplyAction:="*")>
        Function setGlobalSettingsAsync(ByVal request As FBR2.Svr.setGlobalSettingsRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.setGlobalSettingsResponse)

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/getGlobalSettings", ReplyAction:="*")>
        Function getGlobalSettings(ByVal request As FBR2.Svr.getGlobalSettingsRequest) As FBR2.Svr.getGlobalSettingsResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/getGlobalSettings", ReplyAction:="*")>
        Function getGlobalSettingsAsync(ByVal request As FBR2.Svr.getGlobalSettingsRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.getGlobalSettingsResponse)

        ''' <summary>
        ''' Favourites have separate get, set and delete calls; the contract has no batched update,
        ''' so a change made through several calls is not atomic.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/getFavourites", ReplyAction:="*")>
        Function getFavourites(ByVal request As FBR2.Svr.getFavouritesRequest) As FBR2.Svr.getFavouritesResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/getFavourites", ReplyAction:="*")>
        Function getFavouritesAsync(ByVal request As FBR2.Svr.getFavouritesRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.getFavouritesResponse)

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/setFavourites", ReplyAction:="*")>
        Function setFavourites(ByVal request As FBR2.Svr.setFavouritesRequest) As FBR2.Svr.setFavouritesResponse

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/setFavourites", ReplyAction:="*")>
        Function setFavouritesAsync(ByVal request As FBR2.Svr.setFavouritesRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.setFavouritesResponse)

        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/deleteFavourites", ReplyAction:="*")>
        Function deleteFavourites(ByVal request As FBR2.Svr.deleteFavouritesRequest) As FBR2.Svr.deleteFavouritesResponse

        ''' <summary>
        ''' Awaiting the Task surfaces faults and timeouts as exceptions when it completes, not when
        ''' the call is issued.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://analytics.vendor.example/WebSvr/deleteFavourites", ReplyAction:="*")>
        Function deleteFavouritesAsync(ByVal request As FBR2.Svr.deleteFavouritesRequest) As System.Threading.Tasks.Task(Of FBR2.Svr.deleteFavouritesResponse)
    End Interface
End Namespace

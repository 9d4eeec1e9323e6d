' Defines the data a web service exchanges: a settings object with three string values, and
' request and response message types for a hello call. cl_GlobalSettings is serialized as a data
' contract, and each property setter raises PropertyChanged only when the assigned string is a
' different instance, so bound views refresh on change. The message classes are unwrapped message
' contracts, so their single Body field is written as the element directly inside the message
' body, under the name and namespace its attribute gives.
Namespace Svr

<Global.System.SerializableAttribute(), _
 Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 Global.System.Runtime.Serialization.DataContractAttribute(Name:="cl_GlobalSettings", [Namespace]:="https://analytics.priravia.net/WebSvr")> _
Partial Public Class cl_GlobalSettings
    Inherits Object
    Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Holds incoming XML elements that match no data member, so deserializing and then
    ''' reserializing keeps them; NonSerialized keeps this field out of binary serialization.
    ''' </summary>
    <Global.System.NonSerializedAttribute()> _
    Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject

    ''' <summary>
    ''' OptionalField lets binary deserialization of a stream that lacks this field succeed, leaving
    ''' the field Nothing.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
    Private ByPassDBCopyField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
    Private ByPassFileCheckField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()> _
    Private ShowAnalyticsButtonField As String

    Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(ByVal value As Global.System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property

    ''' <summary>
    ''' With EmitDefaultValue False, a Nothing value writes no element at all, so the receiver sees
    ''' the member as absent rather than empty.
    ''' </summary>
    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
    Public Property ByPassDBCopy() As String
        Get
            Return Me.ByPassDBCopyField
        End Get
        Set(ByVal value As String)
            ' ReferenceEquals compares instances, not text: a different string with the same
            ' characters still counts as a change and raises the event, while assigning the same
            ' instance raises nothing.
            If Not Object.ReferenceEquals(Me.ByPassDBCopyField, value) Then
                Me.ByPassDBCopyField = value
                Me.RaisePropertyChanged("ByPassDBCopy")
            End If
        End Set
    End Property

    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
    Public Property ByPassFileCheck() As String
        Get
            Return Me.ByPassFileCheckField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.ByPassFileCheckField, value) Then
                Me.ByPassFileCheckField = value
                Me.RaisePropertyChanged("ByPassFileCheck")
            End If
        End Set
    End Property

    <Global.System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
    Public Property ShowAnalyticsButton() As String
        Get
            Return Me.ShowAnalyticsButtonField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.ShowAnalyticsButtonField, value) Then
                Me.ShowAnalyticsButtonField = value
                Me.RaisePropertyChanged("ShowAnalyticsButton")
            End If
        End Set
    End Property

    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so setters can call this whether or not
    ''' anything listens.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub

End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class HelloWorldRequest

    ''' <summary>
    ''' Order 0 puts this member first in the body, and the Name makes the element HelloWorld in the
    ''' service namespace.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="HelloWorld", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As HelloWorldRequestBody

    ''' <summary>
    ''' Leaves Body as Nothing; it must be assigned before the request carries any body content.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Wraps an existing body so a request can be built in one call.
    ''' </summary>
    Public Sub New(ByVal Body As HelloWorldRequestBody)
        MyBase.New()
        Me.Body = Body
    End Sub
End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.Runtime.Serialization.DataContractAttribute()> _
Partial Public Class HelloWorldRequestBody

End Class

<Global.System.Diagnostics.DebuggerStepThroughAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced), _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
Partial Public Class HelloWorldResponse

    ''' <summary>
    ''' The response body is read from and written to an element named HelloWorldResponse in the
    ''' same namespace as the request.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Name:="HelloWorldResponse", [Namespace]:="https://analytics.priravia.net/WebSvr", Order:=0)> _
    Public Body As HelloWorldResponseBody

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Body As HelloWorldResponseBody)
        MyBase.New()
        Me.Body = Body
    End Sub

End Class
End Namespace

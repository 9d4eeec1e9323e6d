' Stand-in for the Autodesk Revit API (RevitAPI.dll, RevitAPIUI.dll), which only the Revit program ships.
' Plain: it carries the types and members the add-ins call, so their code runs inside stubs/RevitHost.
Namespace Autodesk.Revit.Attributes

    Public Enum TransactionMode
        Automatic
        Manual
        [ReadOnly]
    End Enum

    Public Enum RegenerationOption
        Automatic
        Manual
    End Enum

    Public Enum JournalingMode
        UsingCommandData
        NoCommandData
    End Enum

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TransactionAttribute
        Inherits Attribute
        Public Sub New(mode As TransactionMode)
            Me.Mode = mode
        End Sub
        Public ReadOnly Property Mode As TransactionMode
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class RegenerationAttribute
        Inherits Attribute
        Public Sub New([option] As RegenerationOption)
            Me.Option = [option]
        End Sub
        Public ReadOnly Property [Option] As RegenerationOption
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class JournalingAttribute
        Inherits Attribute
        Public Sub New(mode As JournalingMode)
            Me.Mode = mode
        End Sub
        Public ReadOnly Property Mode As JournalingMode
    End Class

End Namespace

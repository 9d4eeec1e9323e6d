Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Reflection
Imports System.IO
''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so the loaded command
''' must start its own.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
Public Class ExtCmd_Settings
    Implements IExternalCommand

    Public Declare Auto Function IsWindowVisible Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Try
            Dim strAsm As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim strDir As String = Path.GetDirectoryName(strAsm)

            Dim asm As Assembly

            Dim AsmBytes() As Byte = IO.File.ReadAllBytes(strDir & "\AlraLix.dll")
            ' Loaded from its file, so that AlraLix finds its own folder (Location) beside the add-in.
            asm = Assembly.LoadFrom(strDir & "\AlraLix.dll")

            Dim t As Type

            ' Passing True makes GetType throw when the type is absent, so a renamed class ends in
            ' the Catch below rather than a null reference.
            t = asm.GetType("AlraLix.extCmd", True)

            ' CreateInstance needs a public parameterless constructor on the loaded type.
            Dim obj As Object = Activator.CreateInstance(t)

            ' Arguments follow Execute's declared order; message sits at index 1, which the
            ' modifier below relies on.
            Dim [paramArray] As Object() = New Object() {commandData, message, elements}
            ' The modifier marks the second argument as ByRef, so a value the loaded Execute
            ' assigns to message is written back into paramArray(1).
            Dim parameterModifiers As ParameterModifier() = {New ParameterModifier(3)}
            parameterModifiers(0)(1) = True
            Dim returned As Result = t.InvokeMember("Execute", BindingFlags.Default Or BindingFlags.InvokeMethod, Nothing, obj, [paramArray], parameterModifiers, Nothing, Nothing)
            ' Copying paramArray(1) out hands that text to Revit through this command's own
            ' message parameter.
            message = CStr([paramArray](1))

            Return returned

        Catch ex As Exception
            ' Any failure, from a missing file to an exception thrown inside the invoked command,
            ' shows the stack trace and reports Failed to Revit.
            MsgBox(ex.StackTrace.ToString)
            Return Result.Failed
        End Try
    End Function

End Class

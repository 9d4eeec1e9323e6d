' Stand-in for the Revit program (RevitHost.exe). Like Revit it reads the .addin manifests in its own folder,
' loads each add-in, calls OnStartup of each Application (a failure is printed and it goes on), raises
' ApplicationInitialized, then runs the command named on its command line as Revit runs a registered
' command, with a stand-in document open, and prints the command's Result.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Module Host

    ''' <summary>The running program's application and the document open in it.</summary>
    Public ReadOnly App As New Autodesk.Revit.ApplicationServices.Application()
    Public ReadOnly UiApp As New UIApplication(App) With {.ActiveUIDocument = New UIDocument(New Document() With {.Application = App})}
    Public ReadOnly ControlledApp As New UIControlledApplication(New Autodesk.Revit.ApplicationServices.ControlledApplication(App))

    <STAThread>
    Public Function Main(args As String()) As Integer
        UIApplication.Running = UiApp
        Dim folder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim manifests = ReadManifests(folder)
        For Each m In manifests.Where(Function(a) a.Type = "Application")
            StartApplication(m)
        Next
        ControlledApp.ControlledApplication.RaiseApplicationInitialized()
        If args.Length = 0 Then
            Console.WriteLine("Usage: RevitHost.exe <command class>")
            Return 0
        End If
        Dim cmd = manifests.FirstOrDefault(Function(a) a.Type = "Command" AndAlso a.FullClassName = args(0))
        If cmd Is Nothing Then
            Console.WriteLine("No .addin manifest registers the command " & args(0))
            Return 2
        End If
        Dim result = RunCommand(DirectCast(Activator.CreateInstance(cmd.Assembly.GetType(cmd.FullClassName, True)), IExternalCommand))
        Console.WriteLine(cmd.FullClassName & ": " & result.ToString())
        Return If(result = Result.Succeeded, 0, 1)
    End Function

    ''' <summary>One AddIn entry of a manifest, with its assembly loaded.</summary>
    Public Class AddInEntry
        Public Type As String
        Public FullClassName As String
        Public Assembly As Assembly
    End Class

    Public Function ReadManifests(folder As String) As List(Of AddInEntry)
        Dim entries As New List(Of AddInEntry)
        For Each file In Directory.GetFiles(folder, "*.addin")
            For Each el In XDocument.Load(file).Root.Elements("AddIn")
                Dim asmPath = Path.Combine(folder, el.Element("Assembly").Value.Trim())
                Try
                    entries.Add(New AddInEntry With {.Type = el.Attribute("Type").Value,
                        .FullClassName = el.Element("FullClassName").Value.Trim(), .Assembly = Assembly.LoadFrom(asmPath)})
                Catch ex As Exception
                    Console.WriteLine("Could not load " & asmPath & ": " & ex.Message)
                End Try
            Next
        Next
        Return entries
    End Function

    Private Sub StartApplication(m As AddInEntry)
        Try
            Dim app = DirectCast(Activator.CreateInstance(m.Assembly.GetType(m.FullClassName, True)), IExternalApplication)
            Console.WriteLine(m.FullClassName & ".OnStartup: " & app.OnStartup(ControlledApp).ToString())
        Catch ex As Exception
            Dim inner = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
            Console.WriteLine(m.FullClassName & " could not start: " & inner.GetType().Name & ": " & inner.Message)
        End Try
    End Sub

    ''' <summary>Runs a command as Revit does: with the command data of the running application.</summary>
    Public Function RunCommand(cmd As IExternalCommand) As Result
        Dim message As String = ""
        Return cmd.Execute(New ExternalCommandData With {.Application = UiApp}, message, New ElementSet())
    End Function

End Module

' Stand-in for Autodesk.Revit.DB.BasicFileInfo (see Attributes.vb): what a Revit file tells of itself without
' being opened, read as text from the compound file's "BasicFileInfo" stream.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Autodesk.Revit.DB

    Public Class BasicFileInfo
        ''' <summary>The program and year the file was last saved in, e.g. "Autodesk Revit 2017"; empty when the
        ''' file names none (as ExtractPartAtomFromFamilyFile, a file that is no compound file is taken as one
        ''' that says nothing of itself).</summary>
        Public ReadOnly Property SavedInVersion As String = ""

        Public Shared Function Extract(file As String) As BasicFileInfo
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("The file does not exist.", file)
            Dim held = ApplicationServices.Application.StreamText(file, "BasicFileInfo", Text.Encoding.Unicode)
            Dim info As New BasicFileInfo()
            If held IsNot Nothing Then info._SavedInVersion = Regex.Match(held, "Autodesk Revit \d{4}").Value
            Return info
        End Function
    End Class

End Namespace

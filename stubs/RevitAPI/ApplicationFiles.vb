' Stand-in for Autodesk.Revit.ApplicationServices.Application (see Attributes.vb): opening files and
' reading a family file's part atom.
Imports System.IO
Imports System.Xml.Linq

Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>The application last started (the running program's).</summary>
        Public Shared Property Running As Application

        Public Sub New()
            Running = Me
        End Sub

        ''' <summary>Opens a project or family file as a document of this application (a project with the elements its file names, see ProjectFiles.vb).</summary>
        Public Function OpenDocumentFile(fileName As String) As DB.Document
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("The file does not exist.", fileName)
            Dim doc As New DB.Document With {.PathName = fileName, .Title = Path.GetFileNameWithoutExtension(fileName),
                .IsFamilyDocument = fileName.EndsWith(".rfa", StringComparison.OrdinalIgnoreCase), .Application = Me}
            Documents.Add(doc)
            If Not doc.IsFamilyDocument Then doc.ReadElements()
            Return doc
        End Function

        ''' <summary>Writes the Atom XML describing a family file: the part atom the file holds (its "PartAtom"
        ''' stream, with category, types and parameters), else its title (the family name), file and date.</summary>
        Public Sub ExtractPartAtomFromFamilyFile(familyFilePath As String, xmlFilePath As String)
            If Not File.Exists(familyFilePath) Then Throw New FileNotFoundException("The family file does not exist.", familyFilePath)
            Dim held = StreamText(familyFilePath, "PartAtom", Text.Encoding.UTF8)
            If held IsNot Nothing Then
                If Path.GetDirectoryName(xmlFilePath) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(xmlFilePath))
                XDocument.Parse(held).Save(xmlFilePath)
                Return
            End If
            Dim atom As XNamespace = "http://www.w3.org/2005/Atom"
            Dim doc As New XDocument(New XElement(atom + "entry",
                New XElement(atom + "title", Path.GetFileNameWithoutExtension(familyFilePath)),
                New XElement(atom + "id", Path.GetFileName(familyFilePath)),
                New XElement(atom + "updated", File.GetLastWriteTimeUtc(familyFilePath).ToString("yyyy-MM-ddTHH:mm:ssZ"))))
            Dim dir = Path.GetDirectoryName(xmlFilePath)
            If dir <> "" Then Directory.CreateDirectory(dir)
            doc.Save(xmlFilePath)
        End Sub

        ''' <summary>The text of the file's stream of that name, or Nothing when it is no compound file or has none.</summary>
        Friend Shared Function StreamText(file As String, stream As String, encoding As Text.Encoding) As String
            Try
                Using root = OpenMcdf.RootStorage.OpenRead(file), s = root.OpenStream(stream), r As New StreamReader(s, encoding)
                    Return r.ReadToEnd()
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

End Namespace

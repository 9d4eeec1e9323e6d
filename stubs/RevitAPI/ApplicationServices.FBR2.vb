' Stand-in for the open documents and family part atoms of Autodesk.Revit.ApplicationServices (see
' Attributes.vb).
Namespace Autodesk.Revit.ApplicationServices

    Partial Public Class Application
        ''' <summary>The documents open in the application.</summary>
        Public ReadOnly Property Documents As New DB.DocumentSet

        ''' <summary>Opens a document file: a stand-in document named after the file, added to the open documents.</summary>
        Public Function OpenDocumentFile(fileName As String) As DB.Document
            If Not IO.File.Exists(fileName) Then Throw New Autodesk.Revit.Exceptions.FileNotFoundException("The file does not exist: " & fileName)
            Dim doc As New DB.Document With {.Application = Me, .PathName = fileName, .Title = IO.Path.GetFileNameWithoutExtension(fileName),
                .IsFamilyDocument = IO.Path.GetExtension(fileName).ToLower() = ".rfa"}
            Documents.Add(doc)
            Return doc
        End Function

        ''' <summary>Writes the family's part atom: an Atom XML entry naming the family after its file.</summary>
        Public Sub ExtractPartAtomFromFamilyFile(familyFilePath As String, xmlFilePath As String)
            If Not IO.File.Exists(familyFilePath) Then Throw New ArgumentException("The family file does not exist: " & familyFilePath)
            Dim atom As XNamespace = "http://www.w3.org/2005/Atom"
            Dim name = IO.Path.GetFileNameWithoutExtension(familyFilePath)
            Dim entry As New XElement(atom + "entry",
                New XElement(atom + "title", name),
                New XElement(atom + "id", name),
                New XElement(atom + "updated", IO.File.GetLastWriteTimeUtc(familyFilePath).ToString("yyyy-MM-ddTHH:mm:ssZ")))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(xmlFilePath))
            entry.Save(xmlFilePath)
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.DB

    Partial Public Class DocumentSet
        Inherits List(Of Document)
    End Class

    Partial Public Class Document
        Public Property Application As ApplicationServices.Application
        ''' <summary>Closes the document: it leaves the application's open documents.</summary>
        Public Function Close(saveModified As Boolean) As Boolean
            If Application IsNot Nothing Then Application.Documents.Remove(Me)
            Return True
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.Exceptions
    Partial Public Class FileNotFoundException
        Inherits System.IO.FileNotFoundException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

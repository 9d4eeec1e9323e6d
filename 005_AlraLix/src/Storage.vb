Imports System.Drawing
Imports System.IO
Imports OpenMcdf

Namespace Global

    ''' <summary>
    ''' A family or project file opened as the OLE compound file it is, to read the preview picture
    ''' stored inside it. Used by the library manager and by the add-in's palette.
    ''' </summary>
    Public Class Storage
        Public Sub New(fileName As String)
            Me.FileName = fileName
            ThumbnailImage = New StorageThumbnail(fileName)
        End Sub

        Public ReadOnly Property FileName As String
        Public ReadOnly Property ThumbnailImage As StorageThumbnail
    End Class

    ''' <summary>
    ''' The preview picture of a file: the PNG held in its preview stream (the stream named like
    ''' "RevitPreview4.0"), or in any other stream when that one has none.
    ''' </summary>
    Public Class StorageThumbnail
        Private ReadOnly fileName As String

        Public Sub New(fileName As String)
            Me.fileName = fileName
        End Sub

        ''' <summary>The preview as a picture, or Nothing when the file holds none.</summary>
        Public Function GetPreviewAsImage() As Image
            Using root = RootStorage.OpenRead(fileName)
                Dim names = root.EnumerateEntries().Where(Function(en) en.Type = EntryType.Stream).Select(Function(en) en.Name).ToList()
                For Each name In names.OrderBy(Function(n) If(n.StartsWith("RevitPreview", StringComparison.OrdinalIgnoreCase), 0, 1))
                    Dim data As Byte()
                    Using s = root.OpenStream(name), ms As New MemoryStream()
                        s.CopyTo(ms)
                        data = ms.ToArray()
                    End Using
                    Dim start = IndexOfPng(data)
                    If start >= 0 Then
                        Using ms As New MemoryStream(data, start, data.Length - start)
                            Return New Bitmap(Image.FromStream(ms))
                        End Using
                    End If
                Next
            End Using
            Return Nothing
        End Function

        Private Shared ReadOnly pngSignature As Byte() = {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}

        Private Shared Function IndexOfPng(data As Byte()) As Integer
            For i = 0 To data.Length - pngSignature.Length
                Dim found = True
                For j = 0 To pngSignature.Length - 1
                    If data(i + j) <> pngSignature(j) Then
                        found = False
                        Exit For
                    End If
                Next
                If found Then Return i
            Next
            Return -1
        End Function
    End Class

End Namespace

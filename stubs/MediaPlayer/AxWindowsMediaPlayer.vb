' Stand-in for the Windows Media Player control (AxWMPLib.AxWindowsMediaPlayer), a Windows ActiveX control:
' it shows the name of the file it was given to play.
Imports System.Windows.Forms

Namespace AxWMPLib

    Partial Public Class AxWindowsMediaPlayer
        Inherits Label

        Public Sub New()
            TextAlign = Drawing.ContentAlignment.MiddleCenter
        End Sub

        ''' <summary>The file to play; the control shows its name.</summary>
        Public Property URL As String
            Get
                Return playing
            End Get
            Set(value As String)
                playing = value
                Text = If(value = "", "", "Video: " & IO.Path.GetFileName(value))
            End Set
        End Property
        Private playing As String = ""

        ''' <summary>Stops playing and clears the file.</summary>
        Public Sub close()
            URL = ""
        End Sub
    End Class

End Namespace

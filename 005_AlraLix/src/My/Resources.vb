Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images the library manager names. The pictures were not shipped, so each is a blank
    ''' placeholder of its size, made once.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        ''' <summary>
        ''' Each name maps to one bitmap for the life of the process, and every later read of a
        ''' property returns that same object. A caller that disposes a returned image therefore
        ''' breaks it for every other caller.
        ''' </summary>
        Private ReadOnly images As New Global.System.Collections.Generic.Dictionary(Of String, Global.System.Drawing.Bitmap)

        ''' <summary>
        ''' Size is the side of a square in pixels and defaults to 16. It matters only on the first
        ''' call for a name: later calls return the cached bitmap whatever size they pass.
        ''' </summary>
        Private Function Blank(name As String, Optional size As Integer = 16) As Global.System.Drawing.Bitmap
            ' The lock makes the lookup and the insert one step, so two threads asking for the
            ' same name at once still share a single bitmap.
            SyncLock images
                Dim img As Global.System.Drawing.Bitmap = Nothing
                ' On a hit, TryGetValue fills img; on a miss, img stays Nothing and is replaced by
                ' a new bitmap below.
                If Not images.TryGetValue(name, img) Then
                    ' New Bitmap(width, height) is 32-bit ARGB with every pixel zero, so the image
                    ' is fully transparent.
                    img = New Global.System.Drawing.Bitmap(size, size)
                    images(name) = img
                End If
                Return img
            End SyncLock
        End Function

        Friend ReadOnly Property DFViewIcon() As Global.System.Drawing.Bitmap
            Get
                Return Blank("DFViewIcon")
            End Get
        End Property

        Friend ReadOnly Property Document() As Global.System.Drawing.Bitmap
            Get
                Return Blank("Document")
            End Get
        End Property

        Friend ReadOnly Property FolderClosed() As Global.System.Drawing.Bitmap
            Get
                Return Blank("FolderClosed")
            End Get
        End Property

        Friend ReadOnly Property FolderOpen() As Global.System.Drawing.Bitmap
            Get
                Return Blank("FolderOpen")
            End Get
        End Property

        Friend ReadOnly Property GroupLarge() As Global.System.Drawing.Bitmap
            Get
                ' This gives a 128 by 128 bitmap; the other sizes used in this module are the
                ' default 16 and 48.
                Return Blank("GroupLarge", 128)
            End Get
        End Property

        Friend ReadOnly Property PlusSign() As Global.System.Drawing.Bitmap
            Get
                Return Blank("PlusSign")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon13() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon13")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon14() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon14")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon15() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon15")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon16() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon16")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon17() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon17")
            End Get
        End Property

        Friend ReadOnly Property RFAIcon18() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RFAIcon18")
            End Get
        End Property

        Friend ReadOnly Property RVTIcon() As Global.System.Drawing.Bitmap
            Get
                Return Blank("RVTIcon")
            End Get
        End Property

        Friend ReadOnly Property SchViewIcon() As Global.System.Drawing.Bitmap
            Get
                Return Blank("SchViewIcon")
            End Get
        End Property

        Friend ReadOnly Property _061_sync() As Global.System.Drawing.Bitmap
            Get
                Return Blank("_061_sync")
            End Get
        End Property

        Friend ReadOnly Property folder() As Global.System.Drawing.Bitmap
            Get
                Return Blank("folder")
            End Get
        End Property

        Friend ReadOnly Property mp4() As Global.System.Drawing.Bitmap
            Get
                Return Blank("mp4")
            End Get
        End Property

        Friend ReadOnly Property noPreviewBMP() As Global.System.Drawing.Bitmap
            Get
                ' This is a large 128-pixel square, unlike noPreviewS, which takes the default 16.
                Return Blank("noPreviewBMP", 128)
            End Get
        End Property

        Friend ReadOnly Property noPreviewS() As Global.System.Drawing.Bitmap
            Get
                Return Blank("noPreviewS")
            End Get
        End Property

        Friend ReadOnly Property pdfIcon() As Global.System.Drawing.Bitmap
            Get
                Return Blank("pdfIcon")
            End Get
        End Property

        Friend ReadOnly Property power_lightning() As Global.System.Drawing.Bitmap
            Get
                Return Blank("power_lightning")
            End Get
        End Property

        Friend ReadOnly Property word() As Global.System.Drawing.Bitmap
            Get
                Return Blank("word")
            End Get
        End Property

        Friend ReadOnly Property SolvoVanAbout3() As Global.System.Drawing.Bitmap
            Get
                Return Blank("SolvoVanAbout3", 128)
            End Get
        End Property

        Friend ReadOnly Property if_key_link_1129885() As Global.System.Drawing.Bitmap
            Get
                ' The last three images share the 48-pixel size, each cached under its own name.
                Return Blank("if_key_link_1129885", 48)
            End Get
        End Property

        Friend ReadOnly Property keys__1_() As Global.System.Drawing.Bitmap
            Get
                Return Blank("keys__1_", 48)
            End Get
        End Property

        Friend ReadOnly Property key__1_() As Global.System.Drawing.Bitmap
            Get
                Return Blank("key__1_", 48)
            End Get
        End Property

    End Module

End Namespace

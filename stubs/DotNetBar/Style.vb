' Stand-in for the style parts of DevComponents DotNetBar for Windows Forms that the Metro tile forms use:
' the style settings (ElementStyle, the enums), StyleManager and its colours, ColorScheme.GetColor and LabelX.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar
    Public Enum eItemAlignment
        Near
        Center
        Far
    End Enum

    ' Style settings of an element; kept as set.
    Partial Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
    End Class

    Partial Public Class ColorScheme
        ' The colour written as hexadecimal RGB, as "0E6D38".
        Public Shared Function GetColor(rgb As String) As Color
            Return Color.FromArgb(255, Color.FromArgb(Convert.ToInt32(rgb, 16)))
        End Function
    End Class

    ' The application's style. The Metro tiles take their default colour from MetroColorGeneratorParameters.
    Partial Public Class StyleManager
        Inherits Component

        Public Shared Property MetroColorGeneratorParameters As New Metro.ColorTables.MetroColorGeneratorParameters(Color.White, Color.FromArgb(0, 114, 198))

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ManagerStyle As eStyle
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
    End Class

    Partial Public Class LabelX
        Inherits Label

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property WordWrap As Boolean
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables
    ' The two colours a Metro colour table is made from.
    Partial Public Class MetroColorGeneratorParameters
        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub

        Public Property CanvasColor As Color
        Public Property BaseColor As Color
    End Class
End Namespace

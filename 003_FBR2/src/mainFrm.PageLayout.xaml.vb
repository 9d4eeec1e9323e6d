Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.ServiceModel.Channels
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.WPF.Controls
Imports DevComponents.WpfEditors
Imports DevExpress.Xpf.Editors
Imports FBR2.Selection
Imports FBR2.Stdole
Imports Microsoft.Win32
Imports QlmLicenseLib

Partial Public Class mainFrm
    Inherits System.Windows.Controls.Page
    Implements IDockablePaneProvider

    Public Sub InitializeComponent()
        MainPage = Me

        LayoutGrid = New System.Windows.Controls.Grid
        LayoutGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = GridLength.Auto})
        LayoutGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = GridLength.Auto})
        LayoutGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = New GridLength(1, GridUnitType.Star)})

        'category selector at the top
        TopSelectorCBTree = New DevComponents.DotNetBar.Controls.ComboTree
        TopSelector = New System.Windows.Forms.Integration.WindowsFormsHost
        TopSelector.Child = TopSelectorCBTree
        System.Windows.Controls.Grid.SetRow(TopSelector, 0)
        LayoutGrid.Children.Add(TopSelector)

        tabControl = New DevComponents.WpfEditors.SuperTabControl
        System.Windows.Controls.Grid.SetRow(tabControl, 2)
        LayoutGrid.Children.Add(tabControl)

        'version and licence tab
        licTxBlk = New System.Windows.Controls.TextBlock
        grid_Ver = New System.Windows.Controls.Grid
        grid_Ver.Children.Add(licTxBlk)
        betaTab = New DevComponents.WpfEditors.SuperTabItem
        betaTab.Header = "Start Tab"
        betaTab.Content = grid_Ver
        tabControl.Items.Add(betaTab)

        'search boxes and tool bar, above the tabs
        Dim searchGrid As New System.Windows.Controls.Grid
        searchGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = GridLength.Auto})
        searchGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = GridLength.Auto})
        searchGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition With {.Height = GridLength.Auto})

        SearchTxtBxNew = New DevComponents.DotNetBar.Controls.TokenEditor
        SearchBar = New System.Windows.Forms.Integration.WindowsFormsHost
        SearchBar.Child = SearchTxtBxNew
        System.Windows.Controls.Grid.SetRow(SearchBar, 0)
        searchGrid.Children.Add(SearchBar)

        topOptionsBar = New DevComponents.WPF.Controls.AdvToolBar
        btn_Settings = New System.Windows.Controls.Button With {.Content = "Settings"}
        btn_Analytics = New System.Windows.Controls.Button With {.Content = "Analytics"}
        btn_About = New System.Windows.Controls.Button With {.Content = "About"}
        btn_Request = New System.Windows.Controls.Button With {.Content = "Request"}
        btn_Help = New System.Windows.Controls.Button With {.Content = "Help"}
        btn_famName = New System.Windows.Controls.Button With {.Content = "Family Name"}
        btn_FamType = New System.Windows.Controls.Button With {.Content = "Family Type"}
        btn_FamCat = New System.Windows.Controls.Button With {.Content = "Category"}
        btn_FamParm = New System.Windows.Controls.Button With {.Content = "Parameter"}
        btn_FamTag = New System.Windows.Controls.Button With {.Content = "Tag"}
        topOptionsBar.Items.Add(btn_Settings)
        topOptionsBar.Items.Add(btn_Analytics)
        topOptionsBar.Items.Add(btn_About)
        topOptionsBar.Items.Add(btn_Request)
        topOptionsBar.Items.Add(btn_Help)
        topOptionsBar.Items.Add(btn_famName)
        topOptionsBar.Items.Add(btn_FamType)
        topOptionsBar.Items.Add(btn_FamCat)
        topOptionsBar.Items.Add(btn_FamParm)
        topOptionsBar.Items.Add(btn_FamTag)
        System.Windows.Controls.Grid.SetRow(topOptionsBar, 1)
        searchGrid.Children.Add(topOptionsBar)

        devExpress_Tokin = New DevExpress.Xpf.Editors.ComboBoxEdit
        test = New DevExpress.Xpf.Editors.TokenComboBoxStyleSettings
        devExpress_Tokin.StyleSettings = test
        tokenEditorBehavior = New DevExpress.Xpf.Editors.TokenEditorBehavior
        DevExpress.Mvvm.UI.Interactivity.Interaction.GetBehaviors(devExpress_Tokin).Add(tokenEditorBehavior)
        System.Windows.Controls.Grid.SetRow(devExpress_Tokin, 2)
        searchGrid.Children.Add(devExpress_Tokin)
        System.Windows.Controls.Grid.SetRow(searchGrid, 1)
        LayoutGrid.Children.Add(searchGrid)

        'search tab, filled by tabClick with the results
        searchTab = New DevComponents.WpfEditors.SuperTabItem
        searchTab.Header = "Search"
        tabControl.Items.Add(searchTab)

        'favourites tab
        favTab = New DevComponents.WpfEditors.SuperTabItem
        favTab.Header = "Favourites"
        tabControl.Items.Add(favTab)

        Me.Content = LayoutGrid
    End Sub
End Class
''' <summary>
''' Orders tree nodes by their header text through the non-generic IComparer interface, so it can be
''' handed to sorts that take that interface, such as ArrayList.Sort.
''' </summary>
Public Class NodeSorter
    Implements System.Collections.IComparer
    ''' <summary>
    ''' A negative result puts x first, zero treats the two as equal, and a positive result puts y
    ''' first. For headers "Beam" and "Column" the result is negative, so "Beam" sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
      Implements System.Collections.IComparer.Compare
        ' Both items must be AdvTreeNode instances. Any other type throws
        ' InvalidCastException, and a Nothing item fails when its Header is read.
        Dim tnx As AdvTreeNode = CType(x, AdvTreeNode)
        ' Both casts run before any text is compared, so a y that is not an AdvTreeNode throws
        ' even when x is valid.
        Dim tny As AdvTreeNode = CType(y, AdvTreeNode)
        ' Ordinal position comes from a culture-aware, case-sensitive comparison. A header
        ' that is Nothing sorts before every text header. A non-string header that CStr cannot
        ' convert throws.
        Return String.Compare(CStr(tnx.Header), CStr(tny.Header))
    End Function
End Class
''' <summary>
''' Exposes the Win32 FindWindow lookup through a caption-only public method and keeps the raw
''' two-argument import private.
''' </summary>
Public Class WindowFinder
    ''' <summary>
    ''' The call below has two arguments, so it resolves to the private import and not back to this
    ''' method. There is no recursion.
    ''' </summary>
    Public Shared Function FindWindow(ByVal caption As String) As IntPtr
        ' Passing Nothing as the class name matches a top-level window of any class whose
        ' caption equals the given text. The result is IntPtr.Zero when nothing matches.
        Return WindowFinder.FindWindow(Nothing, caption)
    End Function

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report why a zero handle came back. With no
    ''' CharSet given, both strings are marshalled as ANSI.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    Private Shared Function FindWindow _
   (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
End Class

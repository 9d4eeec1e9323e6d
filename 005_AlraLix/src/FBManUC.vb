' Declares the settings, licence-info and family-browser controls of a Windows Forms dialog that
' runs inside Revit, together with the private state its event code works from: selected group,
' tab and subfolder IDs, icon indexes and sizes, database location, and names of the item being
' processed. The constructor only calls InitializeComponent, which, by the Windows Forms designer
' pattern, creates and wires the WithEvents controls. Dispose releases the designer's components
' container and then the base form.
Imports LogicNP
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports System.Data.SQLite
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports DevComponents.DotNetBar.SuperGrid
Imports System.IO
Imports Autodesk.Revit.DB.Architecture


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and assigning a new
    ''' control to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowRefreshIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowLiveIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowRevitVerIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents LicInfo_DaysLeft As System.Windows.Forms.Label
    Friend WithEvents LicInfo_SVersion As System.Windows.Forms.Label
    Friend WithEvents LicInfo_IVersion As System.Windows.Forms.Label
    Friend WithEvents LicInfo_LType As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowStartTab As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_TabHanded As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox_IconSize As System.Windows.Forms.TextBox
    Friend WithEvents Btn_ErroLog As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CMS_RemoveSelectedFamiliesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' The CMS_ prefix covers both a ContextMenuStrip here and the ToolStripMenuItem fields around
    ''' it, so the declared type, not the name, says which is which.
    ''' </summary>
    Friend WithEvents CMS_AddBlankSubFld As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_RenameSubFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CMS_RemoveSubFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScreenCaptureFamilyIconToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Btn_RemoveSel As System.Windows.Forms.Button
    Friend WithEvents Btn_AddSel As System.Windows.Forms.Button

#Region "Declarations"
    Private _RightAlignFileSizeStyle As DevComponents.DotNetBar.ElementStyle
    ''' <summary>
    ''' Starts at 3 rather than 0 or 1.
    ''' </summary>
    Private _NewTabId As Integer = 3
    Private selectedGroupID As String
    Private selectedTabID As String
    ''' <summary>
    ''' Stays Nothing until code assigns a list, so readers must check for Nothing before
    ''' enumerating it.
    ''' </summary>
    Private currentTabfamNodeLst As List(Of cl_Family) = Nothing
    Private SelectedUserGroup As String = Nothing
    Private templateDOc As Autodesk.Revit.DB.Document = Nothing
    Public formapp As UIApplication
    Private tmpSysFamilyImage As System.Drawing.Image = Nothing
    ''' <summary>
    ''' Starts True, so handlers that test this flag run from the first event.
    ''' </summary>
    Private nodeCheckedHandlerOn As Boolean = True
    Private noPreview As Integer
    Private SchViewIcon As Integer
    Private drftingViewIcon As Integer
    Private sysFamIcon As Integer
    Private groupViewIconSml As Integer
    Private groupViewDetailIconSml As Integer
    Private groupViewModelIconSml As Integer
    Private groupViewIconLarge As Integer
    ''' <summary>
    ''' Default icon size of 85, used until something overwrites it.
    ''' </summary>
    Private fbIconSize As Integer = 85
    ''' <summary>
    ''' The literal "root" is the starting subfolder ID, so code comparing against "root" sees that
    ''' value before any subfolder is picked.
    ''' </summary>
    Private selectedSubFolderID As String = "root"
    Private isDocMetric As Boolean = True
    ''' <summary>
    ''' Starts as an empty string, so no database path is set until one is assigned.
    ''' </summary>
    Private DBLoc As String = ""
    Private cTree As DevComponents.AdvTree.AdvTree
    Private autoIndex As Boolean = True
    Private bkgrdwkInfo As New cl_BKWKRfamily
    Private validatingFamFileName As String = ""
    Private processingFamilyName As String = ""
    Private processingGroupName As String = ""
    Private processingTabName As String = ""
    Private processingFamilyTypeName As String = ""
    ''' <summary>
    ''' A two-colour SuperGrid background with 45 as its third argument. The double CType through
    ''' Byte keeps each value, for example 238 stays 238, because every value is within 0 to 255.
    ''' </summary>
    Private _Background1 As New DevComponents.DotNetBar.SuperGrid.Style.Background(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(251, Byte), Integer)), 45)
    ''' <summary>
    ''' Single-colour background built the same way. All three components, 249, 249 and 234, fit in
    ''' a Byte, so none change.
    ''' </summary>
    Private _Background2 As New DevComponents.DotNetBar.SuperGrid.Style.Background(System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(234, Byte), Integer)))
    Private _Background3 As New DevComponents.DotNetBar.SuperGrid.Style.Background(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(250, Byte), Integer)))
    ''' <summary>
    ''' Starts at 1, not 0.
    ''' </summary>
    Private searchTabSelected As Integer = 1
    Private addedXML As String = ""
    Private processingFI As FileInfo
    Private subNodesToRemove As List(Of String)
    ''' <summary>
    ''' Starts False, so nothing counts as modified until code sets it.
    ''' </summary>
    Private isDBModified As Boolean = False

#End Region

    ''' <summary>
    ''' InitializeComponent must run first. Until it does, the WithEvents control fields above are
    ''' still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose runs even if disposing the container throws.
        Try
            ' With disposing False, the container is skipped and only the base cleanup runs.
            ' AndAlso keeps a Nothing container from being dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

Imports DevComponents.DotNetBar
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_About
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_About))
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.ButtonX3 = New DevComponents.DotNetBar.ButtonX()
        Me.Btn_Activate = New DevComponents.DotNetBar.ButtonX()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.SwitchButton_ShowStartTab = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.LicInfo_DaysLeft = New System.Windows.Forms.Label()
        Me.LicInfo_SVersion = New System.Windows.Forms.Label()
        Me.LicInfo_IVersion = New System.Windows.Forms.Label()
        Me.LicInfo_LType = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SwitchButton_FavouritesTab = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.TextBox_IconSize = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SwitchButton_TabHanded = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.SwitchButton_BypassFileCheck = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SwitchButton_BypassDBCopy = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SwitchButton_ShowAnalyticsButton = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.ButtonX5 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonX4 = New DevComponents.DotNetBar.ButtonX()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SwitchButton_ShowRefreshIcon = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SwitchButton_ShowLiveIcon = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SwitchButton_ShowRevitVerIcon = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxX1 = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ComboBoxEx1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SwitchButton_FamiliesCount = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ButtonX2 = New DevComponents.DotNetBar.ButtonX()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SwitchButton_ReadLocalImage = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.PanelEx2.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx2.Controls.Add(Me.ButtonX3)
        Me.PanelEx2.Controls.Add(Me.Btn_Activate)
        Me.PanelEx2.Controls.Add(Me.Label17)
        Me.PanelEx2.Controls.Add(Me.LinkLabel1)
        Me.PanelEx2.Controls.Add(Me.SwitchButton_ShowStartTab)
        Me.PanelEx2.Controls.Add(Me.Label1)
        Me.PanelEx2.Controls.Add(Me.Label3)
        Me.PanelEx2.Controls.Add(Me.TextBox1)
        Me.PanelEx2.Controls.Add(Me.Label19)
        Me.PanelEx2.Controls.Add(Me.LicInfo_DaysLeft)
        Me.PanelEx2.Controls.Add(Me.LicInfo_SVersion)
        Me.PanelEx2.Controls.Add(Me.LicInfo_IVersion)
        Me.PanelEx2.Controls.Add(Me.LicInfo_LType)
        Me.PanelEx2.Controls.Add(Me.Label16)
        Me.PanelEx2.Controls.Add(Me.Label15)
        Me.PanelEx2.Controls.Add(Me.Label14)
        Me.PanelEx2.Controls.Add(Me.Label10)
        Me.PanelEx2.Controls.Add(Me.GroupPanel2)
        Me.PanelEx2.Controls.Add(Me.GroupPanel1)
        Me.PanelEx2.Controls.Add(Me.PictureBox2)
        Me.PanelEx2.Controls.Add(Me.ButtonX2)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(651, 803)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 1
        '
        'ButtonX3
        '
        Me.ButtonX3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX3.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonX3.Location = New System.Drawing.Point(257, 768)
        Me.ButtonX3.Name = "ButtonX3"
        Me.ButtonX3.Size = New System.Drawing.Size(134, 24)
        Me.ButtonX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX3.TabIndex = 36
        Me.ButtonX3.Text = "Floating License Viewer"
        Me.ButtonX3.Visible = False
        '
        'Btn_Activate
        '
        Me.Btn_Activate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Btn_Activate.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.Btn_Activate.Location = New System.Drawing.Point(410, 768)
        Me.Btn_Activate.Name = "Btn_Activate"
        Me.Btn_Activate.Size = New System.Drawing.Size(103, 24)
        Me.Btn_Activate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Btn_Activate.TabIndex = 35
        Me.Btn_Activate.Text = "Activate License"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(85, 768)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(81, 13)
        Me.Label17.TabIndex = 29
        Me.Label17.Text = "Show Start Tab"
        Me.Label17.Visible = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(307, 217)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel1.TabIndex = 34
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Link to latest avaiable version."
        Me.LinkLabel1.Visible = False
        '
        'SwitchButton_ShowStartTab
        '
        Me.SwitchButton_ShowStartTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowStartTab.Location = New System.Drawing.Point(23, 760)
        Me.SwitchButton_ShowStartTab.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowStartTab.Name = "SwitchButton_ShowStartTab"
        Me.SwitchButton_ShowStartTab.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ShowStartTab.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowStartTab.TabIndex = 28
        Me.SwitchButton_ShowStartTab.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(157, 160)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Subscription Days Left"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 160)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Family Browser Version"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(160, 261)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(337, 13)
        Me.TextBox1.TabIndex = 31
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(20, 262)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 13)
        Me.Label19.TabIndex = 30
        Me.Label19.Text = "Activation Key"
        '
        'LicInfo_DaysLeft
        '
        Me.LicInfo_DaysLeft.AutoSize = True
        Me.LicInfo_DaysLeft.Location = New System.Drawing.Point(157, 239)
        Me.LicInfo_DaysLeft.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_DaysLeft.Name = "LicInfo_DaysLeft"
        Me.LicInfo_DaysLeft.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_DaysLeft.TabIndex = 29
        Me.LicInfo_DaysLeft.Text = "Subscription Days Left"
        '
        'LicInfo_SVersion
        '
        Me.LicInfo_SVersion.AutoSize = True
        Me.LicInfo_SVersion.Location = New System.Drawing.Point(157, 217)
        Me.LicInfo_SVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_SVersion.Name = "LicInfo_SVersion"
        Me.LicInfo_SVersion.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_SVersion.TabIndex = 28
        Me.LicInfo_SVersion.Text = "Subscription Days Left"
        '
        'LicInfo_IVersion
        '
        Me.LicInfo_IVersion.AutoSize = True
        Me.LicInfo_IVersion.Location = New System.Drawing.Point(157, 197)
        Me.LicInfo_IVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_IVersion.Name = "LicInfo_IVersion"
        Me.LicInfo_IVersion.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_IVersion.TabIndex = 27
        Me.LicInfo_IVersion.Text = "Subscription Days Left"
        '
        'LicInfo_LType
        '
        Me.LicInfo_LType.AutoSize = True
        Me.LicInfo_LType.Location = New System.Drawing.Point(157, 177)
        Me.LicInfo_LType.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_LType.Name = "LicInfo_LType"
        Me.LicInfo_LType.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_LType.TabIndex = 26
        Me.LicInfo_LType.Text = "Subscription Days Left"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(20, 239)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(113, 13)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Subscription Days Left"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(20, 217)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 13)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "Latest Available Version"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(20, 197)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Installed Version"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 177)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "License Type"
        '
        'GroupPanel2
        '
        Me.GroupPanel2.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.ButtonX1)
        Me.GroupPanel2.Controls.Add(Me.Label2)
        Me.GroupPanel2.Controls.Add(Me.Label6)
        Me.GroupPanel2.Controls.Add(Me.SwitchButton_FavouritesTab)
        Me.GroupPanel2.Controls.Add(Me.TextBox_IconSize)
        Me.GroupPanel2.Controls.Add(Me.Label18)
        Me.GroupPanel2.Controls.Add(Me.SwitchButton_TabHanded)
        Me.GroupPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel2.Location = New System.Drawing.Point(321, 291)
        Me.GroupPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(312, 455)
        '
        '
        '
        Me.GroupPanel2.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel2.Style.BackColorGradientAngle = 90
        Me.GroupPanel2.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderBottomWidth = 1
        Me.GroupPanel2.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderLeftWidth = 1
        Me.GroupPanel2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderRightWidth = 1
        Me.GroupPanel2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderTopWidth = 1
        Me.GroupPanel2.Style.CornerDiameter = 4
        Me.GroupPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel2.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.GroupPanel2.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.TabIndex = 21
        Me.GroupPanel2.Text = "Personal User Settings"
        '
        'ButtonX1
        '
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonX1.Location = New System.Drawing.Point(10, 111)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(103, 24)
        Me.ButtonX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX1.TabIndex = 11
        Me.ButtonX1.Text = "User Searches"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(83, 77)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Icon Size"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(83, 45)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Show Favourites Tab"
        '
        'SwitchButton_FavouritesTab
        '
        Me.SwitchButton_FavouritesTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_FavouritesTab.Location = New System.Drawing.Point(10, 35)
        Me.SwitchButton_FavouritesTab.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_FavouritesTab.Name = "SwitchButton_FavouritesTab"
        Me.SwitchButton_FavouritesTab.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_FavouritesTab.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_FavouritesTab.TabIndex = 8
        '
        'TextBox_IconSize
        '
        Me.TextBox_IconSize.Location = New System.Drawing.Point(10, 77)
        Me.TextBox_IconSize.Name = "TextBox_IconSize"
        Me.TextBox_IconSize.Size = New System.Drawing.Size(59, 20)
        Me.TextBox_IconSize.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(83, 10)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(133, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Tabs Left or Right Handed"
        '
        'SwitchButton_TabHanded
        '
        Me.SwitchButton_TabHanded.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_TabHanded.Location = New System.Drawing.Point(10, 2)
        Me.SwitchButton_TabHanded.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_TabHanded.Name = "SwitchButton_TabHanded"
        Me.SwitchButton_TabHanded.OffText = "Left"
        Me.SwitchButton_TabHanded.OnText = "Right"
        Me.SwitchButton_TabHanded.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_TabHanded.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_TabHanded.TabIndex = 5
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.Label21)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_ReadLocalImage)
        Me.GroupPanel1.Controls.Add(Me.Label20)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_BypassFileCheck)
        Me.GroupPanel1.Controls.Add(Me.Label5)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_BypassDBCopy)
        Me.GroupPanel1.Controls.Add(Me.Label4)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_ShowAnalyticsButton)
        Me.GroupPanel1.Controls.Add(Me.ButtonX5)
        Me.GroupPanel1.Controls.Add(Me.ButtonX4)
        Me.GroupPanel1.Controls.Add(Me.Label13)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_ShowRefreshIcon)
        Me.GroupPanel1.Controls.Add(Me.Label12)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_ShowLiveIcon)
        Me.GroupPanel1.Controls.Add(Me.Label11)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_ShowRevitVerIcon)
        Me.GroupPanel1.Controls.Add(Me.Label9)
        Me.GroupPanel1.Controls.Add(Me.TextBoxX1)
        Me.GroupPanel1.Controls.Add(Me.ComboBoxEx1)
        Me.GroupPanel1.Controls.Add(Me.Label8)
        Me.GroupPanel1.Controls.Add(Me.Label7)
        Me.GroupPanel1.Controls.Add(Me.SwitchButton_FamiliesCount)
        Me.GroupPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel1.Location = New System.Drawing.Point(13, 291)
        Me.GroupPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(305, 455)
        '
        '
        '
        Me.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel1.Style.BackColorGradientAngle = 90
        Me.GroupPanel1.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel1.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderBottomWidth = 1
        Me.GroupPanel1.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel1.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderLeftWidth = 1
        Me.GroupPanel1.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderRightWidth = 1
        Me.GroupPanel1.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderTopWidth = 1
        Me.GroupPanel1.Style.CornerDiameter = 4
        Me.GroupPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel1.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.GroupPanel1.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel1.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel1.TabIndex = 20
        Me.GroupPanel1.Text = "Global User Settings"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(69, 285)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(148, 13)
        Me.Label20.TabIndex = 45
        Me.Label20.Text = "Bypass file check on tab click"
        '
        'SwitchButton_BypassFileCheck
        '
        Me.SwitchButton_BypassFileCheck.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_BypassFileCheck.Location = New System.Drawing.Point(7, 278)
        Me.SwitchButton_BypassFileCheck.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_BypassFileCheck.Name = "SwitchButton_BypassFileCheck"
        Me.SwitchButton_BypassFileCheck.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_BypassFileCheck.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_BypassFileCheck.TabIndex = 44
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(69, 252)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(178, 13)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Bypass DB Copy to cache at startup"
        '
        'SwitchButton_BypassDBCopy
        '
        Me.SwitchButton_BypassDBCopy.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_BypassDBCopy.Location = New System.Drawing.Point(7, 245)
        Me.SwitchButton_BypassDBCopy.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_BypassDBCopy.Name = "SwitchButton_BypassDBCopy"
        Me.SwitchButton_BypassDBCopy.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_BypassDBCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_BypassDBCopy.TabIndex = 42
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(69, 219)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Show Analytics Button"
        '
        'SwitchButton_ShowAnalyticsButton
        '
        Me.SwitchButton_ShowAnalyticsButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowAnalyticsButton.Location = New System.Drawing.Point(7, 212)
        Me.SwitchButton_ShowAnalyticsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowAnalyticsButton.Name = "SwitchButton_ShowAnalyticsButton"
        Me.SwitchButton_ShowAnalyticsButton.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ShowAnalyticsButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowAnalyticsButton.TabIndex = 40
        '
        'ButtonX5
        '
        Me.ButtonX5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX5.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonX5.Location = New System.Drawing.Point(7, 393)
        Me.ButtonX5.Name = "ButtonX5"
        Me.ButtonX5.Size = New System.Drawing.Size(137, 24)
        Me.ButtonX5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX5.TabIndex = 39
        Me.ButtonX5.Text = "Floating License Options"
        '
        'ButtonX4
        '
        Me.ButtonX4.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX4.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonX4.Location = New System.Drawing.Point(7, 363)
        Me.ButtonX4.Name = "ButtonX4"
        Me.ButtonX4.Size = New System.Drawing.Size(137, 24)
        Me.ButtonX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX4.TabIndex = 38
        Me.ButtonX4.Text = "Alternative File Paths"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(69, 50)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "Show Refresh Icon"
        '
        'SwitchButton_ShowRefreshIcon
        '
        Me.SwitchButton_ShowRefreshIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowRefreshIcon.Location = New System.Drawing.Point(7, 42)
        Me.SwitchButton_ShowRefreshIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowRefreshIcon.Name = "SwitchButton_ShowRefreshIcon"
        Me.SwitchButton_ShowRefreshIcon.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ShowRefreshIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowRefreshIcon.TabIndex = 26
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(69, 115)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(113, 13)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Show Live Folder Icon"
        '
        'SwitchButton_ShowLiveIcon
        '
        Me.SwitchButton_ShowLiveIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowLiveIcon.Location = New System.Drawing.Point(7, 108)
        Me.SwitchButton_ShowLiveIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowLiveIcon.Name = "SwitchButton_ShowLiveIcon"
        Me.SwitchButton_ShowLiveIcon.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ShowLiveIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowLiveIcon.TabIndex = 24
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(69, 84)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(124, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Show Revit Version Icon"
        '
        'SwitchButton_ShowRevitVerIcon
        '
        Me.SwitchButton_ShowRevitVerIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowRevitVerIcon.Location = New System.Drawing.Point(7, 75)
        Me.SwitchButton_ShowRevitVerIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowRevitVerIcon.Name = "SwitchButton_ShowRevitVerIcon"
        Me.SwitchButton_ShowRevitVerIcon.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ShowRevitVerIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowRevitVerIcon.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(69, 178)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(147, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Limit Search Results Showing"
        '
        'TextBoxX1
        '
        Me.TextBoxX1.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxX1.Border.Class = "TextBoxBorder"
        Me.TextBoxX1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxX1.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxX1.ForeColor = System.Drawing.Color.Black
        Me.TextBoxX1.Location = New System.Drawing.Point(7, 169)
        Me.TextBoxX1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxX1.Multiline = True
        Me.TextBoxX1.Name = "TextBoxX1"
        Me.TextBoxX1.PreventEnterBeep = True
        Me.TextBoxX1.Size = New System.Drawing.Size(57, 29)
        Me.TextBoxX1.TabIndex = 20
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.ItemHeight = 35
        Me.ComboBoxEx1.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2})
        Me.ComboBoxEx1.Location = New System.Drawing.Point(7, 141)
        Me.ComboBoxEx1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Size = New System.Drawing.Size(59, 41)
        Me.ComboBoxEx1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ComboBoxEx1.TabIndex = 19
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Admin"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "User"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(69, 147)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Default New User Type"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(69, 18)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(147, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Show Families Count on Tabs"
        '
        'SwitchButton_FamiliesCount
        '
        Me.SwitchButton_FamiliesCount.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_FamiliesCount.Location = New System.Drawing.Point(7, 8)
        Me.SwitchButton_FamiliesCount.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_FamiliesCount.Name = "SwitchButton_FamiliesCount"
        Me.SwitchButton_FamiliesCount.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_FamiliesCount.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_FamiliesCount.TabIndex = 16
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.SolvoVanAbout3
        Me.PictureBox2.Location = New System.Drawing.Point(13, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(620, 158)
        Me.PictureBox2.TabIndex = 14
        Me.PictureBox2.TabStop = False
        '
        'ButtonX2
        '
        Me.ButtonX2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonX2.Location = New System.Drawing.Point(530, 768)
        Me.ButtonX2.Name = "ButtonX2"
        Me.ButtonX2.Size = New System.Drawing.Size(103, 24)
        Me.ButtonX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX2.TabIndex = 0
        Me.ButtonX2.Text = "Close"
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Location = New System.Drawing.Point(69, 318)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(177, 13)
        Me.Label21.TabIndex = 47
        Me.Label21.Text = "Display Thumbnails from File System"
        '
        'SwitchButton_ReadLocalImage
        '
        Me.SwitchButton_ReadLocalImage.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ReadLocalImage.Location = New System.Drawing.Point(7, 311)
        Me.SwitchButton_ReadLocalImage.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ReadLocalImage.Name = "SwitchButton_ReadLocalImage"
        Me.SwitchButton_ReadLocalImage.Size = New System.Drawing.Size(57, 29)
        Me.SwitchButton_ReadLocalImage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ReadLocalImage.TabIndex = 46
        '
        'Frm_About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(651, 803)
        Me.Controls.Add(Me.PanelEx2)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Family Browser"
        Me.PanelEx2.ResumeLayout(False)
        Me.PanelEx2.PerformLayout()
        Me.GroupPanel2.ResumeLayout(False)
        Me.GroupPanel2.PerformLayout()
        Me.GroupPanel1.ResumeLayout(False)
        Me.GroupPanel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Private WithEvents ButtonX2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents GroupPanel2 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents TextBox_IconSize As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_TabHanded As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_FavouritesTab As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowStartTab As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowRefreshIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowLiveIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowRevitVerIcon As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBoxX1 As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ComboBoxEx1 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_FamiliesCount As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LicInfo_DaysLeft As System.Windows.Forms.Label
    Friend WithEvents LicInfo_SVersion As System.Windows.Forms.Label
    Friend WithEvents LicInfo_IVersion As System.Windows.Forms.Label
    Friend WithEvents LicInfo_LType As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Private WithEvents Btn_Activate As DevComponents.DotNetBar.ButtonX
    Private WithEvents ButtonX1 As DevComponents.DotNetBar.ButtonX
    Private WithEvents ButtonX3 As DevComponents.DotNetBar.ButtonX
    Private WithEvents ButtonX4 As DevComponents.DotNetBar.ButtonX
    Private WithEvents ButtonX5 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_BypassFileCheck As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_BypassDBCopy As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SwitchButton_ShowAnalyticsButton As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents Label21 As Label
    Friend WithEvents SwitchButton_ReadLocalImage As DevComponents.DotNetBar.Controls.SwitchButton
End Class

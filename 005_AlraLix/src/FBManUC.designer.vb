Partial Class FBManUC
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FBManUC))
        Dim GridBackgroundElement76 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim GridColor25 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim GridBackgroundElement77 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim GridColor26 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim GridBackgroundElement78 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim GridColor27 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim GridBackgroundElement79 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim GridColor28 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim GridBackgroundElement80 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim GridColor29 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel7 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SuperTabItem5 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBoxDBLoc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TokenEditor1 = New DevComponents.DotNetBar.Controls.TokenEditor()
        Me.FolderView1 = New LogicNP.FolderViewControl.FolderView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BTN_AddGroup = New System.Windows.Forms.Button()
        Me.BTN_RemoveGroup = New System.Windows.Forms.Button()
        Me.BTN_ImportFB = New System.Windows.Forms.Button()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.TC_FamilyBrwoser = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.CT_User = New DevComponents.DotNetBar.Controls.ComboTree()
        Me.CT_GroupSelector = New DevComponents.DotNetBar.Controls.ComboTree()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Btn_removeuserGroup = New System.Windows.Forms.Button()
        Me.BTN_CopyUserGroup = New System.Windows.Forms.Button()
        Me.Btn_AddUserGroup = New System.Windows.Forms.Button()
        Me.AdvTree2 = New DevComponents.AdvTree.AdvTree()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBx_IconSize = New System.Windows.Forms.TextBox()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel12 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.TextBox_IconSize = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SwitchButton_TabHanded = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SwitchButton_ShowStartTab = New DevComponents.DotNetBar.Controls.SwitchButton()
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
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SwitchButton_FavouritesTab = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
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
        Me.Button9 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SuperTabItem7 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel9 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControl3 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel18 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.superGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.GridColumn6 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn7 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn8 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.SuperTabItem10 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel23 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem15 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel22 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem14 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel19 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem12 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel20 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem13 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel21 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem3 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel8 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SuperTabControl2 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel14 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.advTree_IndexedFamilies = New DevComponents.AdvTree.AdvTree()
        Me.NodeConnector2 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.SuperTabItem9 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel16 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.advTree_InvalidFamilies = New DevComponents.AdvTree.AdvTree()
        Me.NodeConnector3 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle3 = New DevComponents.DotNetBar.ElementStyle()
        Me.tab = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel17 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.advTree_InIndexedFamilies = New DevComponents.AdvTree.AdvTree()
        Me.NodeConnector4 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle4 = New DevComponents.DotNetBar.ElementStyle()
        Me.SuperTabItem11 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel15 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel10 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem4 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel11 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem6 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CMS_CollectionRMC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MetricCollectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImperialCollectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BothMetricImperialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CMS_RemoveSelectedFamiliesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_RenameSubFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CMS_RemoveSubFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScreenCaptureFamilyIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerIndexSnoop = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BKWker_CheckFamStatus = New System.ComponentModel.BackgroundWorker()
        Me.BKWker_UpdateSearchCtrl = New System.ComponentModel.BackgroundWorker()
        Me.BKWKer_IndexSelected = New System.ComponentModel.BackgroundWorker()
        Me.Lbl_ProgressReport_Line_One = New System.Windows.Forms.Label()
        Me.Lbl_ProgressReport_Line_Two = New System.Windows.Forms.Label()
        Me.BKWKer_DBManager = New System.ComponentModel.BackgroundWorker()
        Me.BKWker_ImportExistingFB = New System.ComponentModel.BackgroundWorker()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Btn_ErroLog = New System.Windows.Forms.Button()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.CMS_AddBlankSubFld = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Btn_RemoveSel = New System.Windows.Forms.Button()
        Me.Btn_AddSel = New System.Windows.Forms.Button()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel7.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        CType(Me.TC_FamilyBrwoser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TC_FamilyBrwoser.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.AdvTree2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuperTabControlPanel12.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel9.SuspendLayout()
        CType(Me.SuperTabControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl3.SuspendLayout()
        Me.SuperTabControlPanel18.SuspendLayout()
        Me.SuperTabControlPanel8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.SuperTabControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl2.SuspendLayout()
        Me.SuperTabControlPanel14.SuspendLayout()
        CType(Me.advTree_IndexedFamilies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel16.SuspendLayout()
        CType(Me.advTree_InvalidFamilies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel17.SuspendLayout()
        CType(Me.advTree_InIndexedFamilies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.CMS_CollectionRMC.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SuperTabControl1
        '
        Me.SuperTabControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel7)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel12)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel9)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel8)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel10)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel11)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SuperTabControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = True
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(1378, 779)
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.TabIndex = 4
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem5, Me.SuperTabItem2, Me.SuperTabItem3, Me.SuperTabItem4, Me.SuperTabItem6, Me.SuperTabItem7})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.WinMediaPlayer12
        Me.SuperTabControl1.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel7
        '
        Me.SuperTabControlPanel7.Controls.Add(Me.DataGridView1)
        Me.SuperTabControlPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel7.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel7.Name = "SuperTabControlPanel7"
        Me.SuperTabControlPanel7.Size = New System.Drawing.Size(1378, 754)
        Me.SuperTabControlPanel7.TabIndex = 0
        Me.SuperTabControlPanel7.TabItem = Me.SuperTabItem5
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.DataGridView1.Location = New System.Drawing.Point(13, 14)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.DataGridView1.Size = New System.Drawing.Size(1350, 727)
        Me.DataGridView1.TabIndex = 0
        '
        'SuperTabItem5
        '
        Me.SuperTabItem5.AttachedControl = Me.SuperTabControlPanel7
        Me.SuperTabItem5.GlobalItem = False
        Me.SuperTabItem5.Name = "SuperTabItem5"
        Me.SuperTabItem5.Text = "User Manager"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.Label4)
        Me.SuperTabControlPanel1.Controls.Add(Me.Label3)
        Me.SuperTabControlPanel1.Controls.Add(Me.CheckBox1)
        Me.SuperTabControlPanel1.Controls.Add(Me.Button1)
        Me.SuperTabControlPanel1.Controls.Add(Me.TextBoxDBLoc)
        Me.SuperTabControlPanel1.Controls.Add(Me.Label2)
        Me.SuperTabControlPanel1.Controls.Add(Me.TokenEditor1)
        Me.SuperTabControlPanel1.Controls.Add(Me.FolderView1)
        Me.SuperTabControlPanel1.Controls.Add(Me.GroupBox3)
        Me.SuperTabControlPanel1.Controls.Add(Me.GroupBox2)
        Me.SuperTabControlPanel1.Controls.Add(Me.PanelEx1)
        Me.SuperTabControlPanel1.Controls.Add(Me.CT_User)
        Me.SuperTabControlPanel1.Controls.Add(Me.CT_GroupSelector)
        Me.SuperTabControlPanel1.Controls.Add(Me.GroupBox1)
        Me.SuperTabControlPanel1.Controls.Add(Me.AdvTree2)
        Me.SuperTabControlPanel1.Controls.Add(Me.GroupBox4)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(1378, 754)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(338, 723)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(338, 705)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Label3"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox1.Location = New System.Drawing.Point(342, 722)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(202, 17)
        Me.CheckBox1.TabIndex = 23
        Me.CheckBox1.Text = "Automatically Index Selected Families"
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(295, 719)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 21)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBoxDBLoc
        '
        Me.TextBoxDBLoc.Enabled = False
        Me.TextBoxDBLoc.Location = New System.Drawing.Point(10, 719)
        Me.TextBoxDBLoc.Name = "TextBoxDBLoc"
        Me.TextBoxDBLoc.Size = New System.Drawing.Size(278, 20)
        Me.TextBoxDBLoc.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(14, 699)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Data Base Location."
        '
        'TokenEditor1
        '
        Me.TokenEditor1.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.TokenEditor1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TokenEditor1.DropDownButtonVisible = True
        Me.TokenEditor1.Location = New System.Drawing.Point(794, 715)
        Me.TokenEditor1.Name = "TokenEditor1"
        Me.TokenEditor1.Separators.Add(";")
        Me.TokenEditor1.Separators.Add(",")
        Me.TokenEditor1.Size = New System.Drawing.Size(557, 21)
        Me.TokenEditor1.TabIndex = 13
        Me.TokenEditor1.WatermarkFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TokenEditor1.WatermarkText = "Search..."
        '
        'FolderView1
        '
        Me.FolderView1.AllowDragDrop = False
        Me.FolderView1.AllowNodeRenaming = False
        Me.FolderView1.Location = New System.Drawing.Point(342, 45)
        Me.FolderView1.Name = "FolderView1"
        Me.FolderView1.QueryHasSubFolders = True
        Me.FolderView1.ShowContextMenus = False
        Me.FolderView1.ShowFiles = True
        Me.FolderView1.ShowSpecialFolders = False
        Me.FolderView1.ShowUIDialogs = False
        Me.FolderView1.Size = New System.Drawing.Size(443, 650)
        Me.FolderView1.TabIndex = 8
        Me.FolderView1.Text = "FolderView1"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(342, 24)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(443, 21)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Family Selection"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.BTN_AddGroup)
        Me.GroupBox2.Controls.Add(Me.BTN_RemoveGroup)
        Me.GroupBox2.Controls.Add(Me.BTN_ImportFB)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 134)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(311, 89)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Groups"
        '
        'BTN_AddGroup
        '
        Me.BTN_AddGroup.Enabled = False
        Me.BTN_AddGroup.Location = New System.Drawing.Point(6, 20)
        Me.BTN_AddGroup.Name = "BTN_AddGroup"
        Me.BTN_AddGroup.Size = New System.Drawing.Size(79, 24)
        Me.BTN_AddGroup.TabIndex = 0
        Me.BTN_AddGroup.Text = "Add"
        Me.BTN_AddGroup.UseVisualStyleBackColor = True
        '
        'BTN_RemoveGroup
        '
        Me.BTN_RemoveGroup.Enabled = False
        Me.BTN_RemoveGroup.Location = New System.Drawing.Point(91, 20)
        Me.BTN_RemoveGroup.Name = "BTN_RemoveGroup"
        Me.BTN_RemoveGroup.Size = New System.Drawing.Size(79, 24)
        Me.BTN_RemoveGroup.TabIndex = 1
        Me.BTN_RemoveGroup.Text = "Remove"
        Me.BTN_RemoveGroup.UseVisualStyleBackColor = True
        '
        'BTN_ImportFB
        '
        Me.BTN_ImportFB.Location = New System.Drawing.Point(6, 51)
        Me.BTN_ImportFB.Name = "BTN_ImportFB"
        Me.BTN_ImportFB.Size = New System.Drawing.Size(163, 24)
        Me.BTN_ImportFB.TabIndex = 5
        Me.BTN_ImportFB.Text = "Import exisitng Fb Setup"
        Me.BTN_ImportFB.UseVisualStyleBackColor = True
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.TC_FamilyBrwoser)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Location = New System.Drawing.Point(807, 134)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(544, 560)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 6
        Me.PanelEx1.Text = "PanelEx1"
        '
        'TC_FamilyBrwoser
        '
        Me.TC_FamilyBrwoser.BackColor = System.Drawing.SystemColors.Control
        Me.TC_FamilyBrwoser.CloseButtonOnTabsAlwaysDisplayed = False
        Me.TC_FamilyBrwoser.CloseButtonOnTabsVisible = True
        Me.TC_FamilyBrwoser.ControlBox.CloseBox.Name = ""
        Me.TC_FamilyBrwoser.ControlBox.MenuBox.Name = ""
        Me.TC_FamilyBrwoser.ControlBox.Name = ""
        Me.TC_FamilyBrwoser.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TC_FamilyBrwoser.ControlBox.MenuBox, Me.TC_FamilyBrwoser.ControlBox.CloseBox})
        Me.TC_FamilyBrwoser.Controls.Add(Me.SuperTabControlPanel6)
        Me.TC_FamilyBrwoser.Controls.Add(Me.SuperTabControlPanel5)
        Me.TC_FamilyBrwoser.Controls.Add(Me.SuperTabControlPanel4)
        Me.TC_FamilyBrwoser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC_FamilyBrwoser.ForeColor = System.Drawing.Color.Transparent
        Me.TC_FamilyBrwoser.Location = New System.Drawing.Point(0, 0)
        Me.TC_FamilyBrwoser.Name = "TC_FamilyBrwoser"
        Me.TC_FamilyBrwoser.ReorderTabsEnabled = True
        Me.TC_FamilyBrwoser.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TC_FamilyBrwoser.SelectedTabIndex = 0
        Me.TC_FamilyBrwoser.Size = New System.Drawing.Size(544, 560)
        Me.TC_FamilyBrwoser.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.TC_FamilyBrwoser.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TC_FamilyBrwoser.TabIndex = 2
        Me.TC_FamilyBrwoser.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.WinMediaPlayer12
        Me.TC_FamilyBrwoser.Text = "SuperTabControl2"
        '
        'SuperTabControlPanel6
        '
        Me.SuperTabControlPanel6.CanvasColor = System.Drawing.Color.Transparent
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(534, 560)
        Me.SuperTabControlPanel6.TabIndex = 0
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(534, 560)
        Me.SuperTabControlPanel5.TabIndex = 2
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(534, 560)
        Me.SuperTabControlPanel4.TabIndex = 1
        '
        'CT_User
        '
        Me.CT_User.BackColor = System.Drawing.SystemColors.Window
        Me.CT_User.BackgroundStyle.Class = "TextBoxBorder"
        Me.CT_User.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CT_User.ButtonDropDown.Visible = True
        Me.CT_User.DropDownHeight = 400
        Me.CT_User.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.CT_User.Location = New System.Drawing.Point(807, 55)
        Me.CT_User.Name = "CT_User"
        Me.CT_User.Size = New System.Drawing.Size(351, 24)
        Me.CT_User.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CT_User.TabIndex = 5
        '
        'CT_GroupSelector
        '
        Me.CT_GroupSelector.BackColor = System.Drawing.SystemColors.Window
        Me.CT_GroupSelector.BackgroundStyle.Class = "TextBoxBorder"
        Me.CT_GroupSelector.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CT_GroupSelector.ButtonDropDown.Visible = True
        Me.CT_GroupSelector.DropDownHeight = 400
        Me.CT_GroupSelector.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.CT_GroupSelector.Location = New System.Drawing.Point(807, 103)
        Me.CT_GroupSelector.Name = "CT_GroupSelector"
        Me.CT_GroupSelector.Size = New System.Drawing.Size(351, 24)
        Me.CT_GroupSelector.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CT_GroupSelector.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.Btn_removeuserGroup)
        Me.GroupBox1.Controls.Add(Me.BTN_CopyUserGroup)
        Me.GroupBox1.Controls.Add(Me.Btn_AddUserGroup)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 103)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Group Collections"
        '
        'Btn_removeuserGroup
        '
        Me.Btn_removeuserGroup.Location = New System.Drawing.Point(6, 61)
        Me.Btn_removeuserGroup.Name = "Btn_removeuserGroup"
        Me.Btn_removeuserGroup.Size = New System.Drawing.Size(117, 24)
        Me.Btn_removeuserGroup.TabIndex = 4
        Me.Btn_removeuserGroup.Text = "Remove Collection"
        Me.Btn_removeuserGroup.UseVisualStyleBackColor = True
        '
        'BTN_CopyUserGroup
        '
        Me.BTN_CopyUserGroup.Location = New System.Drawing.Point(129, 61)
        Me.BTN_CopyUserGroup.Name = "BTN_CopyUserGroup"
        Me.BTN_CopyUserGroup.Size = New System.Drawing.Size(117, 24)
        Me.BTN_CopyUserGroup.TabIndex = 3
        Me.BTN_CopyUserGroup.Text = "Copy Collection"
        Me.BTN_CopyUserGroup.UseVisualStyleBackColor = True
        '
        'Btn_AddUserGroup
        '
        Me.Btn_AddUserGroup.Location = New System.Drawing.Point(6, 31)
        Me.Btn_AddUserGroup.Name = "Btn_AddUserGroup"
        Me.Btn_AddUserGroup.Size = New System.Drawing.Size(117, 24)
        Me.Btn_AddUserGroup.TabIndex = 2
        Me.Btn_AddUserGroup.Text = "Add Collection"
        Me.Btn_AddUserGroup.UseVisualStyleBackColor = True
        '
        'AdvTree2
        '
        Me.AdvTree2.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTree2.BackColor = System.Drawing.SystemColors.Window
        Me.AdvTree2.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTree2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTree2.CellEdit = True
        Me.AdvTree2.GridRowLines = True
        Me.AdvTree2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AdvTree2.Location = New System.Drawing.Point(10, 229)
        Me.AdvTree2.Name = "AdvTree2"
        Me.AdvTree2.NodesConnector = Me.NodeConnector1
        Me.AdvTree2.NodeStyle = Me.ElementStyle2
        Me.AdvTree2.PathSeparator = ";"
        Me.AdvTree2.Size = New System.Drawing.Size(311, 465)
        Me.AdvTree2.Styles.Add(Me.ElementStyle2)
        Me.AdvTree2.TabIndex = 0
        Me.AdvTree2.Text = "AdvTree2"
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle2
        '
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.TextColor = System.Drawing.SystemColors.ControlText
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.White
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.txtBx_IconSize)
        Me.GroupBox4.Location = New System.Drawing.Point(794, 24)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(568, 678)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Family Browser Preview"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(386, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Icon Size"
        '
        'txtBx_IconSize
        '
        Me.txtBx_IconSize.Location = New System.Drawing.Point(389, 82)
        Me.txtBx_IconSize.Name = "txtBx_IconSize"
        Me.txtBx_IconSize.Size = New System.Drawing.Size(91, 20)
        Me.txtBx_IconSize.TabIndex = 0
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "Content Manager"
        '
        'SuperTabControlPanel12
        '
        Me.SuperTabControlPanel12.Controls.Add(Me.GroupBox10)
        Me.SuperTabControlPanel12.Controls.Add(Me.GroupBox9)
        Me.SuperTabControlPanel12.Controls.Add(Me.GroupBox8)
        Me.SuperTabControlPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel12.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel12.Name = "SuperTabControlPanel12"
        Me.SuperTabControlPanel12.Size = New System.Drawing.Size(1378, 754)
        Me.SuperTabControlPanel12.TabIndex = 0
        Me.SuperTabControlPanel12.TabItem = Me.SuperTabItem7
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.TextBox_IconSize)
        Me.GroupBox10.Controls.Add(Me.Label18)
        Me.GroupBox10.Controls.Add(Me.SwitchButton_TabHanded)
        Me.GroupBox10.Location = New System.Drawing.Point(749, 406)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(628, 348)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "User Setting"
        '
        'TextBox_IconSize
        '
        Me.TextBox_IconSize.Location = New System.Drawing.Point(49, 111)
        Me.TextBox_IconSize.Name = "TextBox_IconSize"
        Me.TextBox_IconSize.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_IconSize.TabIndex = 4
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(148, 63)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(133, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Tabs Left or Right Handed"
        '
        'SwitchButton_TabHanded
        '
        Me.SwitchButton_TabHanded.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_TabHanded.Location = New System.Drawing.Point(49, 50)
        Me.SwitchButton_TabHanded.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_TabHanded.Name = "SwitchButton_TabHanded"
        Me.SwitchButton_TabHanded.OffText = "Left"
        Me.SwitchButton_TabHanded.OnText = "Right"
        Me.SwitchButton_TabHanded.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_TabHanded.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_TabHanded.TabIndex = 2
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label17)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_ShowStartTab)
        Me.GroupBox9.Controls.Add(Me.Label13)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_ShowRefreshIcon)
        Me.GroupBox9.Controls.Add(Me.Label12)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_ShowLiveIcon)
        Me.GroupBox9.Controls.Add(Me.Label11)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_ShowRevitVerIcon)
        Me.GroupBox9.Controls.Add(Me.Label9)
        Me.GroupBox9.Controls.Add(Me.TextBoxX1)
        Me.GroupBox9.Controls.Add(Me.ComboBoxEx1)
        Me.GroupBox9.Controls.Add(Me.Label8)
        Me.GroupBox9.Controls.Add(Me.Label7)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_FamiliesCount)
        Me.GroupBox9.Controls.Add(Me.Label6)
        Me.GroupBox9.Controls.Add(Me.SwitchButton_FavouritesTab)
        Me.GroupBox9.Location = New System.Drawing.Point(2, 406)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(741, 347)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Global Settings"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(583, 210)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(81, 13)
        Me.Label17.TabIndex = 15
        Me.Label17.Text = "Show Start Tab"
        '
        'SwitchButton_ShowStartTab
        '
        Me.SwitchButton_ShowStartTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowStartTab.Location = New System.Drawing.Point(513, 197)
        Me.SwitchButton_ShowStartTab.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowStartTab.Name = "SwitchButton_ShowStartTab"
        Me.SwitchButton_ShowStartTab.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_ShowStartTab.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowStartTab.TabIndex = 14
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(583, 159)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Show Refresh Icon"
        '
        'SwitchButton_ShowRefreshIcon
        '
        Me.SwitchButton_ShowRefreshIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowRefreshIcon.Location = New System.Drawing.Point(513, 146)
        Me.SwitchButton_ShowRefreshIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowRefreshIcon.Name = "SwitchButton_ShowRefreshIcon"
        Me.SwitchButton_ShowRefreshIcon.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_ShowRefreshIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowRefreshIcon.TabIndex = 12
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(583, 111)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(113, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Show Live Folder Icon"
        '
        'SwitchButton_ShowLiveIcon
        '
        Me.SwitchButton_ShowLiveIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowLiveIcon.Location = New System.Drawing.Point(513, 97)
        Me.SwitchButton_ShowLiveIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowLiveIcon.Name = "SwitchButton_ShowLiveIcon"
        Me.SwitchButton_ShowLiveIcon.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_ShowLiveIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowLiveIcon.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(583, 63)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(124, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Show Revit Version Icon"
        '
        'SwitchButton_ShowRevitVerIcon
        '
        Me.SwitchButton_ShowRevitVerIcon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_ShowRevitVerIcon.Location = New System.Drawing.Point(513, 50)
        Me.SwitchButton_ShowRevitVerIcon.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_ShowRevitVerIcon.Name = "SwitchButton_ShowRevitVerIcon"
        Me.SwitchButton_ShowRevitVerIcon.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_ShowRevitVerIcon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_ShowRevitVerIcon.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(118, 257)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(147, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Limit Search Results Showing"
        '
        'TextBoxX1
        '
        Me.TextBoxX1.BackColor = System.Drawing.Color.White
        Me.TextBoxX1.Border.Class = "TextBoxBorder"
        Me.TextBoxX1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxX1.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxX1.ForeColor = System.Drawing.Color.Black
        Me.TextBoxX1.Location = New System.Drawing.Point(47, 241)
        Me.TextBoxX1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxX1.Multiline = True
        Me.TextBoxX1.Name = "TextBoxX1"
        Me.TextBoxX1.PreventEnterBeep = True
        Me.TextBoxX1.Size = New System.Drawing.Size(58, 31)
        Me.TextBoxX1.TabIndex = 6
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.ItemHeight = 23
        Me.ComboBoxEx1.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2})
        Me.ComboBoxEx1.Location = New System.Drawing.Point(47, 197)
        Me.ComboBoxEx1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Size = New System.Drawing.Size(58, 29)
        Me.ComboBoxEx1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ComboBoxEx1.TabIndex = 5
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
        Me.Label8.Location = New System.Drawing.Point(118, 197)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(118, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Default New User Type"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(118, 97)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(147, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Show Families Count on Tabs"
        '
        'SwitchButton_FamiliesCount
        '
        Me.SwitchButton_FamiliesCount.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_FamiliesCount.Location = New System.Drawing.Point(47, 94)
        Me.SwitchButton_FamiliesCount.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_FamiliesCount.Name = "SwitchButton_FamiliesCount"
        Me.SwitchButton_FamiliesCount.Size = New System.Drawing.Size(66, 31)
        Me.SwitchButton_FamiliesCount.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_FamiliesCount.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(118, 63)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(108, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Show Favourites Tab"
        '
        'SwitchButton_FavouritesTab
        '
        Me.SwitchButton_FavouritesTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchButton_FavouritesTab.Location = New System.Drawing.Point(47, 50)
        Me.SwitchButton_FavouritesTab.Margin = New System.Windows.Forms.Padding(2)
        Me.SwitchButton_FavouritesTab.Name = "SwitchButton_FavouritesTab"
        Me.SwitchButton_FavouritesTab.Size = New System.Drawing.Size(67, 31)
        Me.SwitchButton_FavouritesTab.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchButton_FavouritesTab.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TextBox1)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.LicInfo_DaysLeft)
        Me.GroupBox8.Controls.Add(Me.LicInfo_SVersion)
        Me.GroupBox8.Controls.Add(Me.LicInfo_IVersion)
        Me.GroupBox8.Controls.Add(Me.LicInfo_LType)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Controls.Add(Me.Label10)
        Me.GroupBox8.Controls.Add(Me.Button9)
        Me.GroupBox8.Controls.Add(Me.PictureBox1)
        Me.GroupBox8.Location = New System.Drawing.Point(0, 10)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(743, 393)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "About"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(177, 315)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(229, 13)
        Me.TextBox1.TabIndex = 13
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(37, 318)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Activation Key"
        '
        'LicInfo_DaysLeft
        '
        Me.LicInfo_DaysLeft.AutoSize = True
        Me.LicInfo_DaysLeft.Location = New System.Drawing.Point(174, 287)
        Me.LicInfo_DaysLeft.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_DaysLeft.Name = "LicInfo_DaysLeft"
        Me.LicInfo_DaysLeft.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_DaysLeft.TabIndex = 11
        Me.LicInfo_DaysLeft.Text = "Subscription Days Left"
        '
        'LicInfo_SVersion
        '
        Me.LicInfo_SVersion.AutoSize = True
        Me.LicInfo_SVersion.Location = New System.Drawing.Point(174, 258)
        Me.LicInfo_SVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_SVersion.Name = "LicInfo_SVersion"
        Me.LicInfo_SVersion.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_SVersion.TabIndex = 10
        Me.LicInfo_SVersion.Text = "Subscription Days Left"
        '
        'LicInfo_IVersion
        '
        Me.LicInfo_IVersion.AutoSize = True
        Me.LicInfo_IVersion.Location = New System.Drawing.Point(174, 230)
        Me.LicInfo_IVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_IVersion.Name = "LicInfo_IVersion"
        Me.LicInfo_IVersion.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_IVersion.TabIndex = 9
        Me.LicInfo_IVersion.Text = "Subscription Days Left"
        '
        'LicInfo_LType
        '
        Me.LicInfo_LType.AutoSize = True
        Me.LicInfo_LType.Location = New System.Drawing.Point(174, 205)
        Me.LicInfo_LType.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LicInfo_LType.Name = "LicInfo_LType"
        Me.LicInfo_LType.Size = New System.Drawing.Size(113, 13)
        Me.LicInfo_LType.TabIndex = 8
        Me.LicInfo_LType.Text = "Subscription Days Left"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(37, 287)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(113, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Subscription Days Left"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(37, 258)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(118, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Latest Avaiable Version"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(37, 230)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Instaleld Version"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(37, 205)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(71, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "License Type"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(568, 334)
        Me.Button9.Margin = New System.Windows.Forms.Padding(2)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(118, 41)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "Button9"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 16)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(578, 150)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'SuperTabItem7
        '
        Me.SuperTabItem7.AttachedControl = Me.SuperTabControlPanel12
        Me.SuperTabItem7.GlobalItem = False
        Me.SuperTabItem7.Name = "SuperTabItem7"
        Me.SuperTabItem7.Text = "About/Settings"
        '
        'SuperTabControlPanel9
        '
        Me.SuperTabControlPanel9.Controls.Add(Me.SuperTabControl3)
        Me.SuperTabControlPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel9.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel9.Name = "SuperTabControlPanel9"
        Me.SuperTabControlPanel9.Size = New System.Drawing.Size(1378, 755)
        Me.SuperTabControlPanel9.TabIndex = 0
        Me.SuperTabControlPanel9.TabItem = Me.SuperTabItem3
        '
        'SuperTabControl3
        '
        Me.SuperTabControl3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SuperTabControl3.ControlBox.CloseBox.Name = ""
        Me.SuperTabControl3.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl3.ControlBox.Name = ""
        Me.SuperTabControl3.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl3.ControlBox.MenuBox, Me.SuperTabControl3.ControlBox.CloseBox})
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel18)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel23)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel22)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel19)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel20)
        Me.SuperTabControl3.Controls.Add(Me.SuperTabControlPanel21)
        Me.SuperTabControl3.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl3.Location = New System.Drawing.Point(13, 17)
        Me.SuperTabControl3.Name = "SuperTabControl3"
        Me.SuperTabControl3.ReorderTabsEnabled = True
        Me.SuperTabControl3.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl3.SelectedTabIndex = 0
        Me.SuperTabControl3.Size = New System.Drawing.Size(1355, 690)
        Me.SuperTabControl3.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl3.TabIndex = 15
        Me.SuperTabControl3.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem10, Me.SuperTabItem13, Me.SuperTabItem12, Me.SuperTabItem14, Me.SuperTabItem15})
        Me.SuperTabControl3.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.WinMediaPlayer12
        Me.SuperTabControl3.Text = "SuperTabControl3"
        '
        'SuperTabControlPanel18
        '
        Me.SuperTabControlPanel18.Controls.Add(Me.superGridControl1)
        Me.SuperTabControlPanel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel18.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel18.Name = "SuperTabControlPanel18"
        Me.SuperTabControlPanel18.Size = New System.Drawing.Size(1355, 665)
        Me.SuperTabControlPanel18.TabIndex = 0
        Me.SuperTabControlPanel18.TabItem = Me.SuperTabItem10
        '
        'superGridControl1
        '
        Me.superGridControl1.BackColor = System.Drawing.Color.White
        Me.superGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.superGridControl1.ForeColor = System.Drawing.Color.Black
        Me.superGridControl1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.superGridControl1.Location = New System.Drawing.Point(0, 0)
        Me.superGridControl1.Name = "superGridControl1"
        Me.superGridControl1.PrimaryGrid.AllowRowHeaderResize = True
        Me.superGridControl1.PrimaryGrid.AllowRowResize = True
        Me.superGridControl1.PrimaryGrid.ColumnHeader.FilterImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleRight
        Me.superGridControl1.PrimaryGrid.ColumnHeader.FilterImageVisibility = DevComponents.DotNetBar.SuperGrid.ImageVisibility.Auto
        Me.superGridControl1.PrimaryGrid.ColumnHeader.RowHeight = 35
        Me.superGridControl1.PrimaryGrid.ColumnHeader.SortImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn6)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn7)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn8)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.superGridControl1.PrimaryGrid.DefaultRowHeight = 24
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.FilterColumnHeaderStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        GridColor25.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer))}
        GridBackgroundElement76.BackColorBlend = GridColor25
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Default.Background = GridBackgroundElement76
        GridColor26.Colors = New System.Drawing.Color() {CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(236, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(253, Byte), Integer)), System.Drawing.Color)}
        GridColor26.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        GridBackgroundElement77.BackColorBlend = GridColor26
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Default.GroupBoxBackground = GridBackgroundElement77
        GridColor27.Colors = New System.Drawing.Color() {CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer)), System.Drawing.Color)}
        GridColor27.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        GridBackgroundElement78.BackColorBlend = GridColor27
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.MouseOver.GroupBoxBackground = GridBackgroundElement78
        GridColor28.Colors = New System.Drawing.Color() {CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer)), System.Drawing.Color)}
        GridColor28.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        GridBackgroundElement79.BackColorBlend = GridColor28
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Selected.GroupBoxBackground = GridBackgroundElement79
        GridColor29.Colors = New System.Drawing.Color() {CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color), CType(System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer)), System.Drawing.Color)}
        GridBackgroundElement80.BackColorBlend = GridColor29
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.SelectedMouseOver.GroupBoxBackground = GridBackgroundElement80
        Me.superGridControl1.PrimaryGrid.EnableColumnFiltering = True
        Me.superGridControl1.PrimaryGrid.EnableFiltering = True
        Me.superGridControl1.PrimaryGrid.EnableRowFiltering = True
        Me.superGridControl1.PrimaryGrid.Filter.Visible = True
        Me.superGridControl1.PrimaryGrid.GroupByRow.FilterImageVisibility = DevComponents.DotNetBar.SuperGrid.ImageVisibility.Never
        Me.superGridControl1.PrimaryGrid.GroupByRow.Visible = True
        Me.superGridControl1.PrimaryGrid.NullString = "<<null>>"
        Me.superGridControl1.PrimaryGrid.RowHeaderWidth = 45
        Me.superGridControl1.PrimaryGrid.ShowRowGridIndex = True
        Me.superGridControl1.ShowCustomFilterHelp = False
        Me.superGridControl1.Size = New System.Drawing.Size(1355, 665)
        Me.superGridControl1.TabIndex = 5
        Me.superGridControl1.Text = "superGridControl1"
        '
        'GridColumn6
        '
        Me.GridColumn6.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn6.Name = "Image"
        '
        'GridColumn7
        '
        Me.GridColumn7.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn7.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.GridColumn7.Name = "Family Name"
        '
        'GridColumn8
        '
        Me.GridColumn8.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn8.Name = "Family Path"
        '
        'GridColumn1
        '
        Me.GridColumn1.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn1.Name = "FamilyID"
        '
        'GridColumn2
        '
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.GridColumn2.Name = "Version"
        '
        'SuperTabItem10
        '
        Me.SuperTabItem10.AttachedControl = Me.SuperTabControlPanel18
        Me.SuperTabItem10.GlobalItem = False
        Me.SuperTabItem10.Name = "SuperTabItem10"
        Me.SuperTabItem10.Tag = "0"
        Me.SuperTabItem10.Text = "Families"
        '
        'SuperTabControlPanel23
        '
        Me.SuperTabControlPanel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel23.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel23.Name = "SuperTabControlPanel23"
        Me.SuperTabControlPanel23.Size = New System.Drawing.Size(1355, 663)
        Me.SuperTabControlPanel23.TabIndex = 0
        Me.SuperTabControlPanel23.TabItem = Me.SuperTabItem15
        '
        'SuperTabItem15
        '
        Me.SuperTabItem15.AttachedControl = Me.SuperTabControlPanel23
        Me.SuperTabItem15.GlobalItem = False
        Me.SuperTabItem15.Name = "SuperTabItem15"
        Me.SuperTabItem15.Text = "Insert Data"
        '
        'SuperTabControlPanel22
        '
        Me.SuperTabControlPanel22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel22.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel22.Name = "SuperTabControlPanel22"
        Me.SuperTabControlPanel22.Size = New System.Drawing.Size(1355, 663)
        Me.SuperTabControlPanel22.TabIndex = 0
        Me.SuperTabControlPanel22.TabItem = Me.SuperTabItem14
        '
        'SuperTabItem14
        '
        Me.SuperTabItem14.AttachedControl = Me.SuperTabControlPanel22
        Me.SuperTabItem14.GlobalItem = False
        Me.SuperTabItem14.Name = "SuperTabItem14"
        Me.SuperTabItem14.Text = "Tags"
        '
        'SuperTabControlPanel19
        '
        Me.SuperTabControlPanel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel19.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel19.Name = "SuperTabControlPanel19"
        Me.SuperTabControlPanel19.Size = New System.Drawing.Size(1355, 663)
        Me.SuperTabControlPanel19.TabIndex = 0
        Me.SuperTabControlPanel19.TabItem = Me.SuperTabItem12
        '
        'SuperTabItem12
        '
        Me.SuperTabItem12.AttachedControl = Me.SuperTabControlPanel19
        Me.SuperTabItem12.GlobalItem = False
        Me.SuperTabItem12.Name = "SuperTabItem12"
        Me.SuperTabItem12.Tag = "0"
        Me.SuperTabItem12.Text = "Search Data"
        '
        'SuperTabControlPanel20
        '
        Me.SuperTabControlPanel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel20.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel20.Name = "SuperTabControlPanel20"
        Me.SuperTabControlPanel20.Size = New System.Drawing.Size(1355, 663)
        Me.SuperTabControlPanel20.TabIndex = 0
        Me.SuperTabControlPanel20.TabItem = Me.SuperTabItem13
        '
        'SuperTabItem13
        '
        Me.SuperTabItem13.AttachedControl = Me.SuperTabControlPanel20
        Me.SuperTabItem13.GlobalItem = False
        Me.SuperTabItem13.Name = "SuperTabItem13"
        Me.SuperTabItem13.Tag = "0"
        Me.SuperTabItem13.Text = "Users"
        '
        'SuperTabControlPanel21
        '
        Me.SuperTabControlPanel21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel21.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel21.Name = "SuperTabControlPanel21"
        Me.SuperTabControlPanel21.Size = New System.Drawing.Size(1355, 690)
        Me.SuperTabControlPanel21.TabIndex = 1
        '
        'SuperTabItem3
        '
        Me.SuperTabItem3.AttachedControl = Me.SuperTabControlPanel9
        Me.SuperTabItem3.GlobalItem = False
        Me.SuperTabItem3.Name = "SuperTabItem3"
        Me.SuperTabItem3.Text = "DB Manager"
        Me.SuperTabItem3.Visible = False
        '
        'SuperTabControlPanel8
        '
        Me.SuperTabControlPanel8.Controls.Add(Me.Label5)
        Me.SuperTabControlPanel8.Controls.Add(Me.GroupBox7)
        Me.SuperTabControlPanel8.Controls.Add(Me.GroupBox6)
        Me.SuperTabControlPanel8.Controls.Add(Me.Button3)
        Me.SuperTabControlPanel8.Controls.Add(Me.GroupBox5)
        Me.SuperTabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel8.Location = New System.Drawing.Point(0, 23)
        Me.SuperTabControlPanel8.Name = "SuperTabControlPanel8"
        Me.SuperTabControlPanel8.Size = New System.Drawing.Size(1378, 755)
        Me.SuperTabControlPanel8.TabIndex = 0
        Me.SuperTabControlPanel8.TabItem = Me.SuperTabItem2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(13, 646)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Label5"
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.Button6)
        Me.GroupBox7.Controls.Add(Me.Button7)
        Me.GroupBox7.Location = New System.Drawing.Point(1008, 672)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(235, 69)
        Me.GroupBox7.TabIndex = 3
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Familes not Indexed"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(115, 26)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(107, 38)
        Me.Button6.TabIndex = 1
        Me.Button6.Text = "Uncheck all"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(4, 26)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(107, 38)
        Me.Button7.TabIndex = 0
        Me.Button7.Text = "Check all"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.Button5)
        Me.GroupBox6.Controls.Add(Me.Button4)
        Me.GroupBox6.Location = New System.Drawing.Point(769, 672)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(235, 69)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Out of Sync Families"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(115, 26)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(107, 38)
        Me.Button5.TabIndex = 1
        Me.Button5.Text = "Uncheck all"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(4, 26)
        Me.Button4.Margin = New System.Windows.Forms.Padding(2)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(107, 38)
        Me.Button4.TabIndex = 0
        Me.Button4.Text = "Check all"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(1257, 698)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(107, 38)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "Index Selected Families"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.SuperTabControl2)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 15)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(1353, 621)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        '
        'SuperTabControl2
        '
        Me.SuperTabControl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SuperTabControl2.ControlBox.CloseBox.Name = ""
        Me.SuperTabControl2.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl2.ControlBox.Name = ""
        Me.SuperTabControl2.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl2.ControlBox.MenuBox, Me.SuperTabControl2.ControlBox.CloseBox})
        Me.SuperTabControl2.Controls.Add(Me.SuperTabControlPanel14)
        Me.SuperTabControl2.Controls.Add(Me.SuperTabControlPanel16)
        Me.SuperTabControl2.Controls.Add(Me.SuperTabControlPanel17)
        Me.SuperTabControl2.Controls.Add(Me.SuperTabControlPanel15)
        Me.SuperTabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControl2.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl2.Location = New System.Drawing.Point(3, 16)
        Me.SuperTabControl2.Name = "SuperTabControl2"
        Me.SuperTabControl2.ReorderTabsEnabled = True
        Me.SuperTabControl2.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl2.SelectedTabIndex = 0
        Me.SuperTabControl2.Size = New System.Drawing.Size(1347, 602)
        Me.SuperTabControl2.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl2.TabIndex = 14
        Me.SuperTabControl2.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem9, Me.tab, Me.SuperTabItem11})
        Me.SuperTabControl2.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.WinMediaPlayer12
        Me.SuperTabControl2.Text = "SuperTabControl2"
        '
        'SuperTabControlPanel14
        '
        Me.SuperTabControlPanel14.Controls.Add(Me.advTree_IndexedFamilies)
        Me.SuperTabControlPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel14.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel14.Name = "SuperTabControlPanel14"
        Me.SuperTabControlPanel14.Size = New System.Drawing.Size(1347, 577)
        Me.SuperTabControlPanel14.TabIndex = 0
        Me.SuperTabControlPanel14.TabItem = Me.SuperTabItem9
        '
        'advTree_IndexedFamilies
        '
        Me.advTree_IndexedFamilies.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.advTree_IndexedFamilies.AlternateRowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.advTree_IndexedFamilies.BackColor = System.Drawing.SystemColors.Window
        Me.advTree_IndexedFamilies.BackgroundStyle.Class = "TreeBorderKey"
        Me.advTree_IndexedFamilies.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.advTree_IndexedFamilies.ColumnsVisible = False
        Me.advTree_IndexedFamilies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.advTree_IndexedFamilies.DragDropEnabled = False
        Me.advTree_IndexedFamilies.GridRowLines = True
        Me.advTree_IndexedFamilies.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.advTree_IndexedFamilies.Location = New System.Drawing.Point(0, 0)
        Me.advTree_IndexedFamilies.Name = "advTree_IndexedFamilies"
        Me.advTree_IndexedFamilies.NodesConnector = Me.NodeConnector2
        Me.advTree_IndexedFamilies.NodeStyle = Me.ElementStyle1
        Me.advTree_IndexedFamilies.PathSeparator = ";"
        Me.advTree_IndexedFamilies.SelectionBox = False
        Me.advTree_IndexedFamilies.Size = New System.Drawing.Size(1347, 577)
        Me.advTree_IndexedFamilies.Styles.Add(Me.ElementStyle1)
        Me.advTree_IndexedFamilies.TabIndex = 0
        Me.advTree_IndexedFamilies.Text = "AdvTree1"
        '
        'NodeConnector2
        '
        Me.NodeConnector2.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'SuperTabItem9
        '
        Me.SuperTabItem9.AttachedControl = Me.SuperTabControlPanel14
        Me.SuperTabItem9.GlobalItem = False
        Me.SuperTabItem9.Name = "SuperTabItem9"
        Me.SuperTabItem9.Tag = "0"
        Me.SuperTabItem9.Text = "Synchronized Families"
        '
        'SuperTabControlPanel16
        '
        Me.SuperTabControlPanel16.Controls.Add(Me.advTree_InvalidFamilies)
        Me.SuperTabControlPanel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel16.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel16.Name = "SuperTabControlPanel16"
        Me.SuperTabControlPanel16.Size = New System.Drawing.Size(1349, 577)
        Me.SuperTabControlPanel16.TabIndex = 0
        Me.SuperTabControlPanel16.TabItem = Me.tab
        '
        'advTree_InvalidFamilies
        '
        Me.advTree_InvalidFamilies.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.advTree_InvalidFamilies.AlternateRowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.advTree_InvalidFamilies.BackColor = System.Drawing.SystemColors.Window
        Me.advTree_InvalidFamilies.BackgroundStyle.Class = "TreeBorderKey"
        Me.advTree_InvalidFamilies.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.advTree_InvalidFamilies.ColumnsVisible = False
        Me.advTree_InvalidFamilies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.advTree_InvalidFamilies.DragDropEnabled = False
        Me.advTree_InvalidFamilies.GridRowLines = True
        Me.advTree_InvalidFamilies.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.advTree_InvalidFamilies.Location = New System.Drawing.Point(0, 0)
        Me.advTree_InvalidFamilies.Name = "advTree_InvalidFamilies"
        Me.advTree_InvalidFamilies.NodesConnector = Me.NodeConnector3
        Me.advTree_InvalidFamilies.NodeStyle = Me.ElementStyle3
        Me.advTree_InvalidFamilies.PathSeparator = ";"
        Me.advTree_InvalidFamilies.SelectionBox = False
        Me.advTree_InvalidFamilies.Size = New System.Drawing.Size(1349, 577)
        Me.advTree_InvalidFamilies.Styles.Add(Me.ElementStyle3)
        Me.advTree_InvalidFamilies.TabIndex = 1
        Me.advTree_InvalidFamilies.Text = "AdvTree1"
        '
        'NodeConnector3
        '
        Me.NodeConnector3.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle3
        '
        Me.ElementStyle3.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle3.Name = "ElementStyle3"
        Me.ElementStyle3.TextColor = System.Drawing.SystemColors.ControlText
        '
        'tab
        '
        Me.tab.AttachedControl = Me.SuperTabControlPanel16
        Me.tab.GlobalItem = False
        Me.tab.Name = "tab"
        Me.tab.Tag = "0"
        Me.tab.Text = "Un Synchronized Families"
        '
        'SuperTabControlPanel17
        '
        Me.SuperTabControlPanel17.Controls.Add(Me.advTree_InIndexedFamilies)
        Me.SuperTabControlPanel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel17.Location = New System.Drawing.Point(0, 25)
        Me.SuperTabControlPanel17.Name = "SuperTabControlPanel17"
        Me.SuperTabControlPanel17.Size = New System.Drawing.Size(1349, 577)
        Me.SuperTabControlPanel17.TabIndex = 0
        Me.SuperTabControlPanel17.TabItem = Me.SuperTabItem11
        '
        'advTree_InIndexedFamilies
        '
        Me.advTree_InIndexedFamilies.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.advTree_InIndexedFamilies.AlternateRowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.advTree_InIndexedFamilies.BackColor = System.Drawing.SystemColors.Window
        Me.advTree_InIndexedFamilies.BackgroundStyle.Class = "TreeBorderKey"
        Me.advTree_InIndexedFamilies.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.advTree_InIndexedFamilies.ColumnsVisible = False
        Me.advTree_InIndexedFamilies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.advTree_InIndexedFamilies.DragDropEnabled = False
        Me.advTree_InIndexedFamilies.GridRowLines = True
        Me.advTree_InIndexedFamilies.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.advTree_InIndexedFamilies.Location = New System.Drawing.Point(0, 0)
        Me.advTree_InIndexedFamilies.Name = "advTree_InIndexedFamilies"
        Me.advTree_InIndexedFamilies.NodesConnector = Me.NodeConnector4
        Me.advTree_InIndexedFamilies.NodeStyle = Me.ElementStyle4
        Me.advTree_InIndexedFamilies.PathSeparator = ";"
        Me.advTree_InIndexedFamilies.SelectionBox = False
        Me.advTree_InIndexedFamilies.Size = New System.Drawing.Size(1349, 577)
        Me.advTree_InIndexedFamilies.Styles.Add(Me.ElementStyle4)
        Me.advTree_InIndexedFamilies.TabIndex = 1
        Me.advTree_InIndexedFamilies.Text = "AdvTree1"
        '
        'NodeConnector4
        '
        Me.NodeConnector4.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle4
        '
        Me.ElementStyle4.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle4.Name = "ElementStyle4"
        Me.ElementStyle4.TextColor = System.Drawing.SystemColors.ControlText
        '
        'SuperTabItem11
        '
        Me.SuperTabItem11.AttachedControl = Me.SuperTabControlPanel17
        Me.SuperTabItem11.GlobalItem = False
        Me.SuperTabItem11.Name = "SuperTabItem11"
        Me.SuperTabItem11.Tag = "0"
        Me.SuperTabItem11.Text = "Families Not Indexed"
        '
        'SuperTabControlPanel15
        '
        Me.SuperTabControlPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel15.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel15.Name = "SuperTabControlPanel15"
        Me.SuperTabControlPanel15.Size = New System.Drawing.Size(1347, 602)
        Me.SuperTabControlPanel15.TabIndex = 1
        '
        'SuperTabItem2
        '
        Me.SuperTabItem2.AttachedControl = Me.SuperTabControlPanel8
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.Text = "Search Manager"
        '
        'SuperTabControlPanel10
        '
        Me.SuperTabControlPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel10.Location = New System.Drawing.Point(0, 19)
        Me.SuperTabControlPanel10.Name = "SuperTabControlPanel10"
        Me.SuperTabControlPanel10.Size = New System.Drawing.Size(1380, 759)
        Me.SuperTabControlPanel10.TabIndex = 0
        Me.SuperTabControlPanel10.TabItem = Me.SuperTabItem4
        '
        'SuperTabItem4
        '
        Me.SuperTabItem4.AttachedControl = Me.SuperTabControlPanel10
        Me.SuperTabItem4.GlobalItem = False
        Me.SuperTabItem4.Name = "SuperTabItem4"
        Me.SuperTabItem4.Text = "Requests Manager"
        Me.SuperTabItem4.Visible = False
        '
        'SuperTabControlPanel11
        '
        Me.SuperTabControlPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel11.Location = New System.Drawing.Point(0, 19)
        Me.SuperTabControlPanel11.Name = "SuperTabControlPanel11"
        Me.SuperTabControlPanel11.Size = New System.Drawing.Size(1380, 759)
        Me.SuperTabControlPanel11.TabIndex = 0
        Me.SuperTabControlPanel11.TabItem = Me.SuperTabItem6
        '
        'SuperTabItem6
        '
        Me.SuperTabItem6.AttachedControl = Me.SuperTabControlPanel11
        Me.SuperTabItem6.GlobalItem = False
        Me.SuperTabItem6.Name = "SuperTabItem6"
        Me.SuperTabItem6.Text = "Analytics"
        Me.SuperTabItem6.Visible = False
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(1378, 779)
        Me.SuperTabControlPanel2.TabIndex = 0
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(1378, 779)
        Me.SuperTabControlPanel3.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "CMS_CollectionRMC"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(226, 26)
        Me.ContextMenuStrip1.Text = "Metric Collection"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(225, 22)
        Me.ToolStripMenuItem1.Text = "Rename Tab - (Double Click)"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CMS_CollectionRMC
        '
        Me.CMS_CollectionRMC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MetricCollectionToolStripMenuItem, Me.ImperialCollectionToolStripMenuItem, Me.ToolStripSeparator1, Me.BothMetricImperialToolStripMenuItem})
        Me.CMS_CollectionRMC.Name = "CMS_CollectionRMC"
        Me.CMS_CollectionRMC.Size = New System.Drawing.Size(185, 76)
        Me.CMS_CollectionRMC.Text = "Metric Collection"
        '
        'MetricCollectionToolStripMenuItem
        '
        Me.MetricCollectionToolStripMenuItem.Name = "MetricCollectionToolStripMenuItem"
        Me.MetricCollectionToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.MetricCollectionToolStripMenuItem.Text = "Metric Collection"
        '
        'ImperialCollectionToolStripMenuItem
        '
        Me.ImperialCollectionToolStripMenuItem.Name = "ImperialCollectionToolStripMenuItem"
        Me.ImperialCollectionToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ImperialCollectionToolStripMenuItem.Text = "Imperial Collection"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(181, 6)
        '
        'BothMetricImperialToolStripMenuItem
        '
        Me.BothMetricImperialToolStripMenuItem.Name = "BothMetricImperialToolStripMenuItem"
        Me.BothMetricImperialToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.BothMetricImperialToolStripMenuItem.Text = "Both Metric/Imperial"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripSeparator2, Me.CMS_RemoveSelectedFamiliesToolStripMenuItem, Me.ToolStripSeparator3, Me.ToolStripMenuItem3, Me.ScreenCaptureFamilyIconToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "CMS_CollectionRMC"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(265, 104)
        Me.ContextMenuStrip2.Text = "Metric Collection"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(264, 22)
        Me.ToolStripMenuItem2.Text = "Family Details  (Middle mouse click)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(261, 6)
        '
        'CMS_RemoveSelectedFamiliesToolStripMenuItem
        '
        Me.CMS_RemoveSelectedFamiliesToolStripMenuItem.Name = "CMS_RemoveSelectedFamiliesToolStripMenuItem"
        Me.CMS_RemoveSelectedFamiliesToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.CMS_RemoveSelectedFamiliesToolStripMenuItem.Text = "Remove Selected Families"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(261, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS_RenameSubFolder, Me.ToolStripMenuItem4, Me.ToolStripSeparator4, Me.CMS_RemoveSubFolder})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(264, 22)
        Me.ToolStripMenuItem3.Text = "Sub Folders"
        '
        'CMS_RenameSubFolder
        '
        Me.CMS_RenameSubFolder.Name = "CMS_RenameSubFolder"
        Me.CMS_RenameSubFolder.Size = New System.Drawing.Size(192, 22)
        Me.CMS_RenameSubFolder.Text = "Rename Sub Folder"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(192, 22)
        Me.ToolStripMenuItem4.Text = "Add Empty Sub Folder"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(189, 6)
        '
        'CMS_RemoveSubFolder
        '
        Me.CMS_RemoveSubFolder.Name = "CMS_RemoveSubFolder"
        Me.CMS_RemoveSubFolder.Size = New System.Drawing.Size(192, 22)
        Me.CMS_RemoveSubFolder.Text = "Remove Sub Folder"
        '
        'ScreenCaptureFamilyIconToolStripMenuItem
        '
        Me.ScreenCaptureFamilyIconToolStripMenuItem.Name = "ScreenCaptureFamilyIconToolStripMenuItem"
        Me.ScreenCaptureFamilyIconToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ScreenCaptureFamilyIconToolStripMenuItem.Text = "Screen Capture Family Icon"
        '
        'TimerIndexSnoop
        '
        Me.TimerIndexSnoop.Interval = 1000
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'BKWker_CheckFamStatus
        '
        Me.BKWker_CheckFamStatus.WorkerReportsProgress = True
        Me.BKWker_CheckFamStatus.WorkerSupportsCancellation = True
        '
        'BKWker_UpdateSearchCtrl
        '
        Me.BKWker_UpdateSearchCtrl.WorkerReportsProgress = True
        Me.BKWker_UpdateSearchCtrl.WorkerSupportsCancellation = True
        '
        'BKWKer_IndexSelected
        '
        Me.BKWKer_IndexSelected.WorkerReportsProgress = True
        Me.BKWKer_IndexSelected.WorkerSupportsCancellation = True
        '
        'Lbl_ProgressReport_Line_One
        '
        Me.Lbl_ProgressReport_Line_One.AutoSize = True
        Me.Lbl_ProgressReport_Line_One.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_ProgressReport_Line_One.Location = New System.Drawing.Point(13, 793)
        Me.Lbl_ProgressReport_Line_One.Name = "Lbl_ProgressReport_Line_One"
        Me.Lbl_ProgressReport_Line_One.Size = New System.Drawing.Size(0, 13)
        Me.Lbl_ProgressReport_Line_One.TabIndex = 32
        '
        'Lbl_ProgressReport_Line_Two
        '
        Me.Lbl_ProgressReport_Line_Two.AutoSize = True
        Me.Lbl_ProgressReport_Line_Two.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_ProgressReport_Line_Two.Location = New System.Drawing.Point(14, 814)
        Me.Lbl_ProgressReport_Line_Two.Name = "Lbl_ProgressReport_Line_Two"
        Me.Lbl_ProgressReport_Line_Two.Size = New System.Drawing.Size(0, 13)
        Me.Lbl_ProgressReport_Line_Two.TabIndex = 33
        '
        'BKWKer_DBManager
        '
        Me.BKWKer_DBManager.WorkerReportsProgress = True
        '
        'BKWker_ImportExistingFB
        '
        Me.BKWker_ImportExistingFB.WorkerReportsProgress = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(1245, 793)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(123, 35)
        Me.Button8.TabIndex = 34
        Me.Button8.Text = "Close"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Btn_ErroLog
        '
        Me.Btn_ErroLog.BackColor = System.Drawing.Color.Red
        Me.Btn_ErroLog.Location = New System.Drawing.Point(1108, 793)
        Me.Btn_ErroLog.Name = "Btn_ErroLog"
        Me.Btn_ErroLog.Size = New System.Drawing.Size(123, 35)
        Me.Btn_ErroLog.TabIndex = 35
        Me.Btn_ErroLog.Text = "Error Log"
        Me.Btn_ErroLog.UseVisualStyleBackColor = False
        Me.Btn_ErroLog.Visible = False
        '
        'CMS_AddBlankSubFld
        '
        Me.CMS_AddBlankSubFld.Name = "CMS_AddBlankSubFld"
        Me.CMS_AddBlankSubFld.Size = New System.Drawing.Size(61, 4)
        Me.CMS_AddBlankSubFld.Text = "Add Blank Sub Folder"
        '
        'Btn_RemoveSel
        '
        Me.Btn_RemoveSel.Location = New System.Drawing.Point(12, 793)
        Me.Btn_RemoveSel.Name = "Btn_RemoveSel"
        Me.Btn_RemoveSel.Size = New System.Drawing.Size(149, 35)
        Me.Btn_RemoveSel.TabIndex = 36
        Me.Btn_RemoveSel.Text = "Remove Selected Users"
        Me.Btn_RemoveSel.UseVisualStyleBackColor = True
        Me.Btn_RemoveSel.Visible = False
        '
        'Btn_AddSel
        '
        Me.Btn_AddSel.Location = New System.Drawing.Point(167, 793)
        Me.Btn_AddSel.Name = "Btn_AddSel"
        Me.Btn_AddSel.Size = New System.Drawing.Size(149, 35)
        Me.Btn_AddSel.TabIndex = 37
        Me.Btn_AddSel.Text = "Add Users"
        Me.Btn_AddSel.UseVisualStyleBackColor = True
        Me.Btn_AddSel.Visible = False
        '
        'FBManUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1378, 838)
        Me.Controls.Add(Me.Btn_AddSel)
        Me.Controls.Add(Me.Btn_RemoveSel)
        Me.Controls.Add(Me.Btn_ErroLog)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Lbl_ProgressReport_Line_Two)
        Me.Controls.Add(Me.Lbl_ProgressReport_Line_One)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FBManUC"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Family Browser Manager"
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel7.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        CType(Me.TC_FamilyBrwoser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TC_FamilyBrwoser.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.AdvTree2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.SuperTabControlPanel12.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel9.ResumeLayout(False)
        CType(Me.SuperTabControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl3.ResumeLayout(False)
        Me.SuperTabControlPanel18.ResumeLayout(False)
        Me.SuperTabControlPanel8.ResumeLayout(False)
        Me.SuperTabControlPanel8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.SuperTabControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl2.ResumeLayout(False)
        Me.SuperTabControlPanel14.ResumeLayout(False)
        CType(Me.advTree_IndexedFamilies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel16.ResumeLayout(False)
        CType(Me.advTree_InvalidFamilies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel17.ResumeLayout(False)
        CType(Me.advTree_InIndexedFamilies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.CMS_CollectionRMC.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

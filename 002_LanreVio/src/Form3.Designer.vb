<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
    Inherits DevComponents.DotNetBar.Metro.MetroForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3))
        Dim MetroTileFrame1 As DevComponents.DotNetBar.Metro.MetroTileFrame = New DevComponents.DotNetBar.Metro.MetroTileFrame()
        Dim MetroTileFrame2 As DevComponents.DotNetBar.Metro.MetroTileFrame = New DevComponents.DotNetBar.Metro.MetroTileFrame()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.MetroTilePanel1 = New DevComponents.DotNetBar.Metro.MetroTilePanel()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.MetroTileItem1 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem3 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem5 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem4 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem2 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.SuspendLayout()
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(198, Byte), Integer)))
        '
        'MetroTilePanel1
        '
        Me.MetroTilePanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MetroTilePanel1.BackgroundStyle.Class = "MetroTilePanel"
        Me.MetroTilePanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTilePanel1.ContainerControlProcessDialogKey = True
        Me.MetroTilePanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MetroTilePanel1.DragDropSupport = True
        Me.MetroTilePanel1.EnableDragDrop = True
        Me.MetroTilePanel1.ForeColor = System.Drawing.Color.Black
        Me.MetroTilePanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.MetroTilePanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MetroTilePanel1.Location = New System.Drawing.Point(0, 219)
        Me.MetroTilePanel1.Name = "MetroTilePanel1"
        Me.MetroTilePanel1.Size = New System.Drawing.Size(633, 311)
        Me.MetroTilePanel1.TabIndex = 0
        Me.MetroTilePanel1.Text = "MetroTilePanel1"
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.ItemSpacing = 5
        Me.ItemContainer1.KeyboardNavigationEnabled = False
        Me.ItemContainer1.MultiLine = True
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MetroTileItem1, Me.MetroTileItem3, Me.MetroTileItem5, Me.MetroTileItem4, Me.MetroTileItem2})
        Me.ItemContainer1.TitleStyle.Class = "MetroTileGroupTitle"
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.TitleText = "Apps"
        '
        'MetroTileItem1
        '
        Me.MetroTileItem1.AutoRotateFramesInterval = 5000
        MetroTileFrame1.Text = "allows you to select multiple families at once and apply/remove tags to those fa" &
    "milies in bulk"
        MetroTileFrame1.TileColor = CType(2, DevComponents.DotNetBar.Metro.eMetroTileColor)
        MetroTileFrame1.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        MetroTileFrame1.TitleText = "Multi Tagger"
        MetroTileFrame1.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        MetroTileFrame1.TitleTextColor = System.Drawing.Color.Black
        MetroTileFrame1.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetroTileItem1.Frames.Add(MetroTileFrame1)
        Me.MetroTileItem1.Image = My.Resources.Resources.tags
        Me.MetroTileItem1.ImageIndent = New System.Drawing.Point(5, 0)
        Me.MetroTileItem1.ImageTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        Me.MetroTileItem1.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Center
        Me.MetroTileItem1.Name = "MetroTileItem1"
        Me.MetroTileItem1.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem1.TileColor = CType(2, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem1.TileSize = New System.Drawing.Size(200, 100)
        Me.MetroTileItem1.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem1.TitleText = "Multi Tagger"
        Me.MetroTileItem1.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem1.TitleTextColor = System.Drawing.Color.Black
        Me.MetroTileItem1.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'MetroTileItem3
        '
        Me.MetroTileItem3.Image = My.Resources.Resources.file_tree__1_
        Me.MetroTileItem3.ImageIndent = New System.Drawing.Point(0, -5)
        Me.MetroTileItem3.ImageTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        Me.MetroTileItem3.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.MetroTileItem3.Name = "MetroTileItem3"
        Me.MetroTileItem3.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem3.TileColor = CType(5, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem3.TileSize = New System.Drawing.Size(200, 100)
        Me.MetroTileItem3.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem3.TitleText = "File Pather"
        Me.MetroTileItem3.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem3.TitleTextColor = System.Drawing.Color.Black
        Me.MetroTileItem3.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'MetroTileItem5
        '
        Me.MetroTileItem5.Image = My.Resources.Resources.raise_your_hand_to_ask
        Me.MetroTileItem5.ImageTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        Me.MetroTileItem5.Name = "MetroTileItem5"
        Me.MetroTileItem5.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem5.TileColor = CType(0, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem5.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem5.TitleText = "User Manager Pro"
        Me.MetroTileItem5.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem5.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'MetroTileItem4
        '
        Me.MetroTileItem4.AutoRotateFramesInterval = 5000
        MetroTileFrame2.Text = "Click here to get latest version."
        MetroTileFrame2.TileColor = CType(14, DevComponents.DotNetBar.Metro.eMetroTileColor)
        MetroTileFrame2.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        MetroTileFrame2.TitleText = "Version Info"
        MetroTileFrame2.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        MetroTileFrame2.TitleTextColor = System.Drawing.Color.Black
        MetroTileFrame2.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetroTileItem4.Frames.Add(MetroTileFrame2)
        Me.MetroTileItem4.Name = "MetroTileItem4"
        Me.MetroTileItem4.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem4.Text = "Installed Version: Retrieving..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Latest Version:     Retrieving..."
        Me.MetroTileItem4.TileColor = CType(14, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem4.TileSize = New System.Drawing.Size(200, 100)
        Me.MetroTileItem4.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem4.TitleText = "Version Info"
        Me.MetroTileItem4.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem4.TitleTextColor = System.Drawing.Color.Black
        Me.MetroTileItem4.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'MetroTileItem2
        '
        Me.MetroTileItem2.Image = My.Resources.Resources.IELogo
        Me.MetroTileItem2.ImageIndent = New System.Drawing.Point(0, -5)
        Me.MetroTileItem2.ImageTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        Me.MetroTileItem2.Name = "MetroTileItem2"
        Me.MetroTileItem2.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem2.TileColor = CType(0, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem2.TileSize = New System.Drawing.Size(100, 100)
        Me.MetroTileItem2.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem2.TitleText = "Home"
        Me.MetroTileItem2.TitleTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem2.TitleTextColor = System.Drawing.Color.White
        Me.MetroTileItem2.TitleTextFont = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'LabelX1
        '
        Me.LabelX1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelX1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Location = New System.Drawing.Point(13, 13)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(608, 174)
        Me.LabelX1.TabIndex = 1
        Me.LabelX1.Text = resources.GetString("LabelX1.Text")
        Me.LabelX1.WordWrap = True
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(633, 530)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.MetroTilePanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Family Browser Apps"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents MetroTilePanel1 As DevComponents.DotNetBar.Metro.MetroTilePanel
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents MetroTileItem1 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem2 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem3 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem4 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents MetroTileItem5 As DevComponents.DotNetBar.Metro.MetroTileItem
End Class

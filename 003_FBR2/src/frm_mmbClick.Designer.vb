<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_mmbClick
    Inherits System.Windows.Forms.Form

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
        Me.RatingStar_Average = New DevComponents.DotNetBar.Controls.RatingStar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TokenEditor1 = New DevComponents.DotNetBar.Controls.TokenEditor()
        Me.Lbl_FileName = New System.Windows.Forms.Label()
        Me.Lbl_FilePath = New System.Windows.Forms.Label()
        Me.Lbl_FileSize = New System.Windows.Forms.Label()
        Me.Lbl_DateCreated = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.TypesCol = New DevComponents.AdvTree.AdvTree()
        Me.ColumnHeader1 = New DevComponents.AdvTree.ColumnHeader()
        Me.ColumnHeader2 = New DevComponents.AdvTree.ColumnHeader()
        Me.ColumnHeader5 = New DevComponents.AdvTree.ColumnHeader()
        Me.ColumnHeader6 = New DevComponents.AdvTree.ColumnHeader()
        Me.Node1 = New DevComponents.AdvTree.Node()
        Me.Cell1 = New DevComponents.AdvTree.Cell()
        Me.ColumnHeader3 = New DevComponents.AdvTree.ColumnHeader()
        Me.ColumnHeader4 = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.BalloonTip1 = New DevComponents.DotNetBar.BalloonTip()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Lbl_PLacedinProj = New System.Windows.Forms.Label()
        Me.Lbl_LoadedInPro = New System.Windows.Forms.Label()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        CType(Me.TypesCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RatingStar_Average
        '
        Me.RatingStar_Average.AutoSize = True
        Me.RatingStar_Average.AverageRating = 3.75R
        '
        '
        '
        Me.RatingStar_Average.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RatingStar_Average.Location = New System.Drawing.Point(24, 214)
        Me.RatingStar_Average.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RatingStar_Average.Name = "RatingStar_Average"
        Me.RatingStar_Average.Size = New System.Drawing.Size(147, 26)
        Me.RatingStar_Average.TabIndex = 0
        Me.RatingStar_Average.Text = "4.5"
        Me.RatingStar_Average.TextColor = System.Drawing.Color.Empty
        Me.RatingStar_Average.TextSpacing = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(997, 964)
        Me.Button1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(138, 42)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TokenEditor1
        '
        '
        '
        '
        Me.TokenEditor1.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.TokenEditor1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TokenEditor1.DropDownButtonVisible = True
        Me.TokenEditor1.Location = New System.Drawing.Point(22, 299)
        Me.TokenEditor1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TokenEditor1.Name = "TokenEditor1"
        Me.TokenEditor1.Separators.Add(";")
        Me.TokenEditor1.Separators.Add(",")
        Me.TokenEditor1.Size = New System.Drawing.Size(1111, 30)
        Me.TokenEditor1.TabIndex = 3
        Me.TokenEditor1.WatermarkFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TokenEditor1.WatermarkText = "Tags..."
        '
        'Lbl_FileName
        '
        Me.Lbl_FileName.AutoSize = True
        Me.Lbl_FileName.Location = New System.Drawing.Point(359, 31)
        Me.Lbl_FileName.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_FileName.Name = "Lbl_FileName"
        Me.Lbl_FileName.Size = New System.Drawing.Size(106, 25)
        Me.Lbl_FileName.TabIndex = 5
        Me.Lbl_FileName.Text = "File Name:"
        '
        'Lbl_FilePath
        '
        Me.Lbl_FilePath.AutoSize = True
        Me.Lbl_FilePath.Location = New System.Drawing.Point(359, 79)
        Me.Lbl_FilePath.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_FilePath.Name = "Lbl_FilePath"
        Me.Lbl_FilePath.Size = New System.Drawing.Size(94, 25)
        Me.Lbl_FilePath.TabIndex = 6
        Me.Lbl_FilePath.Text = "File Path:"
        '
        'Lbl_FileSize
        '
        Me.Lbl_FileSize.AutoSize = True
        Me.Lbl_FileSize.Location = New System.Drawing.Point(359, 129)
        Me.Lbl_FileSize.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_FileSize.Name = "Lbl_FileSize"
        Me.Lbl_FileSize.Size = New System.Drawing.Size(93, 25)
        Me.Lbl_FileSize.TabIndex = 7
        Me.Lbl_FileSize.Text = "File Size:"
        '
        'Lbl_DateCreated
        '
        Me.Lbl_DateCreated.AutoSize = True
        Me.Lbl_DateCreated.Location = New System.Drawing.Point(359, 177)
        Me.Lbl_DateCreated.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_DateCreated.Name = "Lbl_DateCreated"
        Me.Lbl_DateCreated.Size = New System.Drawing.Size(134, 25)
        Me.Lbl_DateCreated.TabIndex = 8
        Me.Lbl_DateCreated.Text = "Date Created:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(218, 177)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(138, 25)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Date Modified:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(218, 129)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 25)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "File Size:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(218, 79)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 25)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "File Path:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(218, 31)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 25)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "File Name:"
        '
        'SuperTabControl1
        '
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Location = New System.Drawing.Point(24, 349)
        Me.SuperTabControl1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = True
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(1111, 600)
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.TabIndex = 13
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.VisualStudio2008Document
        Me.SuperTabControl1.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.TypesCol)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 41)
        Me.SuperTabControlPanel2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(1111, 559)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItem1
        '
        'TypesCol
        '
        Me.TypesCol.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.TypesCol.AlternateRowColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TypesCol.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.TypesCol.BackgroundStyle.Class = "TreeBorderKey"
        Me.TypesCol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TypesCol.Columns.Add(Me.ColumnHeader1)
        Me.TypesCol.Columns.Add(Me.ColumnHeader2)
        Me.TypesCol.Columns.Add(Me.ColumnHeader5)
        Me.TypesCol.Columns.Add(Me.ColumnHeader6)
        Me.TypesCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TypesCol.DragDropEnabled = False
        Me.TypesCol.GridRowLines = True
        Me.TypesCol.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.TypesCol.Location = New System.Drawing.Point(0, 0)
        Me.TypesCol.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TypesCol.Name = "TypesCol"
        Me.TypesCol.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1})
        Me.TypesCol.NodesConnector = Me.NodeConnector1
        Me.TypesCol.NodeStyle = Me.ElementStyle1
        Me.TypesCol.PathSeparator = ";"
        Me.TypesCol.SelectionBox = False
        Me.TypesCol.Size = New System.Drawing.Size(1111, 559)
        Me.TypesCol.Styles.Add(Me.ElementStyle1)
        Me.TypesCol.TabIndex = 0
        Me.TypesCol.Text = "AdvTree1"
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Name = "ColumnHeader1"
        Me.ColumnHeader1.Text = "Paramater Name"
        Me.ColumnHeader1.Width.Absolute = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Name = "ColumnHeader2"
        Me.ColumnHeader2.Text = "Paramater Value"
        Me.ColumnHeader2.Width.Absolute = 150
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Name = "ColumnHeader5"
        Me.ColumnHeader5.Text = "Parameter Type"
        Me.ColumnHeader5.Width.Absolute = 150
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Name = "ColumnHeader6"
        Me.ColumnHeader6.Text = "Paramater Unit"
        Me.ColumnHeader6.Width.Absolute = 150
        '
        'Node1
        '
        Me.Node1.Cells.Add(Me.Cell1)
        Me.Node1.Name = "Node1"
        Me.Node1.NodesColumns.Add(Me.ColumnHeader3)
        Me.Node1.NodesColumns.Add(Me.ColumnHeader4)
        '
        'Cell1
        '
        Me.Cell1.Name = "Cell1"
        Me.Cell1.StyleMouseOver = Nothing
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Name = "ColumnHeader3"
        Me.ColumnHeader3.Text = "Column"
        Me.ColumnHeader3.Width.Absolute = 150
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Name = "ColumnHeader4"
        Me.ColumnHeader4.Text = "Column"
        Me.ColumnHeader4.Width.Absolute = 150
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "SuperTabItem1"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControlPanel1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(1111, 600)
        Me.SuperTabControlPanel1.TabIndex = 1
        '
        'BalloonTip1
        '
        Me.BalloonTip1.Style = DevComponents.DotNetBar.eBallonStyle.Office2007Alert
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(22, 255)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(172, 25)
        Me.LinkLabel1.TabIndex = 14
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Star Rating Details"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(24, 24)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(171, 179)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(777, 964)
        Me.Button2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(209, 42)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Re Index Family"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(724, 177)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(262, 25)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "No Times Placed in Projects:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(724, 129)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(289, 25)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "No. Times Loaded into Projects:"
        '
        'Lbl_PLacedinProj
        '
        Me.Lbl_PLacedinProj.AutoSize = True
        Me.Lbl_PLacedinProj.Location = New System.Drawing.Point(1012, 177)
        Me.Lbl_PLacedinProj.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_PLacedinProj.Name = "Lbl_PLacedinProj"
        Me.Lbl_PLacedinProj.Size = New System.Drawing.Size(134, 25)
        Me.Lbl_PLacedinProj.TabIndex = 17
        Me.Lbl_PLacedinProj.Text = "Date Created:"
        '
        'Lbl_LoadedInPro
        '
        Me.Lbl_LoadedInPro.AutoSize = True
        Me.Lbl_LoadedInPro.Location = New System.Drawing.Point(1012, 129)
        Me.Lbl_LoadedInPro.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lbl_LoadedInPro.Name = "Lbl_LoadedInPro"
        Me.Lbl_LoadedInPro.Size = New System.Drawing.Size(93, 25)
        Me.Lbl_LoadedInPro.TabIndex = 16
        Me.Lbl_LoadedInPro.Text = "File Size:"
        '
        'frm_mmbClick
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(168.0!, 168.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1157, 1025)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Lbl_PLacedinProj)
        Me.Controls.Add(Me.Lbl_LoadedInPro)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Lbl_DateCreated)
        Me.Controls.Add(Me.Lbl_FileSize)
        Me.Controls.Add(Me.Lbl_FilePath)
        Me.Controls.Add(Me.Lbl_FileName)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TokenEditor1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.RatingStar_Average)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_mmbClick"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Family Details"
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        CType(Me.TypesCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RatingStar_Average As DevComponents.DotNetBar.Controls.RatingStar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TokenEditor1 As DevComponents.DotNetBar.Controls.TokenEditor
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Lbl_FileName As System.Windows.Forms.Label
    Friend WithEvents Lbl_FilePath As System.Windows.Forms.Label
    Friend WithEvents Lbl_FileSize As System.Windows.Forms.Label
    Friend WithEvents Lbl_DateCreated As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents BalloonTip1 As DevComponents.DotNetBar.BalloonTip
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents TypesCol As DevComponents.AdvTree.AdvTree
    Friend WithEvents ColumnHeader1 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ColumnHeader2 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents Node1 As DevComponents.AdvTree.Node
    Friend WithEvents Cell1 As DevComponents.AdvTree.Cell
    Friend WithEvents ColumnHeader3 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ColumnHeader4 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ColumnHeader5 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ColumnHeader6 As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Lbl_PLacedinProj As System.Windows.Forms.Label
    Friend WithEvents Lbl_LoadedInPro As System.Windows.Forms.Label
End Class

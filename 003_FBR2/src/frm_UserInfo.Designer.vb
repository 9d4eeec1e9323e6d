<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_UserInfo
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_UserInfo))
        Me.SuperValidator1 = New DevComponents.DotNetBar.Validator.SuperValidator()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Highlighter1 = New DevComponents.DotNetBar.Validator.Highlighter()
        Me.textBox_Email = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.RegularExpressionValidator1 = New DevComponents.DotNetBar.Validator.RegularExpressionValidator()
        Me.textBox_LastName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.RequiredFieldValidator2 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator("Your error message here.")
        Me.textBox_FirstName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.RequiredFieldValidator1 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator("Your error message here.")
        Me.TextBox_Company = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.labelX4 = New DevComponents.DotNetBar.LabelX()
        Me.labelX2 = New DevComponents.DotNetBar.LabelX()
        Me.labelX1 = New DevComponents.DotNetBar.LabelX()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBarX1 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SuperValidator1
        '
        Me.SuperValidator1.ContainerControl = Me
        Me.SuperValidator1.ErrorProvider = Me.ErrorProvider1
        Me.SuperValidator1.Highlighter = Me.Highlighter1
        Me.SuperValidator1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SuperValidator1.ValidationType = DevComponents.DotNetBar.Validator.eValidationType.ValidatingEventPerControl
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.Icon = CType(resources.GetObject("ErrorProvider1.Icon"), System.Drawing.Icon)
        '
        'Highlighter1
        '
        Me.Highlighter1.ContainerControl = Me
        Me.Highlighter1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'textBox_Email
        '
        '
        '
        '
        Me.textBox_Email.Border.Class = "TextBoxBorder"
        Me.textBox_Email.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textBox_Email.Location = New System.Drawing.Point(155, 336)
        Me.textBox_Email.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.textBox_Email.Name = "textBox_Email"
        Me.textBox_Email.Size = New System.Drawing.Size(290, 29)
        Me.textBox_Email.TabIndex = 4
        Me.SuperValidator1.SetValidator1(Me.textBox_Email, Me.RegularExpressionValidator1)
        '
        'RegularExpressionValidator1
        '
        Me.RegularExpressionValidator1.ErrorMessage = "Your error message here."
        Me.RegularExpressionValidator1.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        Me.RegularExpressionValidator1.ValidationExpression = "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2," &
    "9})$"
        '
        'textBox_LastName
        '
        '
        '
        '
        Me.textBox_LastName.Border.Class = "TextBoxBorder"
        Me.textBox_LastName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textBox_LastName.Location = New System.Drawing.Point(155, 236)
        Me.textBox_LastName.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.textBox_LastName.Name = "textBox_LastName"
        Me.textBox_LastName.Size = New System.Drawing.Size(290, 29)
        Me.textBox_LastName.TabIndex = 2
        Me.SuperValidator1.SetValidator1(Me.textBox_LastName, Me.RequiredFieldValidator2)
        '
        'RequiredFieldValidator2
        '
        Me.RequiredFieldValidator2.ErrorMessage = "Your error message here."
        Me.RequiredFieldValidator2.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'textBox_FirstName
        '
        '
        '
        '
        Me.textBox_FirstName.Border.Class = "TextBoxBorder"
        Me.textBox_FirstName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textBox_FirstName.Location = New System.Drawing.Point(155, 186)
        Me.textBox_FirstName.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.textBox_FirstName.Name = "textBox_FirstName"
        Me.textBox_FirstName.Size = New System.Drawing.Size(290, 29)
        Me.textBox_FirstName.TabIndex = 1
        Me.SuperValidator1.SetValidator1(Me.textBox_FirstName, Me.RequiredFieldValidator1)
        '
        'RequiredFieldValidator1
        '
        Me.RequiredFieldValidator1.ErrorMessage = "Your error message here."
        Me.RequiredFieldValidator1.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'TextBox_Company
        '
        '
        '
        '
        Me.TextBox_Company.Border.Class = "TextBoxBorder"
        Me.TextBox_Company.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBox_Company.Location = New System.Drawing.Point(155, 282)
        Me.TextBox_Company.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.TextBox_Company.Name = "TextBox_Company"
        Me.TextBox_Company.Size = New System.Drawing.Size(290, 29)
        Me.TextBox_Company.TabIndex = 3
        Me.SuperValidator1.SetValidator1(Me.TextBox_Company, Me.RequiredFieldValidator2)
        '
        'labelX4
        '
        Me.labelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX4.Location = New System.Drawing.Point(35, 331)
        Me.labelX4.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.labelX4.Name = "labelX4"
        Me.labelX4.Size = New System.Drawing.Size(108, 40)
        Me.labelX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2000
        Me.labelX4.TabIndex = 27
        Me.labelX4.Text = "E-Mail:"
        Me.labelX4.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'labelX2
        '
        Me.labelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX2.Location = New System.Drawing.Point(35, 231)
        Me.labelX2.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.labelX2.Name = "labelX2"
        Me.labelX2.Size = New System.Drawing.Size(108, 40)
        Me.labelX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2000
        Me.labelX2.TabIndex = 25
        Me.labelX2.Text = "Last Name:"
        Me.labelX2.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'labelX1
        '
        Me.labelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelX1.Location = New System.Drawing.Point(35, 180)
        Me.labelX1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.labelX1.Name = "labelX1"
        Me.labelX1.Size = New System.Drawing.Size(108, 40)
        Me.labelX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2000
        Me.labelX1.TabIndex = 23
        Me.labelX1.Text = "First Name:"
        Me.labelX1.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(314, 450)
        Me.Button1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(131, 49)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'LabelX3
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(35, 276)
        Me.LabelX3.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(108, 40)
        Me.LabelX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2000
        Me.LabelX3.TabIndex = 31
        Me.LabelX3.Text = "Company:"
        Me.LabelX3.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(13, 13)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(437, 158)
        Me.TextBox1.TabIndex = 32
        Me.TextBox1.Text = "Family Browser has not been registered yet." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Register to gain full access to Fa" & _
    "mily Browser Pro for a 21 day FREE Trial!"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(314, 391)
        Me.Button2.Margin = New System.Windows.Forms.Padding(5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(131, 49)
        Me.Button2.TabIndex = 33
        Me.Button2.Text = "Register"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'ProgressBarX1
        '
        '
        '
        '
        Me.ProgressBarX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX1.Location = New System.Drawing.Point(12, 391)
        Me.ProgressBarX1.Name = "ProgressBarX1"
        Me.ProgressBarX1.Size = New System.Drawing.Size(294, 49)
        Me.ProgressBarX1.TabIndex = 34
        Me.ProgressBarX1.TextVisible = True
        Me.ProgressBarX1.Visible = False
        '
        'frm_UserInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(168.0!, 168.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(473, 520)
        Me.Controls.Add(Me.ProgressBarX1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox_Company)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.textBox_Email)
        Me.Controls.Add(Me.labelX4)
        Me.Controls.Add(Me.textBox_LastName)
        Me.Controls.Add(Me.textBox_FirstName)
        Me.Controls.Add(Me.labelX2)
        Me.Controls.Add(Me.labelX1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_UserInfo"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Register Family Browser"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SuperValidator1 As DevComponents.DotNetBar.Validator.SuperValidator
    Private WithEvents textBox_Email As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents labelX4 As DevComponents.DotNetBar.LabelX
    Private WithEvents textBox_LastName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents RequiredFieldValidator2 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Private WithEvents textBox_FirstName As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents labelX2 As DevComponents.DotNetBar.LabelX
    Private WithEvents labelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents RegularExpressionValidator1 As DevComponents.DotNetBar.Validator.RegularExpressionValidator
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents Highlighter1 As DevComponents.DotNetBar.Validator.Highlighter
    Friend WithEvents RequiredFieldValidator1 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Private WithEvents TextBox_Company As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProgressBarX1 As DevComponents.DotNetBar.Controls.ProgressBarX
End Class

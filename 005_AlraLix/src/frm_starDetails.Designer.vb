<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_starDetails
    Inherits DevComponents.DotNetBar.RibbonForm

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
        Me.LabelOverAllAverage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ProgressBarX5 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ProgressBarX1 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ProgressBarX2 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ProgressBarX3 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.ProgressBarX4 = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.OneStarPerc = New System.Windows.Forms.Label()
        Me.TwoStarPerc = New System.Windows.Forms.Label()
        Me.ThreeStarPerc = New System.Windows.Forms.Label()
        Me.FourStarPerc = New System.Windows.Forms.Label()
        Me.FiveStarPerc = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelOverAllAverage
        '
        Me.LabelOverAllAverage.AutoSize = True
        Me.LabelOverAllAverage.Location = New System.Drawing.Point(105, 10)
        Me.LabelOverAllAverage.Name = "LabelOverAllAverage"
        Me.LabelOverAllAverage.Size = New System.Drawing.Size(56, 13)
        Me.LabelOverAllAverage.TabIndex = 0
        Me.LabelOverAllAverage.Text = "Not Rated"
        Me.LabelOverAllAverage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "5 Star"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "4 Star"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "3 Star"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "2 Star"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "1 Star"
        '
        'ProgressBarX5
        '
        Me.ProgressBarX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX5.Location = New System.Drawing.Point(52, 26)
        Me.ProgressBarX5.Name = "ProgressBarX5"
        Me.ProgressBarX5.Size = New System.Drawing.Size(168, 20)
        Me.ProgressBarX5.TabIndex = 6
        '
        'ProgressBarX1
        '
        Me.ProgressBarX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX1.Location = New System.Drawing.Point(52, 130)
        Me.ProgressBarX1.Name = "ProgressBarX1"
        Me.ProgressBarX1.Size = New System.Drawing.Size(168, 20)
        Me.ProgressBarX1.TabIndex = 7
        '
        'ProgressBarX2
        '
        Me.ProgressBarX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX2.Location = New System.Drawing.Point(52, 104)
        Me.ProgressBarX2.Name = "ProgressBarX2"
        Me.ProgressBarX2.Size = New System.Drawing.Size(168, 20)
        Me.ProgressBarX2.TabIndex = 8
        '
        'ProgressBarX3
        '
        Me.ProgressBarX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX3.Location = New System.Drawing.Point(52, 78)
        Me.ProgressBarX3.Name = "ProgressBarX3"
        Me.ProgressBarX3.Size = New System.Drawing.Size(168, 20)
        Me.ProgressBarX3.TabIndex = 9
        '
        'ProgressBarX4
        '
        Me.ProgressBarX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBarX4.Location = New System.Drawing.Point(52, 52)
        Me.ProgressBarX4.Name = "ProgressBarX4"
        Me.ProgressBarX4.Size = New System.Drawing.Size(168, 20)
        Me.ProgressBarX4.TabIndex = 10
        '
        'OneStarPerc
        '
        Me.OneStarPerc.AutoSize = True
        Me.OneStarPerc.Location = New System.Drawing.Point(226, 134)
        Me.OneStarPerc.Name = "OneStarPerc"
        Me.OneStarPerc.Size = New System.Drawing.Size(24, 13)
        Me.OneStarPerc.TabIndex = 15
        Me.OneStarPerc.Text = "0 %"
        '
        'TwoStarPerc
        '
        Me.TwoStarPerc.AutoSize = True
        Me.TwoStarPerc.Location = New System.Drawing.Point(226, 108)
        Me.TwoStarPerc.Name = "TwoStarPerc"
        Me.TwoStarPerc.Size = New System.Drawing.Size(24, 13)
        Me.TwoStarPerc.TabIndex = 14
        Me.TwoStarPerc.Text = "0 %"
        '
        'ThreeStarPerc
        '
        Me.ThreeStarPerc.AutoSize = True
        Me.ThreeStarPerc.Location = New System.Drawing.Point(226, 82)
        Me.ThreeStarPerc.Name = "ThreeStarPerc"
        Me.ThreeStarPerc.Size = New System.Drawing.Size(24, 13)
        Me.ThreeStarPerc.TabIndex = 13
        Me.ThreeStarPerc.Text = "0 %"
        '
        'FourStarPerc
        '
        Me.FourStarPerc.AutoSize = True
        Me.FourStarPerc.Location = New System.Drawing.Point(226, 56)
        Me.FourStarPerc.Name = "FourStarPerc"
        Me.FourStarPerc.Size = New System.Drawing.Size(24, 13)
        Me.FourStarPerc.TabIndex = 12
        Me.FourStarPerc.Text = "0 %"
        '
        'FiveStarPerc
        '
        Me.FiveStarPerc.AutoSize = True
        Me.FiveStarPerc.Location = New System.Drawing.Point(226, 30)
        Me.FiveStarPerc.Name = "FiveStarPerc"
        Me.FiveStarPerc.Size = New System.Drawing.Size(24, 13)
        Me.FiveStarPerc.TabIndex = 11
        Me.FiveStarPerc.Text = "0 %"
        '
        'frm_starDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(271, 169)
        Me.Controls.Add(Me.OneStarPerc)
        Me.Controls.Add(Me.TwoStarPerc)
        Me.Controls.Add(Me.ThreeStarPerc)
        Me.Controls.Add(Me.FourStarPerc)
        Me.Controls.Add(Me.FiveStarPerc)
        Me.Controls.Add(Me.ProgressBarX4)
        Me.Controls.Add(Me.ProgressBarX3)
        Me.Controls.Add(Me.ProgressBarX2)
        Me.Controls.Add(Me.ProgressBarX1)
        Me.Controls.Add(Me.ProgressBarX5)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelOverAllAverage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_starDetails"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelOverAllAverage As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ProgressBarX5 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ProgressBarX1 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ProgressBarX2 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ProgressBarX3 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents ProgressBarX4 As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents OneStarPerc As Label
    Friend WithEvents TwoStarPerc As Label
    Friend WithEvents ThreeStarPerc As Label
    Friend WithEvents FourStarPerc As Label
    Friend WithEvents FiveStarPerc As Label
End Class

Partial Class FormMessage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.timer1 = New System.Windows.Forms.Timer()
        Me.PanelButton = New System.Windows.Forms.Panel()
        Me.LabelSQ3 = New System.Windows.Forms.Label()
        Me.LabelSQ4 = New System.Windows.Forms.Label()
        Me.LabelSQ2 = New System.Windows.Forms.Label()
        Me.LabelSQ1 = New System.Windows.Forms.Label()
        Me.labelInfo = New System.Windows.Forms.Label()
        Me.LabelSQBG3 = New System.Windows.Forms.Label()
        Me.LabelSQBG4 = New System.Windows.Forms.Label()
        Me.LabelSQBG2 = New System.Windows.Forms.Label()
        Me.LabelSQBG1 = New System.Windows.Forms.Label()
        Me.labelMessage = New System.Windows.Forms.Label()
        Me.PanelButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'timer1
        '
        Me.timer1.Enabled = True
        Me.timer1.Interval = 1000
        '
        'PanelButton
        '
        Me.PanelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelButton.Controls.Add(Me.LabelSQ3)
        Me.PanelButton.Controls.Add(Me.LabelSQ4)
        Me.PanelButton.Controls.Add(Me.LabelSQ2)
        Me.PanelButton.Controls.Add(Me.LabelSQ1)
        Me.PanelButton.Controls.Add(Me.labelInfo)
        Me.PanelButton.Controls.Add(Me.LabelSQBG3)
        Me.PanelButton.Controls.Add(Me.LabelSQBG4)
        Me.PanelButton.Controls.Add(Me.LabelSQBG2)
        Me.PanelButton.Controls.Add(Me.LabelSQBG1)
        Me.PanelButton.Controls.Add(Me.labelMessage)
        Me.PanelButton.Location = New System.Drawing.Point(3, 3)
        Me.PanelButton.Name = "PanelButton"
        Me.PanelButton.Size = New System.Drawing.Size(796, 249)
        '
        'LabelSQ3
        '
        Me.LabelSQ3.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ3.Location = New System.Drawing.Point(753, 37)
        Me.LabelSQ3.Name = "LabelSQ3"
        Me.LabelSQ3.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQ3.Visible = False
        '
        'LabelSQ4
        '
        Me.LabelSQ4.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ4.Location = New System.Drawing.Point(772, 37)
        Me.LabelSQ4.Name = "LabelSQ4"
        Me.LabelSQ4.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQ4.Visible = False
        '
        'LabelSQ2
        '
        Me.LabelSQ2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ2.Location = New System.Drawing.Point(772, 19)
        Me.LabelSQ2.Name = "LabelSQ2"
        Me.LabelSQ2.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQ2.Tag = "0"
        Me.LabelSQ2.Visible = False
        '
        'LabelSQ1
        '
        Me.LabelSQ1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ1.Location = New System.Drawing.Point(753, 19)
        Me.LabelSQ1.Name = "LabelSQ1"
        Me.LabelSQ1.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQ1.Visible = False
        '
        'labelInfo
        '
        Me.labelInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.labelInfo.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.labelInfo.ForeColor = System.Drawing.Color.White
        Me.labelInfo.Location = New System.Drawing.Point(12, 19)
        Me.labelInfo.Name = "labelInfo"
        Me.labelInfo.Size = New System.Drawing.Size(38, 33)
        Me.labelInfo.Text = "i"
        Me.labelInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelSQBG3
        '
        Me.LabelSQBG3.BackColor = System.Drawing.Color.FromArgb(CType(CType(182, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.LabelSQBG3.Location = New System.Drawing.Point(753, 37)
        Me.LabelSQBG3.Name = "LabelSQBG3"
        Me.LabelSQBG3.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQBG3.Visible = False
        '
        'LabelSQBG4
        '
        Me.LabelSQBG4.BackColor = System.Drawing.Color.FromArgb(CType(CType(182, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.LabelSQBG4.Location = New System.Drawing.Point(772, 37)
        Me.LabelSQBG4.Name = "LabelSQBG4"
        Me.LabelSQBG4.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQBG4.Visible = False
        '
        'LabelSQBG2
        '
        Me.LabelSQBG2.BackColor = System.Drawing.Color.FromArgb(CType(CType(182, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.LabelSQBG2.Location = New System.Drawing.Point(772, 19)
        Me.LabelSQBG2.Name = "LabelSQBG2"
        Me.LabelSQBG2.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQBG2.Tag = "0"
        Me.LabelSQBG2.Visible = False
        '
        'LabelSQBG1
        '
        Me.LabelSQBG1.BackColor = System.Drawing.Color.FromArgb(CType(CType(182, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.LabelSQBG1.Location = New System.Drawing.Point(753, 19)
        Me.LabelSQBG1.Name = "LabelSQBG1"
        Me.LabelSQBG1.Size = New System.Drawing.Size(15, 15)
        Me.LabelSQBG1.Visible = False
        '
        'labelMessage
        '
        Me.labelMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.labelMessage.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.labelMessage.Location = New System.Drawing.Point(60, 23)
        Me.labelMessage.Name = "labelMessage"
        Me.labelMessage.Size = New System.Drawing.Size(678, 163)
        Me.labelMessage.Text = "labelMessage"
        '
        'FormMessage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(802, 255)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(200, 120)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormMessage"
        Me.PanelButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents PanelButton As System.Windows.Forms.Panel
    Private WithEvents labelMessage As System.Windows.Forms.Label
    Friend WithEvents labelInfo As System.Windows.Forms.Label
    Friend WithEvents LabelSQ3 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ4 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ2 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ1 As System.Windows.Forms.Label
    Friend WithEvents LabelSQBG3 As System.Windows.Forms.Label
    Friend WithEvents LabelSQBG4 As System.Windows.Forms.Label
    Friend WithEvents LabelSQBG2 As System.Windows.Forms.Label
    Friend WithEvents LabelSQBG1 As System.Windows.Forms.Label
End Class

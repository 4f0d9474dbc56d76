Partial Class FormMenu
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMenu))
        Me.panelFunctions = New System.Windows.Forms.Panel
        Me.PanelInput = New System.Windows.Forms.Panel
        Me.PanelActHeader = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.PanelKeyboard = New System.Windows.Forms.Panel
        Me.PanelInputInner = New System.Windows.Forms.Panel
        Me.PictureBoxUnlock = New System.Windows.Forms.PictureBox
        Me.LabelActRefNum = New System.Windows.Forms.Label
        Me.LabeLActRefHead = New System.Windows.Forms.Label
        Me.LabelInputMask = New System.Windows.Forms.Label
        Me.LabelInputHelp = New System.Windows.Forms.Label
        Me.LabelInputHeading = New System.Windows.Forms.Label
        Me.LabelSQ4 = New System.Windows.Forms.Label
        Me.LabelSQ3 = New System.Windows.Forms.Label
        Me.LabelSQ2 = New System.Windows.Forms.Label
        Me.LabelSQ1 = New System.Windows.Forms.Label
        Me.LabelInput = New System.Windows.Forms.Label
        Me.PictureBoxFunctions = New System.Windows.Forms.PictureBox
        Me.PictureBoxSettings = New System.Windows.Forms.PictureBox
        Me.PictureBoxMenu = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LabelMenuMarker = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.labelIcon1 = New System.Windows.Forms.Label
        Me.labelHeading = New System.Windows.Forms.Label
        Me.LabelDial = New System.Windows.Forms.Label
        Me.PictureDial = New System.Windows.Forms.PictureBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.LabelinputLang = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.PanelImage = New System.Windows.Forms.Panel
        Me.LabelImageText = New System.Windows.Forms.Label
        Me.Image_Shunt = New System.Windows.Forms.PictureBox
        Me.PanelUpdate = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LabelUSBMsg = New System.Windows.Forms.Label
        Me.LabelProgBar = New System.Windows.Forms.Label
        Me.LabelProgBG = New System.Windows.Forms.Label
        Me.LabelUpdateHeading = New System.Windows.Forms.Label
        Me.LabelUpdate4 = New System.Windows.Forms.Label
        Me.LabelUpdate3 = New System.Windows.Forms.Label
        Me.LabelUpdate2 = New System.Windows.Forms.Label
        Me.LabelUpdate1 = New System.Windows.Forms.Label
        Me.LabelUpdate = New System.Windows.Forms.Label
        Me.TimerRemote = New System.Windows.Forms.Timer
        Me.PanelButtons = New System.Windows.Forms.Panel
        Me.TimerExit = New System.Windows.Forms.Timer
        Me.panelFunctions.SuspendLayout()
        Me.PanelInput.SuspendLayout()
        Me.PanelActHeader.SuspendLayout()
        Me.PanelInputInner.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelImage.SuspendLayout()
        Me.PanelUpdate.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelFunctions
        '
        Me.panelFunctions.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.panelFunctions.Controls.Add(Me.PanelInput)
        Me.panelFunctions.Controls.Add(Me.PictureBoxFunctions)
        Me.panelFunctions.Controls.Add(Me.PictureBoxSettings)
        Me.panelFunctions.Controls.Add(Me.PictureBoxMenu)
        Me.panelFunctions.Controls.Add(Me.Label3)
        Me.panelFunctions.Controls.Add(Me.Label7)
        Me.panelFunctions.Controls.Add(Me.Label6)
        Me.panelFunctions.Controls.Add(Me.Label4)
        Me.panelFunctions.Controls.Add(Me.Label5)
        Me.panelFunctions.Controls.Add(Me.Label1)
        Me.panelFunctions.Controls.Add(Me.Label2)
        Me.panelFunctions.Controls.Add(Me.LabelMenuMarker)
        Me.panelFunctions.Controls.Add(Me.Panel2)
        Me.panelFunctions.Controls.Add(Me.LabelDial)
        Me.panelFunctions.Controls.Add(Me.PictureDial)
        Me.panelFunctions.Controls.Add(Me.Label33)
        Me.panelFunctions.Controls.Add(Me.Label34)
        Me.panelFunctions.Controls.Add(Me.LabelinputLang)
        Me.panelFunctions.Controls.Add(Me.Label21)
        Me.panelFunctions.Controls.Add(Me.PanelImage)
        Me.panelFunctions.Controls.Add(Me.Image_Shunt)
        Me.panelFunctions.Location = New System.Drawing.Point(0, 0)
        Me.panelFunctions.Name = "panelFunctions"
        Me.panelFunctions.Size = New System.Drawing.Size(1280, 318)
        '
        'PanelInput
        '
        Me.PanelInput.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.PanelInput.Controls.Add(Me.PanelActHeader)
        Me.PanelInput.Controls.Add(Me.PanelKeyboard)
        Me.PanelInput.Controls.Add(Me.PanelInputInner)
        Me.PanelInput.Location = New System.Drawing.Point(200, 60)
        Me.PanelInput.Name = "PanelInput"
        Me.PanelInput.Size = New System.Drawing.Size(660, 240)
        Me.PanelInput.Visible = False
        '
        'PanelActHeader
        '
        Me.PanelActHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.PanelActHeader.Controls.Add(Me.Label8)
        Me.PanelActHeader.Controls.Add(Me.Label9)
        Me.PanelActHeader.Controls.Add(Me.Label10)
        Me.PanelActHeader.Controls.Add(Me.Label11)
        Me.PanelActHeader.Controls.Add(Me.Label12)
        Me.PanelActHeader.Location = New System.Drawing.Point(589, 134)
        Me.PanelActHeader.Name = "PanelActHeader"
        Me.PanelActHeader.Size = New System.Drawing.Size(1280, 38)
        Me.PanelActHeader.Visible = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(21, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(12, 12)
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(7, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(12, 12)
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(21, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(12, 12)
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(7, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(12, 12)
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(38, 2)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(1219, 31)
        Me.Label12.Text = "PRODUCT ACTIVATION"
        '
        'PanelKeyboard
        '
        Me.PanelKeyboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelKeyboard.Location = New System.Drawing.Point(660, 3)
        Me.PanelKeyboard.Name = "PanelKeyboard"
        Me.PanelKeyboard.Size = New System.Drawing.Size(437, 234)
        Me.PanelKeyboard.Visible = False
        '
        'PanelInputInner
        '
        Me.PanelInputInner.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelInputInner.Controls.Add(Me.PictureBoxUnlock)
        Me.PanelInputInner.Controls.Add(Me.LabelActRefNum)
        Me.PanelInputInner.Controls.Add(Me.LabeLActRefHead)
        Me.PanelInputInner.Controls.Add(Me.LabelInputMask)
        Me.PanelInputInner.Controls.Add(Me.LabelInputHelp)
        Me.PanelInputInner.Controls.Add(Me.LabelInputHeading)
        Me.PanelInputInner.Controls.Add(Me.LabelSQ4)
        Me.PanelInputInner.Controls.Add(Me.LabelSQ3)
        Me.PanelInputInner.Controls.Add(Me.LabelSQ2)
        Me.PanelInputInner.Controls.Add(Me.LabelSQ1)
        Me.PanelInputInner.Controls.Add(Me.LabelInput)
        Me.PanelInputInner.Location = New System.Drawing.Point(3, 3)
        Me.PanelInputInner.Name = "PanelInputInner"
        Me.PanelInputInner.Size = New System.Drawing.Size(654, 234)
        '
        'PictureBoxUnlock
        '
        Me.PictureBoxUnlock.Image = CType(resources.GetObject("PictureBoxUnlock.Image"), System.Drawing.Image)
        Me.PictureBoxUnlock.Location = New System.Drawing.Point(586, 172)
        Me.PictureBoxUnlock.Name = "PictureBoxUnlock"
        Me.PictureBoxUnlock.Size = New System.Drawing.Size(60, 58)
        Me.PictureBoxUnlock.Visible = False
        '
        'LabelActRefNum
        '
        Me.LabelActRefNum.BackColor = System.Drawing.Color.White
        Me.LabelActRefNum.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Bold)
        Me.LabelActRefNum.ForeColor = System.Drawing.Color.DarkRed
        Me.LabelActRefNum.Location = New System.Drawing.Point(557, 55)
        Me.LabelActRefNum.Name = "LabelActRefNum"
        Me.LabelActRefNum.Size = New System.Drawing.Size(120, 44)
        Me.LabelActRefNum.Text = "0000"
        Me.LabelActRefNum.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelActRefNum.Visible = False
        '
        'LabeLActRefHead
        '
        Me.LabeLActRefHead.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabeLActRefHead.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Bold)
        Me.LabeLActRefHead.ForeColor = System.Drawing.Color.White
        Me.LabeLActRefHead.Location = New System.Drawing.Point(74, 53)
        Me.LabeLActRefHead.Name = "LabeLActRefHead"
        Me.LabeLActRefHead.Size = New System.Drawing.Size(605, 48)
        Me.LabeLActRefHead.Text = " ACTIVATION REFERENCE"
        Me.LabeLActRefHead.Visible = False
        '
        'LabelInputMask
        '
        Me.LabelInputMask.BackColor = System.Drawing.Color.White
        Me.LabelInputMask.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInputMask.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelInputMask.Location = New System.Drawing.Point(69, 182)
        Me.LabelInputMask.Name = "LabelInputMask"
        Me.LabelInputMask.Size = New System.Drawing.Size(509, 46)
        Me.LabelInputMask.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelInputMask.Visible = False
        '
        'LabelInputHelp
        '
        Me.LabelInputHelp.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInputHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelInputHelp.Location = New System.Drawing.Point(69, 48)
        Me.LabelInputHelp.Name = "LabelInputHelp"
        Me.LabelInputHelp.Size = New System.Drawing.Size(572, 76)
        Me.LabelInputHelp.Text = "ENTER SETTING (NUMERIC ONLY) USING KEYPAD"
        '
        'LabelInputHeading
        '
        Me.LabelInputHeading.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInputHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelInputHeading.Location = New System.Drawing.Point(69, 12)
        Me.LabelInputHeading.Name = "LabelInputHeading"
        Me.LabelInputHeading.Size = New System.Drawing.Size(582, 47)
        Me.LabelInputHeading.Text = "MULTIMETER GPIB ADDRESS"
        '
        'LabelSQ4
        '
        Me.LabelSQ4.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ4.Location = New System.Drawing.Point(34, 29)
        Me.LabelSQ4.Name = "LabelSQ4"
        Me.LabelSQ4.Size = New System.Drawing.Size(15, 15)
        '
        'LabelSQ3
        '
        Me.LabelSQ3.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ3.Location = New System.Drawing.Point(17, 29)
        Me.LabelSQ3.Name = "LabelSQ3"
        Me.LabelSQ3.Size = New System.Drawing.Size(15, 15)
        '
        'LabelSQ2
        '
        Me.LabelSQ2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ2.Location = New System.Drawing.Point(34, 12)
        Me.LabelSQ2.Name = "LabelSQ2"
        Me.LabelSQ2.Size = New System.Drawing.Size(15, 15)
        '
        'LabelSQ1
        '
        Me.LabelSQ1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelSQ1.Location = New System.Drawing.Point(17, 12)
        Me.LabelSQ1.Name = "LabelSQ1"
        Me.LabelSQ1.Size = New System.Drawing.Size(15, 15)
        '
        'LabelInput
        '
        Me.LabelInput.BackColor = System.Drawing.Color.White
        Me.LabelInput.Font = New System.Drawing.Font("Tahoma", 26.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelInput.Location = New System.Drawing.Point(69, 129)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(509, 46)
        Me.LabelInput.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBoxFunctions
        '
        Me.PictureBoxFunctions.Image = CType(resources.GetObject("PictureBoxFunctions.Image"), System.Drawing.Image)
        Me.PictureBoxFunctions.Location = New System.Drawing.Point(982, 56)
        Me.PictureBoxFunctions.Name = "PictureBoxFunctions"
        Me.PictureBoxFunctions.Size = New System.Drawing.Size(265, 246)
        Me.PictureBoxFunctions.Visible = False
        '
        'PictureBoxSettings
        '
        Me.PictureBoxSettings.Image = CType(resources.GetObject("PictureBoxSettings.Image"), System.Drawing.Image)
        Me.PictureBoxSettings.Location = New System.Drawing.Point(982, 56)
        Me.PictureBoxSettings.Name = "PictureBoxSettings"
        Me.PictureBoxSettings.Size = New System.Drawing.Size(265, 246)
        Me.PictureBoxSettings.Visible = False
        '
        'PictureBoxMenu
        '
        Me.PictureBoxMenu.Image = CType(resources.GetObject("PictureBoxMenu.Image"), System.Drawing.Image)
        Me.PictureBoxMenu.Location = New System.Drawing.Point(982, 56)
        Me.PictureBoxMenu.Name = "PictureBoxMenu"
        Me.PictureBoxMenu.Size = New System.Drawing.Size(265, 246)
        Me.PictureBoxMenu.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(112, 121)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(844, 33)
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(112, 277)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(844, 33)
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(112, 238)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(844, 33)
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(112, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(844, 33)
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(112, 199)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(844, 33)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(112, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(844, 33)
        Me.Label1.Text = "▶ VIEW CONFIGURATION"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(112, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(844, 33)
        '
        'LabelMenuMarker
        '
        Me.LabelMenuMarker.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelMenuMarker.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LabelMenuMarker.Location = New System.Drawing.Point(45, 57)
        Me.LabelMenuMarker.Name = "LabelMenuMarker"
        Me.LabelMenuMarker.Size = New System.Drawing.Size(80, 3)
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.labelIcon1)
        Me.Panel2.Controls.Add(Me.labelHeading)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1280, 38)
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(21, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(12, 12)
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(7, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(12, 12)
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(21, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(12, 12)
        '
        'labelIcon1
        '
        Me.labelIcon1.BackColor = System.Drawing.Color.White
        Me.labelIcon1.Location = New System.Drawing.Point(7, 6)
        Me.labelIcon1.Name = "labelIcon1"
        Me.labelIcon1.Size = New System.Drawing.Size(12, 12)
        '
        'labelHeading
        '
        Me.labelHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.labelHeading.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.labelHeading.ForeColor = System.Drawing.Color.White
        Me.labelHeading.Location = New System.Drawing.Point(38, 2)
        Me.labelHeading.Name = "labelHeading"
        Me.labelHeading.Size = New System.Drawing.Size(1219, 31)
        Me.labelHeading.Text = "SETTINGS MENU"
        '
        'LabelDial
        '
        Me.LabelDial.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LabelDial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelDial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelDial.Location = New System.Drawing.Point(22, 168)
        Me.LabelDial.Name = "LabelDial"
        Me.LabelDial.Size = New System.Drawing.Size(46, 15)
        Me.LabelDial.Text = "7/7"
        Me.LabelDial.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelDial.Visible = False
        '
        'PictureDial
        '
        Me.PictureDial.Image = CType(resources.GetObject("PictureDial.Image"), System.Drawing.Image)
        Me.PictureDial.Location = New System.Drawing.Point(2, 134)
        Me.PictureDial.Name = "PictureDial"
        Me.PictureDial.Size = New System.Drawing.Size(87, 83)
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label33.ForeColor = System.Drawing.Color.White
        Me.Label33.Location = New System.Drawing.Point(0, 46)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(44, 269)
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label34.ForeColor = System.Drawing.Color.White
        Me.Label34.Location = New System.Drawing.Point(0, 43)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(47, 275)
        '
        'LabelinputLang
        '
        Me.LabelinputLang.BackColor = System.Drawing.Color.White
        Me.LabelinputLang.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelinputLang.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelinputLang.Location = New System.Drawing.Point(53, 245)
        Me.LabelinputLang.Name = "LabelinputLang"
        Me.LabelinputLang.Size = New System.Drawing.Size(53, 28)
        Me.LabelinputLang.Text = "ENGLISH"
        Me.LabelinputLang.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelinputLang.Visible = False
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(53, 275)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 28)
        Me.Label21.Text = "LANGUAGE"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label21.Visible = False
        '
        'PanelImage
        '
        Me.PanelImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PanelImage.Controls.Add(Me.LabelImageText)
        Me.PanelImage.Location = New System.Drawing.Point(1253, 54)
        Me.PanelImage.Name = "PanelImage"
        Me.PanelImage.Size = New System.Drawing.Size(265, 246)
        Me.PanelImage.Visible = False
        '
        'LabelImageText
        '
        Me.LabelImageText.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelImageText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelImageText.Location = New System.Drawing.Point(3, 111)
        Me.LabelImageText.Name = "LabelImageText"
        Me.LabelImageText.Size = New System.Drawing.Size(259, 27)
        Me.LabelImageText.Text = "FUNCTION DESCRIPTION"
        Me.LabelImageText.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Image_Shunt
        '
        Me.Image_Shunt.Image = CType(resources.GetObject("Image_Shunt.Image"), System.Drawing.Image)
        Me.Image_Shunt.Location = New System.Drawing.Point(982, 57)
        Me.Image_Shunt.Name = "Image_Shunt"
        Me.Image_Shunt.Size = New System.Drawing.Size(265, 247)
        Me.Image_Shunt.Visible = False
        '
        'PanelUpdate
        '
        Me.PanelUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.PanelUpdate.Controls.Add(Me.Panel1)
        Me.PanelUpdate.Location = New System.Drawing.Point(0, 44)
        Me.PanelUpdate.Name = "PanelUpdate"
        Me.PanelUpdate.Size = New System.Drawing.Size(125, 76)
        Me.PanelUpdate.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel1.Controls.Add(Me.LabelUSBMsg)
        Me.Panel1.Controls.Add(Me.LabelProgBar)
        Me.Panel1.Controls.Add(Me.LabelProgBG)
        Me.Panel1.Controls.Add(Me.LabelUpdateHeading)
        Me.Panel1.Controls.Add(Me.LabelUpdate4)
        Me.Panel1.Controls.Add(Me.LabelUpdate3)
        Me.Panel1.Controls.Add(Me.LabelUpdate2)
        Me.Panel1.Controls.Add(Me.LabelUpdate1)
        Me.Panel1.Controls.Add(Me.LabelUpdate)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(823, 295)
        '
        'LabelUSBMsg
        '
        Me.LabelUSBMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUSBMsg.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Bold)
        Me.LabelUSBMsg.ForeColor = System.Drawing.Color.White
        Me.LabelUSBMsg.Location = New System.Drawing.Point(17, 246)
        Me.LabelUSBMsg.Name = "LabelUSBMsg"
        Me.LabelUSBMsg.Size = New System.Drawing.Size(792, 37)
        Me.LabelUSBMsg.Text = "PLEASE REMOVE USB DRIVE TO PROCEED"
        Me.LabelUSBMsg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelUSBMsg.Visible = False
        '
        'LabelProgBar
        '
        Me.LabelProgBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelProgBar.Location = New System.Drawing.Point(17, 250)
        Me.LabelProgBar.Name = "LabelProgBar"
        Me.LabelProgBar.Size = New System.Drawing.Size(10, 33)
        Me.LabelProgBar.Visible = False
        '
        'LabelProgBG
        '
        Me.LabelProgBG.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.LabelProgBG.Location = New System.Drawing.Point(17, 250)
        Me.LabelProgBG.Name = "LabelProgBG"
        Me.LabelProgBG.Size = New System.Drawing.Size(792, 33)
        Me.LabelProgBG.Visible = False
        '
        'LabelUpdateHeading
        '
        Me.LabelUpdateHeading.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Bold)
        Me.LabelUpdateHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdateHeading.Location = New System.Drawing.Point(61, 10)
        Me.LabelUpdateHeading.Name = "LabelUpdateHeading"
        Me.LabelUpdateHeading.Size = New System.Drawing.Size(737, 30)
        Me.LabelUpdateHeading.Text = "SYSTEM UPDATE..."
        '
        'LabelUpdate4
        '
        Me.LabelUpdate4.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdate4.Location = New System.Drawing.Point(34, 29)
        Me.LabelUpdate4.Name = "LabelUpdate4"
        Me.LabelUpdate4.Size = New System.Drawing.Size(15, 15)
        '
        'LabelUpdate3
        '
        Me.LabelUpdate3.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdate3.Location = New System.Drawing.Point(17, 29)
        Me.LabelUpdate3.Name = "LabelUpdate3"
        Me.LabelUpdate3.Size = New System.Drawing.Size(15, 15)
        '
        'LabelUpdate2
        '
        Me.LabelUpdate2.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdate2.Location = New System.Drawing.Point(34, 12)
        Me.LabelUpdate2.Name = "LabelUpdate2"
        Me.LabelUpdate2.Size = New System.Drawing.Size(15, 15)
        '
        'LabelUpdate1
        '
        Me.LabelUpdate1.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdate1.Location = New System.Drawing.Point(17, 12)
        Me.LabelUpdate1.Name = "LabelUpdate1"
        Me.LabelUpdate1.Size = New System.Drawing.Size(15, 15)
        '
        'LabelUpdate
        '
        Me.LabelUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LabelUpdate.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.LabelUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.LabelUpdate.Location = New System.Drawing.Point(17, 61)
        Me.LabelUpdate.Name = "LabelUpdate"
        Me.LabelUpdate.Size = New System.Drawing.Size(792, 222)
        Me.LabelUpdate.Text = "SYSTEM UPDATING - PLEASE INSERT USB DRIVE..."
        '
        'TimerRemote
        '
        Me.TimerRemote.Enabled = True
        Me.TimerRemote.Interval = 2000
        '
        'PanelButtons
        '
        Me.PanelButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelButtons.BackColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.PanelButtons.Location = New System.Drawing.Point(0, 324)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(1280, 60)
        '
        'TimerExit
        '
        Me.TimerExit.Enabled = True
        Me.TimerExit.Interval = 120000
        '
        'FormMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1280, 384)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelUpdate)
        Me.Controls.Add(Me.PanelButtons)
        Me.Controls.Add(Me.panelFunctions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Name = "FormMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FormMenu"
        Me.panelFunctions.ResumeLayout(False)
        Me.PanelInput.ResumeLayout(False)
        Me.PanelActHeader.ResumeLayout(False)
        Me.PanelInputInner.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelImage.ResumeLayout(False)
        Me.PanelUpdate.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

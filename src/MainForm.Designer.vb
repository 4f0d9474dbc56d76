Option Explicit On 
Imports System.GC
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.WindowsCE.Forms
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    'The following variable is required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents panelDigits As System.Windows.Forms.Panel
    Private WithEvents Label_Info_Data_4 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Header_4 As System.Windows.Forms.Label
    Private WithEvents Label24 As System.Windows.Forms.Label
    Private WithEvents Label_Data As System.Windows.Forms.Label
    Private WithEvents Label_Info_Data_3 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Header_3 As System.Windows.Forms.Label
    Private WithEvents Label21 As System.Windows.Forms.Label
    Private WithEvents Label15 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Data_2 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Header_2 As System.Windows.Forms.Label
    Private WithEvents Label23 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Data_1 As System.Windows.Forms.Label
    Private WithEvents Label_Info_Header_1 As System.Windows.Forms.Label
    Private WithEvents labelFreqDigits As System.Windows.Forms.Label
    Private WithEvents panelFunctions As System.Windows.Forms.Panel
    Private WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Private WithEvents labelshift As System.Windows.Forms.Label
    Private WithEvents PanelShift As System.Windows.Forms.Panel
    Private WithEvents timerPanelBlank As System.Windows.Forms.Timer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.panelDigits = New System.Windows.Forms.Panel
        Me.calModeIndicator = New System.Windows.Forms.PictureBox
        Me.ImageHI = New System.Windows.Forms.PictureBox
        Me.ImageHV = New System.Windows.Forms.PictureBox
        Me.PanelMem = New System.Windows.Forms.Panel
        Me.Label27 = New System.Windows.Forms.Label
        Me.LabelMemInfo1 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.ListBoxSerialData = New System.Windows.Forms.ListBox
        Me.Image_Shunt = New System.Windows.Forms.PictureBox
        Me.labelInfo = New System.Windows.Forms.Label
        Me.LabelInfoDigit = New System.Windows.Forms.Label
        Me.LabelInfoSample = New System.Windows.Forms.Label
        Me.LabelInfoFilter = New System.Windows.Forms.Label
        Me.Panel_Test_Data = New System.Windows.Forms.Panel
        Me.LabelTestData = New System.Windows.Forms.Label
        Me.Panel_Info_4 = New System.Windows.Forms.Panel
        Me.Label_Info_Data_4 = New System.Windows.Forms.Label
        Me.Label_Info_Header_4 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Panel_Data = New System.Windows.Forms.Panel
        Me.Label_Data = New System.Windows.Forms.Label
        Me.Panel_Info_3 = New System.Windows.Forms.Panel
        Me.Label_Info_Data_3 = New System.Windows.Forms.Label
        Me.Label_Info_Header_3 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Panel_Info_2 = New System.Windows.Forms.Panel
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label_Info_Data_2 = New System.Windows.Forms.Label
        Me.Label_Info_Header_2 = New System.Windows.Forms.Label
        Me.Panel_Info_1 = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label_Info_Data_1 = New System.Windows.Forms.Label
        Me.Label_Info_Header_1 = New System.Windows.Forms.Label
        Me.labelFreqDigits = New System.Windows.Forms.Label
        Me.PanelKeyInput = New System.Windows.Forms.Panel
        Me.PanelMCJ = New System.Windows.Forms.Panel
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.LabelMCJ = New System.Windows.Forms.Label
        Me.LabelMCJHeader = New System.Windows.Forms.Label
        Me.LabelReading = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.PanelMaths = New System.Windows.Forms.Panel
        Me.LabelMathsHeader = New System.Windows.Forms.Label
        Me.LabelMathsSettings = New System.Windows.Forms.Label
        Me.LabelFreq = New System.Windows.Forms.Label
        Me.LabelMode = New System.Windows.Forms.Label
        Me.PanelInput = New System.Windows.Forms.Panel
        Me.LabelManIP = New System.Windows.Forms.Label
        Me.LabelInput = New System.Windows.Forms.Label
        Me.LabelAuto = New System.Windows.Forms.Label
        Me.panelFunctions = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblGPIBAddr = New System.Windows.Forms.Label
        Me.LabelIntTemp = New System.Windows.Forms.Label
        Me.LabelRemoteStatus = New System.Windows.Forms.Label
        Me.LabelLOI = New System.Windows.Forms.Label
        Me.LabelTerm = New System.Windows.Forms.Label
        Me.LabelNull = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.labelIcon1 = New System.Windows.Forms.Label
        Me.labelRange = New System.Windows.Forms.Label
        Me.TimerUnlock = New System.Windows.Forms.Timer
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.TimerSample = New System.Windows.Forms.Timer
        Me.PanelBlank = New System.Windows.Forms.Panel
        Me.TimerSave = New System.Windows.Forms.Timer
        Me.PanelSaver = New System.Windows.Forms.Panel
        Me.LabelSaver = New System.Windows.Forms.Label
        Me.labelshift = New System.Windows.Forms.Label
        Me.PanelShift = New System.Windows.Forms.Panel
        Me.timerPanelBlank = New System.Windows.Forms.Timer
        Me.panelDigits.SuspendLayout()
        Me.PanelMem.SuspendLayout()
        Me.Panel_Test_Data.SuspendLayout()
        Me.Panel_Info_4.SuspendLayout()
        Me.Panel_Data.SuspendLayout()
        Me.Panel_Info_3.SuspendLayout()
        Me.Panel_Info_2.SuspendLayout()
        Me.Panel_Info_1.SuspendLayout()
        Me.PanelMCJ.SuspendLayout()
        Me.PanelMaths.SuspendLayout()
        Me.PanelInput.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelSaver.SuspendLayout()
        Me.PanelShift.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelDigits
        '
        Me.panelDigits.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.panelDigits.Controls.Add(Me.calModeIndicator)
        Me.panelDigits.Controls.Add(Me.ImageHI)
        Me.panelDigits.Controls.Add(Me.ImageHV)
        Me.panelDigits.Controls.Add(Me.PanelMem)
        Me.panelDigits.Controls.Add(Me.ListBoxSerialData)
        Me.panelDigits.Controls.Add(Me.Image_Shunt)
        Me.panelDigits.Controls.Add(Me.labelInfo)
        Me.panelDigits.Controls.Add(Me.LabelInfoDigit)
        Me.panelDigits.Controls.Add(Me.LabelInfoSample)
        Me.panelDigits.Controls.Add(Me.LabelInfoFilter)
        Me.panelDigits.Controls.Add(Me.Panel_Test_Data)
        Me.panelDigits.Controls.Add(Me.Panel_Info_4)
        Me.panelDigits.Controls.Add(Me.Panel_Data)
        Me.panelDigits.Controls.Add(Me.Panel_Info_3)
        Me.panelDigits.Controls.Add(Me.Panel_Info_2)
        Me.panelDigits.Controls.Add(Me.Panel_Info_1)
        Me.panelDigits.Controls.Add(Me.PanelKeyInput)
        Me.panelDigits.Controls.Add(Me.PanelMCJ)
        Me.panelDigits.Controls.Add(Me.LabelReading)
        Me.panelDigits.Controls.Add(Me.Label19)
        Me.panelDigits.Controls.Add(Me.Label20)
        Me.panelDigits.Controls.Add(Me.Label22)
        Me.panelDigits.Controls.Add(Me.PanelMaths)
        Me.panelDigits.Controls.Add(Me.LabelFreq)
        Me.panelDigits.Controls.Add(Me.LabelMode)
        Me.panelDigits.Location = New System.Drawing.Point(0, 55)
        Me.panelDigits.Name = "panelDigits"
        Me.panelDigits.Size = New System.Drawing.Size(1280, 269)
        '
        'calModeIndicator
        '
        Me.calModeIndicator.Image = CType(resources.GetObject("calModeIndicator.Image"), System.Drawing.Image)
        Me.calModeIndicator.Location = New System.Drawing.Point(1194, 188)
        Me.calModeIndicator.Name = "calModeIndicator"
        Me.calModeIndicator.Size = New System.Drawing.Size(75, 75)
        Me.calModeIndicator.Visible = False
        '
        'ImageHI
        '
        Me.ImageHI.Image = CType(resources.GetObject("ImageHI.Image"), System.Drawing.Image)
        Me.ImageHI.Location = New System.Drawing.Point(277, 43)
        Me.ImageHI.Name = "ImageHI"
        Me.ImageHI.Size = New System.Drawing.Size(66, 57)
        Me.ImageHI.Visible = False
        '
        'ImageHV
        '
        Me.ImageHV.Image = CType(resources.GetObject("ImageHV.Image"), System.Drawing.Image)
        Me.ImageHV.Location = New System.Drawing.Point(277, 43)
        Me.ImageHV.Name = "ImageHV"
        Me.ImageHV.Size = New System.Drawing.Size(66, 57)
        Me.ImageHV.Visible = False
        '
        'PanelMem
        '
        Me.PanelMem.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.PanelMem.Controls.Add(Me.Label27)
        Me.PanelMem.Controls.Add(Me.LabelMemInfo1)
        Me.PanelMem.Controls.Add(Me.Label25)
        Me.PanelMem.Location = New System.Drawing.Point(1180, 230)
        Me.PanelMem.Name = "PanelMem"
        Me.PanelMem.Size = New System.Drawing.Size(97, 31)
        Me.PanelMem.Visible = False
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label27.ForeColor = System.Drawing.Color.Black
        Me.Label27.Location = New System.Drawing.Point(0, 192)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(54, 18)
        Me.Label27.Text = "100 Hz"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label27.Visible = False
        '
        'LabelMemInfo1
        '
        Me.LabelMemInfo1.BackColor = System.Drawing.Color.White
        Me.LabelMemInfo1.Font = New System.Drawing.Font("Tahoma", 15.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMemInfo1.ForeColor = System.Drawing.Color.DarkGreen
        Me.LabelMemInfo1.Location = New System.Drawing.Point(2, 31)
        Me.LabelMemInfo1.Name = "LabelMemInfo1"
        Me.LabelMemInfo1.Size = New System.Drawing.Size(266, 96)
        Me.LabelMemInfo1.Text = "INI: 0000.00kB                           SYS: 0000.00kB                                                INI: 0000.00kB                           SYS: 0000.00kB"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.White
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label25.Location = New System.Drawing.Point(2, 2)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(266, 29)
        Me.Label25.Text = " MEMORY MONITOR"
        '
        'ListBoxSerialData
        '
        Me.ListBoxSerialData.BackColor = System.Drawing.Color.White
        Me.ListBoxSerialData.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ListBoxSerialData.Location = New System.Drawing.Point(1180, 206)
        Me.ListBoxSerialData.Name = "ListBoxSerialData"
        Me.ListBoxSerialData.Size = New System.Drawing.Size(97, 18)
        Me.ListBoxSerialData.TabIndex = 13
        Me.ListBoxSerialData.Visible = False
        '
        'Image_Shunt
        '
        Me.Image_Shunt.Image = CType(resources.GetObject("Image_Shunt.Image"), System.Drawing.Image)
        Me.Image_Shunt.Location = New System.Drawing.Point(277, 104)
        Me.Image_Shunt.Name = "Image_Shunt"
        Me.Image_Shunt.Size = New System.Drawing.Size(81, 68)
        Me.Image_Shunt.Visible = False
        '
        'labelInfo
        '
        Me.labelInfo.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.labelInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labelInfo.ForeColor = System.Drawing.Color.Black
        Me.labelInfo.Location = New System.Drawing.Point(1178, 0)
        Me.labelInfo.Name = "labelInfo"
        Me.labelInfo.Size = New System.Drawing.Size(99, 17)
        Me.labelInfo.Text = "VERSION"
        Me.labelInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.labelInfo.Visible = False
        '
        'LabelInfoDigit
        '
        Me.LabelInfoDigit.BackColor = System.Drawing.Color.White
        Me.LabelInfoDigit.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInfoDigit.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelInfoDigit.Location = New System.Drawing.Point(1180, 47)
        Me.LabelInfoDigit.Name = "LabelInfoDigit"
        Me.LabelInfoDigit.Size = New System.Drawing.Size(95, 24)
        Me.LabelInfoDigit.Text = "6 DIGITS"
        Me.LabelInfoDigit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelInfoSample
        '
        Me.LabelInfoSample.BackColor = System.Drawing.Color.White
        Me.LabelInfoSample.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInfoSample.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelInfoSample.Location = New System.Drawing.Point(1180, 73)
        Me.LabelInfoSample.Name = "LabelInfoSample"
        Me.LabelInfoSample.Size = New System.Drawing.Size(95, 24)
        Me.LabelInfoSample.Text = "SMPL"
        Me.LabelInfoSample.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelInfoFilter
        '
        Me.LabelInfoFilter.BackColor = System.Drawing.Color.White
        Me.LabelInfoFilter.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInfoFilter.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelInfoFilter.Location = New System.Drawing.Point(1180, 21)
        Me.LabelInfoFilter.Name = "LabelInfoFilter"
        Me.LabelInfoFilter.Size = New System.Drawing.Size(95, 24)
        Me.LabelInfoFilter.Text = "125ms"
        Me.LabelInfoFilter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel_Test_Data
        '
        Me.Panel_Test_Data.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Test_Data.Controls.Add(Me.LabelTestData)
        Me.Panel_Test_Data.Location = New System.Drawing.Point(277, 210)
        Me.Panel_Test_Data.Name = "Panel_Test_Data"
        Me.Panel_Test_Data.Size = New System.Drawing.Size(118, 51)
        Me.Panel_Test_Data.Visible = False
        '
        'LabelTestData
        '
        Me.LabelTestData.BackColor = System.Drawing.Color.White
        Me.LabelTestData.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTestData.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0)
        Me.LabelTestData.Location = New System.Drawing.Point(2, 2)
        Me.LabelTestData.Name = "LabelTestData"
        Me.LabelTestData.Size = New System.Drawing.Size(996, 47)
        Me.LabelTestData.Text = "Test Data"
        '
        'Panel_Info_4
        '
        Me.Panel_Info_4.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Info_4.Controls.Add(Me.Label_Info_Data_4)
        Me.Panel_Info_4.Controls.Add(Me.Label_Info_Header_4)
        Me.Panel_Info_4.Controls.Add(Me.Label24)
        Me.Panel_Info_4.Location = New System.Drawing.Point(0, 198)
        Me.Panel_Info_4.Name = "Panel_Info_4"
        Me.Panel_Info_4.Size = New System.Drawing.Size(270, 63)
        Me.Panel_Info_4.Visible = False
        '
        'Label_Info_Data_4
        '
        Me.Label_Info_Data_4.BackColor = System.Drawing.Color.White
        Me.Label_Info_Data_4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Data_4.ForeColor = System.Drawing.Color.Black
        Me.Label_Info_Data_4.Location = New System.Drawing.Point(2, 29)
        Me.Label_Info_Data_4.Name = "Label_Info_Data_4"
        Me.Label_Info_Data_4.Size = New System.Drawing.Size(266, 32)
        Me.Label_Info_Data_4.Text = "+10.12345678mV"
        '
        'Label_Info_Header_4
        '
        Me.Label_Info_Header_4.BackColor = System.Drawing.Color.White
        Me.Label_Info_Header_4.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Header_4.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label_Info_Header_4.Location = New System.Drawing.Point(2, 2)
        Me.Label_Info_Header_4.Name = "Label_Info_Header_4"
        Me.Label_Info_Header_4.Size = New System.Drawing.Size(266, 29)
        Me.Label_Info_Header_4.Text = "Label_Info_Panel_4"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(0, 192)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(54, 18)
        Me.Label24.Text = "100 Hz"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label24.Visible = False
        '
        'Panel_Data
        '
        Me.Panel_Data.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Data.Controls.Add(Me.Label_Data)
        Me.Panel_Data.Location = New System.Drawing.Point(361, 118)
        Me.Panel_Data.Name = "Panel_Data"
        Me.Panel_Data.Size = New System.Drawing.Size(75, 52)
        Me.Panel_Data.Visible = False
        '
        'Label_Data
        '
        Me.Label_Data.BackColor = System.Drawing.Color.White
        Me.Label_Data.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Data.ForeColor = System.Drawing.Color.Black
        Me.Label_Data.Location = New System.Drawing.Point(3, 3)
        Me.Label_Data.Name = "Label_Data"
        Me.Label_Data.Size = New System.Drawing.Size(224, 256)
        Me.Label_Data.Text = "Label_Data"
        '
        'Panel_Info_3
        '
        Me.Panel_Info_3.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Info_3.Controls.Add(Me.Label_Info_Data_3)
        Me.Panel_Info_3.Controls.Add(Me.Label_Info_Header_3)
        Me.Panel_Info_3.Controls.Add(Me.Label21)
        Me.Panel_Info_3.Location = New System.Drawing.Point(0, 132)
        Me.Panel_Info_3.Name = "Panel_Info_3"
        Me.Panel_Info_3.Size = New System.Drawing.Size(270, 63)
        Me.Panel_Info_3.Visible = False
        '
        'Label_Info_Data_3
        '
        Me.Label_Info_Data_3.BackColor = System.Drawing.Color.White
        Me.Label_Info_Data_3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Data_3.ForeColor = System.Drawing.Color.Black
        Me.Label_Info_Data_3.Location = New System.Drawing.Point(2, 29)
        Me.Label_Info_Data_3.Name = "Label_Info_Data_3"
        Me.Label_Info_Data_3.Size = New System.Drawing.Size(266, 32)
        Me.Label_Info_Data_3.Text = "+10.12345678mV"
        '
        'Label_Info_Header_3
        '
        Me.Label_Info_Header_3.BackColor = System.Drawing.Color.White
        Me.Label_Info_Header_3.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Header_3.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label_Info_Header_3.Location = New System.Drawing.Point(2, 2)
        Me.Label_Info_Header_3.Name = "Label_Info_Header_3"
        Me.Label_Info_Header_3.Size = New System.Drawing.Size(266, 29)
        Me.Label_Info_Header_3.Text = "Label_Info_Panel_3"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(0, 192)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(54, 18)
        Me.Label21.Text = "100 Hz"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label21.Visible = False
        '
        'Panel_Info_2
        '
        Me.Panel_Info_2.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Info_2.Controls.Add(Me.Label15)
        Me.Panel_Info_2.Controls.Add(Me.Label_Info_Data_2)
        Me.Panel_Info_2.Controls.Add(Me.Label_Info_Header_2)
        Me.Panel_Info_2.Location = New System.Drawing.Point(0, 66)
        Me.Panel_Info_2.Name = "Panel_Info_2"
        Me.Panel_Info_2.Size = New System.Drawing.Size(270, 63)
        Me.Panel_Info_2.Visible = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(0, 192)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(54, 18)
        Me.Label15.Text = "100 Hz"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label15.Visible = False
        '
        'Label_Info_Data_2
        '
        Me.Label_Info_Data_2.BackColor = System.Drawing.Color.White
        Me.Label_Info_Data_2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Data_2.ForeColor = System.Drawing.Color.Black
        Me.Label_Info_Data_2.Location = New System.Drawing.Point(2, 29)
        Me.Label_Info_Data_2.Name = "Label_Info_Data_2"
        Me.Label_Info_Data_2.Size = New System.Drawing.Size(266, 32)
        Me.Label_Info_Data_2.Text = "+10.12345678mV"
        '
        'Label_Info_Header_2
        '
        Me.Label_Info_Header_2.BackColor = System.Drawing.Color.White
        Me.Label_Info_Header_2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Header_2.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label_Info_Header_2.Location = New System.Drawing.Point(2, 2)
        Me.Label_Info_Header_2.Name = "Label_Info_Header_2"
        Me.Label_Info_Header_2.Size = New System.Drawing.Size(266, 29)
        Me.Label_Info_Header_2.Text = "Label_Info_Panel_2"
        '
        'Panel_Info_1
        '
        Me.Panel_Info_1.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel_Info_1.Controls.Add(Me.Label23)
        Me.Panel_Info_1.Controls.Add(Me.Label_Info_Data_1)
        Me.Panel_Info_1.Controls.Add(Me.Label_Info_Header_1)
        Me.Panel_Info_1.Controls.Add(Me.labelFreqDigits)
        Me.Panel_Info_1.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Info_1.Name = "Panel_Info_1"
        Me.Panel_Info_1.Size = New System.Drawing.Size(270, 63)
        Me.Panel_Info_1.Visible = False
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(268, 2)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 20)
        Me.Label23.Text = "Label23"
        '
        'Label_Info_Data_1
        '
        Me.Label_Info_Data_1.BackColor = System.Drawing.Color.White
        Me.Label_Info_Data_1.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Data_1.ForeColor = System.Drawing.Color.Black
        Me.Label_Info_Data_1.Location = New System.Drawing.Point(2, 29)
        Me.Label_Info_Data_1.Name = "Label_Info_Data_1"
        Me.Label_Info_Data_1.Size = New System.Drawing.Size(266, 32)
        Me.Label_Info_Data_1.Text = "+10.12345678mV"
        '
        'Label_Info_Header_1
        '
        Me.Label_Info_Header_1.BackColor = System.Drawing.Color.White
        Me.Label_Info_Header_1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label_Info_Header_1.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label_Info_Header_1.Location = New System.Drawing.Point(2, 2)
        Me.Label_Info_Header_1.Name = "Label_Info_Header_1"
        Me.Label_Info_Header_1.Size = New System.Drawing.Size(266, 29)
        Me.Label_Info_Header_1.Text = "Label_Info_Panel_1"
        '
        'labelFreqDigits
        '
        Me.labelFreqDigits.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.labelFreqDigits.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.labelFreqDigits.ForeColor = System.Drawing.Color.Black
        Me.labelFreqDigits.Location = New System.Drawing.Point(0, 192)
        Me.labelFreqDigits.Name = "labelFreqDigits"
        Me.labelFreqDigits.Size = New System.Drawing.Size(54, 18)
        Me.labelFreqDigits.Text = "100 Hz"
        Me.labelFreqDigits.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.labelFreqDigits.Visible = False
        '
        'PanelKeyInput
        '
        Me.PanelKeyInput.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.PanelKeyInput.Location = New System.Drawing.Point(8, 227)
        Me.PanelKeyInput.Name = "PanelKeyInput"
        Me.PanelKeyInput.Size = New System.Drawing.Size(10, 30)
        Me.PanelKeyInput.Visible = False
        '
        'PanelMCJ
        '
        Me.PanelMCJ.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.PanelMCJ.Controls.Add(Me.Label18)
        Me.PanelMCJ.Controls.Add(Me.Label9)
        Me.PanelMCJ.Controls.Add(Me.Label11)
        Me.PanelMCJ.Controls.Add(Me.Label16)
        Me.PanelMCJ.Controls.Add(Me.Label17)
        Me.PanelMCJ.Controls.Add(Me.LabelMCJ)
        Me.PanelMCJ.Controls.Add(Me.LabelMCJHeader)
        Me.PanelMCJ.Location = New System.Drawing.Point(527, 3)
        Me.PanelMCJ.Name = "PanelMCJ"
        Me.PanelMCJ.Size = New System.Drawing.Size(242, 26)
        Me.PanelMCJ.Visible = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold)
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label18.Location = New System.Drawing.Point(368, 66)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 51)
        Me.Label18.Text = "°C"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label9.Location = New System.Drawing.Point(21, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(10, 10)
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label11.Location = New System.Drawing.Point(9, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(10, 10)
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label16.Location = New System.Drawing.Point(21, 9)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(10, 10)
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label17.Location = New System.Drawing.Point(9, 9)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(10, 10)
        '
        'LabelMCJ
        '
        Me.LabelMCJ.BackColor = System.Drawing.Color.White
        Me.LabelMCJ.Font = New System.Drawing.Font("Tahoma", 30.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMCJ.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0)
        Me.LabelMCJ.Location = New System.Drawing.Point(245, 66)
        Me.LabelMCJ.Name = "LabelMCJ"
        Me.LabelMCJ.Size = New System.Drawing.Size(113, 51)
        Me.LabelMCJ.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelMCJHeader
        '
        Me.LabelMCJHeader.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.LabelMCJHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMCJHeader.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelMCJHeader.Location = New System.Drawing.Point(37, 7)
        Me.LabelMCJHeader.Name = "LabelMCJHeader"
        Me.LabelMCJHeader.Size = New System.Drawing.Size(590, 26)
        Me.LabelMCJHeader.Text = "ENTER MANUAL COLD JUNCTION TEMPERATURE"
        '
        'LabelReading
        '
        Me.LabelReading.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.LabelReading.Font = New System.Drawing.Font("Tahoma", 85.0!, System.Drawing.FontStyle.Bold)
        Me.LabelReading.ForeColor = System.Drawing.Color.FromArgb(10, 10, 10)
        Me.LabelReading.Location = New System.Drawing.Point(257, -15)
        Me.LabelReading.Name = "LabelReading"
        Me.LabelReading.Size = New System.Drawing.Size(896, 131)
        Me.LabelReading.Text = "+100.00000 V"
        Me.LabelReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(1178, 19)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(99, 28)
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(1178, 45)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 28)
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(1178, 71)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(99, 28)
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelMaths
        '
        Me.PanelMaths.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.PanelMaths.Controls.Add(Me.LabelMathsHeader)
        Me.PanelMaths.Controls.Add(Me.LabelMathsSettings)
        Me.PanelMaths.Location = New System.Drawing.Point(1178, 131)
        Me.PanelMaths.Name = "PanelMaths"
        Me.PanelMaths.Size = New System.Drawing.Size(99, 56)
        '
        'LabelMathsHeader
        '
        Me.LabelMathsHeader.BackColor = System.Drawing.Color.White
        Me.LabelMathsHeader.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMathsHeader.ForeColor = System.Drawing.Color.Maroon
        Me.LabelMathsHeader.Location = New System.Drawing.Point(2, 2)
        Me.LabelMathsHeader.Name = "LabelMathsHeader"
        Me.LabelMathsHeader.Size = New System.Drawing.Size(95, 25)
        Me.LabelMathsHeader.Text = "MATH"
        Me.LabelMathsHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelMathsSettings
        '
        Me.LabelMathsSettings.BackColor = System.Drawing.Color.White
        Me.LabelMathsSettings.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMathsSettings.ForeColor = System.Drawing.Color.DarkGreen
        Me.LabelMathsSettings.Location = New System.Drawing.Point(2, 29)
        Me.LabelMathsSettings.Name = "LabelMathsSettings"
        Me.LabelMathsSettings.Size = New System.Drawing.Size(95, 25)
        Me.LabelMathsSettings.Text = "x 0"
        Me.LabelMathsSettings.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelMathsSettings.Visible = False
        '
        'LabelFreq
        '
        Me.LabelFreq.Font = New System.Drawing.Font("Tahoma", 60.0!, System.Drawing.FontStyle.Bold)
        Me.LabelFreq.ForeColor = System.Drawing.Color.Black
        Me.LabelFreq.Location = New System.Drawing.Point(254, 104)
        Me.LabelFreq.Name = "LabelFreq"
        Me.LabelFreq.Size = New System.Drawing.Size(896, 100)
        Me.LabelFreq.Text = "200.0Hz"
        Me.LabelFreq.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LabelFreq.Visible = False
        '
        'LabelMode
        '
        Me.LabelMode.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.LabelMode.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Bold)
        Me.LabelMode.ForeColor = System.Drawing.Color.Black
        Me.LabelMode.Location = New System.Drawing.Point(283, 205)
        Me.LabelMode.Name = "LabelMode"
        Me.LabelMode.Size = New System.Drawing.Size(855, 47)
        Me.LabelMode.Text = "TYPE K : AUTO CJC"
        Me.LabelMode.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LabelMode.Visible = False
        '
        'PanelInput
        '
        Me.PanelInput.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.PanelInput.Controls.Add(Me.LabelManIP)
        Me.PanelInput.Controls.Add(Me.LabelInput)
        Me.PanelInput.Location = New System.Drawing.Point(5, 327)
        Me.PanelInput.Name = "PanelInput"
        Me.PanelInput.Size = New System.Drawing.Size(671, 49)
        Me.PanelInput.Visible = False
        '
        'LabelManIP
        '
        Me.LabelManIP.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.LabelManIP.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelManIP.ForeColor = System.Drawing.Color.Black
        Me.LabelManIP.Location = New System.Drawing.Point(6, 8)
        Me.LabelManIP.Name = "LabelManIP"
        Me.LabelManIP.Size = New System.Drawing.Size(268, 33)
        Me.LabelManIP.Text = "ENTER VALUE"
        '
        'LabelInput
        '
        Me.LabelInput.BackColor = System.Drawing.Color.White
        Me.LabelInput.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Bold)
        Me.LabelInput.ForeColor = System.Drawing.Color.Black
        Me.LabelInput.Location = New System.Drawing.Point(275, 6)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(389, 37)
        Me.LabelInput.Text = "0"
        '
        'LabelAuto
        '
        Me.LabelAuto.BackColor = System.Drawing.Color.White
        Me.LabelAuto.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelAuto.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelAuto.Location = New System.Drawing.Point(1063, 7)
        Me.LabelAuto.Name = "LabelAuto"
        Me.LabelAuto.Size = New System.Drawing.Size(91, 34)
        Me.LabelAuto.Text = "AUTO"
        Me.LabelAuto.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelAuto.Visible = False
        '
        'panelFunctions
        '
        Me.panelFunctions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelFunctions.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.panelFunctions.Location = New System.Drawing.Point(0, 324)
        Me.panelFunctions.Name = "panelFunctions"
        Me.panelFunctions.Size = New System.Drawing.Size(1280, 60)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.Panel1.Controls.Add(Me.lblGPIBAddr)
        Me.Panel1.Controls.Add(Me.LabelIntTemp)
        Me.Panel1.Controls.Add(Me.LabelRemoteStatus)
        Me.Panel1.Controls.Add(Me.LabelLOI)
        Me.Panel1.Controls.Add(Me.LabelTerm)
        Me.Panel1.Controls.Add(Me.LabelNull)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.LabelAuto)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.labelIcon1)
        Me.Panel1.Controls.Add(Me.labelRange)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1280, 48)
        '
        'lblGPIBAddr
        '
        Me.lblGPIBAddr.BackColor = System.Drawing.Color.White
        Me.lblGPIBAddr.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblGPIBAddr.ForeColor = System.Drawing.Color.FromArgb(18, 113, 180)
        Me.lblGPIBAddr.Location = New System.Drawing.Point(503, 7)
        Me.lblGPIBAddr.Name = "lblGPIBAddr"
        Me.lblGPIBAddr.Size = New System.Drawing.Size(143, 34)
        Me.lblGPIBAddr.Text = "GPIB : 18"
        Me.lblGPIBAddr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblGPIBAddr.Visible = False
        '
        'LabelIntTemp
        '
        Me.LabelIntTemp.BackColor = System.Drawing.Color.White
        Me.LabelIntTemp.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelIntTemp.ForeColor = System.Drawing.Color.FromArgb(18, 113, 180)
        Me.LabelIntTemp.Location = New System.Drawing.Point(653, 7)
        Me.LabelIntTemp.Name = "LabelIntTemp"
        Me.LabelIntTemp.Size = New System.Drawing.Size(95, 34)
        Me.LabelIntTemp.Text = "COMP"
        Me.LabelIntTemp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelIntTemp.Visible = False
        '
        'LabelRemoteStatus
        '
        Me.LabelRemoteStatus.BackColor = System.Drawing.Color.White
        Me.LabelRemoteStatus.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelRemoteStatus.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelRemoteStatus.Location = New System.Drawing.Point(754, 7)
        Me.LabelRemoteStatus.Name = "LabelRemoteStatus"
        Me.LabelRemoteStatus.Size = New System.Drawing.Size(128, 34)
        Me.LabelRemoteStatus.Text = "REMOTE"
        Me.LabelRemoteStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelRemoteStatus.Visible = False
        '
        'LabelLOI
        '
        Me.LabelLOI.BackColor = System.Drawing.Color.White
        Me.LabelLOI.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelLOI.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelLOI.Location = New System.Drawing.Point(890, 7)
        Me.LabelLOI.Name = "LabelLOI"
        Me.LabelLOI.Size = New System.Drawing.Size(73, 34)
        Me.LabelLOI.Text = "LO I"
        Me.LabelLOI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelLOI.Visible = False
        '
        'LabelTerm
        '
        Me.LabelTerm.BackColor = System.Drawing.Color.White
        Me.LabelTerm.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTerm.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelTerm.Location = New System.Drawing.Point(1163, 7)
        Me.LabelTerm.Name = "LabelTerm"
        Me.LabelTerm.Size = New System.Drawing.Size(109, 34)
        Me.LabelTerm.Text = "FRONT"
        Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelNull
        '
        Me.LabelNull.BackColor = System.Drawing.Color.White
        Me.LabelNull.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNull.ForeColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.LabelNull.Location = New System.Drawing.Point(969, 7)
        Me.LabelNull.Name = "LabelNull"
        Me.LabelNull.Size = New System.Drawing.Size(86, 34)
        Me.LabelNull.Text = "NULL"
        Me.LabelNull.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LabelNull.Visible = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(27, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(12, 12)
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(12, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(12, 12)
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(27, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(12, 12)
        '
        'labelIcon1
        '
        Me.labelIcon1.BackColor = System.Drawing.Color.White
        Me.labelIcon1.Location = New System.Drawing.Point(12, 10)
        Me.labelIcon1.Name = "labelIcon1"
        Me.labelIcon1.Size = New System.Drawing.Size(12, 12)
        '
        'labelRange
        '
        Me.labelRange.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.labelRange.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.labelRange.ForeColor = System.Drawing.Color.White
        Me.labelRange.Location = New System.Drawing.Point(45, 7)
        Me.labelRange.Name = "labelRange"
        Me.labelRange.Size = New System.Drawing.Size(462, 35)
        Me.labelRange.Text = "RANGE"
        '
        'TimerUnlock
        '
        Me.TimerUnlock.Interval = 10000
        '
        'TimerSample
        '
        Me.TimerSample.Interval = 1000
        '
        'PanelBlank
        '
        Me.PanelBlank.BackColor = System.Drawing.Color.White
        Me.PanelBlank.Location = New System.Drawing.Point(0, 0)
        Me.PanelBlank.Name = "PanelBlank"
        Me.PanelBlank.Size = New System.Drawing.Size(39, 22)
        Me.PanelBlank.Visible = False
        '
        'TimerSave
        '
        Me.TimerSave.Enabled = True
        Me.TimerSave.Interval = 3600000
        '
        'PanelSaver
        '
        Me.PanelSaver.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSaver.BackColor = System.Drawing.Color.White
        Me.PanelSaver.Controls.Add(Me.LabelSaver)
        Me.PanelSaver.Location = New System.Drawing.Point(0, 324)
        Me.PanelSaver.Name = "PanelSaver"
        Me.PanelSaver.Size = New System.Drawing.Size(1280, 60)
        Me.PanelSaver.Visible = False
        '
        'LabelSaver
        '
        Me.LabelSaver.BackColor = System.Drawing.Color.White
        Me.LabelSaver.Font = New System.Drawing.Font("Tahoma", 28.0!, System.Drawing.FontStyle.Bold)
        Me.LabelSaver.ForeColor = System.Drawing.Color.LightGray
        Me.LabelSaver.Location = New System.Drawing.Point(12, 5)
        Me.LabelSaver.Name = "LabelSaver"
        Me.LabelSaver.Size = New System.Drawing.Size(1257, 47)
        Me.LabelSaver.Text = "PRESS ANY KEY TO ACTIVATE"
        Me.LabelSaver.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'labelshift
        '
        Me.labelshift.BackColor = System.Drawing.Color.FromArgb(19, 101, 159)
        Me.labelshift.Font = New System.Drawing.Font("Tahoma", 22.0!, System.Drawing.FontStyle.Bold)
        Me.labelshift.ForeColor = System.Drawing.Color.White
        Me.labelshift.Location = New System.Drawing.Point(1, 1)
        Me.labelshift.Name = "labelshift"
        Me.labelshift.Size = New System.Drawing.Size(26, 37)
        Me.labelshift.Text = "S"
        Me.labelshift.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelShift
        '
        Me.PanelShift.BackColor = System.Drawing.Color.White
        Me.PanelShift.Controls.Add(Me.labelshift)
        Me.PanelShift.Location = New System.Drawing.Point(1244, 332)
        Me.PanelShift.Name = "PanelShift"
        Me.PanelShift.Size = New System.Drawing.Size(28, 39)
        Me.PanelShift.Visible = False
        '
        'timerPanelBlank
        '
        Me.timerPanelBlank.Interval = 60000
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(192, 224, 255)
        Me.ClientSize = New System.Drawing.Size(1280, 384)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelShift)
        Me.Controls.Add(Me.PanelSaver)
        Me.Controls.Add(Me.PanelBlank)
        Me.Controls.Add(Me.PanelInput)
        Me.Controls.Add(Me.panelDigits)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panelFunctions)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.panelDigits.ResumeLayout(False)
        Me.PanelMem.ResumeLayout(False)
        Me.Panel_Test_Data.ResumeLayout(False)
        Me.Panel_Info_4.ResumeLayout(False)
        Me.Panel_Data.ResumeLayout(False)
        Me.Panel_Info_3.ResumeLayout(False)
        Me.Panel_Info_2.ResumeLayout(False)
        Me.Panel_Info_1.ResumeLayout(False)
        Me.PanelMCJ.ResumeLayout(False)
        Me.PanelMaths.ResumeLayout(False)
        Me.PanelInput.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PanelSaver.ResumeLayout(False)
        Me.PanelShift.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

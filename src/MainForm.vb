' Holds the main window's designer-declared controls and timers, plus the form-level state that
' the rest of this partial class shares. That state includes Calibrator, SerialInput, Multimeter
' and GPIBControl instances, buffers of serial and comment lines, digit-entry text with cursor
' positions, and the current and previous menu page. The WithEvents declarations let handlers in
' the class attach to these controls through Handles clauses. Dispose releases the designer's
' component container and then lets the base form release the rest.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents labelInfo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents labelIcon1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TimerUnlock As System.Windows.Forms.Timer
    Friend WithEvents PanelMCJ As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LabelMCJHeader As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PanelKeyInput As System.Windows.Forms.Panel
    Friend WithEvents LabelTestData As System.Windows.Forms.Label
    Friend WithEvents LabelReading As System.Windows.Forms.Label
    Friend WithEvents LabelFreq As System.Windows.Forms.Label
    Friend WithEvents Panel_Info_1 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Info_2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Info_4 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Info_3 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Data As System.Windows.Forms.Panel
    Friend WithEvents Panel_Test_Data As System.Windows.Forms.Panel
    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Friend WithEvents LabelManIP As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelMode As System.Windows.Forms.Label
    Friend WithEvents LabelInfoSample As System.Windows.Forms.Label
    Friend WithEvents LabelInfoFilter As System.Windows.Forms.Label
    Friend WithEvents TimerSample As System.Windows.Forms.Timer
    Friend WithEvents LabelInfoDigit As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents PanelBlank As System.Windows.Forms.Panel
    Friend WithEvents Image_Shunt As System.Windows.Forms.PictureBox
    Friend WithEvents PanelMaths As System.Windows.Forms.Panel
    Friend WithEvents LabelMathsHeader As System.Windows.Forms.Label
    Friend WithEvents LabelMathsSettings As System.Windows.Forms.Label
    Friend WithEvents TimerSave As System.Windows.Forms.Timer
    Friend WithEvents LabelSaver As System.Windows.Forms.Label
    Friend WithEvents ListBoxSerialData As System.Windows.Forms.ListBox
    Friend WithEvents LabelMemInfo1 As System.Windows.Forms.Label
    Friend WithEvents PanelMem As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ImageHI As System.Windows.Forms.PictureBox
    Friend WithEvents ImageHV As System.Windows.Forms.PictureBox
    Friend WithEvents calModeIndicator As System.Windows.Forms.PictureBox

    'Declarations
    Dim calibratorUnit As Calibrator
    ''' <summary>
    ''' The plain Calibrator/SerialInput pair and the pair with the _remote suffix are separate
    ''' fields, so each pair can be assigned or replaced independently.
    ''' </summary>
    Dim serialInputPort As SerialInput
    Dim calibrator_remote As Calibrator
    Dim serialInput_remote As SerialInput
    Dim multimeterUnit As Multimeter
    Dim gpibController As GPIBControl

    Dim listenToSerialInput As Boolean
    Dim controlWithFocus As System.Windows.Forms.Control
    ''' <summary>
    ''' Both line arrays are undimensioned, so they stay Nothing until assigned, and any reader must
    ''' allow for that.
    ''' </summary>
    Dim seriallines() As String
    Dim commentlines() As String
    Dim processlines As Integer
    Dim ResetRef As Boolean
    ''' <summary>
    ''' A Decimal field starts at zero until something assigns it.
    ''' </summary>
    Dim ReferenceValue As Decimal

    Dim mainDigitsText As String
    ''' <summary>
    ''' Each digit text has its own cursor integer, starting at 0, so the main and frequency entries
    ''' keep separate editing positions.
    ''' </summary>
    Dim mainDigitsCursor As Integer
    Dim freqDigitsText As String
    Dim freqDigitsCursor As Integer

    Dim PreviousRange As Integer
    Dim value_String As String

    Dim reading_control As System.Windows.Forms.Control
    Dim freq_control As System.Windows.Forms.Control

    Dim calculated_units As String

    Dim average_max_count As Integer

    ''' <summary>
    ''' Until assigned, this holds DateTime.MinValue, so an elapsed time measured from it would be
    ''' very large.
    ''' </summary>
    Dim timeBlankStart As System.DateTime

    ''' <summary>
    ''' Both page fields start at the zero value of menuPages until assigned.
    ''' </summary>
    Dim menuPage As menuPages
    Dim previousMenuPage As menuPages

    ''' <summary>
    ''' This is Public, unlike the other state fields, so code outside the form can read or set it.
    ''' </summary>
    Public RemoteFunction As RemoteFunctions

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer created no disposable components. When
        ' disposing is False, the call comes from finalization, and managed objects must not be
        ' touched then.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs whatever the check above decides, so the base form always releases its window
        ' handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

End Class

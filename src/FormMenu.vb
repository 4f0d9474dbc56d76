' Partial declaration of a Windows Forms form that owns the designer-created controls and the
' fields shared by the rest of the class. Dispose releases the components container before handing
' off to the base form. Every control is declared WithEvents so that methods can bind to its
' events through Handles clauses. Besides the controls, the class keeps serial-input and
' calibration objects, page selections, a list of labels and two callback delegates as plain
' fields.
Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, when disposing is True, and
        ' not during finalization; the Nothing check covers a form that never created a components
        ' container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own window and resources are released
        ' whether or not the components were disposed.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because controls are declared WithEvents, assigning a new instance to a field detaches
    ''' Handles-bound handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents panelFunctions As System.Windows.Forms.Panel
    Friend WithEvents LabelDial As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelUpdate As System.Windows.Forms.Panel
    Friend WithEvents LabelUpdate As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelUpdate4 As System.Windows.Forms.Label
    Friend WithEvents LabelUpdate3 As System.Windows.Forms.Label
    Friend WithEvents LabelUpdate1 As System.Windows.Forms.Label
    Friend WithEvents LabelUpdateHeading As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents labelIcon1 As System.Windows.Forms.Label
    Friend WithEvents LabelMenuMarker As System.Windows.Forms.Label
    Friend WithEvents LabelUpdate2 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LabelinputLang As System.Windows.Forms.Label
    Friend WithEvents PictureDial As System.Windows.Forms.PictureBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch these controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents TimerRemote As System.Windows.Forms.Timer
    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Friend WithEvents PanelInputInner As System.Windows.Forms.Panel
    Friend WithEvents LabelInputHelp As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelInputHeading As System.Windows.Forms.Label
    Friend WithEvents LabelSQ4 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ3 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ2 As System.Windows.Forms.Label
    Friend WithEvents LabelSQ1 As System.Windows.Forms.Label
    Friend WithEvents LabelInputMask As System.Windows.Forms.Label
    Friend WithEvents LabelProgBG As System.Windows.Forms.Label
    Friend WithEvents LabelProgBar As System.Windows.Forms.Label
    Friend WithEvents PanelImage As System.Windows.Forms.Panel
    Friend WithEvents LabelImageText As System.Windows.Forms.Label
    Friend WithEvents Image_Shunt As System.Windows.Forms.PictureBox
    Friend WithEvents TimerExit As System.Windows.Forms.Timer
    Friend WithEvents PictureBoxMenu As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxFunctions As System.Windows.Forms.PictureBox
    Friend WithEvents PanelKeyboard As System.Windows.Forms.Panel
    Friend WithEvents LabelUSBMsg As System.Windows.Forms.Label
    Friend WithEvents LabeLActRefHead As System.Windows.Forms.Label
    Friend WithEvents LabelActRefNum As System.Windows.Forms.Label
    Friend WithEvents PictureBoxSettings As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxUnlock As System.Windows.Forms.PictureBox
    Friend WithEvents PanelActHeader As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label

    Dim serialInput As SerialInput
    ''' <summary>
    ''' As a Boolean field this starts False until it is assigned.
    ''' </summary>
    Dim listenToSerialInput As Boolean

    ''' <summary>
    ''' Two separate Calibrator references; each is Nothing until an instance is assigned to it.
    ''' </summary>
    Dim calibrator As Calibrator
    Dim calibrator_remote As Calibrator

    Public ForcedMenuPage As menuPages


    ''' <summary>
    ''' Shared, so a single value is seen by every FormMenu instance; it starts as Nothing.
    ''' </summary>
    Public Shared TimeDateDigits As String

    Public settingPage As settingsPages


    ''' <summary>
    ''' Both delegates start as Nothing, so invoking either before it is assigned throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim closeAction As voidDelegate
    Dim quitAction As voidDelegate

    ''' <summary>
    ''' The list is Nothing until one is created, so adding labels to it before then fails.
    ''' </summary>
    Dim inputButtonList As List(Of Label)
    Public menuPageButton As menuPagesButton
    Public menuPage As menuPages

End Class

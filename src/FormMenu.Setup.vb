Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

    Private WithEvents labelHeading As System.Windows.Forms.Label
    Private WithEvents PanelButtons As System.Windows.Forms.Panel
    Private WithEvents Label12 As System.Windows.Forms.Label

    Private menuButtons(6) As Control
    Private inputmenuButtons(39) As Control


    ' new sytle menus - 14.36 onwards.....

    Public Sub New(ByVal calibrator As Calibrator, ByVal serialInput As SerialInput, ByVal calibrator_remote As Calibrator,
                   ByVal StartMenuPage As menuPages, ByVal ForceInputMode As String)
        ' Only needed for the Designer.  Added by you for your initialize code.
        Me.InitializeComponent()
        ' Default result. The Closed handler runs the quit delegate only for Yes, so leaving this
        ' as No means an ordinary close.
        Me.DialogResult = DialogResult.No
        Me.serialInput = serialInput
        ' This subscription is removed in the Closed handler. Keep the two paired so serial events
        ' stop reaching the form once it is disposed.
        AddHandler serialInput.UpdateEvent, AddressOf HandleSerialInputEvent
        Me.listenToSerialInput = True
        Me.calibrator = calibrator
        Me.calibrator_remote = calibrator_remote
        ' Update Panel
        PanelUpdate.Top = 12
        PanelUpdate.Width = 829
        ' Centres the panel horizontally. For a 1024-wide form, (1024 - 829) / 2 = 97.5, which
        ' converts to 98 when assigned to the integer Left property.
        PanelUpdate.Left = (Me.Width - PanelUpdate.Width) / 2
        PanelUpdate.Height = 301
        ' label masking
        LabelInputMask.Location = LabelInput.Location
        ' make debug only controls invisible
        LabelDial.Visible = Settings.debug_mode

        ' The menu buttons and input buttons are built here, before any page or selection is set
        ' below.
        InitialiseMenu()
        InitialiseInputMenu()
        ' now set current language strings...
        LabelUpdateHeading.Text = File_io.translate("SYSTEM UPDATING...")
        SetMenuPage(StartMenuPage)
        ' Recorded after SetMenuPage so it holds the page the form was opened on.
        ForcedMenuPage = StartMenuPage ' record the start menu page so we know where to return to

        ' check for initial input mode parameter.....
        If ForceInputMode <> "" Then
            ' The match ignores case. Any value not listed leaves the form on the start page with
            ' no further action.
            Select Case UCase(ForceInputMode)
                Case "UNLOCK"
                    ' backdoor unlock access
                    perform_unlock()
                Case "SET_DATE"
                    ' activate the input function
                    SetMenuSelection(2) ' Must use sub here as system and menu indixes vary according to measurement capability (not an issue for date and time)
                    Init_Input_Panel("SYSTEM DATE", "ENTER SYSTEM DATE", False, "", False)
                Case "SET_TIME"
                    SetMenuSelection(1)
                    Init_Input_Panel("SYSTEM TIME", "ENTER SYSTEM TIME", False, "", False)
                Case "NET_UPDATE"
                    ' safe to assume can't run NET update if a measurement is in progress....
                    ' simply to select NET update page and simulate 'New software available!'
                    Me.Show()
                    Me.Refresh()
                    Application.DoEvents()
                    RunUpdate("NET")
                Case "SHOW_INFO"
                    Me.Show()
                    Me.Refresh()
                    Application.DoEvents()
                    SetMenuPage(menuPages.ConfigMenu_P1)
                    SelectFunction(1)
            End Select
        End If
    End Sub

    Friend Sub RunOnClose(ByVal runme As voidDelegate)
        ' Both RunOnClose and RunOnQuit must be given a delegate before the form closes. The
        ' Closed handler invokes one of them with no Nothing check.
        closeAction = runme
    End Sub
    Friend Sub RunOnQuit(ByVal runme As voidDelegate)
        quitAction = runme
    End Sub

    Private Sub FormMenu_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        RemoveHandler serialInput.UpdateEvent, AddressOf HandleSerialInputEvent
        TimerExit.Dispose()
        TimerRemote.Dispose()

        ' Yes means the user chose to quit. Any other result, including the default No, counts as
        ' a plain close.
        If Me.DialogResult = DialogResult.Yes Then
            quitAction()
        Else
            closeAction()
        End If
        Me.Dispose(True)
    End Sub


#Region "Menu Functions"
    ' When using new menus, menu page is setup using SetMenuPage(page) function,
    ' menu selection set/read through SetMenuSelection / GetMenuselection functions
    ' User input within the menu screen is handled more generically with the User input
    ' panel/functions by setting the label for that input and also passing the mask to apply, if any
    Private Sub InitialiseMenu()
        ' There are seven entries, one per menuButtons slot (0 to 6). An empty string hides that
        ' button, but its slot still takes up layout space.
        Dim menuStr() As String = {translate("FUNCTIONS"), translate("MAIN"), translate("SETTINGS"), translate("SYSTEM"), translate("SERVICE"), "", translate("CANCEL")}
        Dim last_left As Integer

        PanelButtons.Controls.Clear()
        For array_index As Integer = 0 To 6
            Dim sfb As New SolidFillButton
            menuButtons(array_index) = sfb
            sfb.StartColor = Settings.TransBlueColour
            sfb.EndColor = Settings.TransBlueColour
            sfb.ForeColor = Color.White
            ' Each button gets its own parameter object, so each click handler keeps its own index
            ' instead of the loop's final value.
            Dim lf As MenuButtonHandler = New MenuButtonHandler 'ie is a copy of i for each control
            lf.i = array_index
            lf.instance = Me
            sfb.Top = 7

            sfb.Width = 150
            sfb.Height = 40
            If array_index = 0 Then
                sfb.Left = 55
            Else
                ' Buttons are 150 wide with a 20 gap, giving Left = 55, 225, 395, 565, 735, 905,
                ' 1075. The hidden slot at 905 still reserves its place, so CANCEL sits at 1075.
                sfb.Left = last_left + sfb.Width + 20
            End If
            last_left = sfb.Left
            sfb.Text = menuStr(array_index)
            AddHandler sfb.Click, AddressOf lf.ClickMenuButtons
            AddHandler sfb.DoubleClick, AddressOf lf.DoubleClickMenuButtons
            PanelButtons.Controls.Add(sfb)
            ' Only the visibility depends on the text. The handlers and position are assigned to
            ' every button, hidden or not.
            If menuStr(array_index) = "" Then
                sfb.Visible = False
            Else
                sfb.Visible = True
            End If
        Next
    End Sub

    Private Selected_Menu_Index As Integer = 1
    Private Max_Menu_Index As Integer = 7

    Private selected_alpha_button As Integer = 0
#End Region

End Class

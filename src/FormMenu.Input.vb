Imports System.Threading
Imports System.IO.Ports
Imports Microsoft.WindowsCE.Forms

Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"

#End Region

    ''' <summary>
    ''' Clearing Stored_Passcode withdraws any access granted earlier, so the next visit to the
    ''' config or calibration pages asks for the passcode again.
    ''' </summary>
    Sub exit_to_main_screen()
        Settings.Stored_Passcode = ""
        Settings.NumberEntryMode = False
        Me.Close()
    End Sub

#Region "User Interface Code"
    Sub get_password()
        ' settingPage must be set before Init_Input_Panel runs, because that method checks for
        ' EnterPasscode to decide whether LabelInputMask covers the typed text.
        settingPage = settingsPages.EnterPasscode
        Init_Input_Panel("RESTRICTED ACCESS : SYSTEM PASSWORD REQUIRED", "ENTER SYSTEM PASSWORD", True, "")
    End Sub

    ''' <summary>
    ''' Counts the probes marked selected in the seven slots 0 to 6. For example, slots 1 and 4
    ''' selected gives 2.
    ''' </summary>
    Function count_probes() As Int32
        Dim result As Int32 = 0
        For index As Int32 = 0 To 6
            If Settings.PRT_Probe_Selected(index) Then
                result += 1
            End If
        Next
        Return result

    End Function

    ''' <summary>
    ''' Compares config column 4 (the terminals or scanner channel) of the new probe with that of
    ''' every selected probe, and shows the warning itself, so callers only need the returned flag.
    ''' </summary>
    Function is_terminal_clash(ByVal new_probe_index As Int32) As Boolean
        Dim terminal_clash As Boolean
        ' The loop does not stop at the first match. If new_probe_index is already marked
        ' selected, it matches its own entry and a clash is reported.
        For index As Int32 = 0 To 6
            If (Temperature.Probe_Config_Data(4, index) = Temperature.Probe_Config_Data(4, new_probe_index)) And Settings.PRT_Probe_Selected(index) = True Then
                terminal_clash = True
            End If
        Next
        If terminal_clash Then
            FormMessage.ShowAutoCloseMessage("Probe uses terminals / scanner channel that is already in use - " + vbCr + "probe selection cancelled.", 2, True, 800, 80)
        End If
        Return terminal_clash
    End Function
    ''' <summary>
    ''' Lays out the shared entry panel in one of two forms, loads its texts and default value, then
    ''' switches the soft keys to data entry. The activation form fills panelFunctions' area and
    ''' ignores ShowKB, while the normal form is narrower and widens only when the keyboard is
    ''' shown.
    ''' </summary>
    Sub Init_Input_Panel(ByVal Panel_Heading As String, ByVal Panel_Help As String, Optional ByVal ShowKB As Boolean = False, Optional ByVal DefaultSetting As String = "", Optional ByVal IsActivation As Boolean = False)
        ' Time and date digits are cleared here so each time or date entry starts from an empty
        ' buffer rather than from an earlier attempt.
        TimeDateDigits = ""
        If IsActivation Then
            PanelActHeader.Top = 0
            PanelActHeader.Left = 0
            PanelActHeader.Visible = True
            LabelInputHeading.Visible = False
            LabelSQ3.Visible = False
            LabelSQ4.Visible = False
            ' In activation mode the panel takes panelFunctions' size and location, and the inner
            ' panel is widened to 1274 by 312 to match.
            PanelInput.Size = panelFunctions.Size
            PanelInput.Location = panelFunctions.Location
            PanelInputInner.Top = 3
            PanelInputInner.Left = 3
            PanelInputInner.Width = 1274
            PanelInputInner.Height = 312


            LabeLActRefHead.Visible = True
            ' The reference number shown to the user is the current DMM_lock_code.
            LabelActRefNum.Text = Settings.DMM_lock_code
            LabelActRefNum.Visible = True

            LabelInputHelp.ForeColor = Settings.DarkRedColour
            LabelInputHelp.Font = New Font("Tahoma", 20, FontStyle.Bold)
            LabelInputHelp.Width = 1100
            LabelInputHelp.Top = 110
            LabelInputHelp.Height = 130

            LabelInput.Top = 250

            PictureBoxUnlock.Size = PictureBoxSettings.Size
            PictureBoxUnlock.Left = 980
            PictureBoxUnlock.Top = 50
            PictureBoxUnlock.Visible = True
            ' The keyboard stays hidden for activation, so the code is typed on the keypad
            ' whatever ShowKB says.
            PanelKeyboard.Visible = False
        Else
            PanelActHeader.Visible = False
            LabelInputHeading.Visible = True
            LabelSQ3.Visible = True
            LabelSQ4.Visible = True
            PanelInputInner.Top = 3
            PanelInputInner.Left = 3
            PanelInputInner.Width = 654
            PanelInputInner.Height = 234

            LabeLActRefHead.Visible = False

            ' The reference text is reset so a lock code from an earlier activation screen is
            ' never left behind in the hidden label.
            LabelActRefNum.Text = "----"
            LabelActRefNum.Visible = False

            LabelInputHelp.ForeColor = Settings.TransBlueColour
            LabelInputHelp.Font = New Font("Tahoma", 14, FontStyle.Bold)
            LabelInputHelp.Top = 45
            LabelInputHelp.Width = 583
            LabelInputHelp.Height = 76

            LabelInput.Top = 129

            PictureBoxUnlock.Visible = False

            ' The keyboard needs the wider 1100 px panel. Without it the panel is 660 px wide and
            ' sits further right.
            If ShowKB Then
                PanelInput.Top = 60
                PanelInput.Left = 130
                PanelInput.Width = 1100
                PanelInput.Height = 240
                PanelKeyboard.Visible = True

            Else
                PanelInput.Top = 60
                PanelInput.Left = 200
                PanelInput.Width = 660
                PanelInput.Height = 240
                PanelKeyboard.Visible = False
            End If
        End If
        LabelInputHeading.Text = Panel_Heading
        LabelInputHelp.Text = Panel_Help
        LabelInput.Text = DefaultSetting
        ' NumberEntryMode stays True until a confirm, cancel or exit clears it.
        Settings.NumberEntryMode = True

        ' The keypad buffer is cleared so keys pressed before the panel opened are not taken as
        ' part of the new entry.
        serialInput.clear_keypad_buffer()
        If settingPage = settingsPages.EnterPasscode Then
            LabelInputMask.Visible = True
        Else
            LabelInputMask.Visible = False
        End If

        PanelInput.Visible = True

        ' Switching to the data_entry soft keys makes MenuButton route buttons 5 and 6 to the
        ' entry handlers as confirm and cancel.
        SetMenuPageButton(menuPagesButton.data_entry)

    End Sub


    ''' <summary>
    ''' Builds the on-screen keyboard as rows of eight 40 px labels, 53 px apart across and 42 px
    ''' apart down. Each label is stored in both inputmenuButtons, which the dial handler recolours,
    ''' and inputButtonList, whose text is read when a key is chosen.
    ''' </summary>
    Private Sub InitialiseInputMenu()


        'create input menu buttons
        inputButtonList = New List(Of Label)
        Dim X_pos As Integer = 10
        Dim Y_pos As Integer = 10
        ' A new row starts at index 8, 16, 24 and 32. For example, index 17 is the second key of
        ' the third row, at X 63 and Y 94.
        For index = 0 To inputmenuButtons.Length - 1 Step 1
            Dim newButtonImage As New Label
            inputmenuButtons(index) = newButtonImage
            If index = 8 Then
                Y_pos = 52
                X_pos = 10
            ElseIf index = 16 Then
                Y_pos = 94
                X_pos = 10
            ElseIf index = 24 Then
                Y_pos = 136
                X_pos = 10
            ElseIf index = 32 Then
                Y_pos = 178
                X_pos = 10
            End If

            newButtonImage.Left = X_pos
            newButtonImage.Top = Y_pos
            newButtonImage.Width = 40

            newButtonImage.Height = 40
            If index <= 25 Then
                ' Indexes 0 to 25 give the letters A to Z, since Chr(65) is "A". For example,
                ' index 2 gives Chr(67), "C".
                newButtonImage.Text = Chr(index + 65)
            ElseIf index <= 29 Then
                Select Case index
                    Case 26
                        newButtonImage.Text = "_____" & vbCr & "SPACE"
                    Case 27
                        newButtonImage.Text = "-"
                    Case 28
                        newButtonImage.Text = ":"
                    Case 29
                        newButtonImage.Text = "."
                End Select

            Else
                ' Indexes 30 and above give the digits from 0. Str adds a leading space for the
                ' sign, which Trim removes. For example, index 35 gives "5".
                newButtonImage.Text = Trim(Str(index - 30))
            End If


            ' Key 0 starts highlighted, which matches selected_alpha_button being reset to 0
            ' below.
            If index = 0 Then
                newButtonImage.ForeColor = Settings.TransBlueColour
                newButtonImage.BackColor = Color.White
            Else
                newButtonImage.ForeColor = Color.White
                newButtonImage.BackColor = Settings.TransBlueColour
            End If
            ' The SPACE key's caption has two lines, so it uses a smaller font to fit in the 40 px
            ' square.
            If index = 26 Then
                newButtonImage.Font = New Font("Tahoma", 10, FontStyle.Regular)
            Else
                newButtonImage.Font = New Font("Tahoma", 24, FontStyle.Regular)

            End If
            newButtonImage.TextAlign = ContentAlignment.MiddleCenter

            PanelKeyboard.Controls.Add(newButtonImage)
            inputButtonList.Add(newButtonImage)
            X_pos = X_pos + 53
        Next
        selected_alpha_button = 0

    End Sub

#End Region

#Region "Event Handlers"
    'Handles events resulting from physical button presses on the control pendant
    Public Sub HandleSerialInputEvent(ByVal e As SerialInputEventArgs)
        ' Events can arrive from the serial reading thread, so the call is passed to the UI thread
        ' through Invoke before any control is touched.
        If Me.InvokeRequired Then
            Dim x As New SerialCommandCallback(AddressOf HandleSerialInputEvent)
            Me.Invoke(x, e)

        Else

            If e Is Nothing Then
            Else
                ' Turning TimerExit off and on again restarts its interval, so each pendant event
                ' resets that timer.
                TimerExit.Enabled = False
                TimerExit.Enabled = True

            End If

            If e.type = SerialInputEventArgs.EventType.Key_Exit Then
                exit_to_main_screen()
            ElseIf e.type = SerialInputEventArgs.EventType.Value Then
                ' With the keyboard showing, the dial's value press types the highlighted key.
                ' Otherwise it acts as the SELECT soft key.
                If PanelInput.Visible And PanelKeyboard.Visible Then ' input screen showing - add value to input label
                    ' The SPACE key is recognised by its caption and adds one space rather than
                    ' its two-line caption text.
                    If InStr(inputButtonList(selected_alpha_button).Text, "SPACE") > 0 Then
                        LabelInput.Text = LabelInput.Text & " "

                    Else
                        LabelInput.Text = LabelInput.Text & inputButtonList(selected_alpha_button).Text

                    End If

                Else
                    MenuButton(5)
                End If
            ElseIf e.type = SerialInputEventArgs.EventType.Keypad Then

                ' On the time and date page the keypad digits build up in TimeDateDigits and are
                ' shown padded with zeros. For example, the digits 9 and 3 give "9300", shown as
                ' "93:00", and 1, 2, 0, 3 on the date item give "12/03/00".
                If menuPage = menuPages.ConfigMenu_TimeDate Then
                    If Selected_Menu_Index = 1 Then
                        TimeDateDigits = TimeDateDigits & CStr(e.value)
                        ' The padding makes the string at least four characters long, so Substring
                        ' cannot fail when few digits have been typed. Digits past the fourth are
                        ' kept in TimeDateDigits but not shown.
                        Dim entry_text As String = (TimeDateDigits & "0000").Substring(0, 4)
                        entry_text = NumConv.Left(entry_text, 2) & ":" & Mid(entry_text, 3, 2)
                        LabelInput.Text = entry_text
                    Else
                        TimeDateDigits = TimeDateDigits & CStr(e.value)
                        Dim entry_text As String = (TimeDateDigits & "000000").Substring(0, 6)
                        entry_text = NumConv.Left(entry_text, 2) & "/" & Mid(entry_text, 3, 2) & "/" & Mid(entry_text, 5, 2)
                        LabelInput.Text = entry_text

                    End If
                Else
                    LabelInput.Text = LabelInput.Text & CStr(e.value)
                End If
            ElseIf e.type = SerialInputEventArgs.EventType.Key_Backspace Then
                ' Backspace trims both the label and TimeDateDigits. On the time and date page the
                ' next digit redraws the label from TimeDateDigits alone.
                If Len(LabelInput.Text) > 0 Then
                    LabelInput.Text = Strings.Left(LabelInput.Text, Len(LabelInput.Text) - 1)
                End If
                If Len(TimeDateDigits) > 0 Then
                    TimeDateDigits = Strings.Left(TimeDateDigits, Len(TimeDateDigits) - 1)
                End If
            ElseIf e.type = SerialInputEventArgs.EventType.Key_Clear Then
                LabelInput.Text = ""
                TimeDateDigits = ""
            ElseIf (e.type = SerialInputEventArgs.EventType.Menu) And CInt(e.value) < 7 Then
                MenuButton(CInt(Fix(e.value)))

            ElseIf e.type = SerialInputEventArgs.EventType.Increment Then
                If PanelInput.Visible And PanelKeyboard.Visible Then
                    If CInt(Fix(e.value)) > 0 Then
                        ' The keyboard highlight wraps at both ends of keys 0 to 39. For example,
                        ' stepping forward from 39 goes to 0.
                        If selected_alpha_button < 39 Then
                            selected_alpha_button = selected_alpha_button + 1
                        Else
                            selected_alpha_button = 0
                        End If
                    Else
                        If selected_alpha_button > 0 Then
                            selected_alpha_button = selected_alpha_button - 1
                        Else
                            selected_alpha_button = 39
                        End If
                    End If
                    ' Every key is recoloured on each step, so only the new selection shows white
                    ' on blue.
                    For index = 0 To 39 Step 1
                        If index <> selected_alpha_button Then ' not selected menu item - switch to light blue (transblue) back coour and white text
                            inputmenuButtons(index).BackColor = Settings.TransBlueColour
                            inputmenuButtons(index).ForeColor = Color.White
                        Else ' selected menu item
                            inputmenuButtons(index).BackColor = Color.White
                            inputmenuButtons(index).ForeColor = Settings.TransBlueColour ' selected menu items - light blue text and white background
                        End If
                    Next
                Else
                    ' New_Menu_Selection stays 0 whenever the step turns a page, so the bounds
                    ' check below skips SetMenuSelection and the selection set during the page
                    ' change is kept.
                    Dim New_Menu_Selection As Int32 = 0
                    If CInt(Fix(e.value)) > 0 Then
                        ' Stepping past item 7 moves to item 1 of the next page, and stepping back
                        ' from item 1 moves to item 7 of the previous page. Pages not listed below
                        ' do not wrap, and the selection stays where it is.
                        If Selected_Menu_Index < 7 Then
                            New_Menu_Selection = Selected_Menu_Index + 1
                        Else
                            Select Case menuPage
                                Case menuPages.SettingsMenu
                                    SetMenuSelection(1)
                                    SetMenuPage(menuPages.SettingsMenu2)
                                Case menuPages.SettingsMenu2
                                    SetMenuSelection(1)
                                    SetMenuPage(menuPages.SettingsMenu3)
                                Case menuPages.SettingsMenu3
                                    SetMenuSelection(1)
                                    SetMenuPage(menuPages.SettingsMenu4)
                                Case menuPages.SettingsMenu_Filter1
                                    SetMenuSelection(1)
                                    SetMenuPage(menuPages.SettingsMenu_Filter2)
                                Case menuPages.Shunt_Page_1
                                    SetMenuSelection(1)
                                    SetMenuPage(menuPages.Shunt_Page_2)
                            End Select
                        End If
                    Else
                        If Selected_Menu_Index > 1 Then
                            New_Menu_Selection = Selected_Menu_Index - 1
                        Else
                            Select Case menuPage
                                Case menuPages.SettingsMenu4
                                    SetMenuSelection(7)
                                    SetMenuPage(menuPages.SettingsMenu3)
                                Case menuPages.SettingsMenu3
                                    SetMenuSelection(7)
                                    SetMenuPage(menuPages.SettingsMenu2)
                                Case menuPages.SettingsMenu2
                                    SetMenuSelection(7)
                                    SetMenuPage(menuPages.SettingsMenu)
                                Case menuPages.SettingsMenu_Filter2
                                    SetMenuSelection(7)
                                    SetMenuPage(menuPages.SettingsMenu_Filter1)
                                Case menuPages.Shunt_Page_2
                                    SetMenuSelection(7)
                                    SetMenuPage(menuPages.Shunt_Page_1)
                            End Select
                        End If
                    End If
                    ' A step beyond Max_Menu_Index on a shorter page is ignored.
                    If New_Menu_Selection <= Max_Menu_Index AndAlso New_Menu_Selection <> 0 Then
                        SetMenuSelection(New_Menu_Selection)
                    End If
                End If
            ElseIf (e.type = SerialInputEventArgs.EventType.Menu) And CInt(e.value) = 5 Then
                If menuPage = menuPages.ServiceMenu Then
                    ImportOSKey()
                End If

            ElseIf e.type = SerialInputEventArgs.EventType.Key_Enter Then
                ' Enter behaves exactly like the SELECT soft key.
                MenuButton(5)
            ElseIf e.type = SerialInputEventArgs.EventType.Key_Function_Select Then
                If menuPage <> menuPages.FunctionMenu Then
                    SetMenuPage(menuPages.FunctionMenu)
                End If

            ElseIf e.type = SerialInputEventArgs.EventType.Key_Menu Then
                If menuPage <> menuPages.SettingsMenu Then
                    SetMenuPage(menuPages.SettingsMenu)
                End If
            ElseIf e.type = SerialInputEventArgs.EventType.Key_Term Then
                ' The empty Then branch means the Term key does nothing when the terminals page is
                ' already open.
                If menuPage = menuPages.SettingsMenu_Terminals Then

                Else
                    SetMenuPage(menuPages.SettingsMenu_Terminals)


                End If

            ElseIf e.type = SerialInputEventArgs.EventType.Key_Config Then
                ' The Config key uses the same passcode gate as the CONFIG soft key.
                If Settings.Stored_Passcode = Settings.System_Passcode Then
                    If menuPage <> menuPages.ConfigMenu_P1 And menuPage <> menuPages.ConfigMenu_P2 Then
                        SetMenuPage(menuPages.ConfigMenu_P1)
                    End If
                Else
                    get_password()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the seven soft keys from a table row chosen by newMenuPage, hides any key whose
    ''' caption is empty, marks the current section in yellow, and shows or hides the entry panel to
    ''' match.
    ''' </summary>
    Private Sub SetMenuPageButton(ByVal newMenuPage As menuPagesButton)
        Dim Service_Option_Text As String = ""

        ' When either update file exists, button 3 offers SERVICE and access is granted without a
        ' passcode. Otherwise a locked unit offers UNLOCK, and if neither holds, button 3 has no
        ' caption and is hidden.
        If System.IO.File.Exists(Settings.networkUpdatePath & "\Calibrator.exe") Or _
           System.IO.File.Exists(Settings.usbUpdatePath & "\SERVICE.TML") Then

            Service_Option_Text = File_io.translate("SERVICE")
            ' This grant is repeated every time the soft keys are redrawn while an update file is
            ' present.
            Settings.Stored_Passcode = Settings.System_Passcode
        ElseIf Settings.DMM_locked Then

            Service_Option_Text = File_io.translate("UNLOCK")

        End If
        Dim Config_button_option As String = ""
        If menuPage = menuPages.ConfigMenu_P1 Then
            Config_button_option = File_io.translate("CONFIG") & " 1 " & ChrW(9654)
        ElseIf menuPage = menuPages.ConfigMenu_P2 Then
            Config_button_option = File_io.translate("CONFIG") & " 2 " & ChrW(9664)
        Else
            Config_button_option = File_io.translate("CONFIG") & " 1 " & ChrW(9654)
        End If

        ' Rows are indexed by the numeric value of menuPagesButton and columns by soft-key slot 0
        ' to 6, so row n supplies the captions for the member whose value is n.
        Dim Button_List(8, 6) As String
        Button_List(0, 0) = File_io.translate("MAIN")
        Button_List(0, 1) = File_io.translate("CONFIG")
        Button_List(0, 2) = File_io.translate("CAL")
        Button_List(0, 3) = Service_Option_Text
        Button_List(0, 4) = ""
        Button_List(0, 5) = File_io.translate("SELECT")
        Button_List(0, 6) = File_io.translate("BACK")

        Button_List(1, 0) = ""
        Button_List(1, 1) = ""
        Button_List(1, 2) = ""
        Button_List(1, 3) = ""
        Button_List(1, 4) = ""
        Button_List(1, 5) = File_io.translate("SELECT")
        Button_List(1, 6) = File_io.translate("BACK")

        Button_List(2, 0) = File_io.translate("AC MEAS")
        Button_List(2, 1) = File_io.translate("DC MEAS")
        Button_List(2, 2) = File_io.translate("CONFIGURE")
        Button_List(2, 3) = ""
        Button_List(2, 4) = ""
        Button_List(2, 5) = File_io.translate("EXIT MODE")
        Button_List(2, 6) = File_io.translate("BACK")

        Button_List(3, 0) = ""
        Button_List(3, 1) = ""
        Button_List(3, 2) = ""
        Button_List(3, 3) = ""
        Button_List(3, 4) = File_io.translate("SET VALUE")
        Button_List(3, 5) = File_io.translate("SELECT")
        Button_List(3, 6) = File_io.translate("BACK")

        Button_List(4, 0) = ""
        Button_List(4, 1) = ""
        Button_List(4, 2) = ""
        Button_List(4, 3) = ""
        Button_List(4, 4) = File_io.translate("CONFIGURE")
        Button_List(4, 5) = File_io.translate("SELECT")
        Button_List(4, 6) = File_io.translate("BACK")

        Button_List(5, 0) = ""
        Button_List(5, 1) = ""
        Button_List(5, 2) = ""
        Button_List(5, 3) = ""
        Button_List(5, 4) = ""
        Button_List(5, 5) = File_io.translate("SELECT")
        Button_List(5, 6) = File_io.translate("BACK")

        Button_List(6, 0) = ""
        Button_List(6, 1) = ""
        Button_List(6, 2) = ""
        Button_List(6, 3) = ""
        Button_List(6, 4) = ""
        Button_List(6, 5) = File_io.translate("ENTER")
        Button_List(6, 6) = File_io.translate("CANCEL")

        Button_List(7, 0) = ""
        Button_List(7, 1) = ""
        Button_List(7, 2) = ""
        Button_List(7, 3) = ""
        Button_List(7, 4) = ""
        Button_List(7, 5) = ""
        Button_List(7, 6) = File_io.translate("OK")
        Button_List(8, 0) = ""
        Button_List(8, 1) = ""
        Button_List(8, 2) = ""
        Button_List(8, 3) = ""
        Button_List(8, 4) = ""
        Button_List(8, 5) = File_io.translate("SELECT")
        Button_List(8, 6) = File_io.translate("BACK")

        Dim page_btn_Index As Int32
        menuPageButton = newMenuPage
        ' MenuButton compares button 3's caption with the translated text, so the captions set
        ' here decide which action it takes.
        For page_btn_Index = 0 To menuButtons.Length - 1 Step 1
            menuButtons(page_btn_Index).Text = Button_List(menuPageButton, page_btn_Index)

            If menuButtons(page_btn_Index).Text = "" Then
                menuButtons(page_btn_Index).Visible = False
            Else
                menuButtons(page_btn_Index).Visible = True
            End If

            ' Every key is reset to white first, so a yellow marker from the previous page never
            ' remains.
            menuButtons(page_btn_Index).ForeColor = Color.White ' default back to colour
            menuButtons(page_btn_Index).Refresh()
        Next

        ' The yellow marker shows which main-menu section holds the current page: settings on key
        ' 0, config on key 1 and calibration on key 2.
        Select Case menuPage
            Case menuPages.SettingsMenu, menuPages.SettingsMenu2, menuPages.SettingsMenu3, menuPages.SettingsMenu4
                menuButtons(0).ForeColor = Color.Yellow
            Case menuPages.ConfigMenu_P1, menuPages.ConfigMenu_P2
                menuButtons(1).ForeColor = Color.Yellow
            Case menuPages.CalibrationMenu
                menuButtons(2).ForeColor = Color.Yellow
        End Select

        ' Data entry always shows the panel and turns number entry on. Any other row closes the
        ' panel and ends number entry only if the panel was open.
        If menuPageButton = menuPagesButton.data_entry Then
            serialInput.clear_keypad_buffer()
            PanelInput.Visible = True

            Settings.NumberEntryMode = True
        Else
            If PanelInput.Visible Then
                PanelInput.Text = ""
                PanelInput.Visible = False
                Settings.NumberEntryMode = False
            End If
        End If

    End Sub
#End Region

End Class

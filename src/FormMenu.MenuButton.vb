' Handles a press of one of the menu form's soft keys, numbered 0 to 6. It first branches on the
' current key layout (menuPageButton), then for most layouts on the page shown (menuPage) and the
' highlighted row (Selected_Menu_Index, counted from 1). Each branch moves to another page or
' layout through SetMenuPage and SetMenuPageButton, writes into the shared Settings or Temperature
' tables and saves them through File_io, or drives the calibrator. Text typed into LabelInput is
' consumed in the data_entry layout, which pages reach by calling Init_Input_Panel and switching
' to that layout. Branches that leave through exit_to_main_screen return at once, and every Return
' gives True.
Imports System.Threading

Partial Public Class FormMenu
    Inherits Form

#Region "METHODS"

    ' Performs the action associated with the selected menu function
    Private Function MenuButton(ByVal button As Integer) As Boolean

        ' The outer choice is on the key layout rather than the page, because several pages share
        ' one layout; branches that need to know the page test menuPage inside.
        Select Case menuPageButton
            ' Any key on this layout, whatever its number, clears the update panel, restores its
            ' colour and returns to the main menu keys.
            Case menuPagesButton.inst_info
                LabelUpdateHeading.Text = "SYSTEM UPDATE"
                LabelUpdate.Text = ""
                LabelUpdate.BackColor = Settings.LightBlueColour
                PanelUpdate.Visible = False
                SetMenuPageButton(menuPagesButton.MainMenu)

            Case menuPagesButton.MainMenu
                Select Case button
                    Case 1
                        ' Access to the protected menus counts as granted while Stored_Passcode
                        ' equals System_Passcode; Stored_Passcode is set by the EnterPasscode
                        ' entry in the data_entry branch below.
                        If Settings.Stored_Passcode = Settings.System_Passcode Then
                            ' Repeated presses alternate: from any page other than ConfigMenu_P1
                            ' the key opens P1, and from P1 it opens P2, so a third press goes
                            ' back to P1.
                            If menuPage <> menuPages.ConfigMenu_P1 Then
                                SetMenuPage(menuPages.ConfigMenu_P1)
                            Else
                                SetMenuPage(menuPages.ConfigMenu_P2)
                            End If
                        Else
                            ' Without a passcode match get_password is called and this branch
                            ' changes no page itself.
                            get_password()
                        End If
                    Case 0
                        SetMenuPage(menuPages.SettingsMenu)
                    Case 2
                        ' Same passcode test as key 1, guarding the calibration menu.
                        If Settings.Stored_Passcode = Settings.System_Passcode Then
                            SetMenuPage(menuPages.CalibrationMenu)
                        Else
                            get_password()
                        End If
                    Case 3
                        ' The action depends on the button's current caption, "SERVICE" or
                        ' "UNLOCK" in the chosen language. Any other caption does nothing.
                        If menuButtons(3).Text = translate("SERVICE") Then
                            SetMenuPage(menuPages.ServiceMenu)
                        ElseIf menuButtons(3).Text = translate("UNLOCK") Then
                            perform_unlock()
                        End If
                    ' Key 4 does nothing on this layout, though the highlight reset below still
                    ' runs.
                    Case 4
                    Case 5
                        ' Key 5 acts on whichever row is highlighted, passing its 1-based number
                        ' to SelectFunction.
                        SelectFunction(Selected_Menu_Index)
                    Case 6
                        ' Key 6 does not return here, so SetMenuSelection(1) below still runs
                        ' after exit_to_main_screen.
                        exit_to_main_screen()
                End Select
                ' Runs after every main menu key, including the ones that do nothing, so the
                ' highlight goes back to the first row.
                SetMenuSelection(1)

            Case menuPagesButton.SelectMenu
                ' Keys 0 to 4 do nothing on this layout; key 5 acts on the highlighted row and key
                ' 6 steps back one level.
                Select Case button
                    Case 0
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                        SelectFunction(Selected_Menu_Index)
                    Case 6
                        ' From the shunt pages the back key only changes the key layout to the
                        ' shunt keys, leaving the shunt page on screen.
                        If menuPage = menuPages.Shunt_Page_1 Or menuPage = menuPages.Shunt_Page_2 Then
                            SetMenuPageButton(menuPagesButton.ShuntMenu)
                        ElseIf menuPage = menuPages.ConfigMenu_Backlight Or menuPage = menuPages.ConfigMenu_Language Or menuPage = menuPages.ConfigMenu_Interface Or menuPage = menuPages.ConfigMenu_Sound Then
                            SetMenuPage(menuPages.ConfigMenu_P1)
                        ElseIf menuPage = menuPages.ConfigMenu_Language_Type Or menuPage = menuPages.ConfigMenu_Language_Separator Then
                            SetMenuPage(menuPages.ConfigMenu_Language)
                        ElseIf menuPage = menuPages.ConfigMenu_Interface_Ethernet Then
                            SetMenuPage(menuPages.ConfigMenu_Interface)
                        ElseIf menuPage = menuPages.ConfigMenu_TimeDate Then
                            SetMenuPage(menuPages.ConfigMenu_P2)
                        Else
                            ' Any other page is handled as a settings page; leaving the display or
                            ' maths page saves its settings before the page changes.
                            If menuPage = menuPages.SettingsMenu_Display Then
                                Dim setting_text = ""
                                ' Each display flag becomes "1" or "0", joined by "¦" only between
                                ' entries, so three flags True, False, True give "1¦0¦1".
                                For n = 0 To UBound(Settings.DisplayElements)
                                    If Settings.DisplayElements(n) = True Then
                                        setting_text &= "1"
                                    Else
                                        setting_text &= "0"
                                    End If
                                    If n < UBound(Settings.DisplayElements) Then
                                        setting_text &= "¦"
                                    End If
                                Next
                                ' The joined string is written to the setting_display save file as
                                ' one value.
                                File_io.create_save_file("setting_display", setting_text)
                            End If
                            If menuPage = menuPages.SettingsMenu_Maths Then
                                File_io.saveMathsSettings()
                            End If
                            ' When ForcedMenuPage is anything other than SettingsMenu, backing out
                            ' of a settings page leaves the menu entirely; otherwise it returns to
                            ' SettingsMenu with row 1 highlighted.
                            If ForcedMenuPage <> menuPages.SettingsMenu Then
                                exit_to_main_screen()
                                Return True
                            Else
                                SetMenuPage(menuPages.SettingsMenu)
                                SetMenuSelection(1)
                            End If
                        End If
                End Select

            Case menuPagesButton.ShuntMenu
                ' Keys 0, 1 and 2 store the chosen shunt in Settings.Shunt_Index before acting,
                ' and keys 0, 1 and 5 leave the menu through exit_to_main_screen.
                Select Case button
                    Case 0
                        ' Rows map to shunt indexes by page: on Shunt_Page_1 row r gives r - 1, on
                        ' the other page r + 6, so row 3 on page 1 is index 2 and row 1 on the
                        ' second page is index 7.
                        If menuPage = menuPages.Shunt_Page_1 Then
                            Settings.Shunt_Index = Selected_Menu_Index - 1
                        Else
                            Settings.Shunt_Index = Selected_Menu_Index + 6
                        End If
                        ' The digits command is sent only when shunt mode goes from off to on, so
                        ' switching between AC and DC does not resend it. The check has to come
                        ' before Shunt_Mode is set True below, or it would never fire.
                        If Settings.Shunt_Mode = False Then
                            calibrator.send_command("DISPLAY:DIGITS 6", True)
                        End If
                        Settings.Shunt_Mode = True
                        ' Choosing a shunt mode clears prt_active, the flag that key 5 on the PRT
                        ' main menu sets.
                        Settings.prt_active = False
                        ' The AC or DC choice reaches the main screen only through
                        ' Settings.selected_function, which is set before exit_to_main_screen is
                        ' called.
                        Settings.selected_function = MainForm.RemoteFunctions.Shunt_Mode_AC
                        exit_to_main_screen()
                        Return True
                    Case 1
                        ' Same off-to-on test as key 0; here it runs before the index is set,
                        ' which makes no difference because only Shunt_Mode is read.
                        If Settings.Shunt_Mode = False Then
                            calibrator.send_command("DISPLAY:DIGITS 6", True)
                        End If
                        If menuPage = menuPages.Shunt_Page_1 Then
                            Settings.Shunt_Index = Selected_Menu_Index - 1
                        Else
                            Settings.Shunt_Index = Selected_Menu_Index + 6
                        End If
                        Settings.Shunt_Mode = True
                        Settings.prt_active = False
                        Settings.selected_function = MainForm.RemoteFunctions.Shunt_Mode_DC
                        exit_to_main_screen()
                        Return True
                    ' Key 2 selects the shunt and opens its details page; later entries on that
                    ' page write to Shunt_Data at this Shunt_Index.
                    Case 2
                        If menuPage = menuPages.Shunt_Page_1 Then
                            Settings.Shunt_Index = Selected_Menu_Index - 1
                        Else
                            Settings.Shunt_Index = Selected_Menu_Index + 6
                        End If
                        SetMenuPage(menuPages.Shunt_Details_Config)
                    Case 5
                        ' Shunt_Index is kept when shunt mode is turned off, and with Shunt_Mode
                        ' False the next AC or DC choice sends the digits command again.
                        Settings.Shunt_Mode = False
                        exit_to_main_screen()
                        Return True
                    Case 6
                        ' Back from the shunt list goes to the function menu, not to the main
                        ' menu.
                        SetMenuPage(menuPages.FunctionMenu)
                End Select

            Case menuPagesButton.MathMenu

                ' The item list is rebuilt and translated on each press in row order, so row r
                ' names mathItems(r - 1); row 4, for example, is ROLLING AVERAGE.
                Dim mathItems = New List(Of String)(New String() {translate("MULTIPLY BY m"), translate("DIVIDE BY z"), translate("SUBTRACT n"), translate("ROLLING AVERAGE"), translate("BLOCK AVERAGE"), translate("dB"), translate("dBm")})
                Select Case button
                    Case 4
                        ' The layout is switched to data_entry before the input panel opens, so
                        ' the Enter and Cancel keys are then handled by the data_entry branch
                        ' below.
                        SetMenuPageButton(menuPagesButton.data_entry)
                        ' Rows 4 to 7 (the two averages, dB and dBm) ask for a number of samples,
                        ' while rows 1 to 3 ask for the operand named in the list, e.g. "ENTER
                        ' SUBTRACT n THEN PRESS ENTER" for row 3.
                        If Selected_Menu_Index > 3 Then
                            Init_Input_Panel("SET " & mathItems(Selected_Menu_Index - 1) & " VALUE", translate("ENTER NUMBER OF SAMPLES THEN PRESS ENTER" & vbCr & "(OR PRESS CANCEL TO ABORT)"), False, "", False)
                        Else
                            Init_Input_Panel("SET " & mathItems(Selected_Menu_Index - 1) & " VALUE", translate("ENTER " & mathItems(Selected_Menu_Index - 1) & " THEN PRESS ENTER" & vbCr & "(OR PRESS CANCEL TO ABORT)"), False, "", False)
                        End If

                    Case 5
                        ' An item can be switched only once its value in column 0 is above zero;
                        ' Val gives 0 for an empty or non-numeric value, so "" and "abc" are
                        ' refused, while "5x" reads as 5 and passes.
                        If Val(Settings.Maths_Settings(Selected_Menu_Index - 1, 0)) > 0 Then
                            ' Rolling average (index 3) and block average (index 4) are kept
                            ' exclusive. If the other one's column 1 flag is "1", SelectFunction
                            ' is called for that item first, then for the chosen item below.
                            Select Case Selected_Menu_Index - 1
                                ' For dB and dBm the column 1 flag tested is the item's own, and
                                ' SelectFunction is called with the fixed number 6 or 7 before the
                                ' call for the highlighted row below.
                                Case maths_types.db
                                    If Settings.Maths_Settings(maths_types.db, 1) = "1" Then
                                        SelectFunction(6)
                                    End If
                                Case maths_types.dbm
                                    If Settings.Maths_Settings(maths_types.dbm, 1) = "1" Then
                                        SelectFunction(7)
                                    End If
                                Case maths_types.rolling_average
                                    If Settings.Maths_Settings(maths_types.block_average, 1) = "1" Then
                                        SelectFunction(5)
                                        FormMessage.ShowAutoCloseMessage("Averaging changed to rolling average", 1, True, 600, 80)
                                    End If
                                Case maths_types.block_average
                                    If Settings.Maths_Settings(maths_types.rolling_average, 1) = "1" Then
                                        SelectFunction(4)
                                        FormMessage.ShowAutoCloseMessage("Averaging changed to block average", 1, True, 600, 80)
                                    End If
                            End Select
                            ' After the exclusivity step the highlighted item itself is switched
                            ' through SelectFunction.
                            SelectFunction(Selected_Menu_Index)
                        Else
                            FormMessage.ShowAutoCloseMessage("Please set a value before selecting", 1, True, 600, 80)
                        End If

                    ' Back saves the maths settings and hands SetMathsDisplay to the main screen
                    ' through selected_function before leaving the menu.
                    Case 6
                        File_io.saveMathsSettings()
                        Settings.selected_function = MainForm.RemoteFunctions.SetMathsDisplay
                        exit_to_main_screen()
                        Return True

                End Select


            ' The data_entry layout handles the Enter (5) and Cancel (6) keys of the input panel.
            ' With settingPage set, the typed text is a passcode, activation code or lock code;
            ' with settingPage None, it is a value for the highlighted row of menuPage.
            Case menuPagesButton.data_entry
                If settingPage <> settingsPages.None Then
                    Select Case button
                        Case 5
                            Select Case settingPage
                                ' The new passcode is trimmed, written to the setting_password
                                ' save file and then made current. Stored_Passcode is not touched,
                                ' so later access to the protected menus depends on it matching
                                ' the new passcode.
                                Case settingsPages.SetPasscode
                                    create_save_file("setting_password", Trim(LabelInput.Text))
                                    Settings.System_Passcode = Trim(LabelInput.Text)
                                    FormMessage.ShowAutoCloseMessage(translate("Passcode changed to : ") & Settings.System_Passcode, 2, True, 600, 80)
                                    settingPage = settingsPages.None
                                    SetMenuPageButton(menuPagesButton.MainMenu)
                                Case settingsPages.EnterPasscode
                                    ' A match copies the passcode into Stored_Passcode, which the
                                    ' main menu tests compare against System_Passcode, and the
                                    ' current page is redrawn.
                                    If Trim(LabelInput.Text) = Settings.System_Passcode Then
                                        Settings.Stored_Passcode = Settings.System_Passcode
                                        settingPage = settingsPages.None
                                        FormMessage.ShowAutoCloseMessage(translate("Password Correct - Full Access Granted"), 2, False, 600, 80)
                                        SetMenuPage(menuPage)
                                    ElseIf Trim(LabelInput.Text) = Settings.Master_Passcode Then
                                        Settings.Stored_Passcode = Settings.Master_Passcode
                                        Settings.System_Passcode = Settings.Master_Passcode
                                        settingPage = settingsPages.None
                                        FormMessage.ShowAutoCloseMessage(translate("Master Passcode Entered - Full Access Granted"), 2, False, 600, 80)
                                        SetMenuPage(menuPage)
                                    Else
                                        ' A wrong passcode leaves settingPage at EnterPasscode, so
                                        ' the panel stays ready for another attempt.
                                        FormMessage.ShowAutoCloseMessage("Incorrect Password", 2, False, 600, 80)
                                    End If

                                Case settingsPages.ActivationCode
                                    ' CInt on the trimmed text throws for non-numeric or
                                    ' out-of-range input; the Catch turns any such failure, or one
                                    ' from the activation calls, into the generic message.
                                    Try
                                        ' A code that decrypts to the stored lock code unlocks the
                                        ' product, saves the activation data and ends the entry on
                                        ' ConfigMenu_P1.
                                        If activation_get_decrypted_code(CInt(Trim(LabelInput.Text))) = Settings.DMM_lock_code Then
                                            FormMessage.ShowAutoCloseMessage("ACTIVATING...", 3, False, 600, 80)
                                            Settings.DMM_locked = False
                                            save_activation_data()
                                            settingPage = settingsPages.None
                                            SetMenuPage(menuPages.ConfigMenu_P1)
                                        Else
                                            ' Otherwise the same input is tried as an extension.
                                            ' The returned day count must be non-empty and contain
                                            ' no ".", and the lock period then becomes 65 plus
                                            ' that count, so "30" gives 95.
                                            If activation_decrypt_extension_days(CInt(Trim(LabelInput.Text))) <> "" Then
                                                If InStr(activation_decrypt_extension_days(CInt(Trim(LabelInput.Text))), ".") = 0 Then
                                                    Settings.DMM_lock_period_days = (65 + CInt(activation_decrypt_extension_days(CInt(Trim(LabelInput.Text)))))
                                                    ' After an extension settingPage stays
                                                    ' ActivationCode and the page does not change,
                                                    ' unlike a full activation.
                                                    save_activation_data()
                                                    FormMessage.ShowAutoCloseMessage("PRODUCT ACTIVATION EXTENSION APPLIED" & vbCr & "PRODUCT ACTIVATED FOR AN" & vbCr & "ADDITIONAL " & activation_decrypt_extension_days(CInt(Trim(LabelInput.Text))) & " DAYS" & vbCr & "FROM THE DATE OF ORIGINAL EXPIRY.", 5, False, 600, 150)
                                                Else
                                                    FormMessage.ShowAutoCloseMessage("INVALID ACTIVATION CODE", 1, True, 600, 80)
                                                End If
                                            Else
                                                FormMessage.ShowAutoCloseMessage("INVALID ACTIVATION CODE", 1, True, 600, 80)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        FormMessage.ShowAutoCloseMessage("A problem occurred whilst processing the activation code.", 1, True, 600, 80)
                                    End Try

                                Case settingsPages.SetLockCode
                                    Try
                                        ' The trimmed text must be exactly four characters long,
                                        ' so " 1234 " is accepted as "1234" and "123" is refused
                                        ' with nothing changed.
                                        Dim lock_code = Trim(LabelInput.Text)
                                        If Len(lock_code) = 4 Then
                                            Settings.DMM_lock_code = lock_code
                                            ' Setting a lock code also stamps the lock date,
                                            ' resets the period to 65 days and locks the product,
                                            ' and all of it is saved before the confirmation
                                            ' appears.
                                            Settings.DMM_lock_date = GetDatestring_mm_dd_yy()
                                            Settings.DMM_lock_period_days = 65
                                            Settings.DMM_locked = True
                                            save_activation_data()
                                            FormMessage.ShowAutoCloseMessage("PRODUCT SUCCESSFULLY LOCKED" & vbCr & vbCr & "LOCK CODE = " & Settings.DMM_lock_code & vbCr & "LOCK DATE = " & Settings.DMM_lock_date & vbCr & "LOCK PERIOD = " & Settings.DMM_lock_period_days & " DAYS" & vbCr & "LOCK STATE = " & Settings.DMM_locked, 5, False, 600, 200)
                                            settingPage = settingsPages.None
                                            SetMenuPage(menuPages.ServiceMenu)
                                        Else
                                            FormMessage.ShowAutoCloseMessage("INVALID : LOCK CODE MUST BE 4 DIGITS ONLY" & vbCr & "LOCK CODE NOT SET", 2, False, 800, 80)
                                        End If
                                    Catch ex As Exception
                                        FormMessage.ShowAutoCloseMessage("A problem occurred whilst setting the lock code.", 1, True, 600, 80)
                                    End Try

                                ' Enter does nothing for the OSKey entry.
                                Case settingsPages.OSKey
                            End Select

                        ' Cancel closes the panel, leaves number entry mode and returns to the
                        ' main menu keys for each entry, with activation as the one conditional
                        ' case.
                        Case 6
                            Select Case settingPage
                                Case settingsPages.SetPasscode
                                    PanelInput.Visible = False
                                    Settings.NumberEntryMode = False
                                    SetMenuPageButton(menuPagesButton.MainMenu)
                                Case settingsPages.EnterPasscode
                                    PanelInput.Visible = False
                                    Settings.NumberEntryMode = False
                                    SetMenuPageButton(menuPagesButton.MainMenu)
                                Case settingsPages.OSKey
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.MainMenu)
                                    Settings.NumberEntryMode = False
                                Case settingsPages.ActivationCode
                                    ' Activation can be cancelled only while more than one day
                                    ' remains; at 1 day or less the panel stays open and the
                                    ' message appears instead.
                                    If activation_get_days_remaining() > 1 Then
                                        PanelInput.Visible = False
                                        Settings.NumberEntryMode = False
                                        SetMenuPageButton(menuPagesButton.MainMenu)
                                    Else
                                        FormMessage.ShowAutoCloseMessage("ACTIVATION REQUIRED TO PROCEED", 1, True, 600, 80)
                                    End If
                                Case settingsPages.SetLockCode
                                    PanelInput.Visible = False
                                    Settings.NumberEntryMode = False
                                    SetMenuPageButton(menuPagesButton.MainMenu)
                            End Select

                            ' settingPage is reset for every cancel except a refused activation
                            ' cancel, which keeps ActivationCode so Enter is still handled as an
                            ' activation code. The days remaining are read again here, not reused
                            ' from above.
                            If settingPage = settingsPages.ActivationCode And activation_get_days_remaining() <= 1 Then
                            Else
                                settingPage = settingsPages.None
                            End If

                    End Select

                Else

                    ' With no settingPage the entry belongs to the current page, and the
                    ' highlighted row picks which value it sets.
                    Select Case menuPage
                        Case menuPages.SettingsMenu_Maths
                            Select Case button
                                Case 5
                                    ' The maths value is stored as raw text, and no check is made
                                    ' here. The value is only tested when the item is selected,
                                    ' through Val on the maths menu.
                                    Settings.Maths_Settings(Selected_Menu_Index - 1, 0) = LabelInput.Text
                                    ' Redrawing the page shows the value just stored.
                                    SetMenuPage(menuPage)
                                Case 6
                                    ' Cancel returns to the maths keys and leaves the stored value
                                    ' as it was.
                                    SetMenuPageButton(menuPagesButton.MathMenu)
                            End Select


                        Case menuPages.Shunt_Details_Config
                            Select Case button
                                Case 5
                                    ' Rows 1 to 5 map to Shunt_Data columns 0 to 4 of the selected
                                    ' shunt: description, serial number, calibration date,
                                    ' certificate number and a fifth field. Each accepted value is
                                    ' saved at once with saveShuntData.
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            ' Length must be 1 to 19 characters; an empty or
                                            ' 20-character entry gets the message and keeps the
                                            ' old value.
                                            If LabelInput.Text.Length > 0 And LabelInput.Text.Length < 20 Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 0) = LabelInput.Text
                                                File_io.saveShuntData()
                                            Else
                                                FormMessage.ShowAutoCloseMessage(translate("Description must be less than 20 characters long"), 2, True, 600, 80)
                                            End If
                                        Case 2
                                            If LabelInput.Text.Length > 0 And LabelInput.Text.Length < 20 Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 1) = LabelInput.Text
                                                File_io.saveShuntData()
                                            Else
                                                FormMessage.ShowAutoCloseMessage(translate("Serial number must be less than 20 characters long"), 2, True, 600, 80)
                                            End If
                                        Case 3
                                            ' An empty entry clears the date. Otherwise dots are
                                            ' changed to slashes in LabelInput itself, so "1.2.3"
                                            ' becomes "1/2/3", and text containing a slash is
                                            ' stored.
                                            If LabelInput.Text = "" Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 2) = ""
                                                File_io.saveShuntData()
                                            Else
                                                LabelInput.Text = LabelInput.Text.Replace(".", "/")
                                                If LabelInput.Text.Contains("/") Then
                                                    Settings.Shunt_Data(Settings.Shunt_Index, 2) = LabelInput.Text
                                                    File_io.saveShuntData()
                                                Else
                                                    FormMessage.ShowAutoCloseMessage(translate("Calibration date in Incorrect Format"), 2, True, 600, 80)
                                                End If
                                            End If
                                        Case 4
                                            ' An empty entry clears the certificate number;
                                            ' otherwise the 1 to 19 character limit applies.
                                            If LabelInput.Text = "" Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 3) = ""
                                                File_io.saveShuntData()
                                            ElseIf LabelInput.Text.Length > 0 And LabelInput.Text.Length < 20 Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 3) = LabelInput.Text
                                                File_io.saveShuntData()
                                            Else
                                                FormMessage.ShowAutoCloseMessage(translate("Certificate Number must be less than 20 characters long"), 2, True, 600, 80)
                                            End If
                                        Case 5
                                            ' Row 5 accepts any text, an empty entry included, so
                                            ' both branches store LabelInput.Text as it is.
                                            If LabelInput.Text = "" Then
                                                Settings.Shunt_Data(Settings.Shunt_Index, 4) = ""
                                                File_io.saveShuntData()
                                            Else
                                                Settings.Shunt_Data(Settings.Shunt_Index, 4) = LabelInput.Text
                                                File_io.saveShuntData()
                                            End If
                                    End Select
                                    ' The page is redrawn whether the value was stored or refused.
                                    SetMenuPage(menuPage)
                                Case 6
                                    SetMenuPage(menuPage)
                            End Select

                        Case menuPages.Shunt_ACDC_Config
                            Select Case button
                                Case 5
                                    ' Row r writes column r + 4, so row 1 is column 5, the first
                                    ' after the five details columns; the text is stored as typed
                                    ' and saved at once.
                                    Settings.Shunt_Data(Settings.Shunt_Index, Selected_Menu_Index + 4) = LabelInput.Text
                                    File_io.saveShuntData()
                                    SetMenuPage(menuPage)
                                Case 6
                                    SetMenuPage(menuPage)
                            End Select

                        Case menuPages.SettingsMenu_Ratio
                            Select Case button
                                Case 5
                                    ' Rows 1 and 3 set Ratio_Front_Samples and Ratio_Rear_Samples,
                                    ' rows 2 and 4 the settle values, each limited to 2 to 100 by
                                    ' Val. CInt then rounds, so "2.5" gives 2 and "100.4" gives
                                    ' 100.
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            ' An out-of-range or non-numeric entry, for which Val
                                            ' gives 0, shows the message and keeps the old value.
                                            If Val(LabelInput.Text) >= 2 And Val(LabelInput.Text) <= 100 Then
                                                Settings.Ratio_Front_Samples = CInt(Val(LabelInput.Text))
                                            Else
                                                FormMessage.ShowAutoCloseMessage("Please enter a value between 2 and 100", 2, True, 600, 80)
                                            End If
                                        Case 3
                                            If Val(LabelInput.Text) >= 2 And Val(LabelInput.Text) <= 100 Then
                                                Settings.Ratio_Rear_Samples = CInt(Val(LabelInput.Text))
                                            Else
                                                FormMessage.ShowAutoCloseMessage("Please enter a value between 2 and 100", 2, True, 600, 80)
                                            End If
                                        Case 2
                                            If Val(LabelInput.Text) >= 2 And Val(LabelInput.Text) <= 100 Then
                                                Settings.Ratio_Settle_Front = CInt(Val(LabelInput.Text))
                                            Else
                                                FormMessage.ShowAutoCloseMessage("Please enter a value between 2 and 100", 2, True, 600, 80)
                                            End If
                                        Case 4
                                            If Val(LabelInput.Text) >= 2 And Val(LabelInput.Text) <= 100 Then
                                                Settings.Ratio_Settle_Rear = CInt(Val(LabelInput.Text))
                                            Else
                                                FormMessage.ShowAutoCloseMessage("Please enter a value between 2 and 100", 2, True, 600, 80)
                                            End If
                                        Case 5
                                            ' number entry; an entry that is not a number keeps the value
                                            Dim ratio As Double
                                            If Double.TryParse(LabelInput.Text, ratio) Then Settings.Ratio_Value_Rear = ratio
                                    End Select
                                    ' Enter redraws the page; Cancel below only switches back to
                                    ' the selection keys.
                                    SetMenuPage(menuPage)
                                Case 6
                                    SetMenuPageButton(menuPagesButton.SelectMenu)
                            End Select

                        Case menuPages.PRT_Config_Info
                            Select Case button
                                Case 5
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            ' Rows map to probe configuration rows out of order:
                                            ' row 1 writes row 1, row 2 writes row 0 and row 3
                                            ' writes row 2, matching the prompts opened from
                                            ' PRT_Config_Info further down.
                                            Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 2
                                            Temperature.Probe_Config_Data(0, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 3
                                            Temperature.Probe_Config_Data(2, Temperature.active_prt_probe) = LabelInput.Text
                                    End Select
                                    SetMenuPage(menuPages.PRT_Config_Info)
                                    PanelInput.Visible = False
                                Case 6
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                            End Select

                        Case menuPages.PRT_Config_Input_Term
                            Select Case button
                                Case 5
                                    ' Only the exact strings "1" to "10" are accepted, so "01" or
                                    ' "11" is refused. The channel shares configuration row 4 with
                                    ' the "F" and "R" terminal letters, and activation on the PRT
                                    ' main menu treats any value but "F" as Terminal_R.
                                    Select Case LabelInput.Text
                                        Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"
                                            Temperature.Probe_Config_Data(4, Temperature.active_prt_probe) = LabelInput.Text
                                        Case Else
                                            FormMessage.ShowAutoCloseMessage("Valid Scanner channel 1 to 10", 1, True, 600, 80)
                                    End Select
                                    SetMenuPage(menuPages.PRT_Config_Input_Term)
                                    PanelInput.Visible = False
                                Case 6
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                            End Select

                        Case menuPages.PRT_Config_Lin_IEC751
                            Select Case button
                                Case 5
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            ' IEC751 rows 1 to 4 write linearisation rows 6 to 9
                                            ' of the active probe, kept apart from the ITS90 rows
                                            ' 0 to 5 below.
                                            Temperature.Probe_Lin_Data(6, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 2
                                            Temperature.Probe_Lin_Data(7, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 3
                                            Temperature.Probe_Lin_Data(8, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 4
                                            Temperature.Probe_Lin_Data(9, Temperature.active_prt_probe) = LabelInput.Text
                                    End Select
                                    ' After Enter the panel closes, the PRT selection keys return
                                    ' and the same page is redrawn with the edited row still
                                    ' highlighted.
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                                    SetMenuPage(menuPages.PRT_Config_Lin_IEC751)
                                    SetMenuSelection(Selected_Menu_Index)
                                Case 6
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                            End Select

                        Case menuPages.PRT_Config_Lin_ITS90
                            Select Case button
                                Case 5
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            ' ITS90 rows 1 to 6 write linearisation rows 0 to 5 of
                                            ' the active probe.
                                            Temperature.Probe_Lin_Data(0, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 2
                                            Temperature.Probe_Lin_Data(1, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 3
                                            Temperature.Probe_Lin_Data(2, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 4
                                            Temperature.Probe_Lin_Data(3, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 5
                                            Temperature.Probe_Lin_Data(4, Temperature.active_prt_probe) = LabelInput.Text
                                        Case 6
                                            Temperature.Probe_Lin_Data(5, Temperature.active_prt_probe) = LabelInput.Text
                                    End Select
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                                    SetMenuPage(menuPages.PRT_Config_Lin_ITS90)
                                    SetMenuSelection(Selected_Menu_Index)
                                Case 6
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
                            End Select

                        Case menuPages.ConfigMenu_TimeDate
                            Select Case button
                                Case 5
                                    Select Case Selected_Menu_Index
                                        Case 1
                                            Try
                                                ' The time is read from characters 1-2 and 4-5, so
                                                ' "09:30" gives 9 and 30; the third character is not
                                                ' read. Hours above 23 or minutes above 59 are
                                                ' refused, and a non-numeric entry is caught.
                                                Dim h = CInt(Mid(LabelInput.Text, 1, 2))
                                                Dim m = CInt(Mid(LabelInput.Text, 4, 2))
                                                If h <= 23 And m <= 59 Then
                                                    SetTime(h, m)
                                                    FormMessage.ShowAutoCloseMessage("System Time set to " & GetTime(), 3, False, 600, 80)
                                                Else
                                                    FormMessage.ShowAutoCloseMessage("Please enter a valid time in the format hh:mm", 3, False, 600, 80)
                                                End If
                                            Catch ex As Exception
                                                FormMessage.ShowAutoCloseMessage("System Time not set.", 3, False, 600, 80)
                                            End Try
                                        Case 2
                                            Try
                                                ' The date is read as day, month and two-digit year
                                                ' from characters 1-2, 4-5 and 7-8; any exception
                                                ' from the conversion or from SetDate is caught and
                                                ' reported as not set.
                                                Dim D = CInt(Mid(LabelInput.Text, 1, 2))
                                                Dim m = CInt(Mid(LabelInput.Text, 4, 2))
                                                Dim y = CInt(Mid(LabelInput.Text, 7, 2))
                                                SetDate(D, m, y)
                                                FormMessage.ShowAutoCloseMessage("System Date set to " & GetDatestring_dd_mm_yy(), 3, False, 600, 80)
                                            Catch ex As Exception
                                                FormMessage.ShowAutoCloseMessage("System Date not set.", 3, False, 600, 80)
                                            End Try
                                    End Select
                                    ' The soft keys return to the page's own, whether the time or
                                    ' date was set or not.
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.SelectMenu)
                                Case 6
                                    PanelInput.Visible = False
                                    SetMenuPageButton(menuPagesButton.SelectMenu)
                            End Select


                        Case menuPages.ConfigMenu_Interface
                            Select Case button
                                Case 5
                                    ' The address goes through Val and CType, so "5" and "5abc"
                                    ' both give 5. The panel closes only when set_gpib_address
                                    ' returns True; otherwise it stays open with the input and
                                    ' keypad buffer cleared for another try.
                                    If calibrator.set_gpib_address(CType(Val(LabelInput.Text), Integer), True) Then
                                        PanelInput.Visible = False
                                    End If
                                    LabelInput.Text = ""
                                    serialInput.clear_keypad_buffer()
                                Case 6
                                    PanelInput.Visible = False
                            End Select
                            ' These two calls run after every key on this page, not just Enter and
                            ' Cancel.
                            SetMenuPage(menuPages.ConfigMenu_Interface)
                            SetMenuPageButton(menuPagesButton.SelectMenu)

                        Case menuPages.ConfigMenu_Interface_Ethernet
                            Select Case button
                                Case 5
                                    ' Enter on the Ethernet page only shows the message; no
                                    ' address is stored.
                                    FormMessage.ShowAutoCloseMessage("SET IP ADDRESS : UNDER DEVELOPMENT", 1, True, 600, 80)
                                    PanelInput.Visible = False
                                Case 6
                                    PanelInput.Visible = False
                            End Select
                            SetMenuPage(menuPages.ConfigMenu_Interface_Ethernet)
                            SetMenuPageButton(menuPagesButton.SelectMenu)
                    End Select
                    ' Number entry mode ends after any key on any page of this branch, including
                    ' pages with no case above.
                    Settings.NumberEntryMode = False
                End If

            Case menuPagesButton.PRT_Main_Menu
                ' The highlighted row picks the active probe before any key is handled, so row 2
                ' makes probe 1 active even for a key with no action.
                Temperature.active_prt_probe = Selected_Menu_Index - 1
                Select Case button
                    Case 4
                        ' info enter
                        SetMenuPage(menuPages.PRT_Config)
                        SetMenuSelection(1)
                    Case 5
                        ' Activation sets the range from the measurement mode: "2" selects the
                        ' 2-wire range and any other value, "3" and "4" included, the 4-wire
                        ' range. Terminal "F" selects Terminal_F and anything else, a scanner
                        ' channel number included, Terminal_R.
                        Settings.prt_active = True
                        If Temperature.Probe_Config_Data(3, Temperature.active_prt_probe) = "2" Then
                            calibrator.set_range(R_1kR_2W_LowI)
                        Else
                            calibrator.set_range(R_1kR_4W_LowI)
                        End If
                        ' Thread.Sleep pauses the thread handling the key for 100 ms between the
                        ' range and terminal commands and 500 ms before leaving the menu.
                        Thread.Sleep(100)
                        If Temperature.Probe_Config_Data(4, Temperature.active_prt_probe) = "F" Then
                            calibrator.set_terminals(TerminalMode.Terminal_F)
                        Else
                            calibrator.set_terminals(TerminalMode.Terminal_R)
                        End If
                        Thread.Sleep(500)
                        exit_to_main_screen()
                        Return True
                    Case 6
                        ' Back switches PRT measurement off and leaves the menu without changing
                        ' the calibrator.
                        Settings.prt_active = False
                        exit_to_main_screen()
                        Return True
                End Select

            Case menuPagesButton.PRT_Select_Menu
                ' With the PRT selection keys the page decides the action; key 5 acts on the
                ' highlighted row and key 6 backs out one level.
                Select Case menuPage
                    Case menuPages.PRT_Config
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        SetMenuPage(menuPages.PRT_Config_Info)
                                        SetMenuSelection(1)
                                    Case 2
                                        SetMenuPage(menuPages.PRT_Config_Meas_Mode)
                                        SetMenuSelection(1)
                                    Case 3
                                        SetMenuPage(menuPages.PRT_Config_Input_Term)
                                        SetMenuSelection(1)
                                    Case 4
                                        SetMenuPage(menuPages.PRT_Config_Lin)
                                        SetMenuSelection(1)
                                End Select
                            Case 6
                                ' Back from PRT_Config is the only call to saveProbeSettings in
                                ' this function, so edits made on its sub pages stay in memory
                                ' until then.
                                File_io.saveProbeSettings()
                                FormMessage.ShowAutoCloseMessage("Saving Probe Configuration Data...", 1, True, 600, 80)
                                SetMenuPage(menuPages.PRT_Main)
                                ' Adding 1 reverses the index taken on the PRT main menu, so the same probe
                                ' stays highlighted.
                                SetMenuSelection(Temperature.active_prt_probe + 1)
                        End Select

                    Case menuPages.PRT_Config_Info
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        ' Each prompt is prefilled with the stored value from the
                                        ' matching configuration row, the same row the data_entry
                                        ' branch writes back.
                                        Init_Input_Panel("ENTER PROBE DESCRIPTION", "VIA ON-SCREEN KEYBOARD (USE DIAL TO SELECT)", True, Temperature.Probe_Config_Data(1, Temperature.active_prt_probe), False)
                                    Case 2
                                        Init_Input_Panel("ENTER PROBE MANUFACTURER", "VIA ON-SCREEN KEYBOARD (USE DIAL TO SELECT)", True, Temperature.Probe_Config_Data(0, Temperature.active_prt_probe), False)
                                    Case 3
                                        Init_Input_Panel("ENTER PROBE SERIAL NUMBER", "VIA ON-SCREEN KEYBOARD (USE DIAL TO SELECT)", True, Temperature.Probe_Config_Data(2, Temperature.active_prt_probe), False)
                                End Select
                            Case 6
                                ' Backing out of each sub page highlights the PRT_Config row that
                                ' opens it: 1 for info, 2 for measurement mode, 3 for terminals
                                ' and 4 for linearisation.
                                SetMenuPage(menuPages.PRT_Config)
                                SetMenuSelection(1)
                        End Select

                    Case menuPages.PRT_Config_Meas_Mode
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        ' Rows 1 to 3 store "2", "3" or "4" in configuration row
                                        ' 3, the value read when the probe is activated; the page
                                        ' is redrawn to show the choice.
                                        Temperature.Probe_Config_Data(3, Temperature.active_prt_probe) = "2"
                                    Case 2
                                        Temperature.Probe_Config_Data(3, Temperature.active_prt_probe) = "3"
                                    Case 3
                                        Temperature.Probe_Config_Data(3, Temperature.active_prt_probe) = "4"
                                End Select
                                SetMenuPage(menuPages.PRT_Config_Meas_Mode)
                            Case 6
                                SetMenuPage(menuPages.PRT_Config)
                                SetMenuSelection(2)
                        End Select

                    Case menuPages.PRT_Config_Input_Term
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        Temperature.Probe_Config_Data(4, Temperature.active_prt_probe) = "F"
                                        SetMenuPage(menuPages.PRT_Config_Input_Term)
                                    Case 2
                                        Temperature.Probe_Config_Data(4, Temperature.active_prt_probe) = "R"
                                        SetMenuPage(menuPages.PRT_Config_Input_Term)
                                    Case 3
                                        ' The scanner channel is typed on the keypad, and the
                                        ' layout switches to data_entry after the panel opens so
                                        ' Enter reaches the PRT_Config_Input_Term case above.
                                        Init_Input_Panel("ENTER A SCANNER CHANNEL (1 to 10)", "ENTER SCANNER CHANNEL NUMBER USING KEYPAD", False, "", False)
                                        SetMenuPageButton(menuPagesButton.data_entry)
                                End Select
                            Case 6
                                SetMenuPage(menuPages.PRT_Config)
                                SetMenuSelection(3)
                        End Select

                    Case menuPages.PRT_Config_Lin
                        Select Case button
                            Case 5
                                If Selected_Menu_Index = 1 Then
                                    ' Row 1 selects IEC and opens the IEC751 coefficients; any
                                    ' other row selects ITS and opens ITS90.
                                    Temperature.Probe_Config_Data(5, Temperature.active_prt_probe) = "IEC"
                                    SetMenuPage(menuPages.PRT_Config_Lin_IEC751)
                                Else
                                    Temperature.Probe_Config_Data(5, Temperature.active_prt_probe) = "ITS"
                                    SetMenuPage(menuPages.PRT_Config_Lin_ITS90)
                                End If
                                SetMenuSelection(1)
                            Case 6
                                SetMenuPage(menuPages.PRT_Config)
                                SetMenuSelection(4)
                        End Select

                    Case menuPages.PRT_Config_Lin_IEC751
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        Init_Input_Panel("ENTER " & Label1.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(6, Temperature.active_prt_probe), False)
                                    Case 2
                                        Init_Input_Panel("ENTER " & Label2.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(7, Temperature.active_prt_probe), False)
                                    Case 3
                                        Init_Input_Panel("ENTER " & Label3.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(8, Temperature.active_prt_probe), False)
                                    Case 4
                                        Init_Input_Panel("ENTER " & Label4.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(9, Temperature.active_prt_probe), False)
                                    Case 5
                                        ' The last row restores default coefficients for the
                                        ' active probe instead of opening an entry.
                                        set_default_IEC_coefficients(Temperature.active_prt_probe)
                                        SetMenuPage(menuPages.PRT_Config_Lin_IEC751)
                                        FormMessage.ShowAutoCloseMessage("Probe Data Reset", 1, True, 600, 80)
                                End Select
                                ' Only the coefficient rows switch to data_entry; after a reset
                                ' the selection keys stay.
                                If Selected_Menu_Index <> 5 Then
                                    SetMenuPageButton(menuPagesButton.data_entry)
                                End If
                            Case 6
                                SetMenuPage(menuPages.PRT_Config_Lin)
                                SetMenuSelection(1)
                        End Select

                    Case menuPages.PRT_Config_Lin_ITS90
                        Select Case button
                            Case 5
                                Select Case Selected_Menu_Index
                                    Case 1
                                        Init_Input_Panel("ENTER " & Label1.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(0, Temperature.active_prt_probe), False)
                                    Case 2
                                        Init_Input_Panel("ENTER " & Label2.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(1, Temperature.active_prt_probe), False)
                                    Case 3
                                        Init_Input_Panel("ENTER " & Label3.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(2, Temperature.active_prt_probe), False)
                                    Case 4
                                        Init_Input_Panel("ENTER " & Label4.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(3, Temperature.active_prt_probe), False)
                                    Case 5
                                        Init_Input_Panel("ENTER " & Label5.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(4, Temperature.active_prt_probe), False)
                                    Case 6
                                        Init_Input_Panel("ENTER " & Label6.Text, "ENTER COEFFICIENT DATA USING KEYPAD", True, Temperature.Probe_Lin_Data(5, Temperature.active_prt_probe), False)
                                    Case 7
                                        set_default_ITS_coefficients(Temperature.active_prt_probe)
                                        SetMenuPage(menuPages.PRT_Config_Lin_ITS90)
                                        FormMessage.ShowAutoCloseMessage("Probe Data Reset", 1, True, 600, 80)
                                End Select
                                ' As on the IEC751 page, the reset row (7 here) keeps the
                                ' selection keys while rows 1 to 6 switch to data_entry.
                                If Selected_Menu_Index <> 7 Then
                                    SetMenuPageButton(menuPagesButton.data_entry)
                                End If
                            Case 6
                                SetMenuPage(menuPages.PRT_Config_Lin)
                                SetMenuSelection(2)
                        End Select
                End Select

        End Select

        ' Every path that does not leave through exit_to_main_screen ends here with True.
        Return True
    End Function

#End Region

End Class

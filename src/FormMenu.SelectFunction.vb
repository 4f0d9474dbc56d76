' Turns a numbered menu choice into an action, picking the branch by the form's current menuPage
' and then by the 1-based item index. Most branches do one of four things. They move to another
' page with SetMenuPage and SetMenuPageButton, open the input panel through Init_Input_Panel,
' change a Settings field and persist it with File_io.create_save_file, or send a setting or
' command to the calibrator object. Choices that end at the main screen first store any follow-up
' request in the shared Settings.selected_function and then call exit_to_main_screen. Every branch
' runs inside one Try block whose Catch discards the exception.
Imports System.Threading
Imports Microsoft.VisualBasic

Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MenuIndex is the 1-based position of the picked item on the page held in menuPage, and the
    ''' same number means something different on each page. menuPage must therefore still name the
    ''' page that was on screen when the item was chosen. Most inner Select blocks have no Case
    ''' Else, so an index those pages do not list does nothing.
    ''' </summary>
    Private Sub SelectFunction(ByVal MenuIndex As Integer)
        Try
            Select Case menuPage
                Case menuPages.FunctionMenu
                    Select Case MenuIndex
                        ' Item 1 opens the PRT submenu instead of leaving. Items 2, 4 and 5 store
                        ' the chosen remote function in the shared Settings.selected_function
                        ' before exit_to_main_screen, so that field is the only thing passed on.
                        Case 1

                            SetMenuPage(menuPages.PRT_Main)

                        Case 2
                            Settings.selected_function = MainForm.RemoteFunctions.TC
                            exit_to_main_screen()
                        Case 3
                            ' Item 3 opens the first of the two shunt pages; picks on either of
                            ' them are handled by the last branch of this method.
                            SetMenuPage(menuPages.Shunt_Page_1)
                        Case 4
                            Settings.selected_function = MainForm.RemoteFunctions.pA
                            exit_to_main_screen()
                        Case 5
                            Settings.selected_function = MainForm.RemoteFunctions.High_Res
                            exit_to_main_screen()
                        Case 6
                        Case 7
                    End Select

                Case menuPages.ConfigMenu_P1
                    ' Items 1 and 3 switch the bottom buttons to SelectMenu along with the page,
                    ' because their pages are selection lists. Items 4 to 6 change only the page
                    ' and keep the current button set.
                    Select Case MenuIndex
                        Case 1
                            SetMenuPage(menuPages.ConfigMenu_TimeDate)
                            SetMenuPageButton(menuPagesButton.SelectMenu)

                        Case 2
                            ' Item 2 starts an update from the USB source; the NET source is
                            ' offered on the service menu further down.
                            RunUpdate("USB")
                        Case 3
                            SetMenuPage(menuPages.ConfigMenu_Language)
                            SetMenuPageButton(menuPagesButton.SelectMenu)

                        Case 4
                            SetMenuPage(menuPages.ConfigMenu_Interface)
                        Case 5
                            SetMenuPage(menuPages.ConfigMenu_Backlight)
                        Case 6
                            SetMenuPage(menuPages.ConfigMenu_Sound)
                        Case 7
                            ' settingPage is switched to SetPasscode before the panel opens. The
                            ' panel starts with an empty value, and the button row then changes to
                            ' data entry.
                            settingPage = settingsPages.SetPasscode
                            Init_Input_Panel("CHANGE SYSTEM PASSWORD", "ENTER NEW SYSTEM PASSWORD", True, "", False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                    End Select

                Case menuPages.ConfigMenu_Language
                    ' Item 1 opens the language list and item 2 the separator style list; each
                    ' list has its own branch just below.
                    Select Case MenuIndex
                        Case 1
                            SetMenuPage(menuPages.ConfigMenu_Language_Type)
                            SetMenuPageButton(menuPagesButton.SelectMenu)
                        Case 2
                            SetMenuPage(menuPages.ConfigMenu_Language_Separator)
                            SetMenuPageButton(menuPagesButton.SelectMenu)

                    End Select

                Case menuPages.ConfigMenu_Language_Type
                    ' MenuIndex - 1 indexes Settings.language_list, so item 1 picks entry 0; for
                    ' example item 3 saves language_list(2) under "setting_language".
                    File_io.create_save_file("setting_language", Settings.language_list(MenuIndex - 1))
                    FormMessage.ShowAutoCloseMessage(Settings.language_list(MenuIndex - 1) & " " & File_io.translate("language selected"), 1, True, 600, 80)
                    ' LoadTranslationData runs only after the confirmation message has been built,
                    ' so translate in that message still sees the data loaded before this choice.
                    File_io.LoadTranslationData()
                    ' Returning to the language page also restores the MainMenu buttons, undoing
                    ' the SelectMenu set that was applied when the list was opened.
                    SetMenuPage(menuPages.ConfigMenu_Language)
                    SetMenuPageButton(menuPagesButton.MainMenu)

                Case menuPages.ConfigMenu_Language_Separator
                    ' Item 1 stores format 0, item 2 format 1, and any other index falls to format
                    ' 2. Each path writes the same digit to the save file and to
                    ' Settings.display_format, so the saved and live values stay equal.
                    If MenuIndex = 1 Then
                        File_io.create_save_file("setting_display_format", "0")
                        Settings.display_format = 0
                        FormMessage.ShowAutoCloseMessage("Display set to 0.000,000,00", 1, True, 600, 80)
                    ElseIf MenuIndex = 2 Then
                        File_io.create_save_file("setting_display_format", "1")
                        Settings.display_format = 1
                        FormMessage.ShowAutoCloseMessage("Display set to 0.000 000 00", 1, True, 600, 80)
                    Else
                        File_io.create_save_file("setting_display_format", "2")
                        Settings.display_format = 2
                        FormMessage.ShowAutoCloseMessage("Display set to 0,000 000 00", 1, True, 600, 80)
                    End If
                    SetMenuPage(menuPages.ConfigMenu_Language)
                    SetMenuPageButton(menuPagesButton.MainMenu)

                Case menuPages.ConfigMenu_Sound
                    ' Item 1 flips key_beep and item 2 flips reading_beep; any other index flips
                    ' nothing. setBeeperMode is still called in every case, and the same page is
                    ' set again so the user stays on it.
                    If MenuIndex = 1 Then
                        Settings.key_beep = Not (Settings.key_beep)
                    ElseIf MenuIndex = 2 Then
                        Settings.reading_beep = Not (Settings.reading_beep)
                    End If
                    calibrator.setBeeperMode()
                    SetMenuPage(menuPages.ConfigMenu_Sound)

                Case menuPages.ConfigMenu_Backlight
                    ' Items 1 to 5 map to timeouts 0, 1, 2, 4 and 8, so for example item 4 stores
                    ' 4. Any other index keeps the current value, which is still written to
                    ' "setting_backlight" before the first config page returns.
                    If MenuIndex = 1 Then
                        Settings.Backlight_Timeout = 0
                    ElseIf MenuIndex = 2 Then
                        Settings.Backlight_Timeout = 1
                    ElseIf MenuIndex = 3 Then
                        Settings.Backlight_Timeout = 2
                    ElseIf MenuIndex = 4 Then
                        Settings.Backlight_Timeout = 4
                    ElseIf MenuIndex = 5 Then
                        Settings.Backlight_Timeout = 8
                    End If
                    File_io.create_save_file("setting_backlight", Settings.Backlight_Timeout)
                    SetMenuPage(menuPages.ConfigMenu_P1)

                Case menuPages.ConfigMenu_Interface
                    Select Case MenuIndex
                        Case 1
                            ' The GPIB panel is prefilled with the current Settings.gpib_address.
                            ' Its heading states the range 1 to 30, but nothing in this method
                            ' checks that range.
                            Init_Input_Panel("GPIB ADDRESS (1-30)", "ENTER GPIB ADDRESS", False, Settings.gpib_address, False)
                            SetMenuPageButton(menuPagesButton.data_entry)

                        Case 2
                            SetMenuPage(menuPages.ConfigMenu_Interface_Ethernet)

                    End Select

                Case menuPages.ConfigMenu_Interface_Ethernet
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 opens an empty IP address panel. Items 2 and 3 only show a
                            ' message and change no setting.
                            Init_Input_Panel("IP ADDRESS", "ENTER IP ADDRESS", True, "", False)
                        Case 2
                            FormMessage.ShowAutoCloseMessage("DHCP MODE : UNDER DEVELOPMENT", 1, True, 600, 80)
                        Case 3
                            FormMessage.ShowAutoCloseMessage("ETHERNET STATUS : UNDER DEVELOPMENT", 1, True, 600, 80)
                    End Select

                Case menuPages.ConfigMenu_P2
                    ' Item 1 opens the same time/date page as item 1 on ConfigMenu_P1. Item 2
                    ' passes Activate_Screensaver to the main screen through
                    ' Settings.selected_function.
                    Select Case MenuIndex
                        Case 1
                            SetMenuPage(menuPages.ConfigMenu_TimeDate)
                            SetMenuPageButton(menuPagesButton.SelectMenu)

                        Case 2
                            Settings.selected_function = MainForm.RemoteFunctions.Activate_Screensaver
                            exit_to_main_screen()
                    End Select
                Case menuPages.ConfigMenu_TimeDate
                    Select Case MenuIndex
                        Case 1
                            ' The time and date panels both open empty; their hint text gives the
                            ' required format, hh:mm in 24-hour form for time and dd/mm/yy for
                            ' date.
                            Init_Input_Panel("SET SYSTEM TIME", "ENTER SYSTEM TIME [24 HOUR FORMAT hh:mm]", False, "", False)
                        Case 2

                            ' Date entry is allowed when the product is unlocked, or when either
                            ' the network Calibrator.exe or the USB SERVICE.TML file exists. VB's
                            ' Or does not short-circuit, so both file checks run even when
                            ' DMM_locked is False. For example, a locked unit with SERVICE.TML on
                            ' the USB path still gets the panel.
                            If Settings.DMM_locked = False Or IO.File.Exists(Settings.networkUpdatePath & "\Calibrator.exe") = True Or IO.File.Exists(Settings.usbUpdatePath & "\SERVICE.TML") = True Then
                                Init_Input_Panel("SET SYSTEM DATE", "ENTER SYSTEM DATE [FORMAT dd/mm/yy]", False, "", False)
                            Else
                                FormMessage.ShowAutoCloseMessage("SET SYSTEM DATE NOT AVAILABLE DURING EVALUATION PERIOD" & vbCr & "ACTIVATE PRODUCT TO ENABLE THIS FUNCTION", 1, True, 600, 80)
                            End If

                    End Select

                Case menuPages.SettingsMenu
                    Select Case MenuIndex
                        Case 1
                            ' The calibration page opens directly only when the stored passcode
                            ' equals the system passcode; otherwise get_password is called to ask
                            ' for it.
                            If Settings.Stored_Passcode = Settings.System_Passcode Then
                                SetMenuPage(menuPages.CalibrationMenu)
                            Else
                                get_password()
                            End If


                        Case 2
                            ' Coupling here and frequency gate under item 7 need the current
                            ' DMM_Range to be an AC range according to CalibratorLimits.isACRange.
                            ' Otherwise a translated message is shown and the page does not
                            ' change.
                            If CalibratorLimits.isACRange(calibrator.DMM_Range) = True Then
                                SetMenuPage(menuPages.SettingsMenu_Coupling)
                            Else
                                FormMessage.ShowAutoCloseMessage(File_io.translate("Coupling settings available when in AC Ranges only"), 1, False, 600, 80)
                            End If

                        Case 3
                            ' Item 3 resets the calibrator and goes back to the main screen; items
                            ' 4 and 6 on SettingsMenu3 do exactly the same.
                            calibrator.reset()
                            exit_to_main_screen()

                        Case 4
                            SetMenuPage(menuPages.SettingsMenu_Display)

                        Case 5
                            FormMessage.ShowAutoCloseMessage("Feature under development", 1, False, 600, 80)

                        Case 6
                            ' The filter page's own picks are handled by the SettingsMenu_Filter1
                            ' branch, which always returns to the first settings page afterwards.
                            SetMenuPage(menuPages.SettingsMenu_Filter1)

                        Case 7
                            If CalibratorLimits.isACRange(calibrator.DMM_Range) = True Then
                                SetMenuPage(menuPages.SettingsMenu_FrequencyGate)
                            Else
                                FormMessage.ShowAutoCloseMessage(File_io.translate("Gate settings available when in AC Ranges only"), 1, False, 600, 80)
                            End If

                    End Select

                Case menuPages.SettingsMenu2
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 jumps to the function menu, so the user can change function
                            ' from within the settings pages.
                            SetMenuPage(menuPages.FunctionMenu)

                        Case 2
                            SetMenuPage(menuPages.SettingsMenu_Guard)

                        Case 3
                            FormMessage.ShowAutoCloseMessage("Help is available at http://support.vendor.example/", 3, False, 600, 80)

                        Case 4
                            ' Models whose number contains "09" or "71" get no action for the
                            ' terminals item, and all others open the terminals page. The same
                            ' model test also guards the ratio page and 8-digit resolution.
                            If Settings.ModelNumber.Contains("09") Or Settings.ModelNumber.Contains("71") Then
                            Else
                                SetMenuPage(menuPages.SettingsMenu_Terminals)
                            End If

                        Case 5
                            ' Item 5 builds the information text one line at a time, ending each
                            ' line with Chr(13). It then switches the buttons to inst_info and
                            ' makes PanelUpdate visible over the menu.
                            LabelUpdateHeading.Text = "Instrument Information"
                            LabelUpdate.Text = "Model : " & Settings.ModelNumber & Chr(13)
                            LabelUpdate.Text &= "Serial Number : " & Settings.SerialNumber & " | Options : " & calibrator.getOptions() & Chr(13)
                            LabelUpdate.Text &= "UI Version : " & Settings.versionNumber & " | Firmware Version : " & Settings.PIC_VersionMajor.ToString & "." & Settings.PIC_VersionMinor.ToString & Chr(13)
                            LabelUpdate.Text &= "System Time : " & Program.GetTime() & " | System Date [dd/mm/yy] : " & Program.GetDatestring_dd_mm_yy() & Chr(13)
                            ' An unlocked unit only shows that it is activated. A locked unit
                            ' shows its remaining evaluation days and DMM_lock_code as the
                            ' activation reference.
                            If Settings.DMM_locked = False Then
                                LabelUpdate.Text &= "Product Activated" & Chr(13)
                            Else
                                LabelUpdate.Text &= "Product NOT activated [" & Settings.activation_get_days_remaining() & " days evaluation remaining]" & Chr(13)
                                LabelUpdate.Text &= "Activation Reference = " & Settings.DMM_lock_code & Chr(13)
                            End If


                            LabelUpdate.Text &= "Backlight Timeout : " & Settings.Backlight_Timeout & Chr(13)

                            LabelUpdate.Text &= "Language : "

                            ' An empty selected_language is shown as English.
                            If Settings.selected_language <> "" Then
                                LabelUpdate.Text &= Settings.selected_language
                            Else
                                LabelUpdate.Text &= "English"
                            End If

                            ' display_format 0 to 2 are the three values saved by the language
                            ' separator page, and the sample strings here match the ones shown
                            ' there.
                            Select Case Settings.display_format
                                Case 0
                                    LabelUpdate.Text &= " |  Display Format = 0.000,000,00" & Chr(13)
                                Case 1
                                    LabelUpdate.Text &= " |  Display Format =  0.000 000 00" & Chr(13)
                                Case 2
                                    LabelUpdate.Text &= " |  Display Format = 0,000 000 00" & Chr(13)
                            End Select

                            If Settings.key_beep = True Then
                                LabelUpdate.Text &= "Key Beep : On | "
                            Else
                                LabelUpdate.Text &= "Key Beep : Off  | "
                            End If
                            If Settings.reading_beep = True Then
                                LabelUpdate.Text &= "Reading Beep : On" & Chr(13)
                            Else
                                LabelUpdate.Text &= "Reading Beep : Off " & Chr(13)
                            End If

                            LabelUpdate.Text &= "GPIB Address : " & Settings.gpib_address & Chr(13)

                            LabelUpdate.Text &= "*** CLICK OK TO CLOSE ***"

                            SetMenuPageButton(menuPagesButton.inst_info)
                            PanelUpdate.Visible = True

                        Case 6
                            FormMessage.ShowAutoCloseMessage(File_io.translate("Internal Temperature") & " : " & calibrator.DMM_Internal_Temp.ToString & "°C", 3, True, 600, 80)

                        Case 7
                            FormMessage.ShowAutoCloseMessage("Feature under development", 1, True, 600, 80)
                    End Select

                Case menuPages.SettingsMenu3
                    Select Case MenuIndex
                        Case 1
                            ' Items 2 and 3 check the current range first: ohms compensation needs
                            ' a 4-wire resistance range, and the test current setting needs any
                            ' resistance range. A failed check only shows a message.
                            SetMenuPage(menuPages.SettingsMenu_Maths)
                        Case 2
                            If CalibratorLimits.is4WireResistanceRange(calibrator.DMM_Range) = True Then
                                SetMenuPage(menuPages.SettingsMenu_Ohms_Comp)
                            Else
                                FormMessage.ShowAutoCloseMessage("Ohms Compensation only available in 4 Wire Resistance", 1, False, 600, 80)
                            End If

                        Case 3
                            If CalibratorLimits.isResistanceRange(calibrator.DMM_Range) = True Then
                                SetMenuPage(menuPages.SettingsMenu_OhmsCurrent)
                            Else
                                FormMessage.ShowAutoCloseMessage("Ohms Test Current Configuration only available when in Resistance function", 1, False, 600, 80)
                            End If

                        Case 4
                            calibrator.reset()
                            exit_to_main_screen()
                        Case 5
                            ' Like the terminals item, models whose number contains "09" or "71"
                            ' get no action here; all others open the ratio page.
                            If Settings.ModelNumber.Contains("09") Or Settings.ModelNumber.Contains("71") Then
                            Else
                                SetMenuPage(menuPages.SettingsMenu_Ratio)
                            End If
                        Case 6
                            calibrator.reset()
                            exit_to_main_screen()
                        Case 7
                            SetMenuPage(menuPages.SettingsMenu_Resolution)
                    End Select

                Case menuPages.SettingsMenu4
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 only reports that it is not available; items 2 and 3 open the
                            ' temperature unit and trigger pages.
                            FormMessage.ShowAutoCloseMessage("Not Available", 1, True, 600, 80)
                        Case 2
                            SetMenuPage(menuPages.SettingsMenu_Temp_Units)

                        Case 3
                            SetMenuPage(menuPages.SettingsMenu_Trigger)
                    End Select

                Case menuPages.SettingsMenu_Maths
                    ' MenuIndex - 1 selects the row of Settings.Maths_Settings, and column 1 holds
                    ' that row's flag as "1" or "0". The flag flips, and any value other than "1"
                    ' becomes "1". For example item 2 reads Maths_Settings(1, 1) and turns "1"
                    ' into "0". The page is then set again so the user stays on it.
                    If Settings.Maths_Settings(MenuIndex - 1, 1) = "1" Then
                        Settings.Maths_Settings(MenuIndex - 1, 1) = "0"
                    Else
                        Settings.Maths_Settings(MenuIndex - 1, 1) = "1"
                    End If
                    SetMenuPage(menuPages.SettingsMenu_Maths)

                Case menuPages.SettingsMenu_Terminals
                    Select Case MenuIndex
                        Case 1
                            ' The chosen terminal mode is sent straight to the calibrator, and the
                            ' menu page is not changed afterwards.
                            calibrator.set_terminals(TerminalMode.Terminal_F)
                        Case 2
                            calibrator.set_terminals(TerminalMode.Terminal_R)
                        Case 3
                            calibrator.set_terminals(TerminalMode.Terminal_Scan)
                    End Select

                Case menuPages.SettingsMenu_Display
                    Select Case MenuIndex
                        Case 1
                            ' Each item toggles one display element through ToggleSelectedElement.
                            ' Item 6 has no element, and the page is set again after every choice.
                            Me.ToggleSelectedElement(Display_Elements.Display_Min_Reading)
                        Case 2
                            Me.ToggleSelectedElement(Display_Elements.Display_Max_Reading)
                        Case 3
                            Me.ToggleSelectedElement(Display_Elements.Display_MaxMin_Reading)
                        Case 4
                            Me.ToggleSelectedElement(Display_Elements.Display_SD)
                        Case 5
                            Me.ToggleSelectedElement(Display_Elements.Display_Accuracy)
                        Case 6
                        Case 7
                            Me.ToggleSelectedElement(Display_Elements.Display_Samples)
                    End Select
                    SetMenuPage(menuPages.SettingsMenu_Display)

                Case menuPages.SettingsMenu_Trigger
                    Select Case MenuIndex
                        Case 1
                            ' Auto trigger just returns to the main screen. Manual trigger also
                            ' passes SetDisplayTriggerMode to the main screen through
                            ' Settings.selected_function.
                            calibrator.set_trigger_mode(TriggerMode.Trigger_Auto)
                            exit_to_main_screen()

                        Case 2
                            calibrator.set_trigger_mode(TriggerMode.Trigger_Manual)
                            Settings.selected_function = MainForm.RemoteFunctions.SetDisplayTriggerMode
                            exit_to_main_screen()
                    End Select
                Case menuPages.SettingsMenu_Guard
                    Select Case MenuIndex
                        Case 1
                            ' The guard, coupling, ohms compensation and ohms current pages each
                            ' apply one setting to the calibrator and return to the main screen.
                            calibrator.set_guard_mode(GuardMode.Guard_Low)
                            exit_to_main_screen()
                        Case 2
                            calibrator.set_guard_mode(GuardMode.Guard_Floating)
                            exit_to_main_screen()
                    End Select
                Case menuPages.SettingsMenu_Coupling
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 passes False and item 2 passes True to set_ACDC_coupling.
                            calibrator.set_ACDC_coupling(False)
                            exit_to_main_screen()
                        Case 2
                            calibrator.set_ACDC_coupling(True)
                            exit_to_main_screen()
                    End Select

                Case menuPages.SettingsMenu_Ohms_Comp
                    Select Case MenuIndex
                        Case 1
                            calibrator.set_ohms_comp_mode(OhmsCompMode.Compensation_ON)
                            exit_to_main_screen()
                        Case 2
                            calibrator.set_ohms_comp_mode(OhmsCompMode.Compensation_OFF)
                            exit_to_main_screen()
                    End Select
                Case menuPages.SettingsMenu_OhmsCurrent
                    Select Case MenuIndex
                        Case 1
                            calibrator.setOhmsMode(OhmsMode.High_I)
                            exit_to_main_screen()
                        Case 2
                            calibrator.setOhmsMode(OhmsMode.Low_I)
                            exit_to_main_screen()
                    End Select
                Case menuPages.SettingsMenu_Temp_Units
                    Select Case MenuIndex
                        Case 1
                            ' Each unit sets calibrator.TempUnits_Type, goes back to the first
                            ' settings page and saves a single letter, C, F or K, under
                            ' "setting_temp_unit".
                            calibrator.TempUnits_Type = TempUnits.DEG_C
                            SetMenuPage(menuPages.SettingsMenu)
                            File_io.create_save_file("setting_temp_unit", "C")
                        Case 2
                            calibrator.TempUnits_Type = TempUnits.DEG_F
                            SetMenuPage(menuPages.SettingsMenu)
                            File_io.create_save_file("setting_temp_unit", "F")
                        Case 3
                            calibrator.TempUnits_Type = TempUnits.Kelvin
                            SetMenuPage(menuPages.SettingsMenu)
                            File_io.create_save_file("setting_temp_unit", "K")
                    End Select

                Case menuPages.SettingsMenu_Filter1
                    ' This page, Filter2 and the resolution page read the choice from the form
                    ' member Selected_Menu_Index. F0 to F2 need DMM_Digits of 6 or fewer, F3 and
                    ' F4 need 7 or fewer, and F5 and F6 are sent without a check. For example, at
                    ' 7 digits item 4 sends F3 while item 1 shows the message.
                    Select Case Selected_Menu_Index
                        Case 1
                            If calibrator.DMM_Digits > 6 Then
                                FormMessage.ShowAutoCloseMessage("Filter available with < 7 Digit Resolution Only", 1, False, 600, 80)
                            Else
                                calibrator.send_command("F0", True)
                            End If
                        Case 2

                            If calibrator.DMM_Digits > 6 Then
                                FormMessage.ShowAutoCloseMessage("Filter available with < 7 Digit Resolution Only", 1, False, 600, 80)
                            Else
                                calibrator.send_command("F1", True)
                            End If
                        Case 3
                            If calibrator.DMM_Digits > 6 Then
                                FormMessage.ShowAutoCloseMessage("Filter available with < 7 Digit Resolution Only", 1, False, 600, 80)
                            Else
                                calibrator.send_command("F2", True)
                            End If
                        Case 4
                            If calibrator.DMM_Digits > 7 Then
                                FormMessage.ShowAutoCloseMessage("Filter available with < 8 Digit Resolution Only", 1, False, 600, 80)
                            Else
                                calibrator.send_command("F3", True)
                            End If
                        Case 5
                            If calibrator.DMM_Digits > 7 Then
                                FormMessage.ShowAutoCloseMessage("Filter available with < 8 Digit Resolution Only", 1, False, 600, 80)
                            Else
                                calibrator.send_command("F4", True)
                            End If
                        Case 6
                            calibrator.send_command("F5", True)
                        Case 7
                            calibrator.send_command("F6", True)
                    End Select
                    SetMenuPage(menuPages.SettingsMenu)
                Case menuPages.SettingsMenu_Filter2
                    Select Case Selected_Menu_Index
                        Case 1
                            ' F7 and F8 are sent without a digit check, and the first settings
                            ' page follows as with Filter1.
                            calibrator.send_command("F7", True)
                        Case 2
                            calibrator.send_command("F8", True)
                    End Select
                    SetMenuPage(menuPages.SettingsMenu)
                Case menuPages.SettingsMenu_Resolution
                    Select Case Selected_Menu_Index
                        ' Choices 1 to 3 always send 4, 5 or 6 digits, and choice 5 is 8 digits.
                        ' There is no choice 6 or 7 on this page.
                        Case 1
                            calibrator.send_command("DISPLAY:DIGITS 4", True)
                        Case 2
                            calibrator.send_command("DISPLAY:DIGITS 5", True)
                        Case 3
                            calibrator.send_command("DISPLAY:DIGITS 6", True)
                        Case 4
                            ' 7 digits are refused for AC ranges, then for TC, then for PRT,
                            ' tested in that order. An AC range therefore gets the AC message even
                            ' if another test would also match.
                            If CalibratorLimits.isACRange(calibrator.DMM_Range) = True Then
                                FormMessage.ShowAutoCloseMessage("7 Digit Resolution not available for AC Ranges", 1, False, 600, 80)
                            ElseIf calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.TC Then
                                FormMessage.ShowAutoCloseMessage("7 Digit Resolution not available for TC Functions", 1, False, 600, 80)
                            ElseIf calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.PRT Then
                                FormMessage.ShowAutoCloseMessage("7 Digit Resolution not available for PRT Functions", 1, False, 600, 80)
                            Else
                                calibrator.send_command("DISPLAY:DIGITS 7", True)
                            End If
                        Case 5
                            ' Models whose number contains "71" or "09" get no action at all. For
                            ' the others, only DCV and the 4-wire functions RES4 and RES4_HI send
                            ' the 8-digit command; any other function, such as TC, gets the
                            ' not-available message.
                            If Settings.ModelNumber.Contains("71") Or Settings.ModelNumber.Contains("09") Then
                            ElseIf calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.DCV Then
                                calibrator.send_command("DISPLAY:DIGITS 8", True)
                            ElseIf calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.RES4 Or calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.RES4_HI Then
                                calibrator.send_command("DISPLAY:DIGITS 8", True)
                            Else
                                FormMessage.ShowAutoCloseMessage("8 Digit Resolution not available for current function", 1, False, 600, 80)
                            End If
                    End Select
                    ' The first settings page is shown whatever the outcome, including after a
                    ' refusal message.
                    SetMenuPage(menuPages.SettingsMenu)

                Case menuPages.SettingsMenu_Ratio
                    ' The items are not in numeric order. Items 1 and 3 edit the front and rear
                    ' sample counts, items 2 and 4 the front and rear settle counts, and item 5
                    ' the rear input value, prefilled to eight decimals by the "N8" format.
                    Select Case MenuIndex
                        Case 1
                            Init_Input_Panel("FRONT SAMPLES", "Enter the number of samples to be taken on Front Input", False, Settings.Ratio_Front_Samples.ToString, False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                        Case 3
                            Init_Input_Panel("REAR SAMPLES", "Enter the number of samples to be taken on Rear Input", False, Settings.Ratio_Rear_Samples.ToString, False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                        Case 2
                            Init_Input_Panel("FRONT STABILISATION", "Enter the number of samples to be taken on Front Inputs before averaging", False, Settings.Ratio_Settle_Front.ToString, False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                        Case 4
                            Init_Input_Panel("REAR STABILISATION", "Enter the number of samples to be taken on Rear Inputs before averaging", False, Settings.Ratio_Settle_Rear.ToString, False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                        Case 5
                            Init_Input_Panel("RATIO VALUE", "Enter the value of the input connected to the Rear Inputs", False, Format(Settings.Ratio_Value_Rear, "N8"), False)
                            SetMenuPageButton(menuPagesButton.data_entry)
                    End Select

                Case menuPages.Shunt_Details_Config
                    ' Fields come from row Settings.Shunt_Index of Settings.Shunt_Data, with
                    ' columns 0 to 4 holding description, serial, calibration date, certificate
                    ' and DC resistance, and each panel is prefilled with the stored value. The
                    ' third argument is True for the fields typed on the keyboard and False for
                    ' the resistance entered on the keypad.
                    Select Case MenuIndex
                        Case 1 'Description
                            Init_Input_Panel(File_io.translate("Shunt Description"), File_io.translate("Enter description using keyboard"), True, Settings.Shunt_Data(Settings.Shunt_Index, 0), False)
                        Case 2 ' Serial Number
                            Init_Input_Panel(File_io.translate("Shunt Serial Number"), File_io.translate("Enter serial number using keyboard"), True, Settings.Shunt_Data(Settings.Shunt_Index, 1), False)
                        Case 3 ' Calibration Date
                            Init_Input_Panel(File_io.translate("Shunt Calibration Date"), File_io.translate("Enter calibration date using keyboard"), True, Settings.Shunt_Data(Settings.Shunt_Index, 2), False)
                        Case 4 ' Certificate Number
                            Init_Input_Panel(File_io.translate("Shunt Certificate Number"), File_io.translate("Enter certificate number using keyboard"), True, Settings.Shunt_Data(Settings.Shunt_Index, 3), False)
                        Case 5 ' DC Resistance
                            Init_Input_Panel(File_io.translate("Shunt DC Resistance"), File_io.translate("Enter DC Resistance using keypad in Ohms"), False, Settings.Shunt_Data(Settings.Shunt_Index, 4), False)
                        Case 6 ' AC DC Diff
                            SetMenuPage(menuPages.Shunt_ACDC_Config)
                    End Select

                Case menuPages.Shunt_ACDC_Config
                    ' The AC/DC corrections use columns 5 to 10 of the same shunt row, one column
                    ' per frequency from 10 Hz to 100 kHz, each in PPM. For example, item 3 edits
                    ' Shunt_Data(Shunt_Index, 7), the 10 kHz value.
                    Select Case MenuIndex
                        Case 1 '10 hz
                            Init_Input_Panel(File_io.translate("10Hz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 5), False)
                        Case 2 ' 1 khz
                            Init_Input_Panel(File_io.translate("1kHz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 6), False)
                        Case 3 ' 10 khz
                            Init_Input_Panel(File_io.translate("10kHz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 7), False)
                        Case 4 ' 30 khz
                            Init_Input_Panel(File_io.translate("30kHz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 8), False)
                        Case 5 ' 50 khz
                            Init_Input_Panel(File_io.translate("50kHz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 9), False)
                        Case 6 ' 100 khz
                            Init_Input_Panel(File_io.translate("100kHz Correction"), File_io.translate("Enter the AC/DC Difference in PPM"), False, Settings.Shunt_Data(Settings.Shunt_Index, 10), False)
                    End Select
                Case menuPages.CalibrationMenu
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 toggles calibration mode; disabling clears the flag before
                            ' sending "k0". When enabling, a SERVICE.TML file on the USB path
                            ' skips the temperature check. Otherwise the internal temperature must
                            ' be at least internalCalTemperature minus calTCLimit.
                            If calibrator.Calibration_Mode = True Then
                                calibrator.Calibration_Mode = False
                                calibrator.send_command("k0", True)
                                SetMenuPage(menuPages.CalibrationMenu)
                                FormMessage.ShowAutoCloseMessage("Calibration Mode Disabled", 1, True, 600, 80)
                            Else
                                If IO.File.Exists(Settings.usbUpdatePath & "\SERVICE.TML") = True Then
                                    calibrator.Calibration_Mode = True

                                    SetMenuPage(menuPages.CalibrationMenu)
                                    ' Calibration_Mode is tested again after SetMenuPage, so auto
                                    ' range is turned off and "k0324" is sent only while the flag
                                    ' is still set.
                                    If calibrator.Calibration_Mode = True Then
                                        calibrator.set_auto_range(False)
                                        calibrator.send_command("k0324", True)
                                        FormMessage.ShowAutoCloseMessage("Calibration Mode Enabled" & Chr(13) & "Note : Autorange has been turned OFF", 2, False, 600, 80)
                                    End If
                                Else
                                    ' Example: internalCalTemperature 23 and calTCLimit 3 give a
                                    ' threshold of 20. A reading of 19.5 is refused and the
                                    ' message names 20 °C, while exactly 20 passes because the
                                    ' test is strict. calLimitMargin is an Integer, so a
                                    ' fractional threshold is rounded for display.
                                    If calibrator.DMM_Internal_Temp < Settings.internalCalTemperature - Settings.calTCLimit Then
                                        Dim calLimitMargin As Integer = Settings.internalCalTemperature - Settings.calTCLimit

                                        FormMessage.ShowAutoCloseMessage(File_io.translate("System temperature is less than ") & calLimitMargin & "°C" & File_io.translate(". Temperature must be above ") & calLimitMargin & "°C " & File_io.translate("for calibration"), 2, False, 600, 80)
                                    Else
                                        calibrator.Calibration_Mode = True

                                        SetMenuPage(menuPages.CalibrationMenu)
                                        If calibrator.Calibration_Mode = True Then
                                            calibrator.set_auto_range(False)
                                            calibrator.send_command("k0324", True)
                                            FormMessage.ShowAutoCloseMessage("Calibration Mode Enabled" & Chr(13) & "Note : Autorange has been turned OFF", 2, False, 600, 80)
                                        End If
                                    End If
                                End If

                            End If
                        Case 2
                            ' The backup message is shown first, and then backupCalfactors is
                            ' called with False.
                            FormMessage.ShowAutoCloseMessage(File_io.translate("Backing up calibration factors"), 2, True, 600, 80)
                            calibrator.backupCalfactors(False)
                        Case 3
                            FormMessage.ShowAutoCloseMessage("Under Development", 1, True, 600, 80)
                    End Select

                Case menuPages.ServiceMenu
                    Select Case MenuIndex
                        Case 1
                            ' Item 1 runs the update from the NET source, the counterpart of the
                            ' USB update on the first config page.
                            RunUpdate("NET")
                        Case 2
                            ' settingPage switches to SetLockCode before the empty panel opens.
                            ' The prompt asks for a 4 digit code, and the length is not checked
                            ' here.
                            settingPage = settingsPages.SetLockCode
                            Init_Input_Panel("SET PRODUCT LOCK CODE", "TO LOCK PRODUCT ENTER A NEW 4 DIGIT LOCK CODE", False, "", False)
                        Case 3
                            perform_unlock()
                        Case 4
                            Dim comdiag, diagreading As String
                            comdiag = ""
                            ' The "U" query is read before the "Interrogating Device" message
                            ' appears. An empty reply is reported as a communication error, and
                            ' any other reply is shown as received.
                            diagreading = calibrator.read_calibrator("U")
                            FormMessage.ShowAutoCloseMessage("Interrogating Device...", 3, False, 600, 80)

                            If diagreading = "" Then
                                comdiag = "Communication Error :" & Microsoft.VisualBasic.vbCr & Microsoft.VisualBasic.vbCr & "No data received from internal processor"
                            Else
                                comdiag = "Communication Success :" & Microsoft.VisualBasic.vbCr & "Data = " & diagreading
                            End If

                            Dim port_name, port_list As String
                            ' Each name from SerialPort.GetPortNames is appended in brackets, so a
                            ' system with no ports shows only the "COM Port List" heading.
                            port_list = Microsoft.VisualBasic.vbCr & Microsoft.VisualBasic.vbCr & "COM Port List" & Microsoft.VisualBasic.vbCr
                            For Each port_name In System.IO.Ports.SerialPort.GetPortNames
                                port_list = port_list & "[" & port_name & "] "
                            Next
                            comdiag = comdiag & port_list

                            LabelUpdateHeading.Text = "DIAGNOSTIC DATA"
                            LabelUpdate.Text = comdiag
                            LabelUpdate.Text &= Microsoft.VisualBasic.vbCr & Microsoft.VisualBasic.vbCr & "*** CLICK OK TO CLOSE ***"
                            SetMenuPageButton(menuPagesButton.inst_info)
                            PanelUpdate.Visible = True

                        Case 5

                            ' Whether russian_modelno.dat exists under SettingsFlashPath is the
                            ' switch: deleting it turns the option off, and creating it with "1"
                            ' turns it on. readId runs before the model number is edited, and then
                            ' Replace drops every "R" in the string or a single "R" is appended.
                            ' Either way the choice ends on the main screen.
                            If File_io.file_exists(Settings.SettingsFlashPath & "\russian_modelno.dat") Then
                                File_io.delete_save_file("russian_modelno")
                                FormMessage.ShowAutoCloseMessage("Russian Model Number disabled", 2, False, 600, 80)
                                calibrator.readId()
                                Settings.ModelNumber = Replace(Settings.ModelNumber, "R", "")
                            Else
                                File_io.create_save_file("russian_modelno", "1")
                                FormMessage.ShowAutoCloseMessage("Russian Model Number enabled", 2, False, 600, 80)
                                calibrator.readId()
                                Settings.ModelNumber &= "R"
                            End If

                            exit_to_main_screen()

                        Case 6
                            ' Item 6 flips debug_mode and sets the service page again so the user
                            ' stays on it.
                            If Settings.debug_mode = False Then
                                Settings.debug_mode = True
                            Else
                                Settings.debug_mode = False
                            End If

                            SetMenuPage(menuPages.ServiceMenu)

                        Case 7
                            ' DialogResult is set to Yes before returning to the main screen; a
                            ' caller that opened this form with ShowDialog receives that value.
                            Me.DialogResult = DialogResult.Yes
                            exit_to_main_screen()

                    End Select
                Case menuPages.Shunt_Page_1, menuPages.Shunt_Page_2
                    ' The shunt index is MenuIndex - 1, and page 2 adds 7 to it. For example, item
                    ' 3 on page 2 gives 2 + 7 = 9, while the same item on page 1 gives 2.
                    Settings.Shunt_Index = MenuIndex - 1
                    FormMessage.ShowAutoCloseMessage("selected shunt number " & Settings.Shunt_Index.ToString, 1, True, 600, 80)
                    If menuPage = menuPages.Shunt_Page_2 Then
                        Settings.Shunt_Index = Settings.Shunt_Index + 7
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

End Class

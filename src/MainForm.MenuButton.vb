' Routes each press of a numbered soft menu button to an action chosen by the page the menu is
' currently showing. An If/ElseIf chain on menuPage picks the page, and a Select Case on the
' button number picks the action on that page. Actions fall into four kinds: choosing a calibrator
' range or output setting, moving to a sibling or child page with SetMenuPage, changing a
' configuration and redrawing with UpdateMenuDisplay, or opening a settings screen through
' start_settings_mode. MenuLock is set True on moves into sub-pages and False when a choice
' completes, and previousMenuPage records where numeric entry should return. The method re-enters
' itself in two places to replay a button, and every successful pass ends with a calibrator status
' query.
Imports Calibrator.Calibrator

Partial Public Class MainForm
    Inherits Form


#Region "Menu"



#End Region
    ''' <summary>
    ''' Returns True once a press has been handled and the status refreshed. If anything throws,
    ''' such as a failed numeric conversion or a calibrator call, the exception is caught and the
    ''' function ends with its default value of False. Button numbers not listed for the current
    ''' page, and pages with no branch here, do nothing except the final status query.
    ''' </summary>
    Private Function MenuButton(ByVal button As Integer) As Boolean
        Try
            ' On most range pages button 0 calls set_auto_cal_state, and on this page buttons 1 to
            ' 5 map straight onto range numbers.
            If menuPage = menuPages.DCV Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1, 2, 3, 4, 5
                        ' The offset cancels out, so the range number equals the button number:
                        ' button 3 selects range 3.
                        calibrator.set_range(button - 1 + 1)
                    Case 6
                        ' Button 6 opens the service menu in NET_UPDATE mode only when
                        ' Calibrator.exe exists under the configured network update path;
                        ' otherwise the press is ignored.
                        If System.IO.File.Exists(Settings.networkUpdatePath & "\Calibrator.exe") Then start_settings_mode(FormMenu.menuPages.ServiceMenu, "NET_UPDATE")
                End Select
            ElseIf menuPage = menuPages.ACV Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1, 2, 3, 4, 5
                        ' This page's ranges start at 18, so button 1 selects range 18 and button
                        ' 5 selects range 22.
                        calibrator.set_range((button - 1) + 18)
                End Select
            ElseIf menuPage = menuPages.RES2_P1 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        ' Resistance pages use named range constants rather than arithmetic, and
                        ' each function's two pages are linked by button 6 going forward and
                        ' button 1 going back.
                        calibrator.set_range(R_10R_2W)
                    Case 2
                        ' The 100R choice depends on the present ohms mode and then re-sends that
                        ' same mode, so the mode and the chosen range variant stay matched;
                        ' buttons 3 and 4 pick a variant by mode but do not re-send it.
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_100R_2W_LowI)
                            calibrator.setOhmsMode(OhmsMode.Low_I)
                        Else
                            calibrator.set_range(R_100R_2W)
                            calibrator.setOhmsMode(OhmsMode.High_I)
                        End If
                    Case 3
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_1kR_2W_LowI)
                        Else
                            calibrator.set_range(R_1kR_2W)
                        End If
                    Case 4
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_10kR_2W_LowI)
                        Else
                            calibrator.set_range(R_10kR_2W)
                        End If
                    Case 5
                        calibrator.set_range(R_100kR_2W)
                    Case 6
                        ' Moving to a sub-page sets MenuLock True; pages throughout this method
                        ' clear it again once a final choice is made.
                        SetMenuPage(menuPages.RES2_P2)
                        MenuLock = True
                End Select
            ElseIf menuPage = menuPages.RES2_P2 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        SetMenuPage(menuPages.RES2_P1)
                        MenuLock = True
                    Case 2
                        calibrator.set_range(R_1MR_2W)
                    Case 3
                        calibrator.set_range(R_10MR_2W)
                    Case 4
                        ' Model numbers containing "71" do not get this range or the next one;
                        ' Contains matches anywhere in the string, so any model code holding those
                        ' digits is excluded.
                        If Settings.ModelNumber.Contains("71") Then Exit Select
                        calibrator.set_range(R_100MR_2W)
                    Case 5
                        If Settings.ModelNumber.Contains("71") Then Exit Select
                        calibrator.set_range(R_1GR_2W)
                    Case 6
                        ' This option is withheld from models whose number contains "09" or "71".
                        ' Otherwise it clears MenuLock, selects R_10uA_Elec, starts at an electro
                        ' voltage of 0 and turns auto ranging on.
                        If Settings.ModelNumber.Contains("09") Or Settings.ModelNumber.Contains("71") Then Exit Select
                        MenuLock = False
                        calibrator.set_range(R_10uA_Elec)
                        calibrator.set_electro_voltage(0)
                        calibrator.set_auto_range(True)
                End Select
            ElseIf menuPage = menuPages.RES4_P1 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        ' Uses the same model exclusion as the electro option on the second 2-wire
                        ' page.
                        If Settings.ModelNumber.Contains("09") Or Settings.ModelNumber.Contains("71") Then Exit Select
                        calibrator.set_range(R_1R_4W)
                    Case 2
                        calibrator.set_range(R_10R_4W)
                    Case 3
                        ' As on the 2-wire page, the 100R, 1kR and 10kR buttons pick the LowI
                        ' variant when Ohms_Mode is Low_I and the normal one otherwise, without
                        ' changing the mode.
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_100R_4W_LowI)
                        Else
                            calibrator.set_range(R_100R_4W)
                        End If
                    Case 4
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_1kR_4W_LowI)
                        Else
                            calibrator.set_range(R_1kR_4W)
                        End If
                    Case 5
                        If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                            calibrator.set_range(R_10kR_4W_LowI)
                        Else
                            calibrator.set_range(R_10kR_4W)
                        End If
                    Case 6
                        SetMenuPage(menuPages.RES4_P2)
                        MenuLock = True
                End Select
            ElseIf menuPage = menuPages.RES4_P2 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        SetMenuPage(menuPages.RES4_P1)
                        MenuLock = True
                    Case 2
                        ' Only one range is on this second 4-wire page, so buttons 3 to 6 do
                        ' nothing here.
                        calibrator.set_range(R_100kR_4W)
                End Select
            ElseIf menuPage = menuPages.RESE_P1 Then
                Select Case button
                    Case 0
                        ' On both electro-voltage pages button 0 sets the voltage to 0 instead of
                        ' calling set_auto_cal_state. The other buttons set fixed voltages from 10
                        ' up to 300.
                        calibrator.set_electro_voltage(0)
                    Case 1
                        ' Button 1 selects the same range constant as the 10MR button on the
                        ' second 2-wire page.
                        calibrator.set_range(R_10MR_2W)
                    Case 2
                        calibrator.set_electro_voltage(10)
                    Case 3
                        calibrator.set_electro_voltage(50)
                    Case 4
                        calibrator.set_electro_voltage(100)
                    Case 5
                        calibrator.set_electro_voltage(150)
                    Case 6
                        SetMenuPage(menuPages.RESE_P2)
                        MenuLock = True
                End Select
            ElseIf menuPage = menuPages.RESE_P2 Then
                Select Case button
                    Case 0
                        calibrator.set_electro_voltage(0)
                    Case 1
                        SetMenuPage(menuPages.RESE_P1)
                        MenuLock = True
                    Case 2
                        calibrator.set_electro_voltage(200)
                    Case 3
                        calibrator.set_electro_voltage(250)
                    Case 4
                        calibrator.set_electro_voltage(300)
                End Select
            ElseIf menuPage = menuPages.DCI_P1 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        ' Uses the same model exclusion as elsewhere; for other models MenuLock is
                        ' cleared before this range is selected.
                        If Settings.ModelNumber.Contains("09") Or Settings.ModelNumber.Contains("71") Then Exit Select
                        MenuLock = False
                        calibrator.set_range(R_10uA_DC)
                    Case 2, 3, 4, 5
                        ' Buttons 2 to 5 map onto ranges 10 to 13: button 2 gives range 10 and
                        ' button 5 gives range 13.
                        calibrator.set_range(button - 2 + 10)
                    Case 6
                        SetMenuPage(menuPages.DCI_P2)
                        MenuLock = True
                End Select
            ElseIf menuPage = menuPages.DCI_P2 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        SetMenuPage(menuPages.DCI_P1)
                        MenuLock = True
                    Case 2
                        calibrator.set_range(R_1A_DC)
                    Case 3
                        calibrator.set_range(R_10A_DC)
                    Case 4
                        calibrator.set_range(R_30A_DC)
                End Select
            ElseIf menuPage = menuPages.DCI_P3 Then
                ' MenuLock is cleared on entry, so any press on this page, even an unlisted one,
                ' leaves the menu unlocked.
                MenuLock = False
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        calibrator.set_range(R_10nA_DC)
                    Case 2
                        calibrator.set_range(R_100nA_DC)
                    Case 3
                        calibrator.set_range(R_1uA_DC)
                    Case 4
                        calibrator.set_range(R_10uA_DC)

                    ' Button 5 is an empty case and does nothing.
                    Case 5
                    Case 6
                        MenuLock = False
                        calibrator.set_range(R_100uA_DC)
                End Select
            ElseIf menuPage = menuPages.ACI_P1 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1, 2, 3, 4, 5
                        ' Buttons 1 to 5 map onto ranges 23 to 27: button 1 gives range 23 and
                        ' button 4 gives range 26.
                        calibrator.set_range(button - 1 + 23)
                    Case 6
                        SetMenuPage(menuPages.ACI_P2)
                        MenuLock = True
                End Select
            ElseIf menuPage = menuPages.ACI_P2 Then
                Select Case button
                    Case 0
                        set_auto_cal_state()
                    Case 1
                        SetMenuPage(menuPages.ACI_P1)
                        MenuLock = True
                    Case 2
                        calibrator.set_range(R_10A_AC)
                    Case 3
                        calibrator.set_range(R_30A_AC)
                End Select
            ElseIf menuPage = menuPages.TC_P1 Then
                Select Case button
                    Case 0
                        ' This thermocouple page only opens sub-pages (units, type list, cold
                        ' junction), each with MenuLock set; buttons 3 to 6 are empty.
                        SetMenuPage(menuPages.config_tempunits)
                        MenuLock = True
                    Case 1
                        SetMenuPage(menuPages.config_tc_types_P1)
                        MenuLock = True
                    Case 2
                        SetMenuPage(menuPages.TC_CJ)
                        MenuLock = True
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                End Select
            ElseIf menuPage = menuPages.config_tc_types_P1 Then
                Select Case button
                    Case 0
                        ' Each type is passed as a single letter together with the current
                        ' cold-junction temperature and auto flag, so changing type keeps the
                        ' cold-junction settings; the page is then unlocked and redrawn.
                        calibrator.set_tc_range("B", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 1
                        calibrator.set_tc_range("E", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 2
                        calibrator.set_tc_range("J", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 3
                        calibrator.set_tc_range("K", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 4
                        calibrator.set_tc_range("N", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 5
                        ' Button 5 pages forward to the remaining types, and button 6 returns to
                        ' the thermocouple page with MenuLock cleared.
                        SetMenuPage(menuPages.config_tc_types_P2)
                        MenuLock = True
                    Case 6
                        SetMenuPage(menuPages.TC_P1)
                        MenuLock = False
                End Select
            ElseIf menuPage = menuPages.config_tc_types_P2 Then
                Select Case button
                    Case 0
                        ' On the second type page button 0 pages back and button 6 returns to the
                        ' thermocouple page; buttons 4 and 5 are empty.
                        SetMenuPage(menuPages.config_tc_types_P1)
                        MenuLock = True
                    Case 1
                        calibrator.set_tc_range("R", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 2
                        calibrator.set_tc_range("S", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 3
                        calibrator.set_tc_range("T", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 4
                    Case 5
                    Case 6
                        SetMenuPage(menuPages.TC_P1)
                        MenuLock = False
                End Select
            ElseIf menuPage = menuPages.TC_P2 Then
                Select Case button
                    Case 0
                        SetMenuPage(menuPages.TC_CJ)
                        MenuLock = True
                    Case 1
                        SetMenuPage(menuPages.TC_P1)
                        MenuLock = True
                    Case 2
                        ' This page applies the same three types as the second type page, but it
                        ' does not unlock or redraw the menu afterwards.
                        calibrator.set_tc_range("R", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                    Case 3
                        calibrator.set_tc_range("S", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                    Case 4
                        calibrator.set_tc_range("T", calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                End Select
            ElseIf menuPage = menuPages.TC_CJ Then
                Select Case button
                    Case 0
                        ' numeric_input later checks previousMenuPage to treat the entry as a
                        ' cold-junction temperature and to know which page to return to.
                        previousMenuPage = menuPage
                        SetMenuPage(menuPages.numeric_input)
                        MenuLock = True
                    Case 1
                        ' Turning auto cold junction on re-applies the current thermocouple type
                        ' with the stored temperature and the new flag.
                        calibrator.thermocouple_auto_cj = True
                        calibrator.set_tc_range(calibrator.thermocouple_type, calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.PRT Then
                Select Case button
                    Case 0
                        SetMenuPage(menuPages.config_tempunits)
                        MenuLock = True
                    Case 1
                        SetMenuPage(menuPages.config_ohmscomp)
                        MenuLock = True
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                        ' Button 6 leaves the menu for the PRT_Main settings screen; buttons 2 to
                        ' 5 are empty.
                        start_settings_mode(FormMenu.menuPages.PRT_Main, "")
                End Select
            ElseIf menuPage = menuPages.config_tempunits Then
                Select Case button
                    Case 0
                        ' Each unit choice only stores the unit on the calibrator and then closes
                        ' the page. Buttons 3 to 5 are empty, and button 6 closes the page without
                        ' a change.
                        calibrator.TempUnits_Type = TempUnits.DEG_C
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 1
                        calibrator.TempUnits_Type = TempUnits.DEG_F
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 2
                        calibrator.TempUnits_Type = TempUnits.Kelvin
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.Pressure Then
                Select Case button
                    ' All listed cases are empty, so presses on this page only trigger the final
                    ' status query.
                    Case 0
                    Case 1
                    Case 2

                End Select
            ElseIf menuPage = menuPages.shunt_mode Then
                Select Case button
                    Case 5
                        ' Shunt indexes up to 6 are edited on the first shunt settings page, and
                        ' higher ones on the second.
                        If Settings.Shunt_Index <= 6 Then
                            start_settings_mode(FormMenu.menuPages.Shunt_Page_1, "")
                        Else
                            start_settings_mode(FormMenu.menuPages.Shunt_Page_2, "")
                        End If
                    Case 6
                        ' Leaving shunt mode clears the setting, returns to R_100mV_DC with auto
                        ' ranging on, and redraws the menu.
                        Settings.Shunt_Mode = False
                        calibrator.set_range(R_100mV_DC)
                        calibrator.set_auto_range(True)
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.config_digits Then
                ' Visible buttons 0 to 4 set the display digits to the button number plus 4, so
                ' button 0 sends "DISPLAY:DIGITS 4" and button 4 sends "DISPLAY:DIGITS 8". Any
                ' other press just closes the page.
                If button < 5 And menuButtons(button).Visible = True Then
                    calibrator.send_command("DISPLAY:DIGITS " & (button + 4), True)
                    MenuLock = False
                    UpdateMenuDisplay()
                Else
                    MenuLock = False
                    UpdateMenuDisplay()
                End If
            ElseIf menuPage = menuPages.config_filter_P1 Then
                If button < 5 And menuButtons(button).Visible = True Then
                    ' Visible buttons 0 to 4 send filter commands F0 to F4, and button 5 moves to
                    ' the second filter page without changing MenuLock.
                    calibrator.send_command("F" & button, True)
                    MenuLock = False
                    UpdateMenuDisplay()
                ElseIf button = 5 Then
                    SetMenuPage(menuPages.config_filter_P2)
                Else
                    MenuLock = False
                    UpdateMenuDisplay()
                End If
            ElseIf menuPage = menuPages.config_filter_P2 Then
                ' On the second filter page buttons 0 to 3 send F5 to F8, so button 2 sends "F7".
                ' Button 5 pages back, and buttons 4 and 6 close the page.
                If button < 4 Then
                    calibrator.send_command("F" & (button + 5), True)
                    MenuLock = False
                    UpdateMenuDisplay()
                ElseIf button = 5 Then
                    SetMenuPage(menuPages.config_filter_P1)
                Else
                    MenuLock = False
                    UpdateMenuDisplay()
                End If
            ElseIf menuPage = menuPages.config_trigger Then
                If button = 0 Then
                    ' Only the Auto choice closes the page; choosing Manual leaves this page
                    ' showing so that button 2 can follow.
                    calibrator.set_trigger_mode(TriggerMode.Trigger_Auto)
                    MenuLock = False
                    UpdateMenuDisplay()
                ElseIf button = 1 Then
                    calibrator.set_trigger_mode(TriggerMode.Trigger_Manual)
                ElseIf button = 2 Then

                    ' Button 2 first forces manual trigger by replaying button 1. This works
                    ' because menuPage is still config_trigger, and the nested call also runs its
                    ' own status query.
                    If calibrator.trigger_Mode <> TriggerMode.Trigger_Manual Then
                        MenuButton(1)
                    End If
                    ' The current DMM_Filter setting is re-sent and get_next_reading is set only
                    ' after the trigger mode has been made manual.
                    calibrator.send_command("F" & calibrator.DMM_Filter, True)
                    calibrator.get_next_reading = True

                Else

                    MenuLock = False
                    UpdateMenuDisplay()

                End If

            ElseIf menuPage = menuPages.config_general Then
                Select Case button
                    Case 3
                        ' Buttons 3, 4 and 5 do the same on the general, AC and resistance
                        ' configuration pages: open the maths settings, open the display settings,
                        ' or call Elements_Reset_Data.
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Maths, "")
                    Case 4
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Display, "")
                    Case 5
                        Elements_Reset_Data(True)
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.config_ac Then
                Select Case button
                    Case 0
                        calibrator.set_ACDC_coupling(False)
                    Case 1
                        calibrator.set_ACDC_coupling(True)
                    Case 2
                        ' The frequency technique page is shown without changing MenuLock.
                        SetMenuPage(menuPages.config_frequencyTechnique)
                        UpdateMenuDisplay()
                    Case 3
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Maths, "")
                    Case 4
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Display, "")
                    Case 5
                        Elements_Reset_Data(True)
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.config_frequencyTechnique Then
                Select Case button
                    Case 0
                        ' Each technique choice is applied and the page closed; buttons 2 to 5 are
                        ' empty.
                        calibrator.set_frequency_mode(FrequencyMode.Counter)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 1
                        calibrator.set_frequency_mode(FrequencyMode.Period)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf ((menuPage = menuPages.config_res_2) Or (menuPage = menuPages.config_res_4)) Then
                Select Case button
                    Case 0
                        ' After switching to Low_I, the current range is re-chosen by replaying a
                        ' button: DMM_Range 47 gives MenuButton(3) and DMM_Range 36 gives
                        ' MenuButton(4). The replayed press is handled for whatever page is
                        ' current after UpdateMenuDisplay.
                        calibrator.setOhmsMode(OhmsMode.Low_I)
                        MenuLock = False
                        UpdateMenuDisplay()
                        Select Case calibrator.DMM_Range
                            Case 46 To 48
                                MenuButton(calibrator.DMM_Range - 46 + 2)
                            Case 35 To 37
                                MenuButton(calibrator.DMM_Range - 35 + 3)
                        End Select
                    Case 1
                        ' The same replay runs for High_I: DMM_Range 50 gives MenuButton(3) and
                        ' DMM_Range 39 gives MenuButton(4). Ranges outside both spans are left
                        ' unchanged.
                        calibrator.setOhmsMode(OhmsMode.High_I)
                        MenuLock = False
                        UpdateMenuDisplay()
                        Select Case calibrator.DMM_Range
                            Case 49 To 51
                                MenuButton(calibrator.DMM_Range - 49 + 2)
                            Case 38 To 40
                                MenuButton(calibrator.DMM_Range - 38 + 3)
                        End Select
                    Case 2
                        ' Only the 4-wire configuration page offers ohms compensation; on the
                        ' 2-wire page button 2 does nothing.
                        If menuPage = menuPages.config_res_4 Then
                            SetMenuPage(menuPages.config_ohmscomp)
                        End If
                    Case 3
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Maths, "")
                    Case 4
                        start_settings_mode(FormMenu.menuPages.SettingsMenu_Display, "")
                    Case 5
                        Elements_Reset_Data(True)
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select

            ElseIf menuPage = menuPages.config_terminals Then
                Select Case button
                    Case 0
                        ' Terminal choices leave the page open, and button 2 moves to the ratio
                        ' page.
                        calibrator.set_terminals(TerminalMode.Terminal_F)
                    Case 1
                        calibrator.set_terminals(TerminalMode.Terminal_R)
                    Case 2
                        SetMenuPage(menuPages.config_ratio)
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.config_ratio Then
                Select Case button
                    Case 0
                        ' Each of the seven buttons maps to one ratio mode, with button 6 turning
                        ' ratio off.
                        calibrator.set_ratio_mode(RatioMode.Ratio_F_R)
                    Case 1
                        calibrator.set_ratio_mode(RatioMode.Ratio_R_F)
                    Case 2
                        calibrator.set_ratio_mode(RatioMode.Ratio_Value)
                    Case 3
                        calibrator.set_ratio_mode(RatioMode.Ratio_F_Minus_R)
                    Case 4
                        calibrator.set_ratio_mode(RatioMode.Ratio_R_Minus_F)
                    Case 5
                        calibrator.set_ratio_mode(RatioMode.Ratio_F_R_Divide_R)
                    Case 6
                        calibrator.set_ratio_mode(RatioMode.Ratio_OFF)
                End Select
                ' Runs after any button on the ratio page, so even an unmatched press closes and
                ' redraws it.
                MenuLock = False
                UpdateMenuDisplay()
            ElseIf menuPage = menuPages.config_ohmscomp Then
                Select Case button
                    Case 0
                        ' Both compensation choices confirm the change with a translated
                        ' auto-closing message before closing the page.
                        calibrator.set_ohms_comp_mode(OhmsCompMode.Compensation_ON)
                        FormMessage.ShowAutoCloseMessage(translate("Ohms Compensation Enabled"), 2, True, 600, 80)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 1
                        calibrator.set_ohms_comp_mode(OhmsCompMode.Compensation_OFF)
                        FormMessage.ShowAutoCloseMessage(translate("Ohms Compensation Disabled"), 2, True, 600, 80)
                        MenuLock = False
                        UpdateMenuDisplay()
                    Case 6
                        MenuLock = False
                        UpdateMenuDisplay()
                End Select
            ElseIf menuPage = menuPages.calibration_menu Then
                Select Case button
                    Case 0
                        ' Buttons 0 and 2 send their commands only on ranges that
                        ' isParallelResRange rejects; on parallel ranges a message is shown
                        ' instead.
                        If Not (isParallelResRange(calibrator.DMM_Range)) Then
                            calibrator.send_command("CZ", True)
                        Else
                            FormMessage.ShowAutoCloseMessage(translate("Not available for 100MR and 1GR Range"), 2, True, 600, 80)
                        End If
                    Case 1
                        ' For DMM_Range 70 or 71, button 1 runs cal100MRrange instead of sending
                        ' "CP".
                        If calibrator.DMM_Range = 70 Or calibrator.DMM_Range = 71 Then
                            calibrator.cal100MRrange()
                        Else
                            calibrator.send_command("CP", True)
                        End If
                    Case 2
                        If Not (isParallelResRange(calibrator.DMM_Range)) Then
                            calibrator.send_command("CN", True)
                        Else
                            FormMessage.ShowAutoCloseMessage(translate("Not available for 100MR and 1GR Range"), 2, True, 600, 80)
                        End If
                    Case 3
                        ' Recording this page makes numeric entry send its value as a calibration
                        ' value rather than as a cold-junction temperature.
                        previousMenuPage = menuPage
                        SetMenuPage(menuPages.numeric_input)
                        MenuLock = True
                    Case 4
                        ' Parallel ranges show the stored DividerValue; other ranges read the
                        ' factors from the calibrator with "pa" and show them.
                        If isParallelResRange(calibrator.DMM_Range) Then
                            FormMessage.ShowAutoCloseMessage("Calibration Factor : " & Settings.DividerValue, 5, False, 600, 80)
                        Else
                            Dim calFact As String = calibrator.read_calibrator("pa")
                            FormMessage.ShowAutoCloseMessage("Calibration Factors :" & vbCr & vbCr & calFact, 5, False, 600, 80)
                        End If

                    Case 5
                        ' Resetting only applies on parallel ranges, where it saves 10000000.0 and
                        ' confirms; elsewhere the button does nothing.
                        If isParallelResRange(calibrator.DMM_Range) Then
                            calibrator.save10MRValue(10000000.0)
                            FormMessage.ShowAutoCloseMessage(translate("Calibration Reset"), 2, False, 600, 80)
                        End If
                    Case 6
                        MenuLock = False
                        ' Returns to the page stored in previousMenuPage.
                        SetMenuPage(previousMenuPage)
                End Select
            ElseIf menuPage = menuPages.numeric_input Then
                ' The typed text is read on every press on this page, including buttons that only
                ' leave the page.
                value_String = LabelInput.Text
                If previousMenuPage = menuPages.TC_CJ Then
                    Select Case button
                        Case 5
                            ' Fahrenheit and kelvin input are converted to °C before it is
                            ' stored.
                            If calibrator.TempUnits_Type = TempUnits.DEG_F Then
                                calibrator.thermocouple_cj_temp = NumConv.FtoC(CDbl(value_String))
                            ElseIf calibrator.TempUnits_Type = TempUnits.Kelvin Then
                                ' For example, an entry of 300 is stored as 26.85.
                                calibrator.thermocouple_cj_temp = CDbl(value_String) - 273.15
                            Else
                                calibrator.thermocouple_cj_temp = CDbl(value_String)
                            End If
                            ' A manually entered temperature is applied with auto cold junction
                            ' passed as False, although thermocouple_auto_cj itself is not changed
                            ' here.
                            calibrator.set_tc_range(calibrator.thermocouple_type, calibrator.thermocouple_cj_temp, False)
                            MenuLock = False
                            SetMenuPage(previousMenuPage)
                        Case 6
                            MenuLock = False
                            SetMenuPage(previousMenuPage)
                    End Select
                Else
                    Select Case button
                        Case 5
                            ' Any other origin treats the entry as a calibration value, sent as
                            ' "CV" followed by the typed text, and then returns to the calibration
                            ' menu.
                            calibrator.send_command("CV" + value_String, True)
                            MenuLock = False
                            SetMenuPage(menuPages.calibration_menu)
                        Case 6
                            MenuLock = False
                            SetMenuPage(menuPages.calibration_menu)
                    End Select
                End If

            ElseIf menuPage = menuPages.Remote Then
                Select Case button
                    Case 5
                    Case 6
                        ' With remoteMode just cleared, both status labels end up hidden.
                        calibrator.remoteMode = False
                        If calibrator.remoteMode Then
                            LabelRemoteStatus.Visible = True
                        Else
                            LabelRemoteStatus.Visible = False
                        End If
                        If calibrator.remoteMode Then
                            lblGPIBAddr.Visible = True
                        Else
                            lblGPIBAddr.Visible = False
                        End If
                End Select
            End If
            ' Runs after every handled press, including empty cases and pages with no branch here.
            calibrator.getStatus()
            Return True
        Catch ex As Exception
            ' The error is only reported when debug_mode is set; otherwise it passes without any
            ' message.
            If debug_mode Then FormMessage.ShowAutoCloseMessage("A problem occurred whilst processing menu button events [MainForm]", 3, True, 600, 80)
        End Try
    End Function

End Class

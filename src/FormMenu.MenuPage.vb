' Builds and shows one page of the form's menu. It picks which title picture to show, turns the
' current settings, probe data, shunt data and calibrator state into display strings, and lays
' them into a table of 43 pages by 7 entries. The row for the requested page is copied into the
' panel labels Label1 to Label7, and the entry whose 1-based position equals Selected_Menu_Index
' is highlighted. Max_Menu_Index is set to the number of entries before the first blank one. The
' heading text and the button set are chosen from the same page value, which is stored in menuPage
' before either step. The strings for all pages are built on every call, not only for the
' requested page, so a failure while reading any setting stops the whole update.
Imports System.Xml.Serialization
Imports System.Math


Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the menu display for newMenuPage. Selected_Menu_Index must already hold the 1-based
    ''' entry to highlight, but the shunt pages overwrite it from Settings.Shunt_Index. Only the
    ''' title pictures change before the strings are built. The stored page, heading, buttons and
    ''' labels change afterwards, so an exception while building the strings leaves those as they
    ''' were.
    ''' </summary>
    Private Sub SetMenuPage(ByVal newMenuPage As menuPages)

        ' Table of display text indexed by page number and entry position. Row n holds the seven
        ' entries shown for the page whose menuPages value is n, and column 0 goes to Label1.
        Dim page_entries(,) As String
        Dim eight_digits_text, ac_coupled_text As String
        Dim dc_coupled_text As String
        Dim high_current_text As String
        Dim low_current_text As String
        Dim backlight_text As String
        Dim gpib_text As String
        Dim key_beep_text As String
        Dim reading_beep_text As String
        Dim num_format_text As String
        Dim cal_mode_text As String
        Dim reading_list As List(Of String)
        Dim shunt_settings_list As List(Of String)
        Dim math_settings_list As List(Of String)
        Dim prt_terminal_list As List(Of String)
        Dim shunt_acdc_list As List(Of String)
        Dim prt_wiring_list As List(Of String)
        Dim prt_lin_list As List(Of String)
        Dim probe_list As List(Of String)
        Dim prt_descript As String
        Dim prt_manfac As String
        Dim prt_serial As String
        Dim ratio_front_samples_text As String
        Dim ratio_rear_samples_text As String
        Dim ratio_front_settle_text As String
        Dim ratio_rear_settle_text As String
        Dim terminal_mode_desc As String
        Dim iec751_coeff_list As List(Of String)
        Dim its90_coeff_list As List(Of String)
        Dim ratio_mode_text As String
        Dim TestModeText As String
        Dim shunt_config_list As List(Of String)

        ' The outer handler covers the string building, heading and button steps; the label loop
        ' further down has its own handler.
        Try

            ' The title picture is picked from the page's enum name, not its value. Names
            ' containing "Setting" or "Service" show the settings picture, names containing
            ' "Function" show the functions picture, names without "Shunt" show the general menu
            ' picture, and the shunt pages show none. For example SettingsMenu_Maths gets the
            ' settings picture, ConfigMenu_P1 and PRT_Main get the menu picture, and Shunt_Page_2
            ' hides all three.
            If InStr(newMenuPage.ToString, "Setting") > 0 Or InStr(newMenuPage.ToString, "Service") > 0 Then
                PictureBoxMenu.Visible = False
                PictureBoxFunctions.Visible = False
                PictureBoxSettings.Visible = True
            ElseIf InStr(newMenuPage.ToString, "Function") > 0 Then
                PictureBoxMenu.Visible = False
                PictureBoxFunctions.Visible = True
                PictureBoxSettings.Visible = False
            ElseIf InStr(newMenuPage.ToString, "Shunt") = 0 Then
                PictureBoxMenu.Visible = True
                PictureBoxFunctions.Visible = False
                PictureBoxSettings.Visible = False
            Else
                PictureBoxMenu.Visible = False
                PictureBoxFunctions.Visible = False
                PictureBoxSettings.Visible = False
            End If
            ' Processes pending window messages so the picture change is drawn before the longer
            ' string building that follows.
            Application.DoEvents()

            ' The seven optional reading statistics. On the display page, each one whose
            ' Settings.DisplayElements flag is set gets a "» " prefix, so DisplayElements must
            ' cover indexes 0 to 6.
            reading_list = New List(Of String)(New String() {"MINIMUM READING", "MAXIMUM READING", "MAX-MIN DIFFERENCE", "STANDARD DEVIATION", "RANGE SPECIFICATION", "RANGE UNCERTAINTY", "NUMBER OF SAMPLES"})
            If (newMenuPage = menuPages.SettingsMenu_Display) Then
                For n = 0 To 6
                    If (Settings.DisplayElements(n)) Then
                        reading_list(n) = "» " & reading_list(n)
                    End If
                Next
            End If

            ' One "description : serial" string for each of the 14 shunts, from columns 0 and 1 of
            ' Settings.Shunt_Data. Table rows 29 and 30 split them seven per page.
            shunt_config_list = New List(Of String)(New String() {Settings.Shunt_Data(0, 0) & " : " & Settings.Shunt_Data(0, 1), _
                                                                 Settings.Shunt_Data(1, 0) & " : " & Settings.Shunt_Data(1, 1), _
                                                                 Settings.Shunt_Data(2, 0) & " : " & Settings.Shunt_Data(2, 1), _
                                                                 Settings.Shunt_Data(3, 0) & " : " & Settings.Shunt_Data(3, 1), _
                                                                 Settings.Shunt_Data(4, 0) & " : " & Settings.Shunt_Data(4, 1), _
                                                                 Settings.Shunt_Data(5, 0) & " : " & Settings.Shunt_Data(5, 1), _
                                                                 Settings.Shunt_Data(6, 0) & " : " & Settings.Shunt_Data(6, 1), _
                                                                 Settings.Shunt_Data(7, 0) & " : " & Settings.Shunt_Data(7, 1), _
                                                                 Settings.Shunt_Data(8, 0) & " : " & Settings.Shunt_Data(8, 1), _
                                                                 Settings.Shunt_Data(9, 0) & " : " & Settings.Shunt_Data(9, 1), _
                                                                 Settings.Shunt_Data(10, 0) & " : " & Settings.Shunt_Data(10, 1), _
                                                                 Settings.Shunt_Data(11, 0) & " : " & Settings.Shunt_Data(11, 1), _
                                                                 Settings.Shunt_Data(12, 0) & " : " & Settings.Shunt_Data(12, 1), _
                                                                 Settings.Shunt_Data(13, 0) & " : " & Settings.Shunt_Data(13, 1)})
            ' Only the two shunt pages add the number, the resistance from column 4 or the not-set
            ' marker; other pages do not show these strings. For example slot 3 with description
            ' "desc", serial "A" and column 4 "0.1" reads "#3 : desc : A (0.1Ω)". An empty serial
            ' gives "#3 : desc :  (NOT SET)".
            If newMenuPage = menuPages.Shunt_Page_1 Or newMenuPage = menuPages.Shunt_Page_2 Then
                For n = 0 To 13
                    shunt_config_list(n) = "#" & (n + 1).ToString & " : " & shunt_config_list(n) & " "
                    If (Settings.Shunt_Data(n, 1) <> "") Then
                        shunt_config_list(n) = shunt_config_list(n) & "(" & Settings.Shunt_Data(n, 4) & "Ω)"
                    Else
                        shunt_config_list(n) = shunt_config_list(n) & "(NOT SET)"
                    End If
                Next
                ' Moves the highlight to the selected shunt when it lies on the page being shown.
                ' Page 1 holds shunts 0 to 6 and page 2 holds 7 to 13, and label positions are
                ' 1-based. For example Shunt_Index 9 on page 2 gives 9 - 7 + 1 = 3, which
                ' highlights Label3 for shunt #10. A negative index, or a shunt on the other page,
                ' leaves Selected_Menu_Index unchanged.
                If (Settings.Shunt_Index >= 0) Then
                    If (newMenuPage = menuPages.Shunt_Page_1 And Settings.Shunt_Index < 7) Then
                        Selected_Menu_Index = Settings.Shunt_Index + 1
                    ElseIf (newMenuPage = menuPages.Shunt_Page_2 And Settings.Shunt_Index > 6) Then
                        Selected_Menu_Index = Settings.Shunt_Index - 7 + 1
                    End If
                End If
            End If

            ' Details of the shunt at Settings.Shunt_Index. Columns 0 to 4 feed the details page
            ' in this order: description, serial number, calibration date, certificate number and
            ' DC resistance, the last shown with Ω appended.
            shunt_settings_list = New List(Of String)(New String() {Settings.Shunt_Data(Settings.Shunt_Index, 0), _
                                                                   Settings.Shunt_Data(Settings.Shunt_Index, 1), _
                                                                   Settings.Shunt_Data(Settings.Shunt_Index, 2), _
                                                                   Settings.Shunt_Data(Settings.Shunt_Index, 3), _
                                                                   Settings.Shunt_Data(Settings.Shunt_Index, 4)})
            ' Columns 5 to 10 of the same shunt feed the AC/DC difference page, in ppm, at 10Hz,
            ' 1kHz, 10kHz, 30kHz, 50kHz and 100kHz in that order.
            shunt_acdc_list = New List(Of String)(New String() {Settings.Shunt_Data(Settings.Shunt_Index, 5), _
                                                          Settings.Shunt_Data(Settings.Shunt_Index, 6), _
                                                          Settings.Shunt_Data(Settings.Shunt_Index, 7), _
                                                          Settings.Shunt_Data(Settings.Shunt_Index, 8), _
                                                          Settings.Shunt_Data(Settings.Shunt_Index, 9), _
                                                          Settings.Shunt_Data(Settings.Shunt_Index, 10)})

            ' Five maths functions plus two blank entries, so the maths page has five usable
            ' positions. The labels are translated first and the values are appended afterwards,
            ' so the appended text is never passed through translate.
            math_settings_list = New List(Of String)(New String() {File_io.translate("MULTIPLY BY m"), File_io.translate("DIVIDE BY z"), File_io.translate("SUBTRACT n"), File_io.translate("ROLLING AVERAGE"), File_io.translate("BLOCK AVERAGE"), "", ""})
            ' Column 0 of Maths_Settings holds the value and column 1 the enabled flag. Multiply,
            ' divide and subtract show "[VALUE = x]", and the two averages show "[x Samples]". For
            ' example Maths_Settings(3, 0) = "10" with Maths_Settings(3, 1) = "1" gives "» " plus
            ' the translated ROLLING AVERAGE label plus " [10 Samples]". An empty value shows the
            ' translated NOT SET, and the enabled mark is added whatever the value.
            If newMenuPage = menuPages.SettingsMenu_Maths Then
                For n = 0 To 4
                    If Settings.Maths_Settings(n, 0) <> "" Then
                        If (n > 2) Then
                            math_settings_list(n) = math_settings_list(n) & " [" & Settings.Maths_Settings(n, 0) & " Samples]"
                        Else
                            math_settings_list(n) = math_settings_list(n) & " [VALUE = " & Settings.Maths_Settings(n, 0) & "]"
                        End If
                    Else
                        math_settings_list(n) = math_settings_list(n) & " [" & File_io.translate("NOT SET") & "]"
                    End If
                    If Settings.Maths_Settings(n, 1) = "1" Then math_settings_list(n) = "» " & math_settings_list(n)
                Next
            End If
            ' The four ratio sample counts, each as a translated label plus the count in brackets.
            ' The ratio page lists them as front samples, front settling, rear samples, rear
            ' settling, then the ratio value formatted with N4.
            ratio_front_samples_text = File_io.translate("FRONT SAMPLES") & " [" & Settings.Ratio_Front_Samples.ToString & "]"
            ratio_rear_samples_text = File_io.translate("REAR SAMPLES") & " [" & Settings.Ratio_Rear_Samples.ToString & "]"
            ratio_front_settle_text = File_io.translate("FRONT SETTLING SAMPLES") & " [" & Settings.Ratio_Settle_Front.ToString & "]"
            ratio_rear_settle_text = File_io.translate("REAR SETTLING SAMPLES") & " [" & Settings.Ratio_Settle_Rear.ToString & "]"

            ' One line per probe, seven in all, from Temperature.Probe_Config_Data, where the
            ' first index is the field: 1 is the description, 4 the terminal, 3 the wiring and 5
            ' the linearisation. Unmatched values fall to the last choice in each test, so an
            ' empty terminal shows SCANNER, an empty wiring shows 4-WIRE, and anything but "IEC"
            ' shows ITS-90. For example probe 0 with description "P", terminal "R", wiring "3" and
            ' "IEC" gives "#1 : P [REAR] [3-WIRE] [IEC751]".
            probe_list = New List(Of String)(New String() {"", "", "", "", "", "", ""})
            For probe_index = 0 To 6
                probe_list(probe_index) = probe_list(probe_index) & "#" & (probe_index + 1).ToString & " : " & Temperature.Probe_Config_Data(1, probe_index)
                If Temperature.Probe_Config_Data(4, probe_index) = "F" Then
                    probe_list(probe_index) = probe_list(probe_index) & " [FRONT]"
                ElseIf Temperature.Probe_Config_Data(4, probe_index) = "R" Then
                    probe_list(probe_index) = probe_list(probe_index) & " [REAR]"
                Else
                    probe_list(probe_index) = probe_list(probe_index) & " [SCANNER]"
                End If
                If Temperature.Probe_Config_Data(3, probe_index) = "2" Then
                    probe_list(probe_index) = probe_list(probe_index) & " [2-WIRE]"
                ElseIf Temperature.Probe_Config_Data(3, probe_index) = "3" Then
                    probe_list(probe_index) = probe_list(probe_index) & " [3-WIRE]"
                Else
                    probe_list(probe_index) = probe_list(probe_index) & " [4-WIRE]"
                End If
                If Temperature.Probe_Config_Data(5, probe_index) = "IEC" Then
                    probe_list(probe_index) = probe_list(probe_index) & " [IEC751]"
                Else
                    probe_list(probe_index) = probe_list(probe_index) & " [ITS-90]"
                End If
            Next

            ' The probe being edited is Temperature.active_prt_probe. Fields 1, 0 and 2 of its
            ' configuration give the description, manufacturer and serial number shown on the
            ' information page.
            prt_descript = "PROBE DESCRIPTION [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
            prt_manfac = "PROBE MANUFACTURER [" & Temperature.Probe_Config_Data(0, Temperature.active_prt_probe) & "]"
            prt_serial = "PROBE SERIAL NUMBER [" & Temperature.Probe_Config_Data(2, Temperature.active_prt_probe) & "]"

            ' The trailing space after SCANNER keeps it apart from the bracketed channel appended
            ' below.
            prt_terminal_list = New List(Of String)(New String() {"", "", ""})
            prt_terminal_list(0) = "FRONT TERMINALS"
            prt_terminal_list(1) = "REAR TERMINALS"
            prt_terminal_list(2) = "SCANNER "
            ' A channel "1" to "10" marks the third entry and shows the channel, so "5" gives "»
            ' SCANNER [5]". Any other value not listed marks the front terminals.
            Select Case Temperature.Probe_Config_Data(4, Temperature.active_prt_probe)
                Case "F"
                    prt_terminal_list(0) = "» " & prt_terminal_list(0)
                Case "R"
                    prt_terminal_list(1) = "» " & prt_terminal_list(1)
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"
                    prt_terminal_list(2) = "» " & prt_terminal_list(2) & "[" & Temperature.Probe_Config_Data(4, Temperature.active_prt_probe) & "]"
                Case Else
                    prt_terminal_list(0) = "» " & prt_terminal_list(0)
            End Select


            prt_wiring_list = New List(Of String)(New String() {"", "", ""})
            prt_wiring_list(0) = "2-WIRE"
            prt_wiring_list(1) = "3-WIRE"
            prt_wiring_list(2) = "4-WIRE"
            ' Any value but "2" and "3" marks 4-WIRE, as the probe list reads it.
            Select Case Temperature.Probe_Config_Data(3, Temperature.active_prt_probe)
                Case "2" : prt_wiring_list(0) = "» " & prt_wiring_list(0)
                Case "3" : prt_wiring_list(1) = "» " & prt_wiring_list(1)
                Case "4" : prt_wiring_list(2) = "» " & prt_wiring_list(2)
                Case Else : prt_wiring_list(2) = "» " & prt_wiring_list(2)
            End Select

            ' Marks the chosen linearisation. The probe list shows ITS-90 for any value but "IEC",
            ' whereas here a value other than "IEC" or "ITS" marks neither entry. The third entry
            ' stays blank, so the page has two positions.
            prt_lin_list = New List(Of String)(New String() {"", "", ""})
            prt_lin_list(0) = "IEC751"
            If Temperature.Probe_Config_Data(5, Temperature.active_prt_probe) = "IEC" Then prt_lin_list(0) = "» " & prt_lin_list(0)
            prt_lin_list(1) = "ITS-90"
            If Temperature.Probe_Config_Data(5, Temperature.active_prt_probe) = "ITS" Then prt_lin_list(1) = "» " & prt_lin_list(1)

            ' IEC751 page: R̥ and coefficients a, b and c come from rows 6 to 9 of
            ' Temperature.Probe_Lin_Data for the active probe, and the table adds a RESET entry
            ' after them.
            iec751_coeff_list = New List(Of String)(New String() {"", "", "", ""})
            iec751_coeff_list(0) = "R̥ [" & Temperature.Probe_Lin_Data(6, Temperature.active_prt_probe) & "]"
            iec751_coeff_list(1) = "COEFFICENT a [" & Temperature.Probe_Lin_Data(7, Temperature.active_prt_probe) & "]"
            iec751_coeff_list(2) = "COEFFICENT b [" & Temperature.Probe_Lin_Data(8, Temperature.active_prt_probe) & "]"
            iec751_coeff_list(3) = "COEFFICENT c [" & Temperature.Probe_Lin_Data(9, Temperature.active_prt_probe) & "]"

            ' ITS-90 page: rows 0 to 5 of Probe_Lin_Data give R̥ and the coefficients below and
            ' above 0°C. They fill six positions, with RESET as the seventh.
            its90_coeff_list = New List(Of String)(New String() {"", "", "", "", "", ""})
            its90_coeff_list(0) = "R̥ [" & Temperature.Probe_Lin_Data(0, Temperature.active_prt_probe) & "]"
            its90_coeff_list(1) = "COEFFICENT a<0°C [" & Temperature.Probe_Lin_Data(1, Temperature.active_prt_probe) & "]"
            its90_coeff_list(2) = "COEFFICENT b<0°C [" & Temperature.Probe_Lin_Data(2, Temperature.active_prt_probe) & "]"
            its90_coeff_list(3) = "COEFFICENT a>0°C [" & Temperature.Probe_Lin_Data(3, Temperature.active_prt_probe) & "]"
            its90_coeff_list(4) = "COEFFICENT b>0°C [" & Temperature.Probe_Lin_Data(4, Temperature.active_prt_probe) & "]"
            its90_coeff_list(5) = "COEFFICENT c>0°C [" & Temperature.Probe_Lin_Data(5, Temperature.active_prt_probe) & "]"

            If calibrator.Terminal_Mode = TerminalMode.Terminal_F Then
                terminal_mode_desc = " [" & File_io.translate("FRONT") & "]"
            Else
                terminal_mode_desc = " [" & File_io.translate("REAR") & "]"
            End If

            ratio_mode_text = ""
            Select Case calibrator.Ratio_Mode
                Case RatioMode.Ratio_OFF
                    ratio_mode_text = File_io.translate("OFF")
                Case RatioMode.Ratio_Value
                    ratio_mode_text = File_io.translate("VALUE")
                Case RatioMode.Ratio_F_R
                    ratio_mode_text = File_io.translate("FRONT:REAR")
                Case RatioMode.Ratio_R_F
                    ratio_mode_text = File_io.translate("REAR:FRONT")
            End Select
            ratio_mode_text = " [" & ratio_mode_text & "]"

            ' Calibration mode state, shown as the first entry of the calibration page in the
            ' table.
            cal_mode_text = File_io.translate("CALIBRATION MODE") & " ["
            If calibrator.Calibration_Mode Then
                cal_mode_text = cal_mode_text & File_io.translate("ON") & "]"
            Else
                cal_mode_text = cal_mode_text & "OFF]"
            End If
            ' The service page's test mode entry reflects Settings.debug_mode, the same flag that
            ' decides whether the errors caught below are reported.
            If Settings.debug_mode Then
                TestModeText = File_io.translate("TEST MODE [ON]")
            Else
                TestModeText = File_io.translate("TEST MODE [OFF]")
            End If

            backlight_text = File_io.translate("BACKLIGHT TIMEOUT") & " ["
            Select Case Settings.Backlight_Timeout
                Case 0
                    backlight_text = backlight_text & "OFF]"
                Case 1
                    backlight_text = backlight_text & Settings.Backlight_Timeout & " " & File_io.translate("HOUR") & "]"
                Case Else
                    backlight_text = backlight_text & Settings.Backlight_Timeout & " " & File_io.translate("HOURS") & "]"
            End Select

            ' The GPIB address text comes from File_io.read_file with the key "setting_gpib" on
            ' every call, not from a Settings field.
            gpib_text = File_io.translate("SET GPIB ADDRESS") & " [" & File_io.read_file("setting_gpib") & "]"

            ' Beep states for the sound page, each shown as a label plus the translated ON or OFF
            ' in brackets.
            key_beep_text = File_io.translate("KEY BEEP") & " ["
            If Settings.key_beep Then
                key_beep_text = key_beep_text & File_io.translate("ON") & "]"
            Else
                key_beep_text = key_beep_text & File_io.translate("OFF") & "]"
            End If

            reading_beep_text = File_io.translate("READING BEEP") & " ["
            If Settings.reading_beep Then
                reading_beep_text = reading_beep_text & File_io.translate("ON") & "]"
            Else
                reading_beep_text = reading_beep_text & File_io.translate("OFF") & "]"
            End If

            ' Shows the chosen separator style beside the format entry on the regional page.
            ' Values 0, 1 and 2 match the three styles on the separator page, in the same order.
            num_format_text = File_io.translate("SET DISPLAY FORMAT") & " ["
            Select Case Settings.display_format
                Case 0
                    num_format_text = num_format_text & "0.000,000,00]"
                Case 1
                    num_format_text = num_format_text & "0.000 000 00]"
                Case 2
                    num_format_text = num_format_text & "0,000 000 00]"
            End Select

            ac_coupled_text = ""
            dc_coupled_text = ""
            ' These pages mark the current choice with ">> " rather than "» ". False marks AC and
            ' True marks DC, and dc_coupled_text carries the DC entry here.
            Select Case calibrator.acdc_coupling
                Case False
                    ac_coupled_text = ">> " & File_io.translate("AC COUPLED")
                    dc_coupled_text = File_io.translate("DC COUPLED")
                Case True
                    ac_coupled_text = File_io.translate("AC COUPLED")
                    dc_coupled_text = ">> " & File_io.translate("DC COUPLED")
            End Select

            ' Marks the ohms test current in use: CalibratorLimits.isHighCurrentOhms decides from
            ' the present DMM range whether HIGH or LOW gets the ">> " mark.
            high_current_text = ""
            low_current_text = ""
            Select Case CalibratorLimits.isHighCurrentOhms(calibrator.DMM_Range)
                Case False
                    high_current_text = File_io.translate("HIGH")
                    low_current_text = ">> " & File_io.translate("LOW")
                Case True
                    high_current_text = ">> " & File_io.translate("HIGH")
                    low_current_text = File_io.translate("LOW")
            End Select

            ' The eight-digit resolution entry is kept, except for model numbers containing "71"
            ' or "09". For those the fifth position of the resolution page is built from an empty
            ' string.
            eight_digits_text = "8 DIGITS"
            If Settings.ModelNumber.Contains("71") Or Settings.ModelNumber.Contains("09") Then eight_digits_text = ""

            ' All 43 page rows of seven entries each. The explicit bounds (42, 6) force the
            ' initializer to supply exactly that many, so adding a page means adding a row here at
            ' the position of its menuPages value. Blank strings pad pages with fewer than seven
            ' entries, and the first blank ends the usable range counted below. The filter periods
            ' span two rows: 125ms to 8s, then 16s and 32s.
            page_entries = New String(42, 6) {{File_io.translate("RTD / PRT"), File_io.translate("THERMOCOUPLE"), File_io.translate("AC/DC SHUNT"), _
                                               File_io.translate("ELECTROMETER MODE : pA MEASUREMENT"), _
                                               File_io.translate("ELECTROMETER MODE : HIGH RESISTANCE"), "", ""}, _
                 {File_io.translate("DATE AND TIME"), File_io.translate("FIRMWARE UPDATE [VIA USB DEVICE PORT]"), File_io.translate("REGIONAL SETTINGS"), File_io.translate("REMOTE INTERFACE SETTINGS"), _
                  File_io.translate("BACKLIGHT TIMEOUT"), File_io.translate("SOUND"), File_io.translate("SYSTEM PASSWORD")}, _
                 {File_io.translate("DATE AND TIME"), File_io.translate("ACTIVATE SCREENSAVER"), "", "", "", "", ""}, _
                 {File_io.translate("SET LANGUAGE") & " [" & UCase(Settings.selected_language) & "]", num_format_text, "", "", "", "", ""}, _
                 {Settings.language_list(0), Settings.language_list(1), Settings.language_list(2), Settings.language_list(3), Settings.language_list(4), Settings.language_list(5), Settings.language_list(6)}, _
                 {"0.000,000,00", "0.000 000 00", "0,000 000 00", "", "", "", ""}, _
                 {gpib_text, "", "", "", "", "", ""}, _
                 {"SET IP ADDRESS", "ENABLE DHCP", "STATUS", "", "", "", ""}, _
                 {key_beep_text, reading_beep_text, "", "", "", "", ""}, _
                 {File_io.translate("OFF"), File_io.translate("1 HOUR"), File_io.translate("2 HOURS"), File_io.translate("4 HOURS"), File_io.translate("8 HOURS"), "", ""}, _
                 {File_io.translate("SET SYSTEM TIME"), File_io.translate("SET SYSTEM DATE"), "", "", "", "", ""}, _
                {File_io.translate("CALIBRATION MENU"), File_io.translate("COUPLING"), File_io.translate("DEFAULTS"), File_io.translate("DISPLAY ELEMENT CONFIGURATION"), File_io.translate("ERROR LOG"), File_io.translate("FILTER"), File_io.translate("FREQUENCY GATE")}, _
                {math_settings_list(0), math_settings_list(1), math_settings_list(2), math_settings_list(3), math_settings_list(4), math_settings_list(5), math_settings_list(6)}, _
                {File_io.translate("FRONT"), File_io.translate("REAR"), "", "", "", "", ""}, _
                 {reading_list(0), reading_list(1), reading_list(2), reading_list(3), reading_list(4), reading_list(5), reading_list(6)}, _
                {File_io.translate("AUTO TRIGGER MODE"), File_io.translate("MANUAL TRIGGER MODE"), "", "", "", "", ""}, _
                {File_io.translate("SIGNAL LOW"), File_io.translate("FLOATING"), "", "", "", "", ""}, _
                {File_io.translate("OHMS COMPENSATION ON"), File_io.translate("OHMS COMPENSATION OFF"), "", "", "", "", ""}, _
                {"°C", "°F", "K", "", "", "", ""}, {ratio_front_samples_text, ratio_front_settle_text, ratio_rear_samples_text, ratio_rear_settle_text, File_io.translate("RATIO TO VALUE") & " [" & Format(Settings.Ratio_Value_Rear, "N4") & "]", "", ""}, _
                 {File_io.translate("INITIALISE SYSTEM [FACTORY NETWORK]"), File_io.translate("LOCK MULTIMETER"), File_io.translate("UNLOCK MULTIMETER"), File_io.translate("DISPLAY DIAGNOSTIC DATA"), "ENABLE/DISABLE RUSSIAN MODE", TestModeText, File_io.translate("RESTART SYSTEM")}, _
                  {probe_list(0), probe_list(1), probe_list(2), probe_list(3), probe_list(4), probe_list(5), probe_list(6)}, _
                  {File_io.translate("PROBE INFORMATION"), File_io.translate("PROBE MEASUREMENT TYPE [2/3/4 WIRE]"), File_io.translate("PROBE TERMINALS [FRONT/REAR]"), File_io.translate("PROBE LINEARISATION SETUP [IEC751/ITS-90]"), "", "", ""}, _
                  {prt_descript, prt_manfac, prt_serial, "", "", "", ""}, _
                  {prt_wiring_list(0), prt_wiring_list(1), prt_wiring_list(2), "", "", "", ""}, _
                  {prt_terminal_list(0), prt_terminal_list(1), prt_terminal_list(2), "", "", "", ""}, _
                  {prt_lin_list(0), prt_lin_list(1), "", "", "", "", ""}, _
                  {iec751_coeff_list(0), iec751_coeff_list(1), iec751_coeff_list(2), iec751_coeff_list(3), File_io.translate("RESET"), "", ""}, _
                  {its90_coeff_list(0), its90_coeff_list(1), its90_coeff_list(2), its90_coeff_list(3), its90_coeff_list(4), its90_coeff_list(5), File_io.translate("RESET")}, _
                  {shunt_config_list(0), shunt_config_list(1), shunt_config_list(2), shunt_config_list(3), shunt_config_list(4), shunt_config_list(5), shunt_config_list(6)}, _
                  {shunt_config_list(7), shunt_config_list(8), shunt_config_list(9), shunt_config_list(10), shunt_config_list(11), shunt_config_list(12), shunt_config_list(13)}, _
                  {cal_mode_text, File_io.translate("BACKUP CALIBRATION DATA"), File_io.translate("RESTORE CALIBRATION DATA"), "", "", "", ""}, _
                  {File_io.translate("FUNCTION"), File_io.translate("GUARD"), File_io.translate("HELP"), File_io.translate("INPUT"), File_io.translate("INSTRUMENT INFORMATION"), File_io.translate("INTERNAL TEMP"), File_io.translate("LIMITS")}, _
                  {File_io.translate("MATHS"), File_io.translate("OHMS COMPENSATION"), File_io.translate("OHMS TEST CURRENT"), File_io.translate("PRESET"), File_io.translate("RATIO CONFIGURATION"), File_io.translate("RESET"), File_io.translate("RESOLUTION")}, _
                  {File_io.translate("SELF TEST"), File_io.translate("TEMPERATURE UNITS"), File_io.translate("TRIGGER MODE"), "", "", "", ""}, _
                 {File_io.translate("4 DIGITS"), File_io.translate("5 DIGITS"), File_io.translate("6 DIGITS"), File_io.translate("7 DIGITS"), File_io.translate(eight_digits_text), "", ""}, _
                 {"125ms", "250ms", "500ms", "1s", "2s", "4s", "8s"}, {"16s", "32s", "", "", "", "", ""}, _
                 {ac_coupled_text, dc_coupled_text, "", "", "", "", ""}, _
                 {File_io.translate("FAST"), File_io.translate("SLOW"), "", "", "", "", ""}, _
                 {high_current_text, low_current_text, "", "", "", "", ""}, _
                 {File_io.translate("DESCRIPTION") & " : " & shunt_settings_list(0), File_io.translate("SERIAL NUMBER") & " : " & shunt_settings_list(1), File_io.translate("CALIBRATION DATE") & " : " & shunt_settings_list(2), File_io.translate("CERTIFICATE NUMBER") & " : " & shunt_settings_list(3), File_io.translate("DC RESISTANCE") & " : " & shunt_settings_list(4) & "Ω", File_io.translate("AC/DC DIFFERENCE CONFIGURATION"), ""}, _
                 {"10Hz : " & shunt_acdc_list(0) & " ppm", "1kHz : " & shunt_acdc_list(1) & " ppm", "10kHz : " & shunt_acdc_list(2) & " ppm", _
                  "30kHz : " & shunt_acdc_list(3) & " ppm", "50kHz : " & shunt_acdc_list(4) & " ppm", "100kHz : " & shunt_acdc_list(5) & " ppm", ""}}

            ' Loop counter for the label positions 1 to 7.
            Dim a As Integer = 0
            ' Stored before the heading and button steps, which read the form field menuPage
            ' rather than the argument.
            menuPage = newMenuPage

            ' Pages not listed here, such as CalibrationMenu, keep whatever heading the previous
            ' page left. Some headings go through translate and others are fixed text.
            Select Case menuPage
                Case menuPages.FunctionMenu
                    labelHeading.Text = "FUNCTION MENU"
                Case menuPages.ConfigMenu_P1
                    labelHeading.Text = "CONFIGURATION MENU"
                Case menuPages.ConfigMenu_P2
                    labelHeading.Text = File_io.translate("CONFIGURATION MENU") & " : " & File_io.translate("PAGE") & " 2"
                Case menuPages.ConfigMenu_Language, menuPages.ConfigMenu_Language_Type
                    labelHeading.Text = "LANGUAGE MENU"
                Case menuPages.ConfigMenu_Language_Separator
                    labelHeading.Text = "DECIMAL SEPARATOR"
                Case menuPages.ConfigMenu_Interface
                    labelHeading.Text = "INTERFACE MENU"
                Case menuPages.ConfigMenu_Interface_Ethernet
                    labelHeading.Text = "ETHERNET MENU"
                Case menuPages.ConfigMenu_Sound
                    labelHeading.Text = "SOUND MENU"
                Case menuPages.ConfigMenu_Backlight
                    labelHeading.Text = "BACKLIGHT MENU"
                Case menuPages.ConfigMenu_TimeDate
                    labelHeading.Text = "TIME / DATE MENU"
                Case menuPages.SettingsMenu
                    labelHeading.Text = File_io.translate("MAIN MENU") & " : " & File_io.translate("PAGE") & " 1"
                Case menuPages.SettingsMenu_Maths
                    labelHeading.Text = "MATHS SETUP MENU"
                Case menuPages.SettingsMenu_Terminals
                    labelHeading.Text = "TERMINAL SETUP MENU"
                Case menuPages.SettingsMenu_Display
                    labelHeading.Text = "DISPLAY SETUP MENU"
                Case menuPages.SettingsMenu_Trigger
                    labelHeading.Text = "TRIGGER SETUP MENU"
                Case menuPages.SettingsMenu_Guard
                    labelHeading.Text = "GUARD SETUP MENU"
                Case menuPages.SettingsMenu_Ohms_Comp
                    labelHeading.Text = "OHMS COMPENSATION SETUP MENU"
                Case menuPages.SettingsMenu_Ratio
                    labelHeading.Text = "RATIO CONFIGURATION MENU"
                Case menuPages.SettingsMenu_Resolution
                    labelHeading.Text = "RESOLUTION MENU"
                Case menuPages.SettingsMenu_Filter1
                    labelHeading.Text = File_io.translate("FILTER MENU") & " " & File_io.translate("PAGE") & " 1"
                Case menuPages.SettingsMenu_Filter2
                    labelHeading.Text = File_io.translate("FILTER MENU") & " " & File_io.translate("PAGE") & " 2"
                Case menuPages.SettingsMenu_Coupling
                    labelHeading.Text = "AC/DC COUPLING MENU"
                Case menuPages.SettingsMenu_FrequencyGate
                    labelHeading.Text = "FREQUENCY GATE MENU"
                Case menuPages.SettingsMenu_OhmsCurrent
                    labelHeading.Text = "OHMS TEST CURRENT"
                Case menuPages.SettingsMenu2
                    labelHeading.Text = File_io.translate("MAIN MENU") & " : " & File_io.translate("PAGE") & " 2"
                Case menuPages.SettingsMenu3
                    labelHeading.Text = File_io.translate("MAIN MENU") & " : " & File_io.translate("PAGE") & " 3"
                Case menuPages.SettingsMenu4
                    labelHeading.Text = File_io.translate("MAIN MENU") & " : " & File_io.translate("PAGE") & " 4"
                Case menuPages.ServiceMenu
                    labelHeading.Text = "SERVICE MENU"

                Case menuPages.PRT_Main
                    labelHeading.Text = File_io.translate("PRT PROBE") & " : " & File_io.translate("MAIN MENU")

                Case menuPages.PRT_Config
                    ' The PRT configuration headings end with the active probe's description,
                    ' taken from field 1 of Probe_Config_Data.
                    labelHeading.Text = File_io.translate("PRT PROBE") & " : " & File_io.translate("CONFIGURATION MENU") & " [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Info
                    labelHeading.Text = "PRT PROBE : INFORMATION SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Meas_Mode
                    labelHeading.Text = "PRT PROBE : MEASUREMENT MODE SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Input_Term
                    labelHeading.Text = "PRT PROBE : INPUT TERMINAL SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Lin
                    labelHeading.Text = "PRT PROBE : LINEARISATION SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Lin_IEC751
                    labelHeading.Text = "PRT PROBE : IEC751 SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.PRT_Config_Lin_ITS90
                    labelHeading.Text = "PRT PROBE : ITS-90 SETUP [" & Temperature.Probe_Config_Data(1, Temperature.active_prt_probe) & "]"
                Case menuPages.Shunt_Page_1
                    labelHeading.Text = "SHUNT MENU : PAGE 1"
                Case menuPages.Shunt_Page_2
                    labelHeading.Text = "SHUNT MENU : PAGE 2"
                Case menuPages.Shunt_Details_Config
                    ' Shunt headings number the shunt from 1, so Shunt_Index 0 shows "SHUNT #1".
                    labelHeading.Text = "SHUNT #" & (Settings.Shunt_Index + 1).ToString & " CONFIGURATION"
                Case menuPages.Shunt_ACDC_Config
                    labelHeading.Text = "SHUNT #" & (Settings.Shunt_Index + 1).ToString & " AC/DC DIFFERENCE CONFIGURATION"

            End Select

            ' Chooses the button set. The top-level main, configuration, calibration and service
            ' pages share MainMenu, and the two shunt list pages use ShuntMenu. The maths page
            ' uses MathMenu, and the PRT main page and the PRT configuration pages each have their
            ' own set. FunctionMenu and any other page use SelectMenu.
            If menuPage = menuPages.FunctionMenu Then
                SetMenuPageButton(menuPagesButton.SelectMenu)
            ElseIf menuPage = menuPages.ConfigMenu_P1 Or menuPage = menuPages.ConfigMenu_P2 Or menuPage = menuPages.SettingsMenu Or menuPage = menuPages.CalibrationMenu Or menuPage = menuPages.ServiceMenu Or menuPage = menuPages.SettingsMenu2 Or menuPage = menuPages.SettingsMenu3 Or menuPage = menuPages.SettingsMenu4 Then
                SetMenuPageButton(menuPagesButton.MainMenu)
            ElseIf menuPage = menuPages.Shunt_Page_1 Or menuPage = menuPages.Shunt_Page_2 Then
                SetMenuPageButton(menuPagesButton.ShuntMenu)
            ElseIf menuPage = menuPages.SettingsMenu_Maths Then
                SetMenuPageButton(menuPagesButton.MathMenu)
            ElseIf menuPage = menuPages.PRT_Main Then
                SetMenuPageButton(menuPagesButton.PRT_Main_Menu)
            ElseIf menuPage = menuPages.PRT_Config Or menuPage = menuPages.PRT_Config_Info Or menuPage = menuPages.PRT_Config_Meas_Mode Or menuPage = menuPages.PRT_Config_Input_Term Or menuPage = menuPages.PRT_Config_Lin Or menuPage = menuPages.PRT_Config_Lin_IEC751 Or menuPage = menuPages.PRT_Config_Lin_ITS90 Then
                SetMenuPageButton(menuPagesButton.PRT_Select_Menu)
            Else
                SetMenuPageButton(menuPagesButton.SelectMenu)
            End If
            ' -1 means no blank entry has been met yet in the loop below.
            Max_Menu_Index = -1

            Try

                ' For each position 1 to 7, the panel's controls are searched for the one named
                ' Label1 to Label7, which receives column a - 1 of the row for menuPage. A
                ' position with no matching control is skipped and does not count toward
                ' Max_Menu_Index.
                For a = 1 To 7
                    Dim c As Control
                    For Each c In panelFunctions.Controls
                        If c.Name = "Label" & a.ToString Then
                            If (menuPage = menuPages.ServiceMenu) Then
                                c.Text = page_entries(menuPage, a - 1)
                            ElseIf (menuPage = menuPages.SettingsMenu) Then
                                c.Text = page_entries(menuPage, a - 1)
                            Else
                                c.Text = page_entries(menuPage, a - 1)
                            End If
                            ' The selected position is drawn white on Settings.TransBlueColour,
                            ' and other filled positions are drawn TransBlueColour on
                            ' LightBlueColour. A blank position that is not selected keeps the
                            ' colours it already had.
                            If a = Selected_Menu_Index Then
                                c.BackColor = Settings.TransBlueColour
                                c.ForeColor = Color.White
                            ElseIf c.Text <> "" Then
                                c.BackColor = Settings.LightBlueColour
                                c.ForeColor = Settings.TransBlueColour
                            End If
                            ' Max_Menu_Index becomes the number of filled entries before the first
                            ' blank one. For example the FRONT/REAR terminal page fills two
                            ' labels, so Label3 is blank and the value is 3 - 1 = 2.
                            If c.Text = "" And Max_Menu_Index = -1 Then Max_Menu_Index = a - 1
                        End If
                    Next
                Next
                ' No blank label means all seven positions are in use, so the count is 7.
                If (Max_Menu_Index = -1) Then Max_Menu_Index = 7
            Catch
                ' Errors while filling labels are reported only in debug mode. The method then
                ' returns with the labels partly updated and Max_Menu_Index possibly still -1.
                If Settings.debug_mode Then FormMessage.ShowAutoCloseMessage("Error during function menu creation [ERROR = " & ErrorToString() & "]", 1, True, 600, 80)
            End Try

        Catch ex As Exception
            ' Any error while building the strings, heading or buttons ends the method here. The
            ' message appears only when Settings.debug_mode is set; otherwise the failure passes
            ' without notice.
            If Settings.debug_mode Then FormMessage.ShowAutoCloseMessage("Error during function menu creation [ERROR = " & ErrorToString() & "]", 1, True, 600, 80)
        End Try


    End Sub

End Class

' Builds the row of on-screen soft keys for the main form. A table of labels covering every menu
' page is filled, trimmed to the connected model and the current ohms and calibration modes. The
' row for the chosen page is copied onto menuButtons, and keys are then hidden or highlighted from
' the instrument's current range, digits, filter, terminal, trigger and frequency settings. A
' bar-colour change goes through InitialiseMenu, which throws away and recreates every button, so
' SetMenuPage recolours first and only then writes text and visibility onto the new buttons.
' ButtonHelp opens a separate window showing a connection diagram chosen from the source range.
Option Strict Off
Option Explicit On
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any code that changes menu state calls this; it is the single place where key labels,
    ''' visibility and highlighting are decided.
    ''' </summary>
    Private Sub SetMenuPage(ByVal newMenuPage As menuPages)

        Dim menuText(,) As String
        ' prefix and suffix wrap the label of the key for the active setting, e.g. "1s" becomes "-
        ' 1s -".
        Dim prefix As String = "- "
        Dim suffix As String = " -"
        Dim arrowNext As String = "▶▶"
        Dim arrowBack As String = "◀◀"

        ' These range labels are variables rather than literals because the model and ohms-mode
        ' checks below may blank or rename them before they go into the table.
        Dim ohms100 As String = "100Ω"
        Dim ohms1k As String = "1kΩ"
        Dim ohms10k As String = "10kΩ"
        Dim ohms1 As String = "1Ω"
        Dim ohmsHigh As String = "HI Ω " & arrowNext
        Dim picoAmps As String = arrowBack & " pA"
        Dim ohms100M As String = "100MΩ"
        Dim ohms1G As String = "1GΩ"

        ' A blanked label later hides its key. So on models whose number contains "09" or "71",
        ' the 1Ω, HI Ω and pA keys disappear. Models containing "71" also lose 100MΩ and 1GΩ.
        If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
            ohms1 = ""
            ohmsHigh = ""
            picoAmps = ""
        End If
        If ModelNumber.Contains("71") Then
            ohms100M = ""
            ohms1G = ""
        End If

        ' In low-current ohms mode the three middle resistance keys carry a " LO" tag, e.g. "1kΩ"
        ' becomes "1kΩ LO". The same variables feed both resistance pages that show them.
        If calibrator.Ohms_Mode = calibrator.OhmsMode.Low_I Then
            ohms100 = "100Ω LO"
            ohms1k = "1kΩ LO"
            ohms10k = "10kΩ LO"

        End If

        ' Key 0 of each range page shows this text, so while calibration mode is on it reads CAL
        ' MODE in place of AUTO.
        Dim autoKeyText As String
        If calibrator.Calibration_Mode = True Then
            autoKeyText = File_io.translate("CAL MODE")
        Else
            autoKeyText = File_io.translate("AUTO")
        End If


        ' While a PRT is active, a request for either resistance first page is redirected to the
        ' PRT page. The later checks therefore test the redirected value.
        If prt_active = True AndAlso (newMenuPage = menuPages.RES2_P1 Or newMenuPage = menuPages.RES4_P1) Then
            newMenuPage = menuPages.PRT
        End If


        ' The table is 39 rows by 7 columns. A row is read using the numeric value of a menuPages
        ' member, so each page's enum value must equal its row number here, and menuButtons may
        ' hold at most seven keys.
        ReDim menuText(38, 6)

        ' The first two rows carry identical voltage labels.
        menuText(0, 0) = autoKeyText
        menuText(0, 1) = File_io.translate("100mV")
        menuText(0, 2) = File_io.translate("1V")
        menuText(0, 3) = File_io.translate("10V")
        menuText(0, 4) = File_io.translate("100V")
        menuText(0, 5) = File_io.translate("1kV")
        menuText(0, 6) = ""

        menuText(1, 0) = autoKeyText
        menuText(1, 1) = File_io.translate("100mV")
        menuText(1, 2) = File_io.translate("1V")
        menuText(1, 3) = File_io.translate("10V")
        menuText(1, 4) = File_io.translate("100V")
        menuText(1, 5) = File_io.translate("1kV")
        menuText(1, 6) = ""

        menuText(2, 0) = autoKeyText
        menuText(2, 1) = File_io.translate("10Ω")
        menuText(2, 2) = File_io.translate(ohms100)
        menuText(2, 3) = File_io.translate(ohms1k)
        menuText(2, 4) = File_io.translate(ohms10k)
        menuText(2, 5) = File_io.translate("100kΩ")
        ' Resistance ranges span two pages joined by the forward and back arrow keys, with 100kΩ
        ' repeated on the second low-ohms page.
        menuText(2, 6) = arrowNext

        menuText(3, 0) = autoKeyText
        menuText(3, 1) = arrowBack
        menuText(3, 2) = File_io.translate("1MΩ")
        menuText(3, 3) = File_io.translate("10MΩ")
        menuText(3, 4) = File_io.translate(ohms100M)
        menuText(3, 5) = File_io.translate(ohms1G)
        ' ohmsHigh already carries the forward arrow, so this key both names the range and leads
        ' on. When the model blanks it, the key is hidden and that onward step goes with it.
        menuText(3, 6) = File_io.translate(ohmsHigh)

        menuText(4, 0) = autoKeyText
        menuText(4, 1) = File_io.translate(ohms1)
        menuText(4, 2) = File_io.translate("10Ω")
        menuText(4, 3) = File_io.translate(ohms100)
        menuText(4, 4) = File_io.translate(ohms1k)
        menuText(4, 5) = File_io.translate(ohms10k)
        menuText(4, 6) = arrowNext

        menuText(5, 0) = autoKeyText
        menuText(5, 1) = arrowBack
        menuText(5, 2) = File_io.translate("100kΩ")
        menuText(5, 3) = ""
        menuText(5, 4) = ""
        menuText(5, 5) = ""
        menuText(5, 6) = ""

        menuText(6, 0) = File_io.translate("OFF")
        menuText(6, 1) = arrowBack & " LO Ω"
        menuText(6, 2) = File_io.translate("10V")
        menuText(6, 3) = File_io.translate("50V")
        menuText(6, 4) = File_io.translate("100V")
        menuText(6, 5) = File_io.translate("150V")
        menuText(6, 6) = arrowNext

        menuText(7, 0) = File_io.translate("OFF")
        menuText(7, 1) = arrowBack
        menuText(7, 2) = File_io.translate("200V")
        menuText(7, 3) = File_io.translate("250V")
        menuText(7, 4) = File_io.translate("300V")
        menuText(7, 5) = ""
        menuText(7, 6) = ""

        menuText(8, 0) = autoKeyText
        ' picoAmps carries the back arrow and is blank on "09" and "71" models, which hides that
        ' key.
        menuText(8, 1) = File_io.translate(picoAmps)
        menuText(8, 2) = File_io.translate("100uA")
        menuText(8, 3) = File_io.translate("1mA")
        menuText(8, 4) = File_io.translate("10mA")
        menuText(8, 5) = File_io.translate("100mA")
        menuText(8, 6) = arrowNext

        menuText(9, 0) = autoKeyText
        menuText(9, 1) = arrowBack
        menuText(9, 2) = File_io.translate("1A")
        menuText(9, 3) = File_io.translate("10A")
        menuText(9, 4) = File_io.translate("30A")
        menuText(9, 5) = File_io.translate("")
        menuText(9, 6) = File_io.translate("")

        menuText(10, 0) = autoKeyText
        menuText(10, 1) = File_io.translate("10nA")
        menuText(10, 2) = File_io.translate("100nA")
        menuText(10, 3) = File_io.translate("1uA")
        menuText(10, 4) = File_io.translate("10uA")
        menuText(10, 5) = File_io.translate("")
        menuText(10, 6) = arrowNext

        menuText(11, 0) = autoKeyText
        menuText(11, 1) = File_io.translate("100uA")
        menuText(11, 2) = File_io.translate("1mA")
        menuText(11, 3) = File_io.translate("10mA")
        menuText(11, 4) = File_io.translate("100mA")
        menuText(11, 5) = File_io.translate("1A")
        menuText(11, 6) = arrowNext

        menuText(12, 0) = autoKeyText
        menuText(12, 1) = arrowBack
        menuText(12, 2) = File_io.translate("10A")
        menuText(12, 3) = File_io.translate("30A")
        menuText(12, 4) = File_io.translate("")
        menuText(12, 5) = File_io.translate("")
        menuText(12, 6) = File_io.translate("")

        ' Every label in this row is empty, so every key is hidden on this page.
        menuText(13, 0) = File_io.translate("")
        menuText(13, 1) = File_io.translate("")
        menuText(13, 2) = File_io.translate("")
        menuText(13, 3) = File_io.translate("")
        menuText(13, 4) = File_io.translate("")
        menuText(13, 5) = File_io.translate("")
        menuText(13, 6) = File_io.translate("")

        menuText(14, 0) = File_io.translate("UNITS")
        menuText(14, 1) = File_io.translate("OHMS COMP")
        menuText(14, 2) = ""
        menuText(14, 3) = ""
        menuText(14, 4) = ""
        menuText(14, 5) = ""
        menuText(14, 6) = "MENU"

        menuText(15, 0) = File_io.translate("UNITS")
        menuText(15, 1) = File_io.translate("TYPE")
        menuText(15, 2) = File_io.translate("CJC SETUP")
        menuText(15, 3) = ""
        menuText(15, 4) = ""
        menuText(15, 5) = ""
        menuText(15, 6) = ""

        menuText(16, 0) = File_io.translate("CJC SETUP")
        menuText(16, 1) = arrowBack
        menuText(16, 2) = File_io.translate("TYPE R")
        menuText(16, 3) = File_io.translate("TYPE S")
        menuText(16, 4) = File_io.translate("TYPE T")
        menuText(16, 5) = ""
        menuText(16, 6) = ""

        menuText(17, 0) = File_io.translate("MANUAL")
        menuText(17, 1) = File_io.translate("AUTO")
        menuText(17, 2) = ""
        menuText(17, 3) = ""
        menuText(17, 4) = ""
        menuText(17, 5) = ""
        menuText(17, 6) = File_io.translate("BACK")

        menuText(18, 0) = File_io.translate("PRESSURE")
        menuText(18, 1) = File_io.translate("")
        menuText(18, 2) = File_io.translate("")
        menuText(18, 3) = File_io.translate("")
        menuText(18, 4) = File_io.translate("")
        menuText(18, 5) = File_io.translate("")
        menuText(18, 6) = File_io.translate("")

        ' Only keys 5 and 6 carry text on this page; the empty keys are hidden by the loop below.
        menuText(19, 0) = ""
        menuText(19, 1) = ""
        menuText(19, 2) = ""
        menuText(19, 3) = ""
        menuText(19, 4) = ""
        menuText(19, 5) = File_io.translate("SET SHUNT")
        menuText(19, 6) = File_io.translate("EXIT")

        menuText(20, 0) = ""
        menuText(20, 1) = ""
        menuText(20, 2) = ""
        menuText(20, 3) = "MATHS"
        menuText(20, 4) = "DISPLAY"
        menuText(20, 5) = "RESET STAT"
        menuText(20, 6) = File_io.translate("BACK")

        menuText(21, 0) = "AC COUPLED"
        menuText(21, 1) = "DC COUPLED"
        menuText(21, 2) = "GATE"
        menuText(21, 3) = "MATHS"
        menuText(21, 4) = "DISPLAY"
        menuText(21, 5) = "RESET STAT"
        menuText(21, 6) = File_io.translate("BACK")

        menuText(22, 0) = "LOW I"
        menuText(22, 1) = "HIGH I"
        menuText(22, 2) = ""
        menuText(22, 3) = "MATHS"
        menuText(22, 4) = "DISPLAY"
        menuText(22, 5) = "RESET STAT"
        menuText(22, 6) = File_io.translate("BACK")

        menuText(23, 0) = "LOW I"
        menuText(23, 1) = "HIGH I"
        menuText(23, 2) = "OHMS COMP"
        menuText(23, 3) = "MATHS"
        menuText(23, 4) = "DISPLAY"
        menuText(23, 5) = "RESET STAT"
        menuText(23, 6) = File_io.translate("BACK")

        ' The labels 4 to 8 DIGITS sit at keys 0 to 4. These are the same slots the digits
        ' highlight below picks, as DMM_Digits minus four.
        menuText(24, 0) = "4 DIGITS"
        menuText(24, 1) = "5 DIGITS"
        menuText(24, 2) = "6 DIGITS"
        menuText(24, 3) = "7 DIGITS"
        menuText(24, 4) = "8 DIGITS"
        menuText(24, 5) = ""
        menuText(24, 6) = File_io.translate("BACK")

        ' Filter times run across two pages joined by arrows on key 5. The filter highlight below
        ' treats DMM_Filter 0 to 4 as keys 0 to 4 on one page and 5 to 9 as keys 0 to 4 on the
        ' other.
        menuText(25, 0) = "125ms"
        menuText(25, 1) = "250ms"
        menuText(25, 2) = "500ms"
        menuText(25, 3) = "1s"
        menuText(25, 4) = "2s"
        menuText(25, 5) = arrowNext
        menuText(25, 6) = File_io.translate("BACK")

        menuText(26, 0) = "4s"
        menuText(26, 1) = "8s"
        menuText(26, 2) = "16s"
        menuText(26, 3) = "32s"
        menuText(26, 4) = ""
        menuText(26, 5) = arrowBack
        menuText(26, 6) = File_io.translate("BACK")

        menuText(27, 0) = File_io.translate("AUTO")
        menuText(27, 1) = File_io.translate("MANUAL")
        menuText(27, 2) = File_io.translate("TRIGGER")
        menuText(27, 3) = ""
        menuText(27, 4) = ""
        menuText(27, 5) = ""
        menuText(27, 6) = File_io.translate("BACK")

        menuText(28, 0) = File_io.translate("FRONT")
        menuText(28, 1) = File_io.translate("REAR")
        menuText(28, 2) = "RATIO"
        menuText(28, 3) = ""
        menuText(28, 4) = ""
        menuText(28, 5) = ""
        menuText(28, 6) = File_io.translate("BACK")

        menuText(29, 0) = File_io.translate("SET")
        menuText(29, 1) = File_io.translate("REMOVE")
        menuText(29, 2) = ""
        menuText(29, 3) = ""
        menuText(29, 4) = ""
        menuText(29, 5) = ""
        menuText(29, 6) = File_io.translate("BACK")

        menuText(30, 0) = File_io.translate("ZERO")
        menuText(30, 1) = File_io.translate("+FS")
        menuText(30, 2) = File_io.translate("-FS")
        menuText(30, 3) = File_io.translate("TO VALUE")
        menuText(30, 4) = File_io.translate("DISPLAY")
        menuText(30, 5) = File_io.translate("RESET")
        menuText(30, 6) = File_io.translate("BACK")

        menuText(31, 0) = ""
        menuText(31, 1) = ""
        menuText(31, 2) = ""
        menuText(31, 3) = ""
        menuText(31, 4) = ""
        menuText(31, 5) = File_io.translate("SELECT")
        menuText(31, 6) = File_io.translate("CANCEL")

        ' Only key 6 shows on this page.
        menuText(32, 0) = ""
        menuText(32, 1) = ""
        menuText(32, 2) = ""
        menuText(32, 3) = ""
        menuText(32, 4) = ""
        menuText(32, 5) = ""
        menuText(32, 6) = File_io.translate("LOCAL")

        menuText(33, 0) = "ON"
        menuText(33, 1) = "OFF"
        menuText(33, 2) = ""
        menuText(33, 3) = ""
        menuText(33, 4) = ""
        menuText(33, 5) = ""
        menuText(33, 6) = "BACK"

        menuText(34, 0) = File_io.translate("FAST")
        menuText(34, 1) = File_io.translate("SLOW")
        menuText(34, 2) = ""
        menuText(34, 3) = ""
        menuText(34, 4) = ""
        menuText(34, 5) = ""
        menuText(34, 6) = "BACK"

        menuText(35, 0) = File_io.translate("F:R")
        menuText(35, 1) = File_io.translate("R:F")
        menuText(35, 2) = File_io.translate("VALUE")
        menuText(35, 3) = File_io.translate("F-R")
        menuText(35, 4) = File_io.translate("R-F")
        menuText(35, 5) = "(F-R)/R"
        menuText(35, 6) = File_io.translate("OFF")

        menuText(36, 0) = "°C"
        menuText(36, 1) = "°F"
        menuText(36, 2) = "K"
        menuText(36, 3) = ""
        menuText(36, 4) = ""
        menuText(36, 5) = ""
        menuText(36, 6) = File_io.translate("BACK")

        menuText(37, 0) = "TYPE B"
        menuText(37, 1) = "TYPE E"
        menuText(37, 2) = "TYPE J"
        menuText(37, 3) = "TYPE K"
        menuText(37, 4) = "TYPE N"
        menuText(37, 5) = arrowNext
        menuText(37, 6) = "BACK"

        menuText(38, 0) = arrowBack
        menuText(38, 1) = "TYPE R"
        menuText(38, 2) = "TYPE S"
        menuText(38, 3) = "TYPE T"
        menuText(38, 4) = ""
        menuText(38, 5) = ""
        menuText(38, 6) = "BACK"

        ' In remote mode menuPage keeps its earlier value and the bars are not recoloured. The
        ' labels copied below therefore come from the page already shown, while the page-specific
        ' checks further down still test newMenuPage.
        If calibrator.remoteMode = False Then
            menuPage = newMenuPage

            'Background Colour
            If newMenuPage = menuPages.calibration_menu Then
                ' SetBarColours rebuilds every button, so it runs only when the colour actually
                ' changes. The check compares against panelFunctions, whose colour SetBarColours
                ' also sets.
                If panelFunctions.BackColor <> DarkRedColour Then
                    SetBarColours(DarkRedColour)
                End If
            ElseIf ScreenSave_Active Then
                ' The screen saver keeps the light colours SetScreenSave gave the bars.
            ElseIf IsElectrometerRange(calibrator.DMM_Range) Then
                If panelFunctions.BackColor <> Color.Green Then
                    SetBarColours(Color.Green)
                End If
            Else
                If panelFunctions.BackColor <> TransBlueColour Then
                    SetBarColours(TransBlueColour)
                End If
            End If
        End If


        Dim n As Integer

        ' This must come after any SetBarColours call, because that call swaps in fresh button
        ' objects. Text written before it would be lost with the old buttons.
        For n = 0 To menuButtons.Length - 1
            menuButtons(n).Text = menuText(menuPage, n)

            ' An empty table entry hides its key, which is how blanked range labels and unused
            ' slots disappear.
            If menuButtons(n).Text = "" Then
                menuButtons(n).Visible = False
            Else
                menuButtons(n).Visible = True
            End If
            ' Each pass resets the label colour to white, clearing the yellow highlight a previous
            ' page may have left on that slot.
            menuButtons(n).ForeColor = Color.White
            ' Refresh repaints each key at once rather than waiting for the next paint cycle.
            menuButtons(n).Refresh()
        Next

        'DMMFunction Specific commands

        If newMenuPage = menuPages.config_filter_P1 And calibrator.DMM_Digits > 6 Then
            menuButtons(0).Visible = False
            menuButtons(1).Visible = False
            menuButtons(2).Visible = False
            If calibrator.DMM_Digits = 8 Then
                menuButtons(3).Visible = False
                menuButtons(4).Visible = False
            End If
        End If
        ' On the PRT page, key 1 is hidden when the range is a 2-wire resistance range.
        If newMenuPage = menuPages.PRT And is2WireResistanceRange(calibrator.DMM_Range) Then
            menuButtons(1).Visible = False
        End If
        ' Digit choices are limited by measurement function: key 3 is 7 digits and key 4 is 8
        ' digits. For example, on ACV both are removed, leaving 4 to 6 digits. On DCI only 8
        ' digits goes.
        If newMenuPage = menuPages.config_digits Then

            Select Case calibrator.getFunction(calibrator.DMM_Range)
                Case DMMFunctions.DCV
                    ' DCV keeps 8 digits except on "09" and "71" models.
                    If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                        menuButtons(4).Visible = False
                    End If
                Case DMMFunctions.DCI
                    menuButtons(4).Visible = False
                Case DMMFunctions.ACV, DMMFunctions.ACI
                    menuButtons(4).Visible = False
                    menuButtons(3).Visible = False
                Case DMMFunctions.RES4, DMMFunctions.RES4_HI
                    If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                        menuButtons(4).Visible = False
                    End If
                Case DMMFunctions.RES2, DMMFunctions.RES2_HI
                    If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                        menuButtons(4).Visible = False
                    End If
                    ' Within 2-wire resistance, range 70 drops 8 digits and range 71 drops both 7
                    ' and 8, whatever the model.
                    Select Case calibrator.DMM_Range
                        Case 70
                            menuButtons(4).Visible = False
                        Case 71
                            menuButtons(4).Visible = False
                            menuButtons(3).Visible = False
                    End Select

                Case DMMFunctions.ELECTRO_V, DMMFunctions.ELECTRO_R
                    ' For the electrometer functions, the first group of range numbers drops 8
                    ' digits and the second group drops 7 and 8. Ranges not listed keep all five
                    ' digit keys.
                    Select Case calibrator.DMM_Range
                        Case 56, 9, 57, 8, 58, 7
                            menuButtons(4).Visible = False
                        Case 59, 6
                            menuButtons(4).Visible = False
                            menuButtons(3).Visible = False
                    End Select
                Case DMMFunctions.PRT
                    menuButtons(3).Visible = False
                    menuButtons(4).Visible = False
                Case DMMFunctions.TC
                    menuButtons(4).Visible = False
                    menuButtons(3).Visible = False
                Case DMMFunctions.FREQUENCY
                    menuButtons(4).Visible = False
                    menuButtons(3).Visible = False
                Case DMMFunctions.PRESSURE
                    ' PRESSURE hides only key 3, so 8 digits stays visible while 7 digits is
                    ' hidden.
                    menuButtons(3).Visible = False
            End Select
        End If
        ' Key 2 is the third terminal option; it is hidden for TC, DCI and ACI.
        If newMenuPage = menuPages.config_terminals Then
            Select Case calibrator.getFunction(calibrator.DMM_Range)

                Case DMMFunctions.TC, DMMFunctions.DCI
                    menuButtons(2).Visible = False
                Case DMMFunctions.ACI
                    menuButtons(2).Visible = False
            End Select
        End If

        ' On the calibration menu, parallel resistance ranges hide keys 0, 2, 3 and 4. Keys 1, 5
        ' and 6 keep whatever the loop above gave them.
        If newMenuPage = menuPages.calibration_menu And isParallelResRange(calibrator.DMM_Range) Then
            menuButtons(0).Visible = False
            menuButtons(2).Visible = False
            menuButtons(3).Visible = False
            menuButtons(4).Visible = False
        End If

        ' Entering the numeric-input page clears the previous entry and the keypad buffer, so
        ' typing starts from empty. Range 64 adds the current temperature units to the prompt.
        If menuPage = menuPages.numeric_input Then
            LabelInput.Text = ""
            serialInput.clear_keypad_buffer()
            If calibrator.DMM_Range = 64 Then
                LabelManIP.Text = "ENTER VALUE (" & calibrator.getTempUnits() & ")"
            Else
                LabelManIP.Text = "ENTER VALUE"
            End If

            PanelInput.Visible = True
            NumberEntryMode = True
        Else
            ' Leaving number entry hides the input panel and turns off NumberEntryMode. This
            ' happens only if the panel was showing, so other pages leave that flag alone.
            If PanelInput.Visible = True Then
                PanelInput.Visible = False
                NumberEntryMode = False
            End If
        End If

        ' sf stays 0 when DMM_Digits is outside 4 to 8, so key 0 would be highlighted in that
        ' case. For example, 6 digits maps to sf 2, and "6 DIGITS" becomes "- 6 DIGITS -" in
        ' yellow.
        Dim sf As Integer
        'Highlights selected screen
        If menuPage = menuPages.config_digits Then
            'start at 4 digits (0)
            Select Case calibrator.DMM_Digits
                Case 4
                    sf = 0
                Case 5
                    sf = 1
                Case 6
                    sf = 2
                Case 7
                    sf = 3
                Case 8
                    sf = 4
            End Select

            menuButtons(sf).ForeColor = Color.Yellow
            menuButtons(sf).Text = prefix & menuButtons(sf).Text & suffix
        End If

        ' The highlight applies only when the current filter belongs to this page's half. A filter
        ' of 5 or more marks nothing here.
        If menuPage = menuPages.config_filter_P1 And calibrator.DMM_Filter < 5 Then

            Dim SF1 As Integer
            Select Case calibrator.DMM_Filter

                Case 0
                    SF1 = 0
                Case 1
                    SF1 = 1
                Case 2
                    SF1 = 2
                Case 3
                    SF1 = 3
                Case 4
                    SF1 = 4
            End Select

            menuButtons(SF1).ForeColor = Color.Yellow
            menuButtons(SF1).Text = prefix & menuButtons(SF1).Text & suffix
        End If

        If menuPage = menuPages.config_filter_P2 And calibrator.DMM_Filter > 4 Then

            Dim SF1 As Integer
            ' Second-page filters map as value minus five. For example, filter 7 highlights key 2.
            Select Case calibrator.DMM_Filter
                Case 5
                    SF1 = 0
                Case 6
                    SF1 = 1
                Case 7
                    SF1 = 2
                Case 8
                    SF1 = 3
                Case 9
                    SF1 = 4
            End Select

            menuButtons(SF1).ForeColor = Color.Yellow
            menuButtons(SF1).Text = prefix & menuButtons(SF1).Text & suffix
        End If

        If menuPage = menuPages.config_terminals Then


            Dim SF1 As Integer
            ' A terminal value other than 0 or 1 leaves SF1 at 0, highlighting key 0.
            Select Case calibrator.DMM_Terminals
                Case 0 'Front
                    SF1 = 0
                Case 1
                    SF1 = 1
            End Select

            menuButtons(SF1).ForeColor = Color.Yellow
            menuButtons(SF1).Text = prefix & menuButtons(SF1).Text & suffix
        End If
        If menuPage = menuPages.config_trigger Then


            Dim SF1 As Integer
            ' Only auto and manual trigger modes get a highlight slot. Any other mode falls back
            ' to key 0.
            Select Case calibrator.trigger_Mode
                Case Calibrator.TriggerMode.Trigger_Auto
                    SF1 = 0
                Case Calibrator.TriggerMode.Trigger_Manual
                    SF1 = 1
            End Select

            menuButtons(SF1).ForeColor = Color.Yellow
            menuButtons(SF1).Text = prefix & menuButtons(SF1).Text & suffix
        End If

        If menuPage = menuPages.config_frequencyTechnique Then


            Dim SF1 As Integer
            ' Counter maps to key 0 and period to key 1. Any other mode leaves SF1 at 0.
            Select Case calibrator.Frequency_Measure_Mode
                Case Calibrator.frequencyMode.Counter
                    SF1 = 0
                Case Calibrator.frequencyMode.Period
                    SF1 = 1
            End Select

            menuButtons(SF1).ForeColor = Color.Yellow
            menuButtons(SF1).Text = prefix & menuButtons(SF1).Text & suffix
        End If

    End Sub

    ''' <summary>
    ''' Recreates all menu buttons before colouring the panel, the range label background and
    ''' Panel1. Any text or visibility set on the old buttons is discarded, so SetMenuPage writes
    ''' them afterwards.
    ''' </summary>
    Public Sub SetBarColours(ByVal SetColour As Color)
        InitialiseMenu()
        panelFunctions.BackColor = SetColour
        Panel1.BackColor = SetColour
        labelRange.BackColor = SetColour
    End Sub

    ''' <summary>
    ''' Button fill colours come from menuPage rather than from the colour passed to SetBarColours.
    ''' SetMenuPage therefore updates menuPage before triggering a rebuild, so the new buttons match
    ''' the page being shown.
    ''' </summary>
    Private Sub InitialiseMenu()
        ' Clearing the panel removes the old buttons before replacements are added, so repeated
        ' rebuilds do not pile keys on top of each other.
        panelFunctions.Controls.Clear()

        Dim oldLeft As Integer = panelFunctions.Left + 25

        Dim n As Integer
        Dim indexHandler As ButtonIndex

        For n = 0 To menuButtons.Length - 1
            ' Each button gets its own ButtonIndex holding its slot number, so a click reports
            ' which key was pressed. indexHandler is typed, so each handler is bound to its own
            ' ButtonIndex when it is added.
            indexHandler = New ButtonIndex()
            indexHandler.root = Me
            Dim Button As SolidFillButton = New SolidFillButton()

            ' The new button replaces the old entry in menuButtons, and the rest of the form
            ' addresses keys through this array.
            menuButtons(n) = Button

            If menuPage = menuPages.calibration_menu Then
                Button.StartColor = DarkRedColour
                Button.EndColor = DarkRedColour
            ElseIf menuPage = menuPages.DCI_P3 Or menuPage = menuPages.RESE_P1 Or menuPage = menuPages.RESE_P2 Then
                If ScreenSave_Active = True Then
                    Button.StartColor = Color.LightGreen
                    Button.EndColor = Color.LightGreen
                Else
                    Button.StartColor = Color.Green
                    Button.EndColor = Color.Green
                End If
            Else
                If ScreenSave_Active = True Then
                    Button.StartColor = Color.LightGray
                    Button.EndColor = Color.LightGray
                Else
                    Button.StartColor = TransBlueColour
                    Button.EndColor = TransBlueColour
                End If
            End If

            Button.ForeColor = Color.White
            indexHandler.index = n
            Button.Top = 7
            Button.Width = 150
            Button.Height = 40
            ' Key 0 is fixed at 55, so the starting value of oldLeft is never used for placement.
            ' Each later key sits 170 to the right of the previous one, giving lefts 55, 225, 395
            ' and so on up to 1075 for seven keys.
            If n = 0 Then
                Button.Left = 55
            Else
                Button.Left = oldLeft + Button.Width + 20
            End If
            oldLeft = Button.Left
            ' Click and double-click both go to the same ButtonIndex, which carries slot n. A
            ' press is therefore identified by position, not by label.
            AddHandler Button.Click, AddressOf indexHandler.ButtonClick
            AddHandler Button.DoubleClick, AddressOf indexHandler.DoubleClick
            panelFunctions.Controls.Add(Button)
        Next

    End Sub

    ''' <summary>
    ''' Opens a help window and loads a connection diagram and heading for the source range in
    ''' calibrator.Range, not the meter range used by the menu code.
    ''' </summary>
    Private Function ButtonHelp() As Boolean
        Try

            Dim helpForm As FormHelp = New FormHelp
            ' The window is shown and repainted before its picture and heading are set.
            helpForm.Show()
            helpForm.Refresh()

            ' The first matching range test wins. A range that matches none of them falls through
            ' to the voltage diagram.
            If isVoltageRange(calibrator.Range) Then
                helpForm.set_picture("connections_voltage")
                helpForm.SetHeading(File_io.translate("Voltage Connection Diagram"))
            ElseIf isCurrentRange(calibrator.Range) Then

            ElseIf isResistanceRange(calibrator.Range) Then
                helpForm.set_picture("connections_ohms_2_wire")
                helpForm.SetHeading(File_io.translate("2-Wire Resistance Connection Diagram"))
            ElseIf isCapacitanceRange(calibrator.Range) Then
                helpForm.set_picture("connections_capacitance")
                helpForm.SetHeading(File_io.translate("Capacitance Connection Diagram"))
            ElseIf isInductanceRange(calibrator.Range) Then
                helpForm.set_picture("connections_inductance")
                helpForm.SetHeading(File_io.translate("Inductance Connection Diagram"))
            ElseIf isPWMRange(calibrator.Range) Then
                helpForm.set_picture("connections_pwm")
                helpForm.SetHeading(File_io.translate("Pulse Width Modulation / Duty Cycle Connection Diagram"))
            ElseIf isFrequencyRange(calibrator.Range) Then
                helpForm.set_picture("connections_frequency")
                helpForm.SetHeading(File_io.translate("Frequency Connection Diagram"))
            ElseIf isRPMRange(calibrator.Range) Then
                helpForm.set_picture("connections_tacho")
                helpForm.SetHeading(File_io.translate("Tachometer Connection Diagram"))
            ElseIf isThermocoupleRange(calibrator.Range) Then
                helpForm.set_picture("connections_thermo")
                helpForm.SetHeading(File_io.translate("Thermocouple Simulation Connection Diagram"))
            Else
                helpForm.set_picture("connections_voltage")
                helpForm.SetHeading(File_io.translate("Voltage Connection Diagram"))
            End If

        Catch ex As Exception

        End Try
    End Function

End Class

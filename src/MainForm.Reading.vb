' Turns each new instrument reading into what the front panel shows. UpdateReadingDisplay runs
' this in a fixed order. It applies the null offset first, then shunt or PRT conversion, then
' thermocouple units and maths. Next it adds the value to the averaging or ratio lists, and
' finally it writes the main, secondary, mode, status and warning labels. State is shared through
' the calibrator object (the reading, range, modes and the two reading lists) and through form
' fields such as reading_control, freq_control, calculated_units and average_max_count. Each step
' reads what the previous step left in calibrator.calculated_reading, so moving a step changes
' what later steps see. set_auto_cal_state separately chooses between locking the calibration menu
' and restoring auto-ranging.
Imports System.Windows.Forms
Imports System.Threading
Imports System.Math
Imports Calibrator.Calibrator

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In calibration mode this opens the calibration menu page and sets MenuLock; otherwise it
    ''' turns auto-ranging back on and clears MenuLock.
    ''' </summary>
    Private Sub set_auto_cal_state()
        If calibrator.Calibration_Mode Then
            SetMenuPage(menuPages.calibration_menu)
            MenuLock = True
        Else
            calibrator.set_auto_range(True)
            MenuLock = False
        End If
    End Sub

    Public Sub UpdateReadingDisplay()
        ' TimerSample is switched off on entry, and nothing in this method switches it back on, so
        ' any restart of it happens outside this method.
        If TimerSample.Enabled = True Then TimerSample.Enabled = False

        ' This method reads PreviousRange but never assigns it.
        If (calibrator.DMM_Range <> PreviousRange) Then
            Elements_Reset_Data(False)
            UpdateMenuDisplay()
            If prt_active Then
                ' The probe number is shown counted from one, followed by the probe's entry from
                ' row 1 of Probe_Config_Data; for active_prt_probe = 0 the label reads "PRT :
                ' <translated PROBE> #1 / " and then that entry.
                labelRange.Text = "PRT : " & translate("PROBE") & " #" & (active_prt_probe + 1).ToString & " / " & Probe_Config_Data(1, active_prt_probe)
            Else
                If labelRange.Text <> rangeName(calibrator.DMM_Range, False) Then
                    labelRange.Text = rangeName(calibrator.DMM_Range, False)
                End If
            End If

        End If

        ' In auto trigger the status label shows SMPL, FAST or an AvB countdown; in any other
        ' trigger mode it shows TRG or HOLD.
        If calibrator.trigger_Mode = TriggerMode.Trigger_Auto Then
            'calibrator is in auto mode....samples every 1000 ms
            If calibrator.DMM_Filter > 1 Then

                ' With a filter above 1 and the Maths_Settings(4, 1) averaging off, SMPL is
                ' flashed. It is drawn in the highlight colour, repainted, held for 100 ms and
                ' then set back to white. The Sleep runs on the calling thread, so the form does
                ' not respond during that pause.
                If Maths_Settings(4, 1) <> "1" Then
                    If LabelInfoSample.Text <> "SMPL" Then LabelInfoSample.Text = "SMPL"
                    If ScreenSave_Active Then
                        LabelInfoSample.ForeColor = Color.LightSteelBlue
                    Else
                        LabelInfoSample.ForeColor = TransBlueColour
                    End If

                    ' Refresh repaints the label at once so the highlight is visible during the
                    ' pause, and DoEvents lets other pending window messages run first.
                    LabelInfoSample.Refresh()
                    Application.DoEvents()

                    Thread.Sleep(100)
                    LabelInfoSample.ForeColor = Drawing.Color.White
                    LabelInfoSample.Refresh()
                    Application.DoEvents()
                Else
                    ' The countdown uses the list size before this call's reading is added further
                    ' down. Example: with average_max_count = 5 and 2 readings held, the label
                    ' reads AvB[4]; once 5 or more are held, it switches to SMPL.
                    If calibrator.DMM_Reading_List.Count < average_max_count Then
                        If LabelInfoSample.Text <> "AvB[" & (average_max_count + 1 - calibrator.DMM_Reading_List.Count).ToString & "]" Then
                            LabelInfoSample.Text = "AvB[" & (average_max_count + 1 - calibrator.DMM_Reading_List.Count).ToString & "]"
                        End If
                    Else
                        If LabelInfoSample.Text <> "SMPL" Then LabelInfoSample.Text = "SMPL"
                    End If
                    If ScreenSave_Active Then
                        LabelInfoSample.ForeColor = Color.LightSteelBlue
                    Else
                        LabelInfoSample.ForeColor = TransBlueColour
                    End If

                    LabelInfoSample.Refresh()
                    Application.DoEvents()
                End If
            Else
                ' FAST covers filter values of 1 or less. Colour and repaint happen only when the
                ' text changes, whereas the SMPL branch repaints on every reading.
                If LabelInfoSample.Text <> "FAST" Then
                    LabelInfoSample.Text = "FAST"
                    If ScreenSave_Active Then
                        LabelInfoSample.ForeColor = Color.LightSteelBlue
                    Else
                        LabelInfoSample.ForeColor = TransBlueColour
                    End If

                    LabelInfoSample.Refresh()
                    Application.DoEvents()
                End If
            End If
        Else
            'calibrator is in Hold mode
            If calibrator.get_next_reading Then
                ' TRG shows while calibrator.get_next_reading is set and HOLD otherwise; either
                ' way the colour is TransBlueColour, even with the screen saver active.
                If LabelInfoSample.Text <> "TRG" Then LabelInfoSample.Text = "TRG"
            Else
                If LabelInfoSample.Text <> "HOLD" Then LabelInfoSample.Text = "HOLD"
            End If
            LabelInfoSample.ForeColor = TransBlueColour

            LabelInfoSample.Refresh()
            Application.DoEvents()
        End If

        If calibrator.Frequency_Mode Then
            ' In frequency mode the two labels swap roles, so every later write to reading_control
            ' or freq_control lands on the other physical label.
            reading_control = LabelFreq
            freq_control = LabelReading

        Else
            reading_control = LabelReading
            freq_control = LabelFreq

        End If
        ' A reading of 1.0E+15 or more skips nulling, conversion, maths, averaging and the warning
        ' icons. The Else near the end of this block shows it as it is, with no units.
        If (calibrator.DMM_Reading < 1.0E+15) Then
            ' The null offset is subtracted from DMM_Reading itself, once for each new reading, so
            ' the shunt volts label, the ohms test power and the warning icons below all see the
            ' nulled value.
            If null_settings(calibrator.DMM_Range, 0, calibrator.DMM_Terminals) <> 0.0 Then
                If Not calibrator.DMM_Reading_Nulled Then calibrator.DMM_Reading -= null_settings(calibrator.DMM_Range, 0, calibrator.DMM_Terminals)
                calibrator.DMM_Reading_Nulled = True
                ' LabelNull is visible only while the current range and terminals have a non-zero
                ' null offset.
                If LabelNull.Visible = False Then LabelNull.Visible = True
            Else
                If LabelNull.Visible = True Then
                    LabelNull.Visible = False
                End If
            End If

            If Shunt_Mode Then
                'shunt mode active......convert volts to ma

                If Convert.ToDouble(Shunt_Data(Shunt_Index, 4)) > 1.0 Then
                    ' Shunt_Data column 4 is the divisor applied to the volts reading, and a value
                    ' above 1.0 selects mA. Example: 0.5 V with a divisor of 10 gives 0.05, shown
                    ' as 50 mA after the multiplication by 1000 below; with a divisor of 0.01 it
                    ' gives 50, shown as 50 A.
                    calculated_units = "mA"
                Else
                    calculated_units = "A"
                End If

                If isACRange(calibrator.DMM_Range) Then
                    ' AC ranges go through correctedACValue with the measured frequency instead of
                    ' the plain division used for DC.
                    calibrator.calculated_reading = correctedACValue(calibrator.DMM_Frequency, calibrator.DMM_Reading, Shunt_Index)
                Else
                    calibrator.calculated_reading = calibrator.DMM_Reading / CDbl(Shunt_Data(Shunt_Index, 4))
                End If

                If calculated_units = "mA" Then
                    calibrator.calculated_reading *= 1000.0
                End If

                ' LabelMode keeps the nulled volts reading from before conversion, so the voltage
                ' and the derived current appear together.
                LabelMode.Text = translate("Measured Volts") & " : " & calibrator.FormattedReading(calibrator.DMM_Range, calibrator.DMM_Reading, calibrator.DMM_Digits, "")
                If LabelMode.Visible = False Then LabelMode.Visible = True
            Else
                calculated_units = ""
                calibrator.calculated_reading = calibrator.DMM_Reading
            End If
            If prt_active Then
                ' The secondary label gets the resistance reading before it is turned into a
                ' temperature, so the probe's ohms and its temperature are both shown.
                freq_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, calibrator.calculated_reading, calibrator.DMM_Digits, "")
                If freq_control.Visible = False Then freq_control.Visible = True
                ' The ITS conversion is used only when column 5 of the probe's configuration is
                ' exactly "ITS"; any other value uses the IEC conversion.
                If Probe_Config_Data(5, active_prt_probe) = "ITS" Then
                    calibrator.calculated_reading = PRT_to_temperature_ITS(calibrator.calculated_reading, active_prt_probe)
                Else
                    calibrator.calculated_reading = PRT_to_temperature_IEC(calibrator.calculated_reading, active_prt_probe)
                End If
                If calibrator.TempUnits_Type = TempUnits.DEG_F Then
                    calibrator.calculated_reading = CtoF(calibrator.calculated_reading)
                End If
                If calibrator.TempUnits_Type = TempUnits.Kelvin Then calibrator.calculated_reading = CtoK(calibrator.calculated_reading)
                ' The temperature, already in the chosen units, is multiplied by 1000 before
                ' FormattedReading is called with the range. For a value of 25.0, the number that
                ' gets formatted is 25000.
                calibrator.calculated_reading *= 1000.0
                calculated_units = calibrator.getTempUnits()

            End If
            ' This runs after shunt and PRT handling and before maths, so the maths settings act
            ' on a thermocouple value that is already in the shown units.
            calibrator.calculated_reading = ThermocoupleInShownUnits(calibrator.calculated_reading)
            ' Maths is applied before any averaging, so every list below stores post-maths values
            ' and every average shown is an average of those.
            If Maths_active() Then _
                    calibrator.calculated_reading = Apply_Maths_To_Raw_Reading(calibrator.calculated_reading)
            If Maths_Settings(4, 1) = "1" Then
                'in averaging with becker mode active
                average_max_count = CInt(Maths_Settings(4, 0))
                ' In this averaging mode the list is emptied once it holds more than the count,
                ' and the new reading then starts it again. Example: with a count of 5 the list
                ' grows to 6 entries and its average is shown at that size; the seventh reading
                ' clears the list and becomes its only entry. A count of 0 or less never clears
                ' the list.
                If average_max_count > 0 Then _
                    If calibrator.DMM_Reading_List.Count > average_max_count Then calibrator.DMM_Reading_List.Clear()
                'considers only the calculate reading
                calibrator.DMM_Reading_List.Add(calibrator.calculated_reading)

            Else


                ' Ratio modes alternate the terminals. Readings fill the list for the active
                ' terminal, and when that list reaches its target size the other list is emptied
                ' and the calibrator is switched. The list being refilled is rebuilt from scratch,
                ' while the other list keeps its last batch for the ratio display.
                If calibrator.Ratio_Mode <> RatioMode.Ratio_OFF Then
                    'ratio mode active...handle the averages  accordingly
                    Select Case calibrator.DMM_Terminals
                        Case TerminalMode.Terminal_F
                            'measure front  terminals
                            If calibrator.DMM_Sample_Count >= Ratio_Settle_Front Then
                                'discard the first readings************
                                If calibrator.DMM_Reading_List.Count <= maxNumAverages Then
                                    ' Readings are kept only once DMM_Sample_Count reaches
                                    ' Ratio_Settle_Front, and before that the list is emptied on
                                    ' each reading. The list grows while it holds maxNumAverages
                                    ' entries or fewer, so it holds at most maxNumAverages + 1
                                    ' readings and drops the oldest after that.
                                    calibrator.DMM_Reading_List.Add(calibrator.calculated_reading)
                                Else
                                    'ends of lists reached...delete first item returned
                                    calibrator.DMM_Reading_List.RemoveAt(0)
                                    calibrator.DMM_Reading_List.TrimExcess()
                                    calibrator.DMM_Reading_List.Add(calibrator.calculated_reading)
                                End If

                            Else
                                calibrator.DMM_Reading_List.Clear()
                            End If
                            ' The switch happens when the count equals Ratio_Front_Samples
                            ' exactly. The rear list is cleared first, so its average is built
                            ' only from readings taken after the switch.
                            If calibrator.DMM_Reading_List.Count = Settings.Ratio_Front_Samples Then
                                'calibrator needs to switch to rear terminals
                                calibrator.DMM_Reading_List_Ratio.Clear()
                                calibrator.DMM_Reading_List_Ratio.TrimExcess()
                                calibrator.set_terminals(TerminalMode.Terminal_R)
                            End If
                        Case Else
                            'measure rear  terminals
                            If calibrator.DMM_Sample_Count >= Ratio_Settle_Rear Then
                                'discard the first readings************
                                If calibrator.DMM_Reading_List_Ratio.Count <= maxNumAverages Then
                                    ' The rear list follows the same settle-and-window rule, using
                                    ' Ratio_Settle_Rear and DMM_Reading_List_Ratio.
                                    calibrator.DMM_Reading_List_Ratio.Add(calibrator.calculated_reading)
                                Else
                                    'ends of lists reached...delete first item returned
                                    calibrator.DMM_Reading_List_Ratio.RemoveAt(0)
                                    calibrator.DMM_Reading_List_Ratio.TrimExcess()
                                    calibrator.DMM_Reading_List_Ratio.Add(calibrator.calculated_reading)
                                End If

                            Else
                                calibrator.DMM_Reading_List_Ratio.Clear()
                            End If
                            ' On reaching Ratio_Rear_Samples, the front list is cleared and the
                            ' terminals are switched back, which starts the next front batch.
                            If calibrator.DMM_Reading_List_Ratio.Count = Settings.Ratio_Rear_Samples Then
                                'calibrator needs to switch to front terminals
                                calibrator.DMM_Reading_List.Clear()
                                calibrator.DMM_Reading_List.TrimExcess()
                                calibrator.set_terminals(TerminalMode.Terminal_F)
                            End If

                    End Select

                Else

                    ' Without ratio mode the list is a rolling window of at most maxNumAverages +
                    ' 1 readings before the count-based trim below.
                    If calibrator.DMM_Reading_List.Count <= maxNumAverages Then
                        calibrator.DMM_Reading_List.Add(calibrator.calculated_reading)
                    Else
                        'ends of lists reached...delete first item returned
                        calibrator.DMM_Reading_List.RemoveAt(0)
                        calibrator.DMM_Reading_List.TrimExcess()
                        calibrator.DMM_Reading_List.Add(calibrator.calculated_reading)
                    End If
                    average_max_count = CInt(Maths_Settings(3, 0))
                    ' The oldest entries past the count are dropped. Example: with a count of 10,
                    ' the list holds the last 10 readings, however long it was before. During the
                    ' 100 MΩ divider calibration the list is left to grow past 10, which it waits for.
                    If average_max_count > 0 And Not calibrator.Ohm100MRCal Then
                        'average max count active...forget returned samples if average length > max count
                        If calibrator.DMM_Reading_List.Count > average_max_count Then calibrator.DMM_Reading_List.RemoveRange(0, calibrator.DMM_Reading_List.Count - average_max_count)
                    End If

                End If

            End If

            If isResistanceRange(calibrator.DMM_Range) Then
                ' The ohms test current is shown in µA below 1 mA and in mA otherwise, and a
                ' current of 0 leaves the LabelMode text as it was. Example: 0.0001 A becomes
                ' about 100µA, and 0.005 A about 5mA.
                If ohmsTestCurrent(calibrator.DMM_Range) <> 0.0 And ohmsTestCurrent(calibrator.DMM_Range) < 0.001 Then
                    LabelMode.Text = translate("Test Current") & " " & CStr(ohmsTestCurrent(calibrator.DMM_Range) * 1000000.0) & "µA"
                ElseIf ohmsTestCurrent(calibrator.DMM_Range) <> 0.0 Then
                    LabelMode.Text = translate("Test Current") & " " & CStr(ohmsTestCurrent(calibrator.DMM_Range) * 1000.0) & "mA"
                End If
                If LabelMode.Visible = False Then LabelMode.Visible = True
            End If

            'updates reading labels depending on the maths mode

            If Maths_Settings(3, 1) = "1" Then
                ' calculated_reading is replaced by the list average here, so anything that reads
                ' it after this call sees the average rather than the last sample.
                calibrator.calculated_reading = Calc_Average(calibrator.DMM_Reading_List)
                reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, calibrator.calculated_reading, calibrator.DMM_Digits, calculated_units)

            ElseIf Maths_Settings(4, 1) = "1" Then
                'in averaging  BECKER mode
                If (calibrator.DMM_Reading_List.Count > average_max_count) Then
                    ' The averaged value appears only once the list holds more than
                    ' average_max_count entries; until then reading_control keeps its previous
                    ' text while the AvB countdown runs.
                    calibrator.calculated_reading = Calc_Average(calibrator.DMM_Reading_List)
                    reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, calibrator.calculated_reading, calibrator.DMM_Digits, calculated_units)

                End If
            Else
                If calibrator.Ratio_Mode <> RatioMode.Ratio_OFF Then
                    'ratio mode active
                    Select Case calibrator.Ratio_Mode
                        Case RatioMode.Ratio_F_R

                            ' Each ratio display needs at least one reading in both lists, and
                            ' both averages come from the lists rather than from
                            ' calculated_reading. Example: a front average of 2.0 and a rear
                            ' average of 1.0 with 6 digits give "1 : 2.000000"; the N format adds
                            ' culture-dependent group separators to larger values.
                            If calibrator.DMM_Reading_List.Count > 0 And calibrator.DMM_Reading_List_Ratio.Count > 0 Then

                                reading_control.Text = "1 : " & ((calibrator.DMM_Reading_List.Average / _
                                                                               calibrator.DMM_Reading_List_Ratio.Average).ToString("N" & calibrator.DMM_Digits.ToString))

                                LabelMode.Text = translate("Ratio Front : Rear")

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            Else
                                ' While it waits, the message counts down to Ratio_Settle_Front.
                                ' Example: with a settle count of 10 and a sample count of 7 it
                                ' shows 3 samples; at 10 it shows 0 samples; from 11 on it shows
                                ' Obtaining Averages.
                                If (Ratio_Settle_Front - calibrator.DMM_Sample_Count) < 0 Then
                                    LabelMode.Text = translate("Obtaining Averages") & "....."
                                Else
                                    LabelMode.Text = translate("Ratio Settling") & " : " & (Ratio_Settle_Front - calibrator.DMM_Sample_Count).ToString & " samples"
                                End If


                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            End If

                        Case RatioMode.Ratio_R_F
                            If calibrator.DMM_Reading_List.Count > 0 And calibrator.DMM_Reading_List_Ratio.Count > 0 Then

                                ' Rear over front is the inverse of the case above, with the same
                                ' "1 : " prefix and digit format.
                                reading_control.Text = "1 : " & ((calibrator.DMM_Reading_List_Ratio.Average / _
                                                                               calibrator.DMM_Reading_List.Average).ToString("N" & calibrator.DMM_Digits.ToString))

                                LabelMode.Text = translate("Ratio Rear : Front")

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            Else

                                If (Ratio_Settle_Front - calibrator.DMM_Sample_Count) < 0 Then
                                    LabelMode.Text = translate("Obtaining Averages") & "....."
                                Else
                                    LabelMode.Text = translate("Ratio Settling") & " : " & (Ratio_Settle_Front - calibrator.DMM_Sample_Count).ToString & " samples"
                                End If

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            End If

                        Case RatioMode.Ratio_F_Minus_R
                            If calibrator.DMM_Reading_List.Count > 0 And calibrator.DMM_Reading_List_Ratio.Count > 0 Then

                                ' The difference modes format through FormattedReading with the
                                ' range and units, not through the plain N format used by the two
                                ' ratio cases.
                                reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, (calibrator.DMM_Reading_List.Average - _
                                                                               calibrator.DMM_Reading_List_Ratio.Average), calibrator.DMM_Digits, calculated_units)

                                LabelMode.Text = translate("Ratio Front - Rear")

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            Else
                                If (Ratio_Settle_Front - calibrator.DMM_Sample_Count) < 0 Then
                                    LabelMode.Text = translate("Obtaining Averages") & "....."
                                Else
                                    LabelMode.Text = translate("Ratio Settling") & " : " & (Ratio_Settle_Front - calibrator.DMM_Sample_Count).ToString & " samples"
                                End If

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            End If

                        Case RatioMode.Ratio_R_Minus_F
                            If calibrator.DMM_Reading_List.Count > 0 And calibrator.DMM_Reading_List_Ratio.Count > 0 Then

                                reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, (calibrator.DMM_Reading_List_Ratio.Average - _
                                                                              calibrator.DMM_Reading_List.Average), calibrator.DMM_Digits, calculated_units)

                                LabelMode.Text = translate("Ratio Rear - Front")

                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            Else
                                If (Ratio_Settle_Front - calibrator.DMM_Sample_Count) < 0 Then
                                    LabelMode.Text = translate("Obtaining Averages") & "....."
                                Else
                                    LabelMode.Text = translate("Ratio Settling") & " : " & (Ratio_Settle_Front - calibrator.DMM_Sample_Count).ToString & " samples"
                                End If
                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            End If

                        Case RatioMode.Ratio_Value
                            If calibrator.DMM_Reading_List.Count > 0 And calibrator.DMM_Reading_List_Ratio.Count > 0 Then
                                Dim my_gain, conv_avgreading As Double

                                ' The gain is chosen so that the rear average maps to the
                                ' reference Ratio_Value_Rear, and the front average is scaled by
                                ' the same gain. Example: a reference of 10 and a rear average of
                                ' 9.99 give a gain of about 1.001, so a front average of 5.0 is
                                ' shown as about 5.005.
                                my_gain = Ratio_Value_Rear / calibrator.DMM_Reading_List_Ratio.Average
                                conv_avgreading = calibrator.DMM_Reading_List.Average * my_gain

                                reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, conv_avgreading, calibrator.DMM_Digits, calculated_units)
                                LabelMode.Text = translate("Ratio Value")

                                If LabelMode.Visible = False Then LabelMode.Visible = True

                            Else
                                If (Ratio_Settle_Front - calibrator.DMM_Sample_Count) < 0 Then
                                    LabelMode.Text = translate("Obtaining Averages") & "....."
                                Else
                                    LabelMode.Text = translate("Ratio Settling") & " : " & (Ratio_Settle_Front - calibrator.DMM_Sample_Count).ToString & " samples"
                                End If
                                If LabelMode.Visible = False Then LabelMode.Visible = True
                            End If
                    End Select

                Else
                    reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, calibrator.calculated_reading, calibrator.DMM_Digits, calculated_units)
                End If


            End If

        Else
            ' The raw value goes to calculated_reading and is shown with no units; nothing is
            ' added to any list.
            calibrator.calculated_reading = calibrator.DMM_Reading
            reading_control.Text = calibrator.FormattedReading(calibrator.DMM_Range, calibrator.calculated_reading, calibrator.DMM_Digits, "")
        End If

        ' On AC ranges the secondary label carries the frequency, or "AC" when the frequency is 0.
        ' In frequency mode, where freq_control is LabelReading, a zero frequency shows "- - -".
        ' DC voltage and current ranges show "DC", and other ranges fall to the PRT or ohms-power
        ' handling below.
        If isACRange(calibrator.DMM_Range) And calibrator.DMM_Frequency > 0.0 Then
            freq_control.Text = calibrator.FormattedFrequency(calibrator.DMM_Frequency)
            If freq_control.Visible = False Then freq_control.Visible = True
        ElseIf isACRange(calibrator.DMM_Range) And calibrator.DMM_Frequency = 0 Then
            If calibrator.Frequency_Mode = False Then
                freq_control.Text = translate("AC")
                If freq_control.Visible = False Then freq_control.Visible = True
            Else
                freq_control.Text = "- - -"
                If freq_control.Visible = False Then freq_control.Visible = True
            End If
        ElseIf Not isACRange(calibrator.DMM_Range) And (isVoltageRange(calibrator.DMM_Range) Or isCurrentRange(calibrator.DMM_Range)) Then
            freq_control.Text = translate("DC")
            If freq_control.Visible = False Then freq_control.Visible = True
        Else
            ' Without a PRT the label is cleared and hidden. With a PRT it keeps the resistance
            ' written earlier, except that an over-range main reading is copied to it.
            If prt_active = False Then
                freq_control.Text = ""
                If freq_control.Visible Then freq_control.Visible = False
            ElseIf reading_control.Text.ToUpper = "OVER-RANGE" Then
                freq_control.Text = "OVER-RANGE"
            End If
            If isResistanceRange(calibrator.DMM_Range) Then
                If ohmsTestCurrent(calibrator.DMM_Range) = 0.0 Then
                    If freq_control.Visible Then freq_control.Visible = False

                Else
                    ' Power in the resistor is reading × current², using the nulled DMM_Reading
                    ' rather than any temperature. Example: 100 Ω at 1 mA gives 100 × 0.000001 =
                    ' 0.0001 W, which is not above 0.0001, so the next case shows 100µW. Values
                    ' above 15 mW, or at or below 1 nW, show an empty string.
                    Dim my_power As Double

                    ' With a PRT active the secondary label already holds the resistance, so the
                    ' power goes to LabelMode instead; the thresholds and rounding match the other
                    ' branch.
                    If prt_active Then
                        my_power = calibrator.DMM_Reading * (CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) ^ 2)

                        Select Case my_power
                            Case Is > 0.015
                                LabelMode.Text = ""

                            Case Is > 0.001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000.0, 3)) & "mW"
                            Case Is > 0.0001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000.0, 2)) & "µW"
                            Case Is > 0.00001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000.0, 3)) & "µW"
                            Case Is > 0.000001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000.0, 4)) & "µW"
                            Case Is > 0.0000001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000000.0, 2)) & "nW"
                            Case Is > 0.00000001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000000.0, 3)) & "nW"
                            Case Is > 0.000000001
                                LabelMode.Text = CStr(Math.Round(my_power * 1000000000.0, 4)) & "nW"
                            Case Else
                                LabelMode.Text = ""

                        End Select

                    Else

                        my_power = calibrator.DMM_Reading * (CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) ^ 2)

                        Select Case my_power
                            Case Is > 0.015
                                freq_control.Text = ""

                            Case Is > 0.001
                                freq_control.Text = CStr(Math.Round(my_power * 1000.0, 3)) & "mW"
                            Case Is > 0.0001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000.0, 2)) & "µW"
                            Case Is > 0.00001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000.0, 3)) & "µW"
                            Case Is > 0.000001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000.0, 4)) & "µW"
                            Case Is > 0.0000001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000000.0, 2)) & "nW"
                            Case Is > 0.00000001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000000.0, 3)) & "nW"
                            Case Is > 0.000000001
                                freq_control.Text = CStr(Math.Round(my_power * 1000000000.0, 4)) & "nW"
                            Case Else
                                freq_control.Text = ""

                        End Select
                    End If

                    If freq_control.Visible = False Then freq_control.Visible = True
                End If
            End If
        End If


        If prt_active = False Then
            Elements_Refresh_All_Data()

        End If

        'update warning icons display
        If (calibrator.DMM_Reading < 1.0E+15) Then
            ' The icons use the nulled DMM_Reading from before shunt conversion, so in shunt mode
            ' the check is on volts. The high-voltage icon takes precedence (above 40 on a
            ' high-voltage range), then the current icon (1.0 or more on a current range);
            ' otherwise both are hidden. Readings at or above 1.0E+15 leave the icons as they
            ' were.
            If isHighVoltageRange(calibrator.DMM_Range) And Abs(calibrator.DMM_Reading) > 40 Then
                If ImageHV.Visible = False Then ImageHV.Visible = True
                If ImageHI.Visible = True Then ImageHI.Visible = False

            ElseIf isCurrentRange(calibrator.DMM_Range) And Abs(calibrator.DMM_Reading) >= 1.0 Then
                If ImageHV.Visible = True Then ImageHV.Visible = False
                If ImageHI.Visible = False Then ImageHI.Visible = True
            Else
                If ImageHV.Visible = True Then ImageHV.Visible = False
                If ImageHI.Visible = True Then ImageHI.Visible = False
            End If
        End If
        'display internal temp or compensating messages
        If calibrator.Ohms_Comp_Mode <> OhmsCompMode.Compensation_ON Or Not isResistanceRange(calibrator.DMM_Range) Then
            ' The internal temperature label follows show_internal_temp unless compensation is on
            ' in a resistance range, where it shows COMP instead. Example: an internal temperature
            ' of 23.46 is formatted as "23.5°C".
            If LabelIntTemp.Visible <> show_internal_temp Then
                LabelIntTemp.Visible = show_internal_temp
            End If
            If show_internal_temp Then
                LabelIntTemp.Text = Format(calibrator.DMM_Internal_Temp, "##0.0°C")

            End If
        Else
            If calibrator.Ohms_Comp_Mode = OhmsCompMode.Compensation_ON Then
                LabelIntTemp.Text = "COMP"
                LabelIntTemp.Visible = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' The thermocouple temperature comes from the instrument in °C, as the cold junction does;
    ''' this gives it in the units shown, °F or K.
    ''' </summary>
    Private Function ThermocoupleInShownUnits(ByVal value As Double) As Double
        ' This check comes first, so only thermocouple readings are touched; the PRT conversion in
        ' UpdateReadingDisplay happens before this call.
        If Not CalibratorLimits.isThermocoupleRange(calibrator.DMM_Range) Then Return value
        If calibrator.TempUnits_Type = TempUnits.DEG_F Then Return CtoF(value)
        If calibrator.TempUnits_Type = TempUnits.Kelvin Then Return CtoK(value)
        Return value
    End Function

End Class

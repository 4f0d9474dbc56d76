' Turns raw meter readings into text on the main form. It applies the enabled multiply, divide and
' subtract maths, builds the mode, range, filter, terminal and digits labels for the current
' calibrator range, and fills up to four info panels with min, max, spread, standard deviation,
' specification and sample figures. Elements_Init_Panels and Elements_Refresh_All_Data walk the
' DisplayElements flags in the same order with the same gating, so each enabled element gets the
' same slot number from Elements_Configure_Panel (header, visibility) and from
' Elements_Display_Item_Data (value); the two walks must be kept in step. State is shared through
' the calibrator object, Settings, Probe_Config_Data and Maths_Settings, whose column 0 holds a
' value as text and column 1 holds "1" when that operation is on. Most routines swallow
' exceptions, so a failure leaves the remaining labels as they were.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the enabled operations in a fixed order: multiply, then divide, then subtract. For
    ''' example, with m=2, z=4, n=1 and a reading of 10 the result is 10*2=20, then 20/4=5, then
    ''' 5-1=4; subtracting first would give a different answer. Rows 3 to 6 (dB, dBm and the two
    ''' averages listed by SetupMathsDisplay) are not applied here. With no operation enabled the
    ''' reading is returned unchanged.
    ''' </summary>
    Public Function Apply_Maths_To_Raw_Reading(ByVal Reading_Value As Double) As Double

        Dim tmp_value As Double

        tmp_value = Reading_Value

        If Maths_Settings(0, 1) = "1" And CType(Maths_Settings(0, 1), Double) > 0 Then   'm*
            ' Under Option Strict Off the stored text is converted with the current culture's
            ' number format. Non-numeric text throws, and this function has no handler, so the
            ' exception reaches the caller.
            tmp_value *= CType(Maths_Settings(0, 0), Double)

        End If

        ' Only a positive divisor is applied, so a divisor of 0 gives no infinity or NaN.
        If Maths_Settings(1, 1) = "1" And CType(Maths_Settings(1, 0), Double) > 0 Then   'z÷
            tmp_value /= CType(Maths_Settings(1, 0), Double)

        End If

        If Maths_Settings(2, 1) = "1" And CType(Maths_Settings(2, 1), Double) > 0 Then   'n-
            tmp_value -= CType(Maths_Settings(2, 0), Double)
        End If

        Return tmp_value

    End Function

    ''' <summary>
    ''' Refreshes the main reading, then picks one mode string by range family. The ElseIf chain
    ''' runs AC, electrometer current, 2-wire, 4-wire, thermocouple and shunt, and the first match
    ''' wins. After that it updates the range label, shunt icon, filter, autorange, terminal, digits
    ''' and low-current indicators. Most label writes compare first, so unchanged text is not
    ''' assigned again.
    ''' </summary>
    Public Sub UpdateRangeDisplay()

        Dim tmpValue As String = ""
        Dim tmpString As String = ""

        Try
            tmpValue = ""
            tmpString = ""
            ' The reading refresh runs inside the same Try. An exception there skips every label
            ' update below it.
            UpdateReadingDisplay()

            tmpString = ""

            ' An AC range produces text only when DC coupled, so AC coupling leaves tmpString
            ' blank and hides LabelMode. The electrometer-current and shunt branches below are
            ' empty and also leave it blank.
            If CalibratorLimits.isACRange(calibrator.DMM_Range) Then
                If calibrator.acdc_coupling Then
                    tmpString = "DC COUPLED"
                End If

            ElseIf CalibratorLimits.isElectro_I_Range(calibrator.DMM_Range) Then

            ElseIf CalibratorLimits.is2WireResistanceRange(calibrator.DMM_Range) Then
                If prt_active = False Then
                    tmpString = "2-WIRE"
                    If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                        tmpString &= " [LOW CURRENT MODE]"
                    End If

                Else
                    ' show_selected_probes appends the bracketed name of each selected probe to
                    ' the mode text.
                    tmpString = "RTD/PRT 2-WIRE MODE" & Me.show_selected_probes

                End If

            ElseIf CalibratorLimits.is4WireResistanceRange(calibrator.DMM_Range) Then
                If prt_active = False Then
                    tmpString = "4-WIRE"
                Else  'update the panel with prt info
                    ' Elements_Init_Panels configures no panels while a PRT is active, so panel 1
                    ' is free and shows the active probe here. The header is column 1 of
                    ' Probe_Config_Data, and the data line is built from columns 3, 4 and 5. For
                    ' example, "2", "F", "ITS" gives "2-WIRE : F : ITS-90", and any other values
                    ' give "4-WIRE : R : IEC751".
                    tmpString = "PRT 4-WIRE [1mA]"

                    Panel_Info_1.Visible = True
                    Label_Info_Header_1.Text = Probe_Config_Data(1, active_prt_probe)

                    If Probe_Config_Data(3, active_prt_probe) = "2" Then
                        Label_Info_Data_1.Text = "2-WIRE"
                    Else
                        Label_Info_Data_1.Text = "4-WIRE"
                    End If

                    If Probe_Config_Data(4, active_prt_probe) = "F" Then
                        Label_Info_Data_1.Text &= " : F"
                    Else
                        Label_Info_Data_1.Text &= " : R"
                    End If

                    If Probe_Config_Data(5, active_prt_probe) = "ITS" Then
                        Label_Info_Data_1.Text &= " : ITS-90"
                    Else
                        Label_Info_Data_1.Text &= " : IEC751"
                    End If
                End If

            ElseIf CalibratorLimits.isThermocoupleRange(calibrator.DMM_Range) Then
                ' The cold-junction temperature is held in °C and converted with NumConv.CtoF only
                ' when °F is selected. The "##0.0#" format shows one or two decimals, so 23.456
                ' becomes "23.46" and 23 becomes "23.0".
                tmpString = "TYPE " & calibrator.thermocouple_type & " : "

                If calibrator.thermocouple_auto_cj = True Then
                    tmpString &= "AUTO CJC"
                Else
                    tmpString &= "MANUAL CJC"
                End If

                If calibrator.TempUnits_Type = TempUnits.DEG_F Then
                    tmpString &= " = " & Format(NumConv.CtoF(calibrator.DMM_CJ_Temp), "##0.0#") & "°F"
                Else
                    tmpString &= " = " & Format(calibrator.DMM_CJ_Temp, "##0.0#") & "°C"
                End If

            ElseIf Settings.Shunt_Mode Then

            End If


            'add and set the LabelMode
            If tmpString <> "" Then
                ' Only non-blank mode text is shown; a blank string hides LabelMode in the Else
                ' branch.
                LabelMode.Text = tmpString

                'add test current for resistance
                If CalibratorLimits.isResistanceRange(calibrator.DMM_Range) Then
                    ' For resistance ranges the wiring text just written is overwritten, not
                    ' extended, by the test current. A current below 0.001 A is multiplied by
                    ' 1,000,000 and shown in µA, and anything larger is multiplied by 1000 and
                    ' shown in mA. A current of 0 keeps the wiring text.
                    If CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) < 0.001 And CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) <> 0 Then
                        LabelMode.Text = File_io.translate("Test Current ") & CType(CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) * 1000000, String) & "µA"
                    Else
                        If CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) <> 0 Then
                            LabelMode.Text = File_io.translate("Test Current ") & CType(CalibratorLimits.ohmsTestCurrent(calibrator.DMM_Range) * 1000, String) & "mA"
                        End If
                    End If
                End If
                If LabelMode.Visible = False Then
                    LabelMode.Visible = True
                End If
            Else
                LabelMode.Visible = False
            End If


            'update the range label if it changes
            If Settings.Shunt_Mode Then
                ' The shunt number is shown 1-based, so Shunt_Index 0 reads "SHUNT #1". Column 0
                ' of Shunt_Data is printed before "SN" and column 1 after it.
                If labelRange.Text <> File_io.translate("CURRENT MEASUREMENT") & " : SHUNT #" & CType(Settings.Shunt_Index + 1, String) & " : " & Settings.Shunt_Data(Settings.Shunt_Index, 0) & " SN " & Settings.Shunt_Data(Settings.Shunt_Index, 1) Then
                    labelRange.Text = File_io.translate("CURRENT MEASUREMENT") & " : SHUNT #" & CType(Settings.Shunt_Index + 1, String) & " : " & Settings.Shunt_Data(Settings.Shunt_Index, 0) & " SN " & Settings.Shunt_Data(Settings.Shunt_Index, 1)
                End If
            ElseIf prt_active Then
                ' Unlike the other branches, the PRT label is written on every call without a
                ' comparison; the probe number is shown 1-based.
                labelRange.Text = "PRT : " & File_io.translate("PROBE") & " #" & CType(active_prt_probe + 1, String) & " / " & Probe_Config_Data(1, active_prt_probe)
            Else
                If labelRange.Text <> CalibratorLimits.rangeName(calibrator.DMM_Range, False) Then
                    labelRange.Text = CalibratorLimits.rangeName(calibrator.DMM_Range, False)
                End If
            End If

            If Image_Shunt.Visible <> Settings.Shunt_Mode Then
                Image_Shunt.Visible = Settings.Shunt_Mode
            End If

            'update the display filter label
            Select Case calibrator.DMM_Filter
                ' Filter indices 0 to 9 map to doubling times from 125 ms to 64 s, and 10 is
                ' dynamic. Any other index leaves tmpValue blank, so the label would read just
                ' "F:".
                Case 0
                    tmpValue = "125ms"
                Case 1
                    tmpValue = "250ms"
                Case 2
                    tmpValue = "500ms"
                Case 3
                    tmpValue = "1s"
                Case 4
                    tmpValue = "2s"
                Case 5
                    tmpValue = "4s"
                Case 6
                    tmpValue = "8s"
                Case 7
                    tmpValue = "16s"
                Case 8
                    tmpValue = "32s"
                Case 9
                    tmpValue = "64s"
                Case 10
                    tmpValue = File_io.translate("DYNAMIC")

            End Select

            If LabelInfoFilter.Text <> tmpValue Then
                LabelInfoFilter.Text = "F:" & tmpValue
            End If


            'update the softkey labels
            If calibrator.DMM_Autorange = 1 Then
                ' Only an autorange value of exactly 1 shows the AUTO label; every other value
                ' hides it.
                LabelAuto.Visible = True
            Else
                LabelAuto.Visible = False
            End If

            ' DMM_Terminals 0 means front and any other value means rear. In scan mode the same
            ' choice is shown as SCAN:F or SCAN:R.
            If calibrator.Terminal_Mode = TerminalMode.Terminal_Scan Then 'display scan when in ohms temp
                If calibrator.DMM_Terminals = 0 Then
                    If LabelTerm.Text <> File_io.translate("SCAN") & ":F" Then
                        LabelTerm.Text = File_io.translate("SCAN") & ":F"
                    End If
                Else
                    If LabelTerm.Text <> "SCAN:R" Then
                        LabelTerm.Text = "SCAN:R"
                    End If
                End If
            Else
                If calibrator.DMM_Terminals = 0 Then
                    If LabelTerm.Text <> File_io.translate("FRONT") Then
                        LabelTerm.Text = File_io.translate("FRONT")
                    End If
                Else
                    If LabelTerm.Text <> File_io.translate("REAR") Then
                        LabelTerm.Text = File_io.translate("REAR")
                    End If
                End If
            End If

            'display digits on the info bar
            If LabelInfoDigit.Text <> CType(calibrator.DMM_Digits, String) & " " & File_io.translate("DIGITS") Then
                ' The digit count is shown with translated text, for example 7 becomes "7 DIGITS".
                LabelInfoDigit.Text = CType(calibrator.DMM_Digits, String) & " " & File_io.translate("DIGITS")
            End If

            'update the display if low current
            Select Case calibrator.DMM_Range
                ' The low-current indicator can appear only on these listed range numbers and only
                ' in Low_I ohms mode. Every other range hides it.
                Case 38, 39, 40, 49, 50, 51
                    If calibrator.Ohms_Mode = OhmsMode.Low_I Then
                        LabelLOI.Visible = True
                    Else
                        LabelLOI.Visible = False
                    End If

                Case Else
                    LabelLOI.Visible = False

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Scans probe slots 0 to 6 and builds one bracketed name per selected probe. For example,
    ''' slots 0 and 2 named A and C give " [A] [C]". With none selected the string stays Nothing,
    ''' which VB concatenation treats as empty.
    ''' </summary>
    Function show_selected_probes() As String
        Dim tmpString As String

        For i As Integer = 0 To 6
            If PRT_Probe_Selected(i) Then
                tmpString &= " [" & Probe_Config_Data(1, i) & "]"
            End If
        Next

        Return tmpString

    End Function

    ''' <summary>
    ''' Builds one text line per enabled operation in the order m*, z/, n-, dB, dBm, AvR, AvB (rows
    ''' 0, 1, 2, 5, 6, 3, 4), and sizes the panel to fit. Only the flags are checked here; values
    ''' are shown as stored text. Nothing is listed unless Settings.Maths_active is set.
    ''' </summary>
    Public Sub SetupMathsDisplay()

        Dim tmp As String = ""
        ' The height starts at 27 and grows by 25 per line. The label then takes the total minus
        ' 25, so two lines give 27+50-25=52, and the panel adds the header height and 6.
        Dim tmp_Height As Integer = 27

        If Settings.Maths_active Then
            If Maths_Settings(0, 1) = "1" Then 'm*
                tmp &= "m*" & Maths_Settings(0, 0) & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(1, 1) = "1" Then 'z÷
                tmp &= "z/" & Maths_Settings(1, 0) & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(2, 1) = "1" Then 'n-
                tmp &= "n-" & Maths_Settings(2, 0) & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(5, 1) = "1" Then 'dB
                tmp &= "dB[" & Maths_Settings(5, 0) & "]" & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(6, 1) = "1" Then 'dBm
                tmp &= "dBm[" & Maths_Settings(6, 0) & "]" & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(3, 1) = "1" Then 'AvR
                tmp &= "AvR[" & Maths_Settings(3, 0) & "]" & vbCr
                tmp_Height += 25
            End If
            If Maths_Settings(4, 1) = "1" Then 'AvB
                tmp &= "AvB[" & Maths_Settings(4, 0) & "]" & vbCr
                tmp_Height += 25
            End If
        End If

        If tmp <> "" Then  'display panel
            LabelMathsSettings.Text = tmp
            LabelMathsSettings.Height = tmp_Height - 25
            LabelMathsSettings.Visible = True
            PanelMaths.Height = LabelMathsHeader.Height + LabelMathsSettings.Height + 6
            PanelMaths.Visible = True
        Else
            ' With maths off or no operation enabled, the whole panel is hidden rather than shown
            ' empty.
            PanelMaths.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Stops the timer and calls SetScreenSave(False) before re-arming. Setting Enabled back to
    ''' True makes a Windows Forms timer count the new interval from zero.
    ''' </summary>
    Public Sub set_backlight_timeout()
        Try
            TimerSave.Enabled = False
            SetScreenSave(False)

            If Settings.Backlight_Timeout > 0 Then
                ' The timeout is in hours and Settings.hour_to_ms converts it to milliseconds.
                ' Only a positive value replaces the interval.
                TimerSave.Interval = Settings.hour_to_ms(Settings.Backlight_Timeout) 'get the value in hrs, convert to ms
            End If

            ' Under Option Strict Off the numeric timeout is tested as a Boolean, so any non-zero
            ' value enables the timer and zero leaves it off.
            If Settings.Backlight_Timeout Then
                TimerSave.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub

    '****************************SHOW METER ELEMENT FUNCTIONS*******************
    Public Sub Elements_Refresh_All_Data()

        ' Assigns slot numbers from 1 upward in flag order, matching Elements_Init_Panels. For
        ' example, with flags 0, 3 and 5 on and filter 4, min goes to slot 1, standard deviation
        ' to slot 2 and uncertainty to slot 3. Slots above 4 are ignored by
        ' Elements_Display_Item_Data.
        Try
            Dim tmpIndex As Integer = 1

            If DisplayElements(0) Then
                Elements_Display_Item_Data(Display_Elements.Display_Min_Reading, tmpIndex)
                tmpIndex += 1
            End If
            If DisplayElements(1) Then
                Elements_Display_Item_Data(Display_Elements.Display_Max_Reading, tmpIndex)
                tmpIndex += 1
            End If
            If DisplayElements(2) Then
                Elements_Display_Item_Data(Display_Elements.Display_MaxMin_Reading, tmpIndex)
                tmpIndex += 1
            End If
            ' Standard deviation is included only when the filter index is above 2, which is 1 s
            ' or longer in the filter table. The same gate appears in Elements_Init_Panels, so the
            ' slots stay aligned.
            If DisplayElements(3) And calibrator.DMM_Filter > 2 Then
                If DisplayElements(3) Then
                    Elements_Display_Item_Data(Display_Elements.Display_SD, tmpIndex)
                    tmpIndex += 1
                End If
            End If
            ' The accuracy element counts toward a slot only for range numbers up to 54, again
            ' matching Elements_Init_Panels.
            If calibrator.DMM_Range <= 54 Then
                If DisplayElements(4) Then
                    Elements_Display_Item_Data(Display_Elements.Display_Accuracy, tmpIndex)
                    tmpIndex += 1
                End If
            End If
            If DisplayElements(5) Then
                Elements_Display_Item_Data(Display_Elements.Display_Uncertainty, tmpIndex)
                tmpIndex += 1
            End If
            If DisplayElements(6) Then
                Elements_Display_Item_Data(Display_Elements.Display_Samples, tmpIndex)
                tmpIndex += 1
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Sub Elements_Init_Panels()

        ' Fonts are set on every call. All four panels are hidden first so a slot used by a
        ' previous layout does not linger before the enabled elements are reassigned.
        Label_Info_Data_1.Font = New Drawing.Font("Tahoma", 18, FontStyle.Bold)
        Label_Info_Data_2.Font = New Drawing.Font("Tahoma", 18, FontStyle.Bold)
        Label_Info_Data_3.Font = New Drawing.Font("Tahoma", 18, FontStyle.Bold)
        Label_Info_Data_4.Font = New Drawing.Font("Tahoma", 18, FontStyle.Bold)

        Panel_Info_1.Visible = False
        Panel_Info_2.Visible = False
        Panel_Info_3.Visible = False
        Panel_Info_4.Visible = False

        'draw the panels
        If prt_active = False Then
            Dim tmp_Index As Integer = 1
            If DisplayElements(0) Then
                Elements_Configure_Panel(Display_Elements.Display_Min_Reading, tmp_Index)
                tmp_Index += 1
            End If
            If DisplayElements(1) Then
                Elements_Configure_Panel(Display_Elements.Display_Max_Reading, tmp_Index)
                tmp_Index += 1
            End If
            If DisplayElements(2) Then
                Elements_Configure_Panel(Display_Elements.Display_MaxMin_Reading, tmp_Index)
                tmp_Index += 1
            End If
            If DisplayElements(3) And calibrator.DMM_Filter > 2 Then
                Elements_Configure_Panel(Display_Elements.Display_SD, tmp_Index)
                tmp_Index += 1
            End If
            If calibrator.DMM_Range <= 54 Then
                If DisplayElements(4) Then
                    Elements_Configure_Panel(Display_Elements.Display_Accuracy, tmp_Index)
                    tmp_Index += 1
                End If
            End If
            If DisplayElements(5) Then
                Elements_Configure_Panel(Display_Elements.Display_Uncertainty, tmp_Index)
                tmp_Index += 1
            End If
            If DisplayElements(6) Then
                Elements_Configure_Panel(Display_Elements.Display_Samples, tmp_Index)
                tmp_Index += 1
            End If
        End If

    End Sub

    Public Sub Elements_Configure_Panel(ByVal etype As Display_Elements, ByVal DIndex As Integer)

        Try

            ' In shunt mode nothing is configured, so the panels stay hidden from
            ' Elements_Init_Panels. Headers start with a space to line up with the data text.
            If Settings.Shunt_Mode = False Then
                Dim tmpHeader As String = ""
                Dim tmpString As String = ""

                Select Case etype
                    Case Display_Elements.Display_Min_Reading
                        tmpHeader = " MINIMUM READING"
                    Case Display_Elements.Display_Max_Reading
                        tmpHeader = " MAXIMUM READING"
                    Case Display_Elements.Display_MaxMin_Reading
                        tmpHeader = " MAX-MIN DIFFERENCE"
                    Case Display_Elements.Display_SD
                        tmpHeader = " STANDARD DEVIATION"
                    Case Display_Elements.Display_Accuracy
                        tmpHeader = " SPECIFICATION"
                    Case Display_Elements.Display_Uncertainty
                        tmpHeader = " UNCERTAINTY"
                    Case Display_Elements.Display_Samples
                        tmpHeader = " SAMPLES"
                End Select

                ' Only slots 1 to 4 exist; any other index changes nothing.
                Select Case DIndex
                    Case 1
                        Label_Info_Header_1.Text = tmpHeader
                        If Panel_Info_1.Visible = False Then
                            Panel_Info_1.Visible = True
                        End If

                    Case 2
                        Label_Info_Header_2.Text = tmpHeader
                        If Panel_Info_2.Visible = False Then
                            Panel_Info_2.Visible = True
                        End If

                    Case 3
                        Label_Info_Header_3.Text = tmpHeader
                        If Panel_Info_3.Visible = False Then
                            Panel_Info_3.Visible = True
                        End If

                    Case 4
                        Label_Info_Header_4.Text = tmpHeader
                        If Panel_Info_4.Visible = False Then
                            Panel_Info_4.Visible = True
                        End If
                End Select
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills one slot's data label and also keeps the running min, max and spread on the
    ''' calibrator. Those values are updated only while an element that uses them is displayed, and
    ''' every refresh pass feeds them the current reading.
    ''' </summary>
    Public Sub Elements_Display_Item_Data(ByVal EType As Display_Elements, ByVal DIndex As Integer)
        Try

            'set up the data
            Dim TmpItemText As String = ""

            ' Readings at or above 1e15 are not fed into min/max. A stored value of 0 counts as
            ' not yet set, so the next reading replaces it; for example, min 0 and reading 5 gives
            ' min 5.
            If calibrator.DMM_Reading < 1.0E+15 Then
                If EType = Display_Elements.Display_Min_Reading Or EType = Display_Elements.Display_MaxMin_Reading Then
                    If calibrator.DMM_Data_Min_Reading = 0 Or calibrator.DMM_Reading < calibrator.DMM_Data_Min_Reading Then
                        calibrator.DMM_Data_Min_Reading = calibrator.DMM_Reading
                    End If
                End If

                ' Showing only the spread element still keeps both min and max current, because it
                ' matches both conditions here.
                If EType = Display_Elements.Display_Max_Reading Or EType = Display_Elements.Display_MaxMin_Reading Then
                    If calibrator.DMM_Data_Max_Reading = 0 Or calibrator.DMM_Reading > calibrator.DMM_Data_Max_Reading Then
                        calibrator.DMM_Data_Max_Reading = calibrator.DMM_Reading
                    End If
                End If
            End If

            'update peak reading
            If EType = Display_Elements.Display_MaxMin_Reading Then
                ' The spread is max minus min, e.g. 10.2 - 9.8 = 0.4. It is recomputed only when
                ' the max-min element is shown. Min and max are kept as the instrument reads them, a
                ' thermocouple in °C, and are shown, spread included, in the units of the reading.
                calibrator.DMM_Data_Peak_Reading = ThermocoupleInShownUnits(calibrator.DMM_Data_Max_Reading) - ThermocoupleInShownUnits(calibrator.DMM_Data_Min_Reading)
            End If

            ' Min and max go through ThermocoupleInShownUnits before formatting; the spread was
            ' already converted when it was computed. Each uses the range and digit count with an
            ' empty suffix.
            Select Case EType
                Case Display_Elements.Display_Min_Reading
                    'update min reading display
                    TmpItemText = calibrator.FormattedReading(calibrator.DMM_Range, _
                        ThermocoupleInShownUnits(calibrator.DMM_Data_Min_Reading), calibrator.DMM_Digits, "")

                Case Display_Elements.Display_Max_Reading
                    'update max reading display
                    TmpItemText = calibrator.FormattedReading(calibrator.DMM_Range, _
                        ThermocoupleInShownUnits(calibrator.DMM_Data_Max_Reading), calibrator.DMM_Digits, "")

                Case Display_Elements.Display_MaxMin_Reading
                    TmpItemText = calibrator.FormattedReading(calibrator.DMM_Range, _
                        calibrator.DMM_Data_Peak_Reading, calibrator.DMM_Digits, "")

                Case Display_Elements.Display_Accuracy
                    ' The specification is withheld for the first five minutes after turnOnTime.
                    ' After that, CalculateSpecification gets the reading, frequency and
                    ' electrometer voltage converted to Decimal. A Double too large for Decimal
                    ' throws, the outer Catch takes it, and the label keeps its old text.
                    If (System.DateTime.Now - turnOnTime).TotalMinutes < 5 Then
                        TmpItemText = "In Warmup Period"
                    Else
                        TmpItemText = CalculateSpecification(calibrator.DMM_Range, _
                            CType(calibrator.DMM_Reading, Decimal), _
                            CType(calibrator.DMM_Frequency, Decimal), _
                            calibrator.thermocouple_type, calibrator.thermocouple_auto_cj, _
                            calibrator.TempUnits_Type, _
                            CType(calibrator.DMM_Electrometer_V, Decimal), False)
                    End If

                Case Display_Elements.Display_Uncertainty
                    ' The uncertainty slot always shows a dash.
                    TmpItemText = "-"

                Case Display_Elements.Display_SD 'update Std Dev
                    Try
                        ' The standard deviation of DMM_Reading_List is shown one or two prefix
                        ' steps below the range's display prefix. "---" appears at or above 0.1
                        ' (milli), 0.0001 (micro), 1e-7 (nano) or 1.0 (others). For example, on an
                        ' unprefixed range an SD of 0.0042 that reaches the milli threshold
                        ' becomes 4.2 with the milli prefix, and a value below both thresholds
                        ' shows as 0.
                        calibrator.DMM_Data_SD = CalcStdDev(calibrator.DMM_Reading_List)

                        Select Case prefixForDisplay(calibrator.DMM_Range)

                            Case prefix.Milli
                                If calibrator.DMM_Data_SD >= 0.1 Then
                                    TmpItemText = "---"

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Micro) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000, "##0.0#") & prefixString(prefix.Micro) & unitForRange(calibrator.DMM_Range)

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Nano) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000000, "##0.0#") & prefixString(prefix.Nano) & unitForRange(calibrator.DMM_Range)

                                Else
                                    TmpItemText = "0" & prefixString(prefix.Nano) & unitForRange(calibrator.DMM_Range)
                                End If

                            Case prefix.Micro
                                If calibrator.DMM_Data_SD >= 0.0001 Then
                                    TmpItemText = "---"

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Nano) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000000, "##0.0#") & prefixString(prefix.Nano) & unitForRange(calibrator.DMM_Range)

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Pico) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000000000.0#, "##0.0#") & prefixString(prefix.Pico) & unitForRange(calibrator.DMM_Range)

                                Else
                                    TmpItemText = "0" & prefixString(prefix.Pico) & unitForRange(calibrator.DMM_Range)
                                End If

                            Case prefix.Nano
                                If calibrator.DMM_Data_SD >= 0.0000001 Then
                                    TmpItemText = "---"

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Pico) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000000000.0#, "##0.0#") & prefixString(prefix.Pico) & unitForRange(calibrator.DMM_Range)

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Femto) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000000000000.0#, "##0.0#") & prefixString(prefix.Femto) & unitForRange(calibrator.DMM_Range)

                                Else
                                    TmpItemText = "0" & prefixString(prefix.Femto) & unitForRange(calibrator.DMM_Range)
                                End If

                            Case Else
                                If calibrator.DMM_Data_SD >= 1.0 Then
                                    TmpItemText = "---"

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Milli) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000, "##0.0#") & prefixString(prefix.Milli) & unitForRange(calibrator.DMM_Range)

                                ElseIf calibrator.DMM_Data_SD >= prefixScaleFactor(prefix.Micro) Then
                                    TmpItemText = Format(calibrator.DMM_Data_SD * 1000000, "##0.0#") & prefixString(prefix.Micro) & unitForRange(calibrator.DMM_Range)

                                Else
                                    TmpItemText = "0" & prefixString(prefix.Micro) & unitForRange(calibrator.DMM_Range)
                                End If
                        End Select

                        ' A leading space is added here, as for the samples text, to match the
                        ' header style.
                        TmpItemText = " " & TmpItemText

                    Catch ex As Exception
                        ' This inner Catch lets execution continue, so a failed calculation writes
                        ' the blank text to the slot. A message appears only in debug mode.
                        If debug_mode Then
                            FormMessage.ShowAutoCloseMessage("An error ocurred during Standard Deviation calculation.", 3, True, 600, 80)
                        End If
                    End Try

                Case Display_Elements.Display_Samples
                    TmpItemText = " " & calibrator.DMM_Sample_Count.ToString

            End Select

            'update the panel data
            Select Case DIndex
                Case 1 'Label_Info_Data_1
                    Label_Info_Data_1.Text = TmpItemText

                Case 2 'Label_Info_Data_2
                    Label_Info_Data_2.Text = TmpItemText

                Case 3 'Label_Info_Data_3
                    Label_Info_Data_3.Text = TmpItemText

                Case 4 'Label_Info_Data_4
                    Label_Info_Data_4.Text = TmpItemText
            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class

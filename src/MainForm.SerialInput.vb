' Handles the events raised by the serial input source (front-panel keys, meter readings, remote
' commands and error codes) and turns them into range, menu, null and display changes on the form.
' HandleSerialInputEvent moves itself onto the UI thread, dispatches on the event type, and then,
' on every pass that does not exit early, updates the sample label, answers pending remote reading
' requests and reacts to range or function changes. PreviousRange is the shared state behind that
' last step: it is compared against calibrator.DMM_Range and updated by several dispatch branches.
' Opening the settings form sends "J0" and stops dispatch; the close callback sends "J1", resumes
' listening and runs any pending selected_function. Helpers for nulls, the backlight timer, an
' HTTP command and language file import complete the code.
Imports System.Net
Imports System.IO
Partial Public Class MainForm
    Inherits Form

#Region " GLOBAL DECLARATIONS "

    'need to always use one instance of this class - reference always points to this one.

#End Region
#Region " SERIAL INPUT HANDLING "

    ''' <summary>
    ''' Any command containing FREQ, in any case and anywhere, goes whole to set_frequency_function.
    ''' Every other command must match a Case exactly, including letter case and the single space.
    ''' For example, "freq 50" selects the FREQ branch, but "calc:null" falls to Case Else, which
    ''' clears Frequency_Mode and returns True.
    ''' </summary>
    Private Function Pre_Process_Command(ByVal r_command As String) As Boolean 'Return true if error detected in command.
        Dim command_used As String = ""
        Dim return_value As Boolean = False
        ' InStr returns 0 when the substring is absent, so any positive result means FREQ occurs
        ' somewhere in the upper-cased command.
        If InStr(UCase(r_command), "FREQ") > 0 Then
            command_used = "FREQ"
        Else
            command_used = r_command
        End If

        Select Case command_used
            Case "FREQ" 'Sets instrument into Frequency Mode and changes the input measurement to the sent frequency.
                calibrator.set_frequency_function(r_command)
            ' Without the force flag set_clear_null toggles, so repeating this command alternates
            ' between setting and clearing the null.
            Case "CALC:NULL"
                set_clear_null()
            ' Passing True clears the stored null even when none is set, so this command never
            ' stores a new one.
            Case "CALC:NULL CLEAR"
                set_clear_null(True)
            Case "TRIG:MANUAL"
                calibrator.set_trigger_mode(Calibrator.TriggerMode.Trigger_Manual)
            Case "TRIG:AUTO"
                calibrator.set_trigger_mode(Calibrator.TriggerMode.Trigger_Auto)
            Case Else
                calibrator.Frequency_Mode = False
                return_value = True 'Error code will report error and also reply with ERR<cr><eoi>
        End Select
        Return return_value
    End Function

    ''' <summary>
    ''' Entry point for every serial event, including a Nothing argument, which acts as the default
    ''' refresh. All exceptions are swallowed by the outer Catch, so a failure in one display step
    ''' drops the rest of that event's processing.
    ''' </summary>
    Public Sub HandleSerialInputEvent(ByVal e As SerialInputEventArgs)
        'Can be called from any thread.
        Dim r_command As String = ""
        Try
            ' Invoke is synchronous, so the calling thread waits until the UI thread has run this
            ' same method, where InvokeRequired is then False.
            If InvokeRequired Then
                Dim MyDelegate As New SerialCommandCallback(AddressOf HandleSerialInputEvent)
                Invoke(MyDelegate, New Object() {e})
                Exit Sub
            End If
            ' While listenToSerialInput is False, as it is while the settings form is open,
            ' dispatch is skipped, but the trigger label, the remote reply, the range-change
            ' handling and the calibration indicator below still run.
            If listenToSerialInput Then
                If keypress_detected Then
                    reset_backlight_timeout()
                End If
                ' The empty first branch keeps a Nothing event away from e.type. Any other
                ' non-reading event arriving while the screen saver is active with a positive
                ' timeout only wakes the screen: Exit Sub skips dispatch and every later step. The
                ' keep-alive value is the exception and is processed normally.
                If e Is Nothing Then
                ElseIf e.type <> SerialInputEventArgs.EventType.Read_Data And _
                    ScreenSave_Active = True And Backlight_Timeout > 0 Then
                    If CType(e.value, String) <> "*0" Then ' Ignore "*0" keep alive code if screen saver active.
                        SetScreenSave(False)
                        ' Lets the form repaint before the event is discarded.
                        Application.DoEvents()
                        reset_backlight_timeout()
                        Exit Sub
                    End If
                End If
                MonitorMemory()

                ' In debug mode the status line is rebuilt and the panel shown, and the GoTo jumps
                ' past the hide step so the panel stays visible. Outside debug mode the panel is
                ' hidden. A failure while building the text is ignored, leaving the previous text
                ' in place.
                If debug_mode Then
                    Try
                        LabelTestData.Text = "[RDG " & calibrator.DMM_Reading.ToString & "] " & _
                        "[FRQ " & calibrator.DMM_Frequency.ToString & "] " & _
                        "[RNG " & calibrator.DMM_Range.ToString & "] " & _
                        "[FILT " & calibrator.DMM_Filter.ToString & "] " & _
                        "[NULL " & calibrator.DMM_Null.ToString & "] " & _
                        "[AUTO " & calibrator.DMM_Autorange.ToString & "] " & _
                        "[TERM " & calibrator.DMM_Terminals.ToString & "] " & _
                        "[E/VOLT " & calibrator.DMM_Electrometer_V.ToString & "] " & _
                        "[M/LOCK " & MenuLock.ToString & "] " & vbCr & _
                        "[TC TYPE " & calibrator.thermocouple_type & "] " & _
                        "[CJC " & Format(calibrator.DMM_CJ_Temp, "#0.0°C") & "] " & _
                        "[MENU " & menuPage.ToString & "] " & _
                        "[KB I/P " & NumberEntryMode.ToString & "] " & _
                        "[PROBE " & active_prt_probe.ToString & "] " & _
                        "[TIME_UNTIL_SAMPLE " & time_until_sample.ToString & "] " & _
                        "[TIMER_SAMPLE=" & TimerSample.Enabled.ToString & _
                        "]"
                        If Panel_Test_Data.Visible = False Then
                            Panel_Test_Data.Visible = True
                        End If
                    Catch ex As Exception
                        'Do nothing
                    End Try
                    GoTo continue_after_error_code
                End If


                If Panel_Test_Data.Visible = True Then
                    Panel_Test_Data.Visible = False
                End If
continue_after_error_code:
                ' The default event redraws range and menu, releases MenuLock when the function
                ' group changed, and empties the reading list when the range differs. Updating
                ' PreviousRange here means the range and function checks at the end of the sub
                ' find no change for this event.
                If e Is Nothing Then 'Default event.
                    UpdateRangeDisplay()
                    If Not calibrator.getFunction(PreviousRange) = calibrator.getFunction(calibrator.DMM_Range) Then
                        MenuLock = False
                    End If
                    If PreviousRange <> calibrator.DMM_Range Then
                        calibrator.DMM_Reading_List.Clear()
                        calibrator.DMM_Reading_List.TrimExcess()
                    End If
                    UpdateMenuDisplay()
                    PreviousRange = calibrator.DMM_Range
                ElseIf e.type = SerialInputEventArgs.EventType.Update Then
                    UpdateRangeDisplay()
                    ' The Update event mirrors the default one but leaves the reading list alone.
                    ' Because PreviousRange is set at its end, the later list-clearing check also
                    ' sees no change.
                    If Not calibrator.getFunction(PreviousRange) = calibrator.getFunction(calibrator.DMM_Range) Then
                        MenuLock = False
                    End If
                    UpdateMenuDisplay()
                    PreviousRange = calibrator.DMM_Range
                ElseIf e.type = SerialInputEventArgs.EventType.Remote_Data Then
                    Try
                        ' The remote text is relayed unchanged. A failure is shown only in debug
                        ' mode and otherwise dropped.
                        r_command = CType(e.value, String)
                        ' The remote link ends its lines in CRLF, the relayed one too.
                        calibrator_remote.set_term_char(vbCrLf)
                        calibrator_remote.send_command(r_command, False)
                        calibrator_remote.set_term_char(vbCrLf)

                    Catch ex As Exception
                        If debug_mode Then
                            FormMessage.ShowAutoCloseMessage("Error : HandleSerialInputEvent REMOTE_DATA" & vbCr & _
                              "Error=" & Err.Number.ToString & " : " & Err.ToString, 1, True, 600, 80)
                        End If
                    End Try
                ElseIf e.type = SerialInputEventArgs.EventType.Read_Data Then 'Handle dmm reading.
                    UpdateReadingDisplay()
                    ' Recording the range with each reading means a range change that arrives with
                    ' a reading does not trigger the clearing block further down.
                    PreviousRange = calibrator.DMM_Range

                ElseIf e.type = SerialInputEventArgs.EventType.Error_Code Then
                    FormMessage.ShowAutoCloseMessage(CType(e.value, String), 1, True, 600, 80)

                ElseIf e.type = SerialInputEventArgs.EventType.Keypad Then
                    ' Keypad events append their text to the entry label one piece at a time.
                    LabelInput.Text = LabelInput.Text & CType(e.value, String)

                ElseIf e.type = SerialInputEventArgs.EventType.Key_Backspace Then
                    ' The length guard keeps Left from receiving a negative count. For "12.5",
                    ' Left with 3 characters gives "12.".
                    If Len(LabelInput.Text) > 0 Then
                        LabelInput.Text = Microsoft.VisualBasic.Left(LabelInput.Text, Len(LabelInput.Text) - 1)
                    End If

                ElseIf e.type = SerialInputEventArgs.EventType.Key_Clear Then
                    LabelInput.Text = ""

                ElseIf e.type = SerialInputEventArgs.EventType.Key_Enter Or e.type = SerialInputEventArgs.EventType.Value Then
                    ' In number entry SerialInput gives ENTER as an empty Value event.
                    If shift_active = False Then 'Key_Enter disabled in specific numeric input menu display options (eg Frequency).
                        ' Unshifted, Enter acts only in number entry mode, where it presses menu
                        ' button 5. Shifted, it performs a reset: the message runs on its own
                        ' thread while Elements_Reset_Data and calibrator.reset run here, and Join
                        ' waits for the message thread before continuing. shift_active stays set
                        ' afterwards.
                        If NumberEntryMode = True Then
                            MenuButton(5)
                        End If
                    Else
                        Dim reset_message_thread As New System.Threading.Thread(AddressOf showresetmessage)
                        reset_message_thread.Start()
                        Elements_Reset_Data(False)
                        calibrator.reset()
                        reset_message_thread.Join()
                    End If

                ElseIf e.type = SerialInputEventArgs.EventType.Key_Shift Then
                    ' Shift is a toggle, and PanelShift mirrors it. Within this handler only
                    ' another Shift key clears it.
                    shift_active = Not shift_active
                    PanelShift.Visible = shift_active
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Null Then
                    set_clear_null()
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Function Then
                    ' Function keys are ignored while shift is active. Otherwise MenuLock,
                    ' frequency mode and shunt mode are cleared before the key value is examined.
                    If shift_active = False Then
                        MenuLock = False
                        calibrator.Frequency_Mode = False
                        Shunt_Mode = False
                        ' With PRT active, values 39 and 50 do nothing more when the current range
                        ' is already a PRT range, jumping past getStatus. Otherwise they open the
                        ' PRT main page in the settings form.
                        If prt_active = True And CType(e.value, Integer) = 39 Then
                            If CalibratorLimits.isPRTRange(calibrator.DMM_Range) Then
                                GoTo continue_after_prt_mode_quit_test
                            End If
                            start_settings_mode(FormMenu.menuPages.PRT_Main)
                        ElseIf prt_active = True And CType(e.value, Integer) = 50 Then
                            If CalibratorLimits.isPRTRange(calibrator.DMM_Range) Then
                                GoTo continue_after_prt_mode_quit_test
                            End If
                            start_settings_mode(FormMenu.menuPages.PRT_Main)
                        Else  'prt not active.
                            ' Fix truncates e.value before conversion. For 5, 22, 14 and 27 the
                            ' key value itself becomes the range number. For 47 and 36 a named
                            ' range is used. Except for 27, the range changes only when the
                            ' current function differs, so pressing the same function key again
                            ' keeps the present range and autorange setting. Values with no Case
                            ' reach only getStatus.
                            Select Case CType(Fix(e.value), Integer)
                                Case 5
                                    If Not calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.DCV Then
                                        calibrator.set_range(Fix(e.value))
                                        calibrator.set_auto_range(True)
                                    End If
                                Case 22
                                    If Not calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.ACV Then
                                        calibrator.set_range(Fix(e.value))
                                        calibrator.set_auto_range(True)
                                    End If
                                Case 47
                                    If Not calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.RES2 Then
                                        calibrator.set_range(R_10MR_2W)
                                        calibrator.set_auto_range(True)
                                    End If
                                Case 36
                                    If Not calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.RES4 Then
                                        calibrator.set_range(R_100kR_4W)
                                        calibrator.set_auto_range(True)
                                    End If
                                Case 14
                                    If Not calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.DCI Then
                                        calibrator.set_range(Fix(e.value))
                                        calibrator.set_auto_range(True)
                                    End If
                                Case 27 'Freq function doesn't set an absolute range, use "frq" to select freq mode.
                                    calibrator.set_range(Fix(e.value))
                                    calibrator.set_auto_range(True)
                                Case 999 'CD131 Clear Frequency Mode
                                    calibrator.set_frequency_function("")
                                Case 64
                                    ' Both Contains calls are evaluated because Or does not
                                    ' short-circuit. On matching model numbers the option is
                                    ' reported as absent and the range is left unchanged.
                                    If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                                        FormMessage.ShowAutoCloseMessage(translate("Option not fitted"), 2, False, 600, 80)
                                    Else
                                        calibrator.set_range(R_Thermocouple)
                                    End If
                                Case 39
                                    If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                                        FormMessage.ShowAutoCloseMessage(translate("Option not fitted"), 2, False, 600, 80)
                                    End If
                            End Select
                            ' Runs after every Case, including those that changed nothing, so
                            ' range information is refreshed on each unshifted non-PRT function
                            ' key.
                            calibrator.getStatus()   'Update Range information
                        End If
continue_after_prt_mode_quit_test:
                    End If
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Function_Select Then
                    ' Unshifted, this opens the function menu unless the model number matches.
                    ' Shifted, it shows only a fixed message.
                    If shift_active = False Then
                        If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                            FormMessage.ShowAutoCloseMessage(translate("Options not fitted"), 2, False, 600, 80)
                        Else
                            start_settings_mode(FormMenu.menuPages.FunctionMenu)
                        End If
                    Else 'shift_active = true
                        FormMessage.ShowAutoCloseMessage("HELP FUNCTION UNDER DEVELPOMENT", 1, True, 600, 80)
                    End If
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Menu Then
                    start_settings_mode(FormMenu.menuPages.SettingsMenu)
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Digits Then
                    MenuLock = True
                    SetMenuPage(menuPages.config_digits)
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Filter Then
                    MenuLock = True
                    SetMenuPage(menuPages.config_filter_P1)
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Trig Then
                    MenuLock = True
                    SetMenuPage(menuPages.config_trigger)
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Config Then
                    ' Config works only unshifted. MenuLock is set even for functions with no
                    ' matching Case, which leave the menu page unchanged. With PRT active the PRT
                    ' configuration page is opened in the settings form as well.
                    If shift_active = False Then
                        MenuLock = True
                        Select Case calibrator.getFunction(calibrator.DMM_Range)
                            Case CalibratorLimits.DMMFunctions.RES2
                                SetMenuPage(menuPages.config_res_2)
                            Case CalibratorLimits.DMMFunctions.RES4
                                SetMenuPage(menuPages.config_res_4)
                            Case CalibratorLimits.DMMFunctions.DCV, CalibratorLimits.DMMFunctions.DCI
                                SetMenuPage(menuPages.config_general)
                            Case CalibratorLimits.DMMFunctions.ACV, CalibratorLimits.DMMFunctions.ACI
                                SetMenuPage(menuPages.config_ac)
                            Case Else
                                'NO DEFAULT
                        End Select

                        If prt_active = True Then
                            start_settings_mode(FormMenu.menuPages.PRT_Config)
                        End If
                    End If
                ElseIf e.type = SerialInputEventArgs.EventType.Key_Term Then
                    ' Unshifted, checks run in order: model number first, then electrometer
                    ' resistance function or electrometer current range, and only then does the
                    ' terminals page open.
                    If shift_active = False Then
                        If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                            FormMessage.ShowAutoCloseMessage(translate("Option Not Fitted"), 2, False, 600, 80)
                        ElseIf calibrator.getFunction(calibrator.DMM_Range) = CalibratorLimits.DMMFunctions.ELECTRO_R _
                            Or CalibratorLimits.isElectro_I_Range(calibrator.DMM_Range) Then
                            FormMessage.ShowAutoCloseMessage("Input menu disabled in Electrometer Mode", 2, False, 600, 80)
                        Else
                            MenuLock = True
                            SetMenuPage(menuPages.config_terminals)
                        End If
                    End If
                ElseIf e.type = SerialInputEventArgs.EventType.Menu And CType(e.value, Integer) < 7 Then
                    ' Menu values 0 to 6 are passed, truncated by Fix, straight to MenuButton.
                    MenuButton(CType(Fix(e.value), Integer))
                End If
            End If
            ' In auto trigger, or while a reading is pending, a filter above 4 starts the sample
            ' countdown, unless the timer already runs or the null-sample maths setting is "1".
            ' Filters 5, 6, 7 and 8 show 4, 8, 16 and 32 s, doubling per step. Other values leave
            ' the old text behind the colour change. Once the timer is enabled, later events skip
            ' this block until it is disabled elsewhere. Manual trigger with nothing pending shows
            ' HOLD.
            If calibrator.trigger_Mode = Calibrator.TriggerMode.Trigger_Auto Or _
                calibrator.get_next_reading = True Then
                If calibrator.DMM_Filter > 4 And _
                    TimerSample.Enabled = False And _
                    Maths_Settings(4, 1) <> "1" Then
                    'Suppresses Sample Timer if Maths_Settings(4, 1) = "1" = [null sample]
                    If LabelInfoSample.ForeColor <> TransBlueColour Then LabelInfoSample.ForeColor = TransBlueColour
                    Dim sample_text As String = ""
                    If calibrator.trigger_Mode = Calibrator.TriggerMode.Trigger_Auto Then
                        sample_text = "SMPL:"
                    Else
                        sample_text = "TRG:"
                    End If
                    Select Case calibrator.DMM_Filter
                        Case 5
                            LabelInfoSample.Text = sample_text & "4s"
                        Case 6
                            LabelInfoSample.Text = sample_text & "8s"
                        Case 7
                            LabelInfoSample.Text = sample_text & "16s"
                        Case 8
                            LabelInfoSample.Text = sample_text & "32s"
                    End Select
                    ' Resets the countdown before the timer starts so the first tick counts from
                    ' zero.
                    time_until_sample = 0
                    TimerSample.Enabled = True
                End If
            Else
                If LabelInfoSample.Text <> "HOLD" Then
                    LabelInfoSample.Text = "HOLD"
                End If
            End If

            ' One reply is sent per request and the flag is cleared. For example, the format
            ' gives "1.2345E3" for 1234.5 and "1.2E-4" for 0.00012. The exponent sign appears
            ' only when negative. A reading triggered in manual mode is answered once it is taken.
            If trigger_remote_reading And Not calibrator.get_next_reading Then
                ' A reply is sent only when a remote reading was requested and no reading is still
                ' pending. Frequency mode answers with the frequency, and any other mode answers
                ' with the calculated reading, not the raw one.
                If calibrator.Frequency_Mode Then
                    calibrator_remote.send_command(Format(calibrator.DMM_Frequency, "0.0##############E-0#"), False)
                    trigger_remote_reading = False
                Else
                    calibrator_remote.send_command(Format(calibrator.calculated_reading, "0.0##############E-0#"), False)
                    trigger_remote_reading = False
                End If
            End If 'listenToSerialInput

            ' PreviousRange is not updated here. This block reacts only to changes that the
            ' dispatch branches above did not already record, and it clears the list only when it
            ' holds entries.
            If PreviousRange <> calibrator.DMM_Range Then
                If calibrator.DMM_Reading_List.Count > 0 Then
                    calibrator.DMM_Reading_List.Clear()
                    calibrator.DMM_Reading_List.TrimExcess()
                End If
                UpdateRangeDisplay()
            End If
            ' A change of function group, as opposed to a range change within one function, also
            ' resets the element data.
            If Not calibrator.getFunction(PreviousRange) = calibrator.getFunction(calibrator.DMM_Range) Then
                Elements_Reset_Data(False)
            End If

            ' The indicator follows Calibration_Mode after every event, including events seen
            ' while dispatch is off.
            If calibrator.Calibration_Mode = True Then
                calModeIndicator.Visible = True
            Else
                calModeIndicator.Visible = False
            End If

        Catch ex As Exception
            'Do nothing as error has occured in display routine (MenuButton etc), but still want to process serial commands.
        End Try
    End Sub

    ''' <summary>
    ''' Target of the thread started when Enter is pressed with shift active. It runs alongside the
    ''' reset so the message appears while the reset proceeds.
    ''' </summary>
    Private Sub showresetmessage()
        FormMessage.ShowAutoCloseMessage(translate("Multimeter Resetting") & "...", 2, True, 600, 80)
    End Sub
    ''' <summary>
    ''' Runs on its own thread, started by set_clear_null for electrometer resistance ranges. It
    ''' sends "D6", pauses 100 ms and sends "F3", then writes the null entries below.
    ''' </summary>
    Private Sub electrometerNullMessage()
        FormMessage.ShowAutoCloseMessage(translate("Setting Infinity") & "...", 60, True, 600, 80)
        calibrator.send_command("D6", True)
        System.Threading.Thread.Sleep(100)
        calibrator.send_command("F3", True)


        ' All four entries get the same tiny non-zero value, only for terminal index 0. The "= 0"
        ' test in set_clear_null would therefore treat them as holding a null.
        null_settings(59, 0, 0) = 0.00000000001
        null_settings(58, 0, 0) = 0.00000000001
        null_settings(57, 0, 0) = 0.00000000001
        null_settings(56, 0, 0) = 0.00000000001

    End Sub


    ''' <summary>
    ''' Disabling then re-enabling a Windows Forms timer restarts its interval from zero, so the
    ''' backlight timeout counts from now. Clearing keypress_detected stops the next serial event
    ''' from restarting it again.
    ''' </summary>
    Public Sub reset_backlight_timeout()
        TimerSave.Enabled = False
        TimerSave.Enabled = True
        keypress_detected = False
    End Sub


    ''' <summary>
    ''' On electrometer resistance ranges this enables autorange, sends "n" and starts the message
    ''' thread, without touching null_settings here. On other ranges each range and terminal pair
    ''' has its own entry. A zero entry stores calculated_reading, and a non-zero entry or
    ''' force_clear_null clears it. For example, a first press stores 0.0123 and a second clears it.
    ''' If the reading is exactly 0, the stored zero means the next press sets again rather than
    ''' clears.
    ''' </summary>
    Public Sub set_clear_null(Optional ByVal force_clear_null As Boolean = False)
        'By default, the function toggles the null setting if the no force is applies when clearing the null.
        'This stops cycling through settings when pressing null key repeatedly during use.
        If CalibratorLimits.isElectrometerResistanceRange(calibrator.DMM_Range) = True Then
            calibrator.set_auto_range(True)
            calibrator.send_command("n", True)
            Dim infinity_message_thread As New System.Threading.Thread(AddressOf electrometerNullMessage)
            infinity_message_thread.Start()
        Else
            If null_settings(calibrator.DMM_Range, 0, calibrator.DMM_Terminals) = 0 And force_clear_null = False Then
                null_settings(calibrator.DMM_Range, 0, calibrator.DMM_Terminals) = calibrator.calculated_reading
                ' The message shows the displayed text of LabelReading, not the stored number, so
                ' the two can differ in formatting.
                FormMessage.ShowAutoCloseMessage("Null Set to " & LabelReading.Text, 1, True, 600, 80)
            Else
                null_settings(calibrator.DMM_Range, 0, calibrator.DMM_Terminals) = 0
                FormMessage.ShowAutoCloseMessage("Null Cleared", 1, True, 600, 80)

            End If
        End If
    End Sub

    Private Sub start_multimeter_mode()
        Try

        Catch ex As Exception
            If debug_mode Then
                FormMessage.ShowAutoCloseMessage(ex.ToString, 3, True, 600, 80)
            End If
        End Try
    End Sub

#End Region

#Region " SCREEN OTHER MODES "

    ''' <summary>
    ''' Registered by start_settings_mode as the menu form's close callback, it undoes that method's
    ''' "J0" and dispatch stop. With PRT active, "J1" is sent a second time after 100 ms. The range
    ''' display is redrawn only outside remote mode. Returns True on success; after a caught
    ''' exception it falls through with the Boolean default, False.
    ''' </summary>
    Public Function ResumeWhenOtherFormCloses() As Boolean
        Try
            Me.Refresh()
            Me.listenToSerialInput = True
            calibrator.send_command("J1", True)
            If prt_active = True Then
                System.Threading.Thread.Sleep(100)
                calibrator.send_command("J1", True)
            End If
            If calibrator.remoteMode = False Then
                UpdateRangeDisplay()
            End If
            ' A function chosen while the other form was open runs now; with none pending, the
            ' panels are rebuilt instead.
            If selected_function <> RemoteFunctions.None Then
                start_function_mode()
            Else
                Elements_Init_Panels()
            End If
            ' The backlight timer is reconfigured only when its interval no longer matches
            ' hour_to_ms of the current timeout, avoiding a restart otherwise.
            If TimerSave.Interval <> hour_to_ms(Backlight_Timeout) Then
                set_backlight_timeout()
            End If

            Return True
        Catch ex As Exception
            If debug_mode Then
                FormMessage.ShowAutoCloseMessage("A problem occurred whilst processing function selection [MainForm]", 3, True, 600, 80)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Quit callback for the menu form: closing this form ends the main window, and the False
    ''' result marks that nothing resumes.
    ''' </summary>
    Public Function QuitWhenOtherFormCloses() As Boolean
        Me.Close()
        Return False
    End Function

    ''' <summary>
    ''' Creates the menu form sharing this form's calibrator, serialInput and calibrator_remote,
    ''' sends "J0" and stops dispatch. Show is non-modal and returns at once. Resumption happens
    ''' only through the registered callbacks, so both must be set before Show.
    ''' </summary>
    Private Sub start_settings_mode(Optional ByVal ForceMenuPage As FormMenu.menuPages = FormMenu.menuPages.SettingsMenu, _
                                           Optional ByVal ForceInputMode As String = "")
        Dim menuForm As New FormMenu(calibrator, serialInput, calibrator_remote, ForceMenuPage, ForceInputMode)
        calibrator.send_command("J0", True)
        Me.listenToSerialInput = False
        menuForm.RunOnClose(AddressOf ResumeWhenOtherFormCloses)
        menuForm.RunOnQuit(AddressOf QuitWhenOtherFormCloses)
        menuForm.Show()
    End Sub

    ''' <summary>
    ''' Acts once on selected_function and then resets it to None. For PRT it reopens the settings
    ''' form, which stops dispatch again. When that form closes, ResumeWhenOtherFormCloses finds
    ''' None and rebuilds the panels instead of looping back here.
    ''' </summary>
    Public Sub start_function_mode()
        If selected_function = RemoteFunctions.TC Then
            'Change TC Reference.
            calibrator.set_tc_range(calibrator.thermocouple_type, calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)

        ElseIf selected_function = RemoteFunctions.PRT Then
            start_settings_mode(FormMenu.menuPages.PRT_Main)

        ElseIf selected_function = RemoteFunctions.pA Then
            calibrator.set_range(R_10nA_DC)
        ElseIf selected_function = RemoteFunctions.High_Res Then
            calibrator.set_range(R_10uA_Elec)
            calibrator.set_electro_voltage(0.0)
        ElseIf selected_function = RemoteFunctions.Shunt_Mode_DC Then
            calibrator.set_range(R_1V_DC)
            SetMenuPage(menuPages.shunt_mode)
        ElseIf selected_function = RemoteFunctions.Shunt_Mode_AC Then
            calibrator.set_range(R_1V_AC)
            SetMenuPage(menuPages.shunt_mode)
        ElseIf selected_function = RemoteFunctions.SetMathsDisplay Then
            SetupMathsDisplay()
        ElseIf selected_function = RemoteFunctions.DCV Then
            calibrator.set_range(R_1000V_DC)
        ElseIf selected_function = RemoteFunctions.Configure_Backlight Then
            set_backlight_timeout()
        ElseIf selected_function = RemoteFunctions.Activate_Screensaver Then
            ' The screen saver is shown and repainted, and TimerSave is then disabled so no
            ' timeout fires while it is active.
            SetScreenSave(True)

            Application.DoEvents()
            TimerSave.Enabled = False
        ElseIf selected_function = RemoteFunctions.SetDisplayTriggerMode Then
            ' The trigger page is forced only in manual trigger mode; in auto mode this selection
            ' does nothing.
            If calibrator.trigger_Mode = Calibrator.TriggerMode.Trigger_Manual Then
                MenuLock = True
                SetMenuPage(menuPages.config_trigger)
            End If
        ElseIf selected_function = RemoteFunctions.Set_Remote Then
            SetMenuPage(menuPages.Remote)
        End If
        selected_function = RemoteFunctions.None
    End Sub

#End Region

#Region " TIMERS "

    Private Sub set_system_date()

    End Sub

    ''' <summary>
    ''' The interval is set from hour_to_ms(3) on each tick, so the timer's initial interval applies
    ''' only to the first tick.
    ''' </summary>
    Private Sub TimerUnlock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUnlock.Tick
        TimerUnlock.Interval = hour_to_ms(3)
        Application.DoEvents()
        check_activation()

    End Sub

#End Region

#Region " EXTERNAL RESPONSE HANDLING "

    ''' <summary>
    ''' Appends "COMMAND=" and the raw command to a fixed base address. The request is sent by
    ''' GetResponse after a 500 ms pause, and progress messages are shown along the way. Returns the
    ''' status description, or an empty string on any failure.
    ''' </summary>
    Public Function sendCommandHTTP(ByVal command As String) As String
        Dim return_value As String = ""
        Try
            FormMessage.ShowAutoCloseMessage("Sending : " & command, 1, True, 600, 80)
            Dim new_request As System.Net.WebRequest = WebRequest.Create("http://192.168.1.171/" & _
            "COMMAND=" & command)
            System.Threading.Thread.Sleep(500)
            FormMessage.ShowAutoCloseMessage("Loading Response", 1, True, 600, 80)
            Dim new_response As System.Net.WebResponse = new_request.GetResponse

            FormMessage.ShowAutoCloseMessage("Reading Response", 1, True, 600, 80)
            Dim response As HttpWebResponse

            response = CType(new_response, HttpWebResponse)
            ' StatusDescription is the HTTP status text of the response, not its body, so callers
            ' receive only that text.
            return_value = response.StatusDescription
            FormMessage.ShowAutoCloseMessage("Response = " & return_value, 1, True, 600, 80)
            new_response.Close()
        Catch ex As Exception
            If debug_mode Then
                FormMessage.ShowAutoCloseMessage("An error occurred during SSG communication.", 3, True, 600, 80)
            End If
        End Try
        Return return_value
    End Function

#End Region

    ''' <summary>
    ''' Creates LangPath if needed, deletes every .dmmlang file in it, then copies each .dmmlang
    ''' file from sourceDIR, overwriting. The result is True only when at least one source file was
    ''' found. An empty source leaves the directory emptied and returns False.
    ''' </summary>
    Private Function ImportLanguages(ByVal sourceDIR As String, Optional ByVal DeleteFiles As Boolean = False) As Boolean
        'For now only overwrites current files in language dir.
        Try
            If Not Directory.Exists(LangPath) Then
                Directory.CreateDirectory(LangPath)
            End If
            Dim fileNames As String() = Directory.GetFiles(LangPath, "*.dmmlang")
            For Each langfile As String In fileNames
                If File.Exists(langfile) Then
                    File.Delete(langfile)
                End If
            Next langfile


            fileNames = Directory.GetFiles(sourceDIR, "*.dmmlang")
            For Each langfile As String In fileNames
                Dim temp_info As New FileInfo(langfile)
                If File.Exists(langfile) Then
                    ' The target path is built with a backslash separator and the source file's
                    ' bare name, so files from sourceDIR land directly in LangPath.
                    File.Copy(langfile, LangPath & "\" & temp_info.Name, True)
                End If
                ImportLanguages = True
            Next langfile
        Catch ex As Exception
            If debug_mode Then
                FormMessage.ShowAutoCloseMessage("A problem occurred while importing languages.", 3, True, 600, 80)
            End If
        End Try
    End Function

#Region "Menu Buttons"

    ''' <summary>
    ''' Opens the settings form on its default page, with the same dispatch pause and resume as the
    ''' other entry points.
    ''' </summary>
    Private Sub ButtonMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        start_settings_mode()
    End Sub

#End Region


End Class

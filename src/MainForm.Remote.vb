Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for each serial line received while remote control is active. It routes the text by the
    ''' current emulation mode. It may forward it to the instrument through calibrator.send_command,
    ''' or answer the controller through calibrator_remote.send_command, or change local state and
    ''' the display. Any exception thrown anywhere in the handler, including by the numeric
    ''' conversions below, is caught at the end of the method. The rest of that command is then
    ''' abandoned, including the remote status update.
    ''' </summary>
    Public Sub HandleSerialInputEvent_remote(ByVal e As SerialInputEventArgs)
        Try
            ' Stays empty when no event data arrives, so a Nothing argument is treated like a
            ' blank line by the branches below.
            Dim rx_data As String = "" ' rx buffer

            ' The serial event can arrive on a worker thread, but the handler touches form
            ' controls, timers and message boxes, so it must run on the thread that owns the form.
            If Me.InvokeRequired Then
                ' The delegate points back at this same method, so the re-entrant call finds
                ' InvokeRequired false and takes the Else branch on the UI thread.
                Dim d As New SerialCommandCallback_remote(AddressOf HandleSerialInputEvent_remote)
                ' Invoke is synchronous, so the serial thread waits here until the whole command
                ' has been handled on the UI thread.
                Me.Invoke(d, New Object() {e})
            Else
                ' A Nothing argument leaves rx_data empty. The USB recorder below still receives
                ' that empty string.
                If e Is Nothing Then
                Else
                    ' Every later test works on rx_data. A few forwarding branches send e.value
                    ' directly, which holds the same text because it was copied here.
                    rx_data = e.value ' put the received value into the string
                End If

                ' record the serial command to USB if it has been configured
                recordSerialCommandToUsb(rx_data)
                ' The line has already been passed to the USB recorder, whatever it contains. The
                ' emulation switch is checked here in every mode, before the mode dispatch, so the
                ' Select below already sees any newly chosen mode. In non-RCMODE_3458A modes the
                ' same text also reaches the SYST: branch further down, where none of its
                ' sub-tests match.
                If UCase(rx_data).Contains("SYSTEM:EMULATION") Then
                    ' A query returns the name of the current mode followed by CR/LF. If the mode
                    ' is none of the four listed, no reply is sent at all.
                    If UCase(rx_data).Contains("?") Then
                        ' Calibrator and calibrator are the same identifier here because Visual
                        ' Basic ignores letter case.
                        Select Case Calibrator.RemoteCommandMode
                            Case RCMODE_8100 : calibrator_remote.send_command("81XX" & vbCrLf, False)
                            Case RCMODE_3458A : calibrator_remote.send_command("3458A" & vbCrLf, False)
                            Case RCMODE_8508A : calibrator_remote.send_command("8508A" & vbCrLf, False)
                            Case RCMODE_1281 : calibrator_remote.send_command("1281" & vbCrLf, False)
                        End Select
                    Else
                        ' Select Case True takes the first matching Case only. A line naming
                        ' several modes therefore selects the earliest of 81XX, 3458A, 8508A and
                        ' 1281.
                        Select Case True
                            ' Each mode change is followed by a two-second auto-closing banner
                            ' that confirms the new mode on screen.
                            Case UCase(rx_data).Contains("81XX")
                                calibrator.set_emulation_mode(RCMODE_8100)
                                FormMessage.ShowAutoCloseMessage("Set 81XX Command Mode", 2, True, 600, 80)
                            Case UCase(rx_data).Contains("3458A")
                                calibrator.set_emulation_mode(RCMODE_3458A)
                                FormMessage.ShowAutoCloseMessage("Set 3458A Command Mode", 2, True, 600, 80)
                            Case UCase(rx_data).Contains("8508A")
                                calibrator.set_emulation_mode(RCMODE_8508A)
                                FormMessage.ShowAutoCloseMessage("Set 8508A Command Mode", 2, True, 600, 80)
                            Case UCase(rx_data).Contains("1281")
                                calibrator.set_emulation_mode(RCMODE_1281)
                                FormMessage.ShowAutoCloseMessage("Set 1281 Command Mode", 2, True, 600, 80)
                        End Select
                    End If
                End If

                ' This is the main dispatch. The first three modes share one long ElseIf chain in
                ' which only the first matching test runs. Test order therefore decides ownership,
                ' because many tests are substring matches that overlap.
                Select Case Calibrator.RemoteCommandMode
                    Case RCMODE_8100, RCMODE_8508A, RCMODE_1281 'Modes other than 3458A
                        ' This must be an exact match after upper-casing, so text such as "READ?
                        ' 1" does not hit this branch. It only flags the reading. The actual
                        ' reading is produced elsewhere when trigger_remote_reading is seen.
                        If UCase(rx_data) = "READ?" Then 'The rest of the code after the ? is irrelevant, even in original 8100 code
                            trigger_remote_reading = True
                        ElseIf rx_data.IndexOf("a") = 0 Then 'answer the controller Query
                            ' The "/" and ":" in a custom .NET format string are the culture's
                            ' date and time separators, so the exact characters sent depend on the
                            ' machine's regional settings.
                            Dim result_s As String = Now.ToString("dd/MM/yy HH:mm:ss")
                            ' Answer Date and Time
                            calibrator_remote.send_command(result_s, False)
                            ' "*0" is sent after the date and time, matching the acknowledgement
                            ' other branches send after handled commands.
                            calibrator_remote.send_command("*0", False)

                        ElseIf rx_data.IndexOf("A") = 0 Then ' change the date
                            ' Any line beginning with uppercase "A" ends in this branch. It does
                            ' nothing unless calibration mode is on, the DMM is unlocked and the
                            ' line is exactly seven characters long. Commands such as those
                            ' starting "ACV" never reach the later branches.
                            If (calibrator.Calibration_Mode = True) Then ' only change the date while we are in calibration mode
                                If Not DMM_locked Then
                                    ' A, day, month, year, (last2 digits only)
                                    ' first make sure that the length is exactly 7 chars
                                    If (rx_data.Length = 7) Then
                                        ' extract the sub strings
                                        Dim myDay As Integer = Convert.ToInt16(rx_data.Substring(1, 2))
                                        ' The layout is "A" then two digits each for day, month
                                        ' and two-digit year, at positions 1, 3 and 5. A non-digit
                                        ' pair makes Convert.ToInt16 throw, and the outer Catch
                                        ' then silently drops the command.
                                        Dim myMonth As Integer = Convert.ToInt16(rx_data.Substring(3, 2))
                                        Dim myYear As Integer = Convert.ToInt16(rx_data.Substring(5, 2))

                                        ' The banner shows the parsed integers, so leading zeros
                                        ' are lost. A day given as "05" displays as 5.
                                        FormMessage.ShowAutoCloseMessage("setting " & myDay.ToString & "/" & myMonth.ToString & "/" & myYear.ToString, 2, True, 600, 80)

                                        ' The values are passed as parsed, with no range check in
                                        ' this method. What happens to a month of 13 is up to
                                        ' SetDate.
                                        SetDate(myDay, myMonth, myYear)  'Change the date to the new calibration date
                                    End If
                                End If
                            End If
                        ElseIf rx_data = "v" Then ' fake output of voltage
                            ' The single "v" is forwarded unchanged to the instrument with no "*0"
                            ' reply to the controller.
                            calibrator.send_command(e.value, True)
                        ElseIf rx_data = "t" Then ' trigger a reading
                            ' In manual trigger a new reading is taken first, as the TRIGGER soft key takes it.
                            If calibrator.trigger_Mode = Calibrator.TriggerMode.Trigger_Manual Then
                                ' In manual trigger mode the filter command is resent first, and
                                ' get_next_reading is set so that a fresh reading is taken. In
                                ' auto trigger mode only trigger_remote_reading is set.
                                calibrator.send_command("F" & calibrator.DMM_Filter, True)
                                calibrator.get_next_reading = True
                            End If
                            trigger_remote_reading = True
                        ElseIf UCase(rx_data) = "10MRCAL" Then ' 10 meg ohm range calibration
                            ' Calibration mode is set by the "K" branch below. Without it, this
                            ' command and the next are silently ignored.
                            If (calibrator.Calibration_Mode = True) Then ' only do the calibration if we are in calibration mode 
                                calibrator.cal100MRrange()
                            End If
                        ElseIf UCase(rx_data) = "10MREND" Then ' 10 meg ohm range end
                            If (calibrator.Calibration_Mode = True) Then ' only do the calibration if we are in calibration mode 
                                ' The value stored is whatever DMM_Reading holds at this moment,
                                ' so the reading must have settled before this command is sent.
                                calibrator.save10MRValue(calibrator.DMM_Reading) ' save the current DMM reading
                            End If
                        ElseIf UCase(rx_data) = "SYSTEM:CALIBRATION:BACKUP" Then ' perform backup command
                            ' Backup runs in any mode, without the calibration-mode guard used by
                            ' the neighbouring calibration commands.
                            FormMessage.ShowAutoCloseMessage("Performing calfactor backup", 1, True, 600, 80)
                            calibrator.backupCalfactors(False)
                        ElseIf (rx_data = "n") Then ' transmit the reading type ID
                            ' The lowercase "n" means two different things. In calibration mode it
                            ' is forwarded to the instrument. Otherwise it calls
                            ' set_clear_null(False). Both paths answer "*0".
                            If (calibrator.Calibration_Mode = True) Then
                                calibrator.send_command("n", True)
                                calibrator_remote.send_command("*0", False)
                            Else ' set the uart to clear or null
                                set_clear_null(False)
                                calibrator_remote.send_command("*0", False)
                            End If
                        ElseIf (rx_data = "N") Then
                            ' Uppercase "N" calls set_clear_null(True). Unlike lowercase "n", it
                            ' sends no reply.
                            set_clear_null(True)
                        ElseIf UCase(rx_data) = "*RST" Then ' perform reset command as per SCPI
                            ' The reset goes through the calibrator object rather than being
                            ' forwarded as raw text.
                            calibrator.reset()
                        ElseIf UCase(rx_data) = "*IDN?" Then ' send calibrator ID
                            ' The reply is a comma-separated identity string: maker, model,
                            ' serial, then a three-part main version, "+", and the two-part PIC
                            ' firmware version.
                            calibrator_remote.send_command("CYVONIA," & ModelNumber & "," & SerialNumber + "," & VerMain.ToString + "." + VerMajor.ToString + "." + VerMinor.ToString + "+" + PIC_VersionMajor.ToString + "." + PIC_VersionMinor.ToString, False)
                        ElseIf UCase(rx_data).Contains("K") And (UCase(rx_data).IndexOf("K") = 0) Then  ' transmit the valid calibration number to unlock calibration mode
                            ' Any line whose upper-cased form starts with "K" is forwarded to the
                            ' instrument first. The local calibration flag then changes only if
                            ' the rest of the line matches one of the two fixed values below. Any
                            ' other suffix leaves the flag unchanged.
                            calibrator.send_command(e.value, True)
                            ' Substring(1) drops the leading "K". This comparison is
                            ' case-sensitive and exact, so trailing spaces or characters prevent
                            ' calibration mode from being entered.
                            If rx_data.Substring(1) = "0324" Then
                                ' The on-screen indicator is kept in step with the flag in both
                                ' directions, so the two must always be changed together.
                                calibrator.Calibration_Mode = True
                                calModeIndicator.Visible = True
                            ElseIf rx_data.Substring(1) = "0" Then
                                ' A suffix of "0" leaves calibration mode, which disables the
                                ' calibration-only branches above.
                                calibrator.Calibration_Mode = False
                                calModeIndicator.Visible = False
                            End If
                        ElseIf UCase(rx_data) = "CALIBRATE:ELMEASURED ?" Then ' read a voltage from the calibrator
                            ' The command matches only in this exact spelling, including the space
                            ' before the question mark. The raw line is handed to read_calibrator,
                            ' and whatever it returns is relayed to the controller.
                            calibrator_remote.send_command(calibrator.read_calibrator(rx_data), False)
                        ElseIf UCase(rx_data).Contains("DISP") Then 'Handle screen save / Wakeup
                            ' Inside DISP the sub-keywords are checked in the order BACKL, CLEAN,
                            ' MSG, and only the first present is acted on.
                            If UCase(rx_data).Contains("BACKL") Then ' Screen save options 
                                ' "ON" is tested before "OFF". A line holding a "1" anywhere, for
                                ' example a digit in a longer keyword, is taken as the on form.
                                If UCase(rx_data).Contains("ON") Or rx_data.Contains("1") Then ' Screen save: Off
                                    ' Screen-save level 0 goes together with the save timer
                                    ' running. Level 1 below goes together with the timer stopped.
                                    SetScreenSave(0)
                                    TimerSave.Enabled = True
                                ElseIf UCase(rx_data).Contains("OFF") Or rx_data.Contains("0") Then ' Screen save On
                                    SetScreenSave(1)
                                    TimerSave.Enabled = False
                                Else
                                    ' This is the only DISP sub-branch that tells the operator a
                                    ' command was not understood. Nothing is sent back to the
                                    ' controller.
                                    FormMessage.ShowAutoCloseMessage(translate("Invalid command received"), 1, True, 600, 80)
                                End If
                            ElseIf UCase(rx_data).Contains("CLEAN") Then
                                ' "1" is tested before "0", so a value such as "10" counts as the
                                ' one-hour clear.
                                If rx_data.Contains("1") Then ' Screen On for 1 hour
                                    FormMessage.ShowAutoCloseMessage("Clearing Screen for ONE Hour", 1, True, 600, 80)
                                    TimerSave.Enabled = False
                                    ClearScreen(1)
                                ElseIf rx_data.Contains("0") Then ' Screen save reset
                                    ' The zero form calls ClearScreen(0) but leaves TimerSave as
                                    ' it is.
                                    ClearScreen(0)
                                End If
                            ElseIf UCase(rx_data).Contains("MSG") Then
                                '7/19/2012
                                ' DISP:MSG:START TESTING shows what follows "MSG:", START TESTING
                                Dim msg_value As String = Mid(rx_data, UCase(rx_data).IndexOf("MSG") + 5)

                                ' Display failures are swallowed here so that a bad message cannot
                                ' reach the outer handler and skip the remote status update.
                                Try
                                    ' The text following "MSG:" is taken from the raw line. Mid is
                                    ' 1-based while IndexOf is 0-based. For "DISP:MSG:HELLO",
                                    ' IndexOf gives 5 and Mid starts at position 10, which is "H",
                                    ' so "HELLO" is shown for five seconds.
                                    FormMessage.ShowAutoCloseMessage(msg_value, 5, False, 600, 80)
                                Catch ex As Exception
                                    ' error occurred  so ignore
                                End Try

                            End If
                        ElseIf (UCase(rx_data).Contains("ROUT:") Or UCase(rx_data).Contains("ROUTE:")) And Not UCase(rx_data).Contains(":SIGN") Then ' set the terminal mode; the signal lines go to the FREQ branch
                            ' The ROUT branch acts only on terminal commands. Other ROUT text is
                            ' consumed here without effect because the chain stops at this branch.
                            If (UCase(rx_data).Contains("TERM") Or UCase(rx_data).Contains("TERMINALS")) Then  ' Check for "Terminals"
                                ' Any "?" in the line turns it into a query, so a set command must
                                ' not contain one.
                                If (UCase(rx_data).Contains("?") = False) Then  ' if this is not a query
                                    ' Only one terminal is chosen: FRON, then REAR, then SCAN, in
                                    ' that order. A set command naming none of them changes
                                    ' nothing.
                                    If UCase(rx_data).Contains("FRON") Then ' Check for Front
                                        calibrator.set_terminals(calibrator.TerminalMode.Terminal_F)
                                    ElseIf UCase(rx_data).Contains("REAR") Then ' Check For Rear
                                        calibrator.set_terminals(calibrator.TerminalMode.Terminal_R)
                                    ElseIf UCase(rx_data).Contains("SCAN") Then ' Check For Scan
                                        calibrator.set_terminals(calibrator.TerminalMode.Terminal_Scan)
                                    End If
                                Else ' return the current terminal mode
                                    ' A terminal mode other than the three listed produces no
                                    ' reply.
                                    Select Case calibrator.Terminal_Mode
                                        Case calibrator.TerminalMode.Terminal_F
                                            calibrator_remote.send_command("FRONT", False)
                                        Case calibrator.TerminalMode.Terminal_R
                                            calibrator_remote.send_command("REAR", False)
                                        Case calibrator.TerminalMode.Terminal_Scan
                                            calibrator_remote.send_command("SCAN", False)
                                    End Select
                                End If
                                ' Exit Sub returns before the remote status block at the end of
                                ' the method. Terminal commands therefore do not switch to the
                                ' Remote menu page or show the remote indicators.
                                Exit Sub
                            End If
                        ElseIf UCase(rx_data).Contains("SYST:") Or UCase(rx_data).Contains("SYSTEM:") Then 'SYST:OPTIONS? or SYSTEM:OPTIONS?
                            ' Within SYST/SYSTEM the sub-keywords PASSWORD, OPTIONS and TEMP are
                            ' tried in that order. A SYSTEM line with none of them, such as the
                            ' emulation command, does nothing here.
                            If UCase(rx_data).Contains("PASSWORD") Then 'Handle PASSWORD and return value or send command to 8100
                                ' The test is Contains, so the fixed code can appear anywhere in
                                ' the line. On a match the whole line is forwarded, "*0" is
                                ' returned, and Service_Mode is set, which unlocks the OPTIONS and
                                ' MODEL writes below.
                                If rx_data.Contains("1144729") Then
                                    calibrator.send_command(e.value, True)
                                    calibrator_remote.send_command("*0", False)
                                    calibrator.Service_Mode = True
                                Else
                                    ' A wrong or missing code returns "*9" instead of "*0", and
                                    ' Service_Mode keeps its previous value.
                                    calibrator_remote.send_command("*9", False)
                                End If
                            ElseIf UCase(rx_data).Contains("OPTIONS") Then 'Handle OPTIONS and return value or send command to 8100
                                ' Queries are answered locally from getOptions and never reach the
                                ' instrument.
                                If UCase(rx_data).Contains("?") Then 'if this is a query, generate the response
                                    calibrator_remote.send_command(calibrator.getOptions(), False)
                                Else
                                    ' Outside service mode an OPTIONS set is dropped silently,
                                    ' with no reply.
                                    If calibrator.Service_Mode Then 'if in service mode, send the command to the 8100
                                        calibrator.send_command(e.value, True)
                                        calibrator_remote.send_command("*0", False)
                                    End If
                                End If
                            ElseIf UCase(rx_data).Contains("TEMP") Then 'Handle TEMPERATURE and return value
                                If UCase(rx_data).Contains("?") Then 'if this is a query, generate the response
                                    calibrator_remote.send_command(calibrator.Get_Internal_Temperature(), False)
                                End If
                            End If
                        ElseIf UCase(rx_data).Contains("MODEL") Then
                            'CODE FOR HANDLING MODEL INFO
                            If calibrator.Service_Mode Then 'if in service mode, send the command to the 8100
                                ' After forwarding and acknowledging, readId is called so that
                                ' local identity data reflects the newly written model.
                                calibrator.send_command(e.value, True)
                                calibrator_remote.send_command("*0", False)
                                calibrator.readId()
                            End If
                        ElseIf UCase(rx_data).Contains("493RESETNOW") Then ' reset cal box
                            ' Closing the main form ends the handler on the spot. The remote
                            ' status block below still runs unless the close ends the application
                            ' first.
                            Me.Close()
                        ElseIf UCase(rx_data).Contains("ELECTROMETER:VOLTAGE") Then  ' set the electrometer voltage
                            ' Replace is case-sensitive on the raw line, while the test above used
                            ' upper case. Lowercase input therefore keeps its prefix,
                            ' Convert.ToInt16 throws, and the outer Catch drops the command.
                            Dim trimmed_data As String = Trim(rx_data.Replace("ELECTROMETER:VOLTAGE", ""))
                            ' Accepted values are whole numbers 0 to 300 inclusive. For example,
                            ' "ELECTROMETER:VOLTAGE 150" sets 150, while "ELECTROMETER:VOLTAGE
                            ' 400" falls to the Else branch and sets 0.
                            If Convert.ToInt16(trimmed_data) > -1 AndAlso Convert.ToInt16(trimmed_data) < 301 Then
                                calibrator.set_electro_voltage(Convert.ToSingle(trimmed_data))
                            Else
                                calibrator.set_electro_voltage(0)
                                ' Only the out-of-range path refreshes the menu display, so the
                                ' screen visibly shows the voltage was forced to 0.
                                UpdateMenuDisplay()
                            End If
                        ElseIf rx_data = "r" Then ' set the terminal mode
                            ' Single lowercase "r" and "f" are exact matches. Longer text starting
                            ' with R is handled by the range branches that follow.
                            calibrator.set_terminals(calibrator.TerminalMode.Terminal_R)
                        ElseIf rx_data = "f" Then
                            calibrator.set_terminals(calibrator.TerminalMode.Terminal_F)
                        ElseIf rx_data.Length > 1 AndAlso (UCase(rx_data(0)) = "R") AndAlso IsNumeric(rx_data(1)) Then ' set the current range
                            ' The digit test excludes "RANG…" and "ROUT…", whose second letters
                            ' are not digits. For "R12", Substring(1) gives "12" and range 12 is
                            ' set. Text such as "R1X" fails the implicit Integer conversion and is
                            ' dropped by the outer Catch.
                            Dim rng_cmd As Integer = rx_data.Substring(1)
                            calibrator.set_range(rng_cmd)
                        ElseIf UCase(rx_data).Contains("RANG") Then ' new command format
                            ' This branch owns every remaining line containing RANG, including
                            ' FREQ and FUNC forms that also contain it. The later FREQ and FUNC
                            ' branches therefore never see RANG commands. AUTO is tested first,
                            ' then "?", then the set form.
                            If UCase(rx_data).Contains("AUTO") Then ' check for "Auto"
                                ' "ON"/"1" is tested before "OFF"/"0", so a query that also
                                ' contains a 1, such as "RANG:AUTO1?", is taken as a set.
                                If (UCase(rx_data).Contains("ON")) Or rx_data.Contains("1") Then ' Auto range on
                                    calibrator.set_auto_range(True)
                                ElseIf (UCase(rx_data).Contains("OFF")) Or rx_data.Contains("0") Then ' Auto range off
                                    calibrator.set_auto_range(False)
                                ElseIf (rx_data.Contains("?")) Then ' Respond with Current Auto Range Status
                                    ' The reply is "1" only when DMM_Autorange equals 1. Any other
                                    ' value reports "0".
                                    If calibrator.DMM_Autorange = 1 Then
                                        calibrator_remote.send_command("1", False)
                                    Else
                                        calibrator_remote.send_command("0", False)
                                    End If
                                End If
                            ElseIf UCase(rx_data).Contains("?") Then
                                ' Send the response to ?Rang e.g. DCV 1e+0
                                Dim response_string As String = ""
                                ' This maps the current range number to a function name. The shunt
                                ' and PRT flags change the name for the voltage and 4-wire or
                                ' 2-wire resistance groups. A range number outside every listed
                                ' group leaves the name empty, so the reply is just a space and
                                ' the maximum.
                                Select Case calibrator.DMM_Range
                                    Case 1 To 5
                                        If Not Shunt_Mode Then
                                            response_string = "DCV"
                                        Else
                                            response_string = "XCURR DC"
                                        End If
                                    Case 18 To 22
                                        If Not Shunt_Mode Then
                                            response_string = "ACV"
                                        Else
                                            response_string = "XCURR AC"
                                        End If
                                    Case 6 To 16
                                        response_string = "DCI"
                                    Case 23 To 29
                                        response_string = "ACI"
                                    Case 44 To 54
                                        If prt_active Then
                                            response_string = "RTD"
                                        Else
                                            response_string = "RES"
                                        End If
                                    Case 70 To 71
                                        response_string = "RES"
                                    Case 56 To 59
                                        response_string = "RES"
                                    Case 33 To 41
                                        If prt_active Then
                                            response_string = "FRTD"
                                        Else
                                            response_string = "FRES"
                                        End If
                                End Select
                                ' The range maximum is written as one digit, one decimal and an
                                ' exponent. For example, a maximum of 10 is sent as "1.0E+1",
                                ' giving a reply such as "DCV 1.0E+1".
                                Dim rangeMax As String = CalibratorLimits.rangeMax(calibrator.DMM_Range).ToString("0.0E+0")
                                response_string = response_string + " " + rangeMax

                                calibrator_remote.send_command(response_string, False)
                            Else ' handle this as a set range command
                                ' Always true inside this branch. The Select below then switches
                                ' the function first, by assigning DMM_Range directly, before any
                                ' numeric range is chosen.
                                If UCase(rx_data).Contains("RANG") Then
                                    ' The first matching case wins, so the order matters. XCURR:AC
                                    ' must come before plain XCURR, and FRES before RES, because
                                    ' "FRES" also contains "RES".
                                    Select Case (True) ' different format of range
                                        ' Shunt (XCURR) forms map to the 1 V AC or DC ranges.
                                        ' Unlike the FUNC branch further down, these assignments
                                        ' do not set Shunt_Mode or call start_function_mode.
                                        Case (UCase(rx_data).Contains("XCURRENT:AC")) Or (UCase(rx_data).Contains("XCURR:AC"))
                                            calibrator.DMM_Range = R_1V_AC
                                        Case (UCase(rx_data).Contains("XCURR")) Or (UCase(rx_data).Contains("XCURRENT")) Or (UCase(rx_data).Contains("XCURR:DC")) Or (UCase(rx_data).Contains("XCURRENT:DC"))
                                            calibrator.DMM_Range = R_1V_DC
                                        Case (UCase(rx_data).Contains("DCV")) Or (UCase(rx_data).Contains("VOLT:DC")) Or (UCase(rx_data).Contains("VOLTAGE:DC"))
                                            calibrator.DMM_Range = R_1000V_DC
                                        Case (UCase(rx_data).Contains("ACV")) Or (UCase(rx_data).Contains("VOLT:AC")) Or (UCase(rx_data).Contains("VOLTAGE:AC"))
                                            calibrator.DMM_Range = R_1000V_AC
                                        Case (UCase(rx_data).Contains("DCI")) Or (UCase(rx_data).Contains("CURR:DC")) Or (UCase(rx_data).Contains("CURRENT:DC"))
                                            calibrator.DMM_Range = R_1A_DC
                                        Case (UCase(rx_data).Contains("ACI")) Or (UCase(rx_data).Contains("CURR:AC")) Or (UCase(rx_data).Contains("CURRENT:AC"))
                                            calibrator.DMM_Range = R_1A_AC
                                        Case (UCase(rx_data).Contains("FRES"))
                                            calibrator.DMM_Range = R_100kR_4W
                                        Case (UCase(rx_data).Contains("RES"))
                                            calibrator.DMM_Range = R_1GR_2W
                                        Case (UCase(rx_data).Contains("TEMP")) Or (UCase(rx_data).Contains("TC")) Or (UCase(rx_data).Contains("THERMOCOUPLE"))
                                            calibrator.DMM_Range = R_Thermocouple
                                        Case (UCase(rx_data).Contains("PRT")) Or (UCase(rx_data).Contains("RTD"))
                                            calibrator.DMM_Range = R_1kR_PRT
                                        Case (UCase(rx_data).Contains("FREQ"))
                                            ' FREQ keeps the current range if it is already AC.
                                            ' Otherwise it moves to the 1000 V AC range first.
                                            ' Either way, frequency measurement is then enabled.
                                            If isACRange(calibrator.DMM_Range) Then
                                                calibrator.set_frequency_remote(True)
                                            Else
                                                calibrator.DMM_Range = R_1000V_AC
                                                calibrator.set_frequency_remote(True)
                                            End If
                                    End Select

                                End If ' end of calibrator.DMM_Range code
                                ' Deal with RANG[E] xxx command
                                Dim range_val As String = rx_data.Substring(rx_data.LastIndexOf(" ")) ' extract the last portion

                                ' range_val is everything from the last space to the end,
                                ' including that space. If the line has no space, LastIndexOf
                                ' returns -1 and Substring throws. The outer Catch then ends the
                                ' handler, after the function change above has already been made.
                                Select Case calibrator.DMM_Range
                                    Case 1 To 5 ' DCV RANGES
                                        ' Each table picks the smallest range whose full scale is
                                        ' at least the requested value. For example, " 5" in the
                                        ' DCV group selects R_10V_DC, and anything above 100
                                        ' selects R_1000V_DC.
                                        Select Case CDec(range_val)
                                            Case Is <= 0.1D
                                                calibrator.set_range(R_100mV_DC)
                                            Case Is <= 1
                                                calibrator.set_range(R_1V_DC)
                                            Case Is <= 10
                                                calibrator.set_range(R_10V_DC)
                                            Case Is <= 100
                                                calibrator.set_range(R_100V_DC)
                                            Case Else ' 1000V so only do this if 1000 vdc option is on
                                                calibrator.set_range(R_1000V_DC)
                                        End Select
                                    Case 18 To 22 ' ACV RANGES
                                        Select Case CDec(range_val)
                                            Case Is <= 0.1D
                                                calibrator.set_range(R_100mV_AC)
                                            Case Is <= 1
                                                calibrator.set_range(R_1V_AC)
                                            Case Is <= 10
                                                calibrator.set_range(R_10V_AC)
                                            Case Is <= 100
                                                calibrator.set_range(R_100V_AC)
                                            Case Else
                                                calibrator.set_range(R_1000V_AC)
                                        End Select
                                    Case 6 To 16 ' DCI RANGES
                                        Select Case CDec(range_val)
                                            ' For currents, " 0.002" passes the 1 mA test and
                                            ' lands on the 10 mA case, R_10mA_DC. Values above 10
                                            ' select R_30A_DC.
                                            Case Is <= 0.00000001D
                                                calibrator.set_range(R_10nA_DC)
                                            Case Is <= 0.0000001D
                                                calibrator.set_range(R_100nA_DC)
                                            Case Is <= 0.000001D
                                                calibrator.set_range(R_1uA_DC)
                                            Case Is <= 0.00001D
                                                calibrator.set_range(R_10uA_DC)
                                            Case Is <= 0.0001D
                                                calibrator.set_range(R_100uA_DC)
                                            Case Is <= 0.001D
                                                calibrator.set_range(R_1mA_DC)
                                            Case Is <= 0.01D
                                                calibrator.set_range(R_10mA_DC)
                                            Case Is <= 0.1D
                                                calibrator.set_range(R_100mA_DC)
                                            Case Is <= 1
                                                calibrator.set_range(R_1A_DC)
                                            Case Is <= 10 ' this just brings up a warning message
                                                calibrator.set_range(R_10A_DC)
                                            Case Else
                                                calibrator.set_range(R_30A_DC)
                                        End Select
                                    Case 23 To 29 ' ACI RANGES
                                        Select Case CDec(range_val)
                                            Case Is <= 0.0001D
                                                calibrator.set_range(R_100uA_AC)
                                            Case Is <= 0.001D
                                                calibrator.set_range(R_1mA_AC)
                                            Case Is <= 0.01D
                                                calibrator.set_range(R_10mA_AC)
                                            Case Is <= 0.1D
                                                calibrator.set_range(R_100mA_AC)
                                            Case Is <= 1
                                                calibrator.set_range(R_1A_AC)
                                            Case Is <= 10 ' this just brings up a warning message
                                                calibrator.set_range(R_10A_AC)
                                            Case Else ' this will ask you if you are sure
                                                calibrator.set_range(R_30A_AC)
                                        End Select
                                    Case 45 To 54
                                        ' In the 2-wire resistance group, a value above 1e9 does
                                        ' not pick a resistance range. It switches to R_10uA_Elec
                                        ' and turns auto range on.
                                        Select Case CDec(range_val) ' Resistance range minimum: +50E-1 Ohm, maximum: +100E+7 Ohm
                                            Case Is <= 10
                                                calibrator.set_range(R_10R_2W)
                                            Case Is <= 100
                                                calibrator.set_range(R_100R_2W)
                                            Case Is <= 1000
                                                calibrator.set_range(R_1kR_2W)
                                            Case Is <= 10000
                                                calibrator.set_range(R_10kR_2W)
                                            Case Is <= 100000
                                                calibrator.set_range(R_100kR_2W)
                                            Case Is <= 1000000
                                                calibrator.set_range(R_1MR_2W)
                                            Case Is <= 10000000
                                                calibrator.set_range(R_10MR_2W)
                                            Case Is <= 100000000
                                                calibrator.set_range(R_100MR_2W)
                                            Case Is <= 1000000000
                                                calibrator.set_range(R_1GR_2W)
                                            Case Else
                                                calibrator.set_range(R_10uA_Elec)
                                                calibrator.set_auto_range(True)
                                        End Select
                                    Case 70 To 71 'Handle the legacy ohm range
                                        Select Case CDec(range_val) ' Resistance range minimum: +50E-1 Ohm, maximum: +100E+7 Ohm
                                            Case Is <= 10
                                                calibrator.set_range(R_10R_2W)
                                            Case Is <= 100
                                                calibrator.set_range(R_100R_2W)
                                            Case Is <= 1000
                                                calibrator.set_range(R_1kR_2W)
                                            Case Is <= 10000
                                                calibrator.set_range(R_10kR_2W)
                                            Case Is <= 100000
                                                calibrator.set_range(R_100kR_2W)
                                            Case Is <= 1000000
                                                calibrator.set_range(R_1MR_2W)
                                            Case Is <= 10000000
                                                calibrator.set_range(R_10MR_2W)
                                            Case Is <= 100000000
                                                calibrator.set_range(R_100MR_2W)
                                            Case Is <= 1000000000
                                                calibrator.set_range(R_1GR_2W)
                                            Case Else
                                                calibrator.set_range(R_10uA_Elec)
                                                calibrator.set_auto_range(True)
                                        End Select
                                    Case 33 To 41
                                        'CODE FOR FORCED RESISTANCE MODE
                                        Select Case CDec(range_val) ' Resistance range minimum: +50E-1 Ohm, maximum: +100E+7 Ohm
                                            Case Is <= 1
                                                calibrator.set_range(R_1R_4W)
                                            Case Is <= 10
                                                calibrator.set_range(R_10R_4W)
                                            Case Is <= 100
                                                calibrator.set_range(R_100R_4W)
                                            Case Is <= 1000
                                                calibrator.set_range(R_1kR_4W)
                                            Case Is <= 10000
                                                calibrator.set_range(R_10kR_4W)
                                            Case Else
                                                calibrator.set_range(R_100kR_4W)
                                        End Select
                                    ' In this group the numeric token is reused as the
                                    ' cold-junction flag: a "0" anywhere in it selects manual, and
                                    ' otherwise a "1" selects auto.
                                    Case 64
                                        calibrator.set_range(R_Thermocouple)
                                        If range_val.Contains("0") Then
                                            calibrator.thermocouple_auto_cj = False
                                        ElseIf range_val.Contains("1") Then
                                            calibrator.thermocouple_auto_cj = True
                                        End If
                                        ' The single character after the last colon is taken as
                                        ' the thermocouple type. For text ending ":K" it is "K".
                                        ' With no colon the index becomes 0, so the first
                                        ' character of the line is tested instead.
                                        Dim tc_type As String = rx_data(rx_data.LastIndexOf(":") + 1) ' look for the thermocouple type
                                        ' The type is only applied if valid. It is passed with the
                                        ' currently stored cold-junction temperature and the auto
                                        ' flag just updated.
                                        If Thermocouple.isTypeValid(tc_type) Then
                                            calibrator.set_tc_range(tc_type, calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                                        End If
                                    Case 60 To 62
                                        ' The current range is reapplied unchanged. An IEC or ITS
                                        ' line is then forwarded verbatim to the instrument,
                                        ' without a "*0" reply.
                                        calibrator.set_range(calibrator.DMM_Range)
                                        If UCase(rx_data).Contains("IEC") Then
                                            calibrator.send_command(e.value, True)
                                        ElseIf UCase(rx_data).Contains("ITS") Then
                                            'ITS-90
                                            calibrator.send_command(e.value, True)
                                        End If
                                End Select
                            End If ' Commands ending in RANG (handling the range number change)
                        ElseIf UCase(rx_data).Contains("FREQ") Or UCase(rx_data).Contains("FREQUENCY") Then
                            ' Signal routing is handled here rather than in the ROUT branch,
                            ' because that branch excludes ":SIGN". The line must also contain
                            ' FREQ to get this far.
                            If UCase(rx_data).Contains("ROUT:SIGN") Or UCase(rx_data).Contains("ROUTE:SIGN") Then
                                ' The query reports ACV for a voltage range and ACI for a current
                                ' range. Any other range produces no reply.
                                If (UCase(rx_data).Contains("?")) Then ' Respond with the appropriate signal function based on the range
                                    If (CalibratorLimits.isVoltageRange(calibrator.DMM_Range)) Then
                                        calibrator_remote.send_command("ACV", False)
                                    ElseIf (CalibratorLimits.isCurrentRange(calibrator.DMM_Range)) Then
                                        calibrator_remote.send_command("ACI", False)
                                    End If
                                ElseIf (rx_data.Contains("ACV")) Then
                                    ' ACV and ACI switch range only when the current range is of
                                    ' the other kind. A range already of the right kind is kept.
                                    If Not CalibratorLimits.isVoltageRange(calibrator.DMM_Range) Then
                                        calibrator.set_range(R_1000V_AC) 'Select ACV if we aren't already on a voltage ac range
                                    End If
                                ElseIf (rx_data.Contains("ACI")) Then
                                    If Not CalibratorLimits.isCurrentRange(calibrator.DMM_Range) Then
                                        calibrator.set_range(R_1A_AC) 'Select ACI if we aren't already on a current ac range
                                    End If
                                End If
                            ElseIf UCase(rx_data).Contains("AUTO") Then
                                ' FREQ AUTO enables auto range as well as frequency mode, in that
                                ' order.
                                calibrator.set_auto_range(True)
                                calibrator.set_frequency_remote(True)
                            Else
                                ' A local Try catches any parse or range error. That keeps the
                                ' set_frequency_remote call below running even when the numeric
                                ' part is missing or invalid.
                                Try
                                    ' The value is the text after the last space, as in the RANG
                                    ' branch. The range is only changed when the current range is
                                    ' already in an AC voltage or AC current group. Any other
                                    ' range is left as it is.
                                    Dim range_val As String = rx_data.Substring(rx_data.LastIndexOf(" "))
                                    Select Case calibrator.DMM_Range
                                        Case 18 To 22 ' ACV RANGES
                                            Select Case CDec(range_val)
                                                Case Is <= 0.1D
                                                    calibrator.set_range(R_100mV_AC)
                                                Case Is <= 1
                                                    calibrator.set_range(R_1V_AC)
                                                Case Is <= 10
                                                    calibrator.set_range(R_10V_AC)
                                                Case Is <= 100
                                                    calibrator.set_range(R_100V_AC)
                                                Case Else
                                                    calibrator.set_range(R_1000V_AC)
                                            End Select
                                        Case 23 To 29 ' ACI RANGES
                                            Select Case CDec(range_val)
                                                Case Is <= 0.0001D
                                                    calibrator.set_range(R_100uA_AC)
                                                Case Is <= 0.001D
                                                    calibrator.set_range(R_1mA_AC)
                                                Case Is <= 0.01D
                                                    calibrator.set_range(R_10mA_AC)
                                                Case Is <= 0.1D
                                                    calibrator.set_range(R_100mA_AC)
                                                Case Is <= 1
                                                    calibrator.set_range(R_1A_AC)
                                                Case Is <= 10 ' this just brings up a warning message
                                                    calibrator.set_range(R_10A_AC)
                                                Case Else ' this will ask you if you are sure
                                                    calibrator.set_range(R_30A_AC)
                                            End Select
                                    End Select
                                Catch ex As Exception 'Do nothing
                                End Try

                                ' Frequency mode is enabled after every plain FREQ command,
                                ' whether or not the range changed.
                                calibrator.set_frequency_remote(True)
                            End If
                        ElseIf UCase(rx_data).Contains("OCOM") Or UCase(rx_data).Contains("OCOMPENSATED") Then
                            ' ohms compensation command handler
                            If isResistanceRange(calibrator.DMM_Range) Then
                                ' The whole OCOM branch is skipped unless the current range is a
                                ' resistance range. It is then consumed without any reply.
                                If rx_data.Contains("?") Then ' send the current ohms compensation mode
                                    Select Case calibrator.Ohms_Comp_Mode
                                        Case Calibrator.OhmsCompMode.Compensation_ON
                                            calibrator_remote.send_command("1", False)
                                        Case Calibrator.OhmsCompMode.Compensation_OFF
                                            calibrator_remote.send_command("0", False)
                                    End Select
                                Else
                                    ' "ON"/"1" is tested before "OFF"/"0". A digit anywhere in the
                                    ' line decides the mode.
                                    If UCase(rx_data).Contains("ON") Or UCase(rx_data).Contains("1") Then
                                        calibrator.set_ohms_comp_mode(Calibrator.OhmsCompMode.Compensation_ON)
                                    ElseIf UCase(rx_data).Contains("OFF") Or UCase(rx_data).Contains("0") Then
                                        calibrator.set_ohms_comp_mode(Calibrator.OhmsCompMode.Compensation_OFF)
                                    End If
                                End If
                            End If
                        ElseIf UCase(rx_data).Contains("FUNC:") Or UCase(rx_data).Contains("FUNCTION:") Then ' set the output function type
                            ' A line such as "FUNC:FREQ" contains FREQ and is taken by the FREQ
                            ' branch above, so frequency is not among these cases.
                            If UCase(rx_data).Contains("FUNC") Then ' search for the function command
                                ' Each case sets selected_function and Shunt_Mode, then calls
                                ' start_function_mode, and also sets a default range. The order
                                ' differs between cases: the shunt, FRES and PRT cases set the
                                ' range before start_function_mode, while the others set it
                                ' afterwards.
                                Select Case True
                                    ' The AC shunt form must come before the generic XCURR case,
                                    ' because "XCURR:AC" also contains "XCURR".
                                    Case (UCase(rx_data).Contains("XCURRENT:AC")) Or (UCase(rx_data).Contains("XCURR:AC")) ' Commands to turn the calibrator into shunt mode
                                        calibrator.set_range(R_1V_AC)
                                        selected_function = RemoteFunctions.Shunt_Mode_AC
                                        Shunt_Mode = True
                                        start_function_mode()
                                    Case (UCase(rx_data).Contains("XCURR")) Or (UCase(rx_data).Contains("XCURRENT")) Or (UCase(rx_data).Contains("XCURR:DC")) Or (UCase(rx_data).Contains("XCURRENT:DC"))
                                        calibrator.set_range(R_1V_DC)
                                        Shunt_Mode = True
                                        selected_function = RemoteFunctions.Shunt_Mode_DC
                                        start_function_mode()
                                    ' Only DCV, the two shunt forms, TC and PRT set a named
                                    ' selected_function. The other functions use
                                    ' RemoteFunctions.None and are told apart only by the range
                                    ' set.
                                    Case (UCase(rx_data).Contains("DCV")) Or (UCase(rx_data).Contains("VOLT:DC")) Or (UCase(rx_data).Contains("VOLTAGE:DC")) ' Commands to change the function type
                                        selected_function = RemoteFunctions.DCV
                                        Shunt_Mode = False
                                        start_function_mode()
                                        calibrator.set_range(R_1000V_DC)
                                    Case (UCase(rx_data).Contains("ACV")) Or (UCase(rx_data).Contains("VOLT:AC")) Or (UCase(rx_data).Contains("VOLTAGE:AC"))
                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                        calibrator.set_range(R_1000V_AC)
                                    Case (UCase(rx_data).Contains("DCI")) Or (UCase(rx_data).Contains("CURR:DC")) Or (UCase(rx_data).Contains("CURRENT:DC"))
                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                        calibrator.set_range(R_1A_DC)
                                    Case (UCase(rx_data).Contains("ACI")) Or (UCase(rx_data).Contains("CURR:AC")) Or (UCase(rx_data).Contains("CURRENT:AC"))
                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                        calibrator.set_range(R_1A_AC)

                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                    Case (UCase(rx_data).Contains("FRES"))
                                        calibrator.set_range(R_100kR_4W)
                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                    Case (UCase(rx_data).Contains("RES"))
                                        selected_function = RemoteFunctions.None
                                        Shunt_Mode = False
                                        start_function_mode()
                                        calibrator.set_range(R_1GR_2W)
                                    ' The stored thermocouple type and cold-junction settings are
                                    ' reapplied before selecting the thermocouple range. This
                                    ' makes the display reflect the current type.
                                    Case (UCase(rx_data).Contains("TEMP")) Or (UCase(rx_data).Contains("TC"))
                                        selected_function = RemoteFunctions.TC
                                        Shunt_Mode = False
                                        start_function_mode()
                                        ' Fix to update thermocouple type UI after we get command
                                        calibrator.set_tc_range(calibrator.thermocouple_type, calibrator.thermocouple_cj_temp, calibrator.thermocouple_auto_cj)
                                        calibrator.set_range(R_Thermocouple)
                                    ' PRT sets R_1kR_PRT before starting the function mode. That
                                    ' is the reverse order of the TC case above.
                                    Case (UCase(rx_data).Contains("PRT")) Or (UCase(rx_data).Contains("RTD"))
                                        selected_function = RemoteFunctions.PRT
                                        Shunt_Mode = False
                                        calibrator.set_range(R_1kR_PRT)
                                        start_function_mode()
                                End Select
                            End If
                        ElseIf UCase(rx_data).Contains("TC:") Or UCase(rx_data).Contains("THERMOCOUPLE:") Then 'Handle Thermocouple
                            ' Because "FUNC:TC" lines were taken by the FUNC branch, this branch
                            ' sees the bare TC:/THERMOCOUPLE: forms. TYPE, UNIT and RJUN are tried
                            ' in that order.
                            If UCase(rx_data).Contains("TYPE") Then 'Get or Set Type
                                ' The stored type is returned as is, for example "K", with no
                                ' acknowledgement string.
                                If rx_data.Contains("?") Then 'Respond with TC Type e.g. "K" 
                                    calibrator_remote.send_command(calibrator.thermocouple_type, False)
                                Else 'Interpret the Command to Set TC Type
                                    ' The type is taken as the last character of the upper-cased
                                    ' line. "TC:TYPE J" sets "J". An invalid last character leaves
                                    ' the type unchanged.
                                    If (CalibratorLimits.isTypeValid(UCase(rx_data).Substring(rx_data.Length - 1)) = True) Then calibrator.thermocouple_type = UCase(rx_data).Substring(rx_data.Length - 1)
                                End If
                            ElseIf UCase(rx_data).Contains("UNIT") Then 'Get or Set unit
                                ' The unit is the trimmed upper-cased text after the last space.
                                ' Only C, F and K are recognised, and anything else is ignored.
                                Dim myUnit As String = Trim(UCase(rx_data).Substring(rx_data.LastIndexOf(" ")))
                                Select Case myUnit
                                    Case "C" : calibrator.TempUnits_Type = calibrator.TempUnits.DEG_C
                                    Case "F" : calibrator.TempUnits_Type = calibrator.TempUnits.DEG_F
                                    Case "K" : calibrator.TempUnits_Type = calibrator.TempUnits.Kelvin
                                End Select
                            ElseIf UCase(rx_data).Contains("RJUN:") Or UCase(rx_data).Contains("RJUNCTION:") Then 'Get or Set Cold Junction
                                ' See if this is a set command
                                'SIM Mode Options "RJUNCTION:RSEL SIM" and "RJUNCTION:SIMULATED 24 C"
                                If UCase(rx_data).Contains("RSEL") Then
                                    ' RSEL SIM turns off the automatic cold junction. RSEL REAL
                                    ' turns it on and shows a short banner.
                                    If UCase(rx_data).Contains("SIM") Then 'Simulated Mode
                                        calibrator.thermocouple_auto_cj = False
                                    ElseIf UCase(rx_data).Contains("REAL") Then 'Automatic Mode later + Check for Options
                                        FormMessage.ShowAutoCloseMessage("Setting Auto Cold Junction...", 1, False, 600, 80)
                                        calibrator.thermocouple_auto_cj = True
                                    End If
                                End If
                                ' A SIM line without RSEL sets a simulated cold-junction value.
                                ' For "RJUNCTION:SIMULATED 24 C", Split on spaces gives the pieces
                                ' "RJUNCTION:SIMULATED", "24" and "C", so "24" is stored. A line
                                ' with no space makes the index throw, and the outer Catch drops
                                ' it.
                                If UCase(rx_data).Contains("SIM") And UCase(rx_data).Contains("RSEL") = False Then 'Set cold junction to a value then
                                    ' Only the second space-separated token is used. Any unit that
                                    ' follows it, such as the "C" above, is not read.
                                    Dim myvalue As String = rx_data.Split(" "c)(1)
                                    calibrator.thermocouple_auto_cj = False
                                    calibrator.thermocouple_cj_temp = myvalue
                                End If
                            End If
                        ElseIf UCase(rx_data).Contains("SHUN:") Or (rx_data.Contains("SHUNT:")) Then 'Check for Shunt Command
                            ' PICK is matched case-sensitively on the raw line, whereas the SHUN:
                            ' test was upper-cased. A lowercase "pick" therefore does nothing.
                            If rx_data.Contains("PICK") Then 'Get or Set the Current Shunt Value
                                ' The query replies with the stored shunt index as text.
                                If rx_data.Contains("?") Then 'Send the Shunt value
                                    calibrator_remote.send_command(Settings.Shunt_Index, False)
                                Else 'Interpret the Command to Set Shunt Value & Set Shunt Index
                                    Try
                                        ' The index is the text after the last space. Bad text is
                                        ' swallowed by the local Catch, so the command is ignored
                                        ' without a reply.
                                        Dim myIndex As String = rx_data.Substring(rx_data.LastIndexOf(" "))
                                        ' Accepted indexes are 0 to 10 inclusive. For example,
                                        ' "SHUNT:PICK 3" stores 3, while 11 or a negative value is
                                        ' ignored.
                                        If (CInt(myIndex) >= 0 And CInt(myIndex) < 11) Then
                                            Settings.Shunt_Index = myIndex
                                            ' When shunt mode is active, the function mode is
                                            ' restarted so that the new shunt index takes effect
                                            ' at once.
                                            If Settings.Shunt_Mode Then start_function_mode()
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        ElseIf UCase(rx_data).Contains("PRT:") Or UCase(rx_data).Contains("RTD:") Then
                            ' Only the RTD: spelling reaches probe handling. A PRT:PROBE line
                            ' enters this branch and falls through unless it contains UNIT.
                            If UCase(rx_data).Contains("RTD:PROB") Or UCase(rx_data).Contains("RTD:PROBE") Then
                                If rx_data.Contains("?") Then 'Respond with active_rtd_probe
                                    calibrator_remote.send_command(active_prt_probe, False)
                                Else
                                    Dim myPROBE As String = rx_data.Substring(rx_data.LastIndexOf(" "))
                                    ' Probe numbers 0 to 6 are accepted. There is no local Try
                                    ' here, so non-numeric text is dropped by the outer Catch.
                                    If (CInt(myPROBE) >= 0 And CInt(myPROBE) < 7) Then active_prt_probe = myPROBE
                                End If
                            ElseIf UCase(rx_data).Contains("UNIT") Then 'Get or Set unit
                                ' The same unit parsing as in the thermocouple branch, writing the
                                ' same shared TempUnits_Type field.
                                Dim myUnit As String = Trim(UCase(rx_data).Substring(rx_data.LastIndexOf(" ")))
                                Select Case myUnit
                                    Case "C" : calibrator.TempUnits_Type = calibrator.TempUnits.DEG_C
                                    Case "F" : calibrator.TempUnits_Type = calibrator.TempUnits.DEG_F
                                    Case "K" : calibrator.TempUnits_Type = calibrator.TempUnits.Kelvin
                                End Select
                            End If
                        ElseIf UCase(rx_data).Contains("TRIG") Or UCase(rx_data).Contains("TRIGGER") Then 'Handle Triggers
                            ' AUTO/"1" and MAN/"0" are checked before "?", so a query line that
                            ' contains either digit sets the mode instead of returning it.
                            If UCase(rx_data).Contains("AUTO") Or UCase(rx_data).Contains("1") Then
                                calibrator.set_trigger_mode(Calibrator.TriggerMode.Trigger_Auto)
                            ElseIf UCase(rx_data).Contains("MAN") Or UCase(rx_data).Contains("0") Then
                                calibrator.set_trigger_mode(Calibrator.TriggerMode.Trigger_Manual)
                            ElseIf UCase(rx_data).Contains("?") Then 'Handle Trigger Queries
                                Select Case calibrator.trigger_Mode
                                    Case calibrator.TriggerMode.Trigger_Auto : calibrator_remote.send_command("AUTO", False)
                                    Case calibrator.TriggerMode.Trigger_Manual : calibrator_remote.send_command("MANUAL", False)
                                End Select
                            End If
                        ElseIf UCase(rx_data).Contains("NPLC") Then
                            ' NPLC60 = slow, NPLC 1 = Fast
                            Dim NPLC_S As String = UCase(rx_data)
                            ' Only "NPLC" is removed. For "NPLC 10" the remainder is " 10", which
                            ' Convert.ToInt16 accepts because surrounding whitespace is allowed.
                            ' Text such as "NPLC 10 X" throws and is ignored by the local Catch.
                            NPLC_S = NPLC_S.Replace("NPLC", "")
                            Try
                                Dim NPLC As Integer = Convert.ToInt16(NPLC_S)
                                ' Dividing by 60 converts power-line cycles to seconds at 60 Hz.
                                ' The / operator on an Integer yields a Double, so no precision is
                                ' lost before the rounding below.
                                Dim time_s As Double = NPLC / 60
                                ' Rounding to three decimals sets the case boundaries. For
                                ' example, NPLC 10 gives 0.167, which sends D4 and F0. NPLC 15
                                ' gives exactly 0.25, which fails "< 0.25" and sends D4 and F1.
                                ' NPLC 60 gives 1.0 and sends D6 and F3.
                                Select Case Math.Round(time_s, 3)
                                    ' Each step sends a D code and an F code as a pair, and the F
                                    ' code rises by one per row. Both must be changed together if
                                    ' the table is adjusted.
                                    Case Is < 0.25
                                        calibrator.send_command("D4", True)
                                        calibrator.send_command("F0", True)
                                    Case Is < 0.5
                                        calibrator.send_command("D4", True)
                                        calibrator.send_command("F1", True)
                                    Case Is < 1
                                        calibrator.send_command("D5", True)
                                        calibrator.send_command("F2", True)
                                    Case Is < 2
                                        calibrator.send_command("D6", True)
                                        calibrator.send_command("F3", True)
                                    Case Is < 4
                                        calibrator.send_command("D7", True)
                                        calibrator.send_command("F4", True)
                                    Case Is < 8
                                        calibrator.send_command("D8", True)
                                        calibrator.send_command("F5", True)
                                    ' Values of 8 seconds and above, NPLC 480 or more, use the
                                    ' last pair, D8 with F6.
                                    Case Else
                                        calibrator.send_command("D8", True)
                                        calibrator.send_command("F6", True)
                                End Select

                            Catch ex As Exception
                                ' ignore this error
                            End Try
                        ElseIf rx_data = "" Or rx_data = Chr(13) Or rx_data = Chr(10) Or rx_data = Chr(13) + Chr(10) Then
                            'Do Nothing
                        Else
                            ' The previous branch silently ignores blank lines and lone CR, LF or
                            ' CR/LF, with no "*0". Anything else lands here. Pre_Process_Command
                            ' decides whether the raw line is forwarded to the instrument, and the
                            ' controller gets "*0" either way.
                            If (Pre_Process_Command(rx_data) = True) Then
                                calibrator.send_command(e.value, True)
                                calibrator_remote.send_command("*0", False)
                            Else
                                ' When not forwarded, the line is still acknowledged, so the
                                ' controller cannot tell from the reply whether it was acted on.
                                calibrator_remote.send_command("*0", False)
                            End If

                        End If ' end of if
                        ' Special commands for the 3458A Emulation
                    Case RCMODE_3458A
                        ' In RCMODE_3458A only NPLC, ID?, TARM SGL, TRIG SGL and FUNC are
                        ' recognised. Every other line is dropped without a reply, but it still
                        ' triggers the remote status update below. The NPLC mapping is the same as
                        ' in the other modes.
                        If UCase(rx_data).Contains("NPLC") Then
                            ' NPLC60 = slow, NPLC 1 = Fast
                            Dim NPLC_S As String = UCase(rx_data)
                            NPLC_S = NPLC_S.Replace("NPLC", "")
                            Try
                                Dim NPLC As Integer = Convert.ToInt16(NPLC_S)
                                Dim time_s As Double = NPLC / 60
                                Select Case Math.Round(time_s, 3)
                                    Case Is < 0.25
                                        calibrator.send_command("D4", True)
                                        calibrator.send_command("F0", True)
                                    Case Is < 0.5
                                        calibrator.send_command("D4", True)
                                        calibrator.send_command("F1", True)
                                    Case Is < 1
                                        calibrator.send_command("D5", True)
                                        calibrator.send_command("F2", True)
                                    Case Is < 2
                                        calibrator.send_command("D6", True)
                                        calibrator.send_command("F3", True)
                                    Case Is < 4
                                        calibrator.send_command("D7", True)
                                        calibrator.send_command("F4", True)
                                    Case Is < 8
                                        calibrator.send_command("D8", True)
                                        calibrator.send_command("F5", True)
                                    Case Else
                                        calibrator.send_command("D8", True)
                                        calibrator.send_command("F6", True)
                                End Select

                            Catch ex As Exception
                                ' ignore this error
                            End Try
                        ElseIf UCase(rx_data).Contains("ID?") Then
                            ' Any line containing "ID?" gets this fixed identity string instead of
                            ' the *IDN? reply built from the model and version fields.
                            calibrator_remote.send_command("AGILENT 3458A", False)
                        ElseIf UCase(rx_data).Contains("TARM SGL") Then
                            ' Both arming forms only set trigger_remote_reading. A reading is then
                            ' produced elsewhere, as with READ? in the other modes.
                            trigger_remote_reading = True
                        ElseIf UCase(rx_data).Contains("TRIG SGL") Then ' trigger single reading
                            trigger_remote_reading = True
                        ElseIf UCase(rx_data).Contains("FUNC") Then ' set the function
                            ' The first matching case wins. OHMF must be tested before OHM because
                            ' "OHMF" also contains "OHM".
                            Select Case True
                                Case UCase(rx_data).Contains("DCV")
                                    ' DCV leaves the range alone when it is already a DC voltage
                                    ' range. It moves to R_1000V_DC only from a non-voltage or AC
                                    ' range.
                                    If (Not isVoltageRange(calibrator.DMM_Range)) Or isACRange(calibrator.DMM_Range) Then calibrator.set_range(R_1000V_DC)
                                Case UCase(rx_data).Contains("ACV")
                                    calibrator.set_range(R_1000V_AC)
                                Case UCase(rx_data).Contains("DCI")
                                    calibrator.set_range(R_1A_DC)
                                Case UCase(rx_data).Contains("ACI")
                                    calibrator.set_range(R_1A_AC)
                                ' OHMF (4-wire) selects R_100kR_4W and plain OHM selects R_1GR_2W,
                                ' matching the FRES/RES defaults of the other modes.
                                Case UCase(rx_data).Contains("OHMF")
                                    calibrator.set_range(R_100kR_4W)
                                Case UCase(rx_data).Contains("OHM")
                                    calibrator.set_range(R_1GR_2W)
                                Case UCase(rx_data).Contains("FREQ") ' FRequency 
                                    ' FREQ moves to R_10V_AC only when the range is not already
                                    ' AC. It enables frequency mode only if it is not already on.
                                    ' Other modes use R_1000V_AC for the same fallback.
                                    If Not isACRange(calibrator.DMM_Range) Then calibrator.set_range(R_10V_AC)
                                    If calibrator.Frequency_Mode = False Then calibrator.set_frequency_remote(True)
                            End Select
                        End If
                        ' Do nothing in 3458A mode as the rest of the commands have to be ignored
                End Select

                ' This block runs after any command that completes without an exception in any
                ' mode. It is skipped by the Exit Sub in the terminal branch and by any exception.
                ' Setting DefeatRemote keeps the UI out of remote mode entirely.
                If Not Settings.DefeatRemote Then
                    ' The Remote menu page is only set when another page is showing, so repeated
                    ' commands do not redraw it.
                    If menuPage <> menuPages.Remote Then
                        SetMenuPage(menuPages.Remote)
                    End If
                    ' Each completed command puts the calibrator object into remote mode. The
                    ' status label visibility is then matched to that flag.
                    calibrator.remoteMode = True
                    If calibrator.remoteMode Then
                        LabelRemoteStatus.Visible = True
                    Else
                        LabelRemoteStatus.Visible = False
                    End If

                    ' The GPIB address label is only shown, never hidden, here. An empty address
                    ' leaves it as it was.
                    If calibrator.remoteMode = True AndAlso gpib_address <> "" Then
                        lblGPIBAddr.Text = "GPIB : " + gpib_address
                        lblGPIBAddr.Visible = True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Outside debug mode, every failure in this handler is silent. A malformed command
            ' just produces no effect and no reply.
            If debug_mode Then
                ' Err.Number and ErrorToString describe the exception just caught, because Visual
                ' Basic fills the Err object when a Catch block is entered.
                FormMessage.ShowAutoCloseMessage("Error : HandleSerialInputEvent_remote" & vbCr & "Error=" & Err.Number.ToString & ErrorToString(Err.Number), 3, True, 600, 80)
            End If
        End Try
    End Sub

End Class

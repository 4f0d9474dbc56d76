''' <summary>
''' Turns text lines received from the serial link into SerialInputEventArgs raised through
''' UpdateEvent, so listeners react to keypad presses, status changes and query replies without
''' parsing the protocol themselves. SerialCommand trims each line and routes it by prefix: keypad
''' codes go to handle_keypad_command, read/set status codes go to handle_status_code via
''' calibrator.setStatus, and everything else is forwarded as Remote_Data. Keypad handling depends
''' on shared flags (calibrator.remoteMode, NumberEntryMode, shift_active, prt_active,
''' keypress_detected) and, in number entry, on the keypad_input buffer, which is emptied after each
''' Keypad event. Every event passes through RaiseUpdateEvent, which discards handler exceptions.
''' The calibrator field must be assigned before any "K", "RD" or "SD" line arrives, because those
''' paths dereference it.
''' </summary>
Public Class SerialInput
    ''' <summary>
    ''' Set from outside the class; read for remoteMode and used by setStatus to decide which status
    ''' event is raised.
    ''' </summary>
    Public calibrator As Calibrator
    ''' <summary>
    ''' Holds characters typed in number entry mode and keeps them between calls until
    ''' RaiseKeypadEvent or clear_keypad_buffer empties it.
    ''' </summary>
    Private keypad_input As New KeypadInput

    Private Shared Sub SystemIdleTimerReset()
    End Sub

    ''' <summary>
    ''' Clearing after raising means the next Keypad event starts from an empty buffer, so handlers
    ''' receive the characters added since the previous event rather than a running total.
    ''' </summary>
    Private Sub RaiseKeypadEvent()
        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Keypad, keypad_input.ToString))
        keypad_input.clear()
    End Sub

    Private Sub RaiseRampEvent(ByVal percentage As Integer)
        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Ramp, percentage))
    End Sub

    Private Sub RaiseValueEvent(ByVal value As String)
        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Value, value))
    End Sub

    Public Event UpdateEvent(ByVal e As SerialInputEventArgs)

    ''' <summary>
    ''' Because RaiseEvent calls subscribers in turn, an exception in one handler ends delivery of
    ''' that event to later handlers; the catch keeps it from reaching SerialCommand or the serial
    ''' reader that called it.
    ''' </summary>
    Private Sub RaiseUpdateEvent(ByVal e As SerialInputEventArgs)
        Try
            RaiseEvent UpdateEvent(e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Examples: " K25 " trims to "K25" and calls handle_keypad_command("25"); "RD1" and "SD1" both
    ''' call handle_status_code("1"); "1.234" is raised as Remote_Data. A bare "K", "RD" or "SD"
    ''' fails its length check and is dropped with no event.
    ''' </summary>
    Public Sub SerialCommand(ByVal text As String)
        ' Trimming strips surrounding whitespace and line endings so the prefix tests and the
        ' exact keycode comparisons further down can match.
        text = text.Trim

        If text.StartsWith("K") Then
            '68k Keypad command received
            If text.Length > 1 Then
                handle_keypad_command(text.Substring(1))
            End If
        ElseIf text.StartsWith("RD") Then
            ' a status code has been read in 
            If text.Length > 2 Then
                handle_status_code(text.Substring(2))
            End If
        ElseIf text.StartsWith("SD") Then
            ' a status code has been set
            If text.Length > 2 Then
                handle_status_code(text.Substring(2))
            End If

        Else
            'this is an answer to a query
            RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Remote_Data, text))
        End If

    End Sub

    Private Sub handle_calfactor_response(ByVal factors As String)
        calibrator.setCalfactorResponse(factors)
    End Sub

    Private Sub handle_response_code(ByVal code As String)
        Select Case code
            Case "9"
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Error_Code, "Unrecognised Command(s)"))
            Case "7"
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Error_Code, "Command with Incorrect Range"))
            Case "6"
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Error_Code, "Unauthorised Command"))
            Case "3"
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Error_Code, "Correct Command - Incorrect Parameter(s)"))
            Case "2"
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Error_Code, "Correct Command - Incorrect Input Signal"))
        End Select
    End Sub

    Private Sub handle_status_code(ByVal code As String)
        ' setStatus decides the outcome: 1 raises Read_Data with 0, 2 raises an event whose
        ' argument is Nothing so handlers must allow a null argument, and any other result raises
        ' nothing.
        Select Case calibrator.setStatus(code)
            Case 1
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Read_Data, 0))
            Case 2
                RaiseUpdateEvent(Nothing)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Public, so callers can also pass a bare keycode such as "25" without the "K" prefix. Remote
    ''' mode passes only Enter and the menu keys; local mode maps keys either to function events or,
    ''' when NumberEntryMode is set, to characters typed into keypad_input.
    ''' </summary>
    Public Sub handle_keypad_command(ByVal keycode As String)

        If calibrator.remoteMode Then

            ' In remote mode the menu keys 6, 7, 8, 9, 2, 3 and 4 map to Menu 0 to 6 exactly as in
            ' local mode, while "139" is not among them and falls into Case Else.
            Select Case keycode
                Case "14", "5" 'cursor key enter    
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Enter, 0))
                Case "6"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 0))
                Case "7"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 1))
                Case "8"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 2))
                Case "9"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 3))
                Case "2"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 4))
                Case "3"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 5))
                Case "4"
                    RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 6))
                ' Empty cases let the increment keys 30 and 31 be ignored silently instead of
                ' showing the remote-mode message.
                Case "30"
                Case "31"
                Case Else
                    ' Any other key, including unknown codes, only shows a self-closing message;
                    ' no event is raised and the shift release check below is not reached.
                    FormMessage.ShowAutoCloseMessage("Remote mode active - click LOCAL for manual control", 2, True, 700, 80)
            End Select

        Else

            ' Set only in local mode, so keys pressed while remote mode is active never set this
            ' flag.
            keypress_detected = True 'flag for setting idle shutdown timer

            'if in number entry mode ignore all keys except EXIT, ENTER and numbers
            If Not NumberEntryMode Then
                'if editing the screen turn off prt as editing requires firmware commands and we don't want to destroy
                'reading rates on the 9100
                Select Case keycode
                    ' This first Select only adjusts prt_active; the second Select raises the
                    ' key's event, so handlers already see the updated flag.
                    Case "25", "26", "27", "28", "20", "21", "22", "23"
                        prt_active = False
                    Case "29"
                        'turn on prt when changing 9100 to 51 or 65 speed
                        If ModelNumber.Contains("09") Or ModelNumber.Contains("71") Then
                        Else 'NOT 9100
                            prt_active = True
                        End If
                End Select

                ' Translates physical key codes into event types and numbers, e.g. "25" becomes
                ' Key_Function 5 and "29" becomes Key_Function 39. Codes matching no case raise
                ' nothing here.
                Select Case keycode
                    'convert numeric keypad values to correct key
                    Case "25"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 5))
                    Case "26"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 22))
                    Case "27"
                        prt_active = False
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 47))
                    Case "28"
                        prt_active = False
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 36))
                    Case "20"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 14))
                    Case "21"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 27))
                    Case "22"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 999))
                    Case "23"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 64))
                    Case "29"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function, 39))
                    Case "24" 'combined E key
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Function_Select, 0))
                    Case "15" 'null key
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Null, 0))
                    Case "16" 'digits key for flashpoint offset setting
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Digits, 0))
                    Case "17" 'filter key 
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Filter, 0))
                    Case "18" 'TRG key - DOT entry
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Trig, 0))
                    Case "19" 'TERM key  
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Term, 0))
                    Case "11" 'units key  
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Config, 0))
                    Case "12" 'menu key  
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Menu, 0))
                    Case "13"  'exit key 
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Exit, 0))
                    Case "14", "5" 'cursor key enter    
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Enter, 0))
                    Case "30"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Increment, 1))
                    Case "31"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Increment, -1))
                    Case "6"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 0))
                    Case "7"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 1))
                    Case "8"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 2))
                    Case "9"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 3))
                    Case "2"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 4))
                    Case "3"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 5))
                    Case "4"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 6))
                    ' Menu 7 is reachable only through this branch; the number entry and
                    ' remote-mode tables have no case for "139".
                    Case "139"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 7))
                    Case "10"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Shift, 0))
                End Select


            Else
                'numeric keypad
                Select Case keycode
                    ' In number entry the same keys type characters instead: 25, 26, 27 give 7, 8,
                    ' 9; 20, 21, 22 give 4, 5, 6; 15, 16, 17 give 1, 2, 3; 11 gives 0; 18, 29 and
                    ' 24 give ".", "-" and "E".
                    Case "14", "5" 'cursor key enter    
                        ' Enter sends a Value event with an empty string and does not read
                        ' keypad_input, so handlers build the entered value from the earlier
                        ' Keypad events.
                        RaiseValueEvent("")
                    Case "13"  'exit key 
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Exit, 0))
                    Case "25"
                        keypad_input.add_digit("7")
                        RaiseKeypadEvent()
                    Case "26"
                        keypad_input.add_digit("8")
                        RaiseKeypadEvent()
                    Case "27"
                        keypad_input.add_digit("9")
                        RaiseKeypadEvent()
                    Case "28"
                        ' Clear and backspace are raised as events and leave keypad_input
                        ' untouched, so editing the entered text is up to the handlers.
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Clear, 0))
                    Case "20"
                        keypad_input.add_digit("4")
                        RaiseKeypadEvent()
                    Case "21"
                        keypad_input.add_digit("5")
                        RaiseKeypadEvent()
                    Case "22"
                        keypad_input.add_digit("6")
                        RaiseKeypadEvent()
                    Case "23"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Backspace, 0))
                    Case "29"
                        keypad_input.add_digit("-")
                        RaiseKeypadEvent()
                    Case "15"
                        keypad_input.add_digit("1")
                        RaiseKeypadEvent()
                    Case "16"
                        keypad_input.add_digit("2")
                        RaiseKeypadEvent()
                    Case "17"
                        keypad_input.add_digit("3")
                        RaiseKeypadEvent()
                    Case "18"
                        keypad_input.add_digit(".")
                        RaiseKeypadEvent()
                    Case "11"
                        keypad_input.add_digit("0")
                        RaiseKeypadEvent()
                    Case "24" 'units key  for E output
                        keypad_input.add_digit("E")
                        RaiseKeypadEvent()
                    Case "30"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Increment, 1))
                    Case "31"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Increment, -1))
                    Case "6"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 0))
                    Case "7"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 1))
                    Case "8"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 2))
                    Case "9"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 3))
                    Case "2"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 4))
                    Case "3"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 5))
                    Case "4"
                        RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Menu, 6))
                End Select


            End If

            ' Runs after either local table, even for unmatched codes. If shift is active, any key
            ' other than shift raises Key_Shift again after its own event, e.g. "10" then "25"
            ' gives Key_Shift, Key_Function 5, Key_Shift, so shift lasts one key. Both sides of
            ' And are always evaluated.
            If Not keycode = "10" And shift_active Then
                ' shift-key was active - now released        
                RaiseUpdateEvent(New SerialInputEventArgs(SerialInputEventArgs.EventType.Key_Shift, 0))
            End If


        End If

    End Sub

    ''' <summary>
    ''' Lets code outside the class discard buffered characters without raising a Keypad event.
    ''' </summary>
    Public Sub clear_keypad_buffer()
        keypad_input.clear()
    End Sub
End Class

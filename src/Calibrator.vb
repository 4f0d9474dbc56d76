' Drives a measuring instrument over calibratorPort by sending short text commands and reading
' single-line replies, and mirrors its settings in public fields for the user interface to read
' back. Status lines polled from the instrument are parsed by setStatus into the DMM_ fields,
' which FormattedReading, FormattedFrequency and getFunction turn into display strings and
' function codes. Calibration factors are read lazily into the calfactors cache, recomputed from
' measured values, written back between the a1 and a2 commands, and copied to a file by
' backupCalfactors. A separate TCP socket to a signal generator must be opened with
' SSG_Open_Socket before the SSG_ methods use it. The mode setters read no confirmation from the
' instrument, so their fields hold the last requested mode.
Imports System.Threading
Imports System.Text

Public Class Calibrator


  ''' <summary>
  ''' Counter and Period are the two frequency measurement modes; set_frequency_mode sends dC for
  ''' Counter and dP for anything else, and FormattedFrequency picks its decimals from the mode held
  ''' in Frequency_Measure_Mode.
  ''' </summary>
  Public Enum frequencyMode
    Counter
    Period
  End Enum

  ''' <summary>
  ''' Order matters: isOptionEnabled uses each member's numeric value as the character position in
  ''' the instrument's U reply, so OPTION_SCOPE reads character 0 and OPTION_HIGH_BANDWIDTH
  ''' character 25; inserting or reordering members shifts every lookup after that point.
  ''' </summary>
  Public Enum CalibratorOptions
    OPTION_SCOPE
    OPTION_POWER
    OPTION_PRT
    OPTION_TEMPERATURE
    OPTION_POWER_DDS
    OPTION_INDUCTANCE
    OPTION_PWM
    OPTION_SNIFFCHECK
    OPTION_RPM
    OPTION_CAPACITANCE
    OPTION_RESISTANCE
    OPTION_ACTIVE_RESISTANCE
    OPTION_NO_CAL_LIMITS_ON_FIXED_RANGES
    OPTION_HF_SCOPE
    OPTION_FREQUENCY
    OPTION_KV_AMPLIFIER
    OPTION_DCV
    OPTION_DCV_HIGH
    OPTION_DCI
    OPTION_DCI_HIGH
    OPTION_ACV
    OPTION_ACV_HIGH
    OPTION_ACI
    OPTION_ACI_HIGH
    OPTION_20V_AC_MOD
    OPTION_HIGH_BANDWIDTH
  End Enum

  Public Enum RemoteCommandModes
    Cmd_8100
    Cmd_3458
    Cmd_8508
    Cmd_1281
  End Enum
  ''' <summary>
  ''' Integer copies of the RemoteCommandModes values 0 to 3, for comparison with the Integer field
  ''' RemoteCommandMode that set_emulation_mode assigns.
  ''' </summary>
  Public Const RCMODE_8100 As Integer = RemoteCommandModes.Cmd_8100
  Public Const RCMODE_3458A As Integer = RemoteCommandModes.Cmd_3458
  Public Const RCMODE_8508A As Integer = RemoteCommandModes.Cmd_8508
  Public Const RCMODE_1281 As Integer = RemoteCommandModes.Cmd_1281

  ''' <summary>
  ''' Filter n takes a sample every 125 ms x 2^n: filt_high 4 s up to filt_slow 64 s.
  ''' </summary>
  Public Enum filtermodes
    filt_high = 5
    filt_med = 6
    filt_low = 7
    filt_vlow = 8
    filt_slow = 9
  End Enum

  Public Enum DMM_Status
    FREQ
    RANGE
    TERM
    AUTO
    FILTER
    DIGITS
    NULL
    TEMP
    CJ
    READING
  End Enum

  Public Enum Display_Elements
    Display_Min_Reading
    Display_Max_Reading
    Display_MaxMin_Reading
    Display_SD
    Display_Accuracy
    Display_Uncertainty
    Display_Samples
  End Enum

  Public Enum CapsMode
    Passive
    Simulated
  End Enum

  Public Enum PRTMode
    Passive
    Simulated
  End Enum

  Public Enum TempUnits
    DEG_C
    DEG_F
    Kelvin
  End Enum

  Public Enum SeparatorMode
    Separator_Decimal
    Separator_Comma
  End Enum

  Public Enum AnalogueFilterMode
    Filter_ON
    Filter_OFF
  End Enum

  Public Enum TriggerMode
    Trigger_Auto
    Trigger_Manual
  End Enum

  Public Enum GuardMode
    Guard_Floating
    Guard_Low
  End Enum

  Public Enum OhmsCompMode
    Compensation_ON
    Compensation_OFF
  End Enum

  Public Enum RatioMode
    Ratio_OFF
    Ratio_F_R
    Ratio_R_F
    Ratio_Value
    Ratio_F_Minus_R
    Ratio_R_Minus_F
    Ratio_F_R_Divide_R
  End Enum

  Public Enum Digits
    Main
    Frequency
    PowerCurrent
    PowerPhase
    ReferenceDeviation
    ScopePower
  End Enum

  Public Enum HighlightDirection
    Left
    Right
  End Enum

  Public Enum OhmsMode
    Low_I
    High_I
  End Enum

  Public Enum TerminalMode
    Terminal_F
    Terminal_R
    Terminal_Scan
  End Enum

  ''' <summary>
  ''' Positions in a range's calibration factor list; setCalfactor also maps each one to its command
  ''' (P, N, Z, MISCCAL), and calculateNewCalFactor treats ZERO_FACTOR as the zero point and every
  ''' other index by proportional correction.
  ''' </summary>
  Public Const POS_FACTOR As Integer = 0
  Public Const NEG_FACTOR As Integer = 1
  Public Const ZERO_FACTOR As Integer = 2
  Public Const MISC_FACTOR As Integer = 3

  ''' <summary>
  ''' Shared fields, so a change to any of these sample counts applies to every Calibrator instance
  ''' at once.
  ''' </summary>
  Public Shared Ratio_Front_Samples As Integer = 5
  Public Shared Ratio_Rear_Samples As Integer = 5
  Public Shared Ratio_Front_Stabilisation_Samples As Integer = 5
  Public Shared Ratio_Rear_Stabilisation_Samples As Integer = 5

  Public Ohms_Mode As OhmsMode = OhmsMode.High_I
  Public Ohms_Comp_Mode As OhmsCompMode = OhmsCompMode.Compensation_OFF
  Public TempUnits_Type As TempUnits = TempUnits.DEG_C
  Public thermocouple_type As String = "B"
  Public thermocouple_auto_cj As Boolean = False
  Public thermocouple_cj_temp As Double = 0
  Public Ratio_Mode As RatioMode = RatioMode.Ratio_OFF
  Public Ratio_Value As Single = 0
  Public trigger_Mode As TriggerMode = TriggerMode.Trigger_Auto
  ''' <summary>
  ''' One-shot request for manual triggering: setStatus accepts a short-form reading in
  ''' Trigger_Manual only while this is True, and clears it after taking one.
  ''' </summary>
  Public get_next_reading As Boolean = False
  Public guard_Mode As GuardMode = GuardMode.Guard_Floating
  Public Terminal_Mode As TerminalMode = TerminalMode.Terminal_F
  Public Separator_Mode As SeparatorMode = SeparatorMode.Separator_Decimal

  Public CF_Pos As Long = 0
  Public CF_Neg As Long = 0
  Public CF_Zero As Long = 0
  Public CF_Misc As Long = 0


  Private calibratorPort As CalibratorPort

  'DMM Data
  Public DMM_Frequency As Double
  Public DMM_Range As Integer
  ''' <summary>
  ''' setStatus treats the value 1 as the rear terminals when it saves the previous reading on a
  ''' terminal change.
  ''' </summary>
  Public DMM_Terminals As Integer
  Public DMM_Autorange As Integer
  Public DMM_Filter As Integer
  Public DMM_Digits As Integer
  Public DMM_Null As Integer
  Public DMM_Internal_Temp As Double
  Public DMM_CJ_Temp As Double
  ''' <summary>
  ''' A value of 1E+15 is the over-range marker: setStatus stores it for out-of-limit divider
  ''' readings, and FormattedReading shows any value from 1E+15 up as OVER-RANGE.
  ''' </summary>
  Public DMM_Reading As Double
  Public DMM_Reading_Nulled As Boolean = False
  Public DMM_Front_Reading As Double
  Public DMM_Rear_Reading As Double
  Public calculated_reading As Double
  Public DMM_Function As CalibratorLimits.DMMFunctions
  Public DMM_Sample_State As Boolean = False
  Public PRT_Mode As PRTMode
  Public acdc_coupling As Boolean = False
  Public remoteMode As Boolean = False
  Public Calibration_Mode As Boolean = False
  Public Service_Mode As Boolean = False
  Public Frequency_Mode As Boolean = False
  Public Frequency_Measure_Mode As frequencyMode
  Public DMM_Last_Range As Integer = 0
  Public DMM_Last_Function As CalibratorLimits.DMMFunctions
  Public DMM_Last_Reading As Double = 0
  Public DMM_Last_Reading_Front As Double
  Public DMM_Last_Reading_Rear As Double
  ''' <summary>
  ''' Kept unrounded by set_electro_voltage; FormattedReading uses it to pick the electrometer
  ''' ranges' units and to show dashes when it is 0.
  ''' </summary>
  Public DMM_Electrometer_V As Single = 0
  Public DMM_Sample_Count As Long = 0
  ''' <summary>
  ''' Readings for statistics; reset, set_ratio_mode and cal100MRrange clear it, and setStatus
  ''' averages it during the 100 MΩ self-calibration.
  ''' </summary>
  Public DMM_Reading_List As New List(Of Double)
  Public DMM_Reading_List_Ratio As New List(Of Double)
  Public DMM_Data_Min_Reading As Double = 0
  Public DMM_Data_Max_Reading As Double = 0
  Public DMM_Data_Peak_Reading As Double = 0
  Public DMM_Data_SD As Double = 0
  Public DMM_Data_Accuracy As Double = 0
  Public DMM_Data_Uncertainty As Double = 0
  Public DMM_Data_Int_Temp As Double = 0

  ''' <summary>
  ''' Last values sent to the signal generator; SSG_scope_bandwidth and SSG_scope_amplitude skip the
  ''' socket exchange when the same value is asked for again.
  ''' </summary>
  Public SSG_Last_Freq As Decimal
  Public SSG_Last_Amplitude As Decimal
  Public SSG_Socket_Open As Boolean = False
  Public SSG_Output_On_State As Boolean = False

  Dim selected_power_i_waveform As Integer

  'Calibrator data
  Public Shared caps_Mode As CapsMode

  ''' <summary>
  ''' Filled on first use by isOptionEnabled from the U reply, and reset to Nothing when that read
  ''' fails so the next call queries again.
  ''' </summary>
  Dim installed_options As List(Of Boolean)
  Public MainDigits As DisplayNumber
  Friend PowerCurrentDigits As DisplayNumber
  Dim PowerPhaseDigits As DisplayPhaseNumber
  Friend FrequencyDigits As DisplayFrequencyNumber

  Friend ScopePowerDigits As DisplayScopePowerNumber

  Public MainReferenceValue As Decimal

  Dim SocketClient As System.Net.Sockets.Socket
  Dim buffer(99) As Byte
  Dim remoteIPAddress As System.Net.IPAddress
  Dim remoteEndPoint As System.Net.IPEndPoint

  Public adapterMode As CalibratorLimits.AdapterModes
  Public adapterRange As Integer
  Public adapterAuto As Boolean
  Public Ohm100MRCal As Boolean = False
  ''' <summary>
  ''' Shared, so one emulation mode applies to every Calibrator instance; set_emulation_mode writes
  ''' it.
  ''' </summary>
  Public Shared RemoteCommandMode As Integer

  Dim selected_power_v_waveform As Integer
  Dim selected_power_range As Integer
  Dim power_phase_stable As Boolean

  Dim outputErrorState As Boolean
  Dim inputErrorState As Boolean
  Dim outputOnState As Boolean
  Dim hv_timeout_state As Boolean
  Dim iguard_state As Boolean
  Dim over_temp_state As Boolean
  Dim current_timeout_state As Boolean
  Dim over_comp_state As Boolean
  Dim over_load_state As Boolean
  ''' <summary>
  ''' Starts True and set_neg_to_gnd only ever sets it True; resetAllStates leaves it alone.
  ''' </summary>
  Dim neg_to_gnd_state As Boolean = True

  ''' <summary>
  ''' Calibration factors keyed by range number; getCalfactor fills an entry on demand and
  ''' setCalfactor drops a range's entry so the next read goes back to the instrument.
  ''' </summary>
  Private calfactors As New Dictionary(Of Integer, List(Of Integer))

  Public ReadOnly Property Power_i_waveform() As Integer
    Get
      Return selected_power_i_waveform
    End Get
  End Property

  Public ReadOnly Property Power_v_waveform() As Integer
    Get
      Return selected_power_v_waveform
    End Get
  End Property

  Public ReadOnly Property Power_range() As Integer
    Get
      Return selected_power_range
    End Get
  End Property

  Public ReadOnly Property phase_stable() As Boolean
    Get
      Return power_phase_stable
    End Get
  End Property

  Public ReadOnly Property stateOutputError() As Boolean
    Get
      Return outputErrorState
    End Get
  End Property

  Public ReadOnly Property stateInputError() As Boolean
    Get
      Return inputErrorState
    End Get
  End Property

  Public Sub SetInputErrorState(ByVal NewState As Boolean)
    inputErrorState = NewState
  End Sub

  Public ReadOnly Property stateOutputOn() As Boolean
    Get
      Return outputOnState
    End Get
  End Property

  Public ReadOnly Property stateHVTimeout() As Boolean
    Get
      Return hv_timeout_state
    End Get
  End Property

  Public ReadOnly Property stateIguard() As Boolean
    Get
      Return iguard_state
    End Get
  End Property

  Public ReadOnly Property stateOverTemp() As Boolean
    Get
      Return over_temp_state
    End Get
  End Property

  Public ReadOnly Property stateCurrentTimeout() As Boolean
    Get
      Return current_timeout_state
    End Get
  End Property

  Public ReadOnly Property stateOverComp() As Boolean
    Get
      Return over_comp_state
    End Get
  End Property

  Public ReadOnly Property stateOverLoad() As Boolean
    Get
      Return over_load_state
    End Get
  End Property

  Public ReadOnly Property state_neg_to_gnd() As Boolean
    Get
      Return neg_to_gnd_state
    End Get
  End Property

  Public ReadOnly Property Range() As Integer
    Get

    End Get
  End Property

  Public ReadOnly Property Subrange() As Integer
    Get

    End Get
  End Property

  ''' <summary>
  ''' The constructor only stores the port and sets the starting ohms mode; the port must be usable
  ''' before reset, readId or any send method runs.
  ''' </summary>
  Public Sub New(ByVal calport As CalibratorPort)
    calibratorPort = calport
    set_start_state()
  End Sub

  ''' <summary>
  ''' Assigns tchar to NewLine on calibratorPort.port; the change applies to all later traffic on
  ''' that port.
  ''' </summary>
  Public Sub set_term_char(ByVal tchar As String)
    calibratorPort.port.NewLine = tchar
  End Sub

  Private Sub set_start_state()
    Ohms_Mode = OhmsMode.High_I
  End Sub

  ''' <summary>
  ''' Returns the meter to a known state in a fixed order: 1000 V DC range with autoranging off, PRT
  ''' off, sample list cleared, then DISPLAY:DIGITS 6, F3 and k0, the averaging limit back to 100
  ''' and every stored null cleared.
  ''' </summary>
  Public Sub reset()
    set_range(R_1000V_DC)
    set_auto_range(False)
    prt_active = False
    DMM_Sample_Count = 0
    DMM_Reading_List.Clear()
    DMM_Reading_List.TrimExcess()
    send_command("DISPLAY:DIGITS 6")
    send_command("F3")
    send_command("k0")
    maxNumAverages = 100
    clear_all_nulls()
  End Sub

  ''' <summary>
  ''' Zeroes the four entries of null_settings for indexes 1 to 100; index 0 of the first dimension
  ''' is not touched.
  ''' </summary>
  Public Sub clear_all_nulls()
    For i As Integer = 1 To 100
      null_settings(i, 0, 0) = 0
      null_settings(i, 0, 1) = 0
      null_settings(i, 1, 0) = 0
      null_settings(i, 1, 1) = 0
    Next
  End Sub

  Public Sub restore_preset()

  End Sub

  ''' <summary>
  ''' Clears the latched fault flags that the set_ methods further down raise; outputOnState and
  ''' neg_to_gnd_state keep their values.
  ''' </summary>
  Public Sub resetAllStates()
    outputErrorState = False
    hv_timeout_state = False
    iguard_state = False
    over_temp_state = False
    current_timeout_state = False
    over_comp_state = False
    over_load_state = False
    inputErrorState = False

  End Sub

  ''' <summary>
  ''' Retries *IDN? up to five times, 250 ms apart, until the major firmware field exceeds 5. The
  ''' reply is split on commas and field 3 on dots, so a reply X,M,S,6.2 sets model M, serial S,
  ''' major 6 and minor 2 and stops at once.
  ''' </summary>
  Public Function readId() As String
    ' Gets calibrator details
    Dim calibrator_id As String = ""
    Dim words As String()
    Dim version_words() As String
    Dim count As Integer = 0
    ' Any parse or port failure ends the retries; fields already assigned in that pass keep their
    ' new values and the last raw reply, possibly empty, is returned.
    Try
      Do While count < 5
        calibrator_id = calibratorPort.send_string_and_readline("*IDN?")
        words = calibrator_id.Split(",")
        version_words = words(3).Split(".")
        'READ MODEL NUMBER
        ModelNumber = Trim(words(1))
        SerialNumber = Trim(words(2))
        PIC_VersionMajor = Convert.ToInt16(version_words(0))
        PIC_VersionMinor = Convert.ToInt16(version_words(1))
        If PIC_VersionMajor > 5 Then Exit Do
        Thread.Sleep(250)
        count = count + 1
      Loop
    Catch ex As Exception

    End Try
    Return calibrator_id
  End Function

  ''' <summary>
  ''' Sends T and returns its reply; unlike readVersionInfo, port exceptions reach the caller.
  ''' </summary>
  Public Function readTD() As String
    Return calibratorPort.send_string_and_readline("T")
  End Function

  Public Function read_calibrator(ByVal command As String) As String
    Return calibratorPort.send_string_and_readline(command)
  End Function

  ''' <summary>
  ''' Flips the sample state on every call rather than setting a given value.
  ''' </summary>
  Public Sub SetDMMSampleState()
    DMM_Sample_State = Not DMM_Sample_State
  End Sub

  Public Function isOptionEnabled(ByVal option_id As CalibratorOptions) As Boolean

    If IsNothing(installed_options) Then
      installed_options = New List(Of Boolean)
      Try
        ' The U query is sent twice and only the second reply is used. Each character becomes one
        ' flag, True only for 1, so a reply 1010 enables OPTION_SCOPE and OPTION_PRT and disables
        ' OPTION_POWER and OPTION_TEMPERATURE.
        Dim options As String = calibratorPort.send_string_and_readline("U")
        options = calibratorPort.send_string_and_readline("U")
        For i As Integer = 0 To options.Length - 1
          installed_options.Add(options(i) = "1")
        Next
      Catch
        ' Resetting the cache to Nothing makes the next call ask the instrument again instead of
        ' keeping a partial list.
        installed_options = Nothing
        Return False
      End Try
    End If

    ' Options past the length of the reply count as not installed.
    If option_id >= 0 And option_id < installed_options.Count Then
      Return installed_options(option_id)
    End If

    Return False

  End Function

  Function Get_lock_Status() As Boolean

    Try
      Dim result As String
      ' The status query is sent twice with 500 ms between and only the second reply is judged;
      ' text up to the first colon is dropped, so STATUS: 3 becomes 3, and only 2 or 3 give True.
      result = calibratorPort.send_string_and_readline("SYSTEM:UNLOCK:STATUS")
      Thread.Sleep(500)
      result = calibratorPort.send_string_and_readline("SYSTEM:UNLOCK:STATUS")
      If InStr(result, ":") > 0 Then result = Trim(Mid(result, InStr(result, ":") + 1, Len(result)))
      If result = "2" Or result = "3" Then
        Return True
      Else
        Return False
      End If
    Catch
      Return False
    End Try

  End Function

  Function Get_lock_Remaining() As Integer
    Try
      Dim result As String
      result = calibratorPort.send_string_and_readline("SYSTEM:UNLOCK:REMAINING")
      ' Same colon stripping as Get_lock_Status; a reply that CInt cannot convert gives 0.
      If InStr(result, ":") > 0 Then result = Trim(Mid(result, InStr(result, ":") + 1, Len(result)))
      Return CInt(result)
    Catch
      Return 0
    End Try
  End Function

  Function Get_lock_Code() As String
    Try
      Dim result As String
      result = calibratorPort.send_string_and_readline("SYSTEM:UNLOCK:CODE")
      If InStr(result, ":") > 0 Then result = Trim(Mid(result, InStr(result, ":") + 1, Len(result)))
      Return result
    Catch
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' The unit is appended before the check, so a reply starting with Q is replaced by the cached
  ''' DMM_Data_Int_Temp with °C added.
  ''' </summary>
  Function Get_Internal_Temperature() As String
    Try
      Dim result As String
      result = calibratorPort.send_string_and_readline("TEMP?") + "°C"
      If NumConv.Left(result, 1) <> "Q" Then
        Return result
      Else
        Return DMM_Data_Int_Temp.ToString + "°C"
      End If
    Catch
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' The reply is read and discarded and port errors are swallowed, so callers get no sign of
  ''' success or failure.
  ''' </summary>
  Sub Send_Lock_Code(ByVal UCode As String)
    Try
      Dim result As String
      result = calibratorPort.send_string_and_readline("SYSTEM:UNLOCK " + UCode)
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Only parsing is guarded: a non-numeric reply gives 0, but a port exception from the query
  ''' reaches the caller.
  ''' </summary>
  Public Function readAdapterVoltage() As Double
    Dim result As String = calibratorPort.send_string_and_readline("v")
    Dim voltage As Double = 0
    Try
      voltage = Double.Parse(result)
    Catch ex As Exception
      voltage = 0
    End Try
    Return voltage
  End Function

  Public Function readAdapterValue() As String
    Return calibratorPort.send_string_and_readline("READ?")
  End Function


  Public Function readVersionInfo() As String
    Try
      Return calibratorPort.send_string_and_readline("T")
    Catch ex As Exception
      Return ""
    End Try
  End Function


  ''' <summary>
  ''' Maps the two flags to one command, key and reading beeps giving b3, key only b2, reading only
  ''' b1 and neither b0, then saves them as two characters, key first, so key on and reading off
  ''' saves 10.
  ''' </summary>
  Public Sub setBeeperMode()
    Try
      If key_beep = True And reading_beep = True Then
        calibratorPort.send_string("b3", False)
      ElseIf key_beep = True And reading_beep = False Then
        calibratorPort.send_string("b2", False)
      ElseIf key_beep = False And reading_beep = True Then
        calibratorPort.send_string("b1", False)
      Else
        calibratorPort.send_string("b0", False)
      End If
      Dim beeperMode As String
      If key_beep Then
        beeperMode = "1"
      Else
        beeperMode = "0"
      End If
      If reading_beep Then
        beeperMode = beeperMode + "1"
      Else
        beeperMode = beeperMode + "0"
      End If
      File_io.create_save_file("setting_beeper", beeperMode)
    Catch ex As Exception

    End Try

  End Sub

  Private Function unitForRange(ByVal r As Integer) As CalibratorLimits.unit

  End Function

  Private Function isRangeChangePermitted() As Boolean

  End Function

  Public Function DigitsValue(ByVal d As Digits) As Decimal
    Select Case d
      Case Digits.Frequency
        ' The frequency value only counts on AC ranges; on any other Range this case returns 0.
        If (CalibratorLimits.isACRange(Range)) Then
          Return Me.FrequencyDigits.number
        Else
          Return 0
        End If
      Case Digits.PowerCurrent
        Return Me.PowerCurrentDigits.number
      Case Digits.PowerPhase
        Return Me.PowerPhaseDigits.number
      Case Digits.ScopePower
        Return Me.ScopePowerDigits.number
      Case Else
        Return Me.MainDigits.number
    End Select
  End Function

  Public Function DigitsString(ByVal d As Digits, ByVal hasFocus As Boolean) As String

  End Function

  ''' <summary>
  ''' Scales the reading to the range's display unit with Factor, fixes the integer digits per range
  ''' in sigFigs, derives the decimals from the digits setting, groups decimals in threes, then adds
  ''' a sign or ~ and the unit.
  ''' </summary>
  Public Function FormattedReading(ByVal range As Integer, ByVal reading As Double, ByVal digits As Integer, Optional ByVal CustomUnits As String = "") As String
    Dim sigFigs As Integer
    Dim pointPos As Integer
    Dim formatstring As String
    Dim resultString As String
    Dim Factor As Single
    Dim decimalPos As Integer
    Dim resolutionDP As Integer
    Dim displayUnits As String = ""
    Dim displayString As String = ""
    Dim rightPart As Integer
    Factor = 1

    ' Anything from 1E+15 up is the over-range marker and skips all formatting.
    If reading < 1E+15 Then
      Select Case range
        Case R_100mV_DC
          sigFigs = 3
          displayUnits = "mV"
          Factor = 1000
        Case R_1V_DC
          sigFigs = 1
          displayUnits = "V"
        Case R_10V_DC
          sigFigs = 2
          displayUnits = "V"
        Case R_100V_DC
          sigFigs = 3
          displayUnits = "V"
        Case R_1000V_DC
          sigFigs = 1
          displayUnits = "kV"
          Factor = 0.001
        Case R_10nA_DC
          sigFigs = 2
          displayUnits = "nA"
          Factor = 1000000000
        Case R_100nA_DC
          sigFigs = 3
          displayUnits = "nA"
          Factor = 1000000000
        Case R_1uA_DC
          sigFigs = 1
          displayUnits = "uA"
          Factor = 1000000
        Case R_10uA_DC
          sigFigs = 2
          displayUnits = "uA"
          Factor = 1000000
        Case R_100uA_DC
          sigFigs = 3
          displayUnits = "uA"
          Factor = 1000000
        Case R_1mA_DC
          sigFigs = 1
          displayUnits = "mA"
          Factor = 1000
        Case R_10mA_DC
          sigFigs = 2
          displayUnits = "mA"
          Factor = 1000
        Case R_100mA_DC
          sigFigs = 3
          displayUnits = "mA"
          Factor = 1000
        Case R_1A_DC
          sigFigs = 1
          displayUnits = "A"
        Case R_10A_DC
          sigFigs = 2
          displayUnits = "A"
        Case R_30A_DC
          sigFigs = 2
          displayUnits = "A"
        Case R_10mV_AC
          sigFigs = 2
          displayUnits = "mV"
          Factor = 1000
        Case R_100mV_AC
          sigFigs = 3
          displayUnits = "mV"
          Factor = 1000
        Case R_1V_AC
          sigFigs = 1
          displayUnits = "V"
        Case R_10V_AC
          sigFigs = 2
          displayUnits = "V"
        Case R_100V_AC
          sigFigs = 3
          displayUnits = "V"
        Case R_1000V_AC
          sigFigs = 1
          displayUnits = "kV"
          Factor = 0.001
        Case R_100uA_AC
          sigFigs = 3
          displayUnits = "uA"
          Factor = 1000000
        Case R_1mA_AC
          sigFigs = 1
          displayUnits = "mA"
          Factor = 1000
        Case R_10mA_AC
          sigFigs = 2
          displayUnits = "mA"
          Factor = 1000
        Case R_100mA_AC
          sigFigs = 3
          displayUnits = "mA"
          Factor = 1000
        Case R_1A_AC
          sigFigs = 1
          displayUnits = "A"
        Case R_10A_AC
          sigFigs = 2
          displayUnits = "A"
        Case R_30A_AC
          sigFigs = 2
          displayUnits = "A"
        Case R_1R_4W
          sigFigs = 1
          displayUnits = "Ω"
        Case R_10R_4W
          sigFigs = 2
          displayUnits = "Ω"
        Case R_100R_4W
          sigFigs = 3
          displayUnits = "Ω"
        Case R_1kR_4W
          sigFigs = 1
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_10kR_4W
          sigFigs = 2
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_100R_4W_LowI
          sigFigs = 3
          displayUnits = "Ω"
        Case R_1kR_4W_LowI
          sigFigs = 1
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_10kR_4W_LowI
          sigFigs = 2
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_100kR_4W
          sigFigs = 3
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_1MR_4W
          sigFigs = 1
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_10MR_4W
          sigFigs = 2
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_1R_2W
          sigFigs = 1
          displayUnits = "Ω"
        Case R_10R_2W
          sigFigs = 2
          displayUnits = "Ω"
        Case R_100R_2W
          sigFigs = 3
          displayUnits = "Ω"
        Case R_1kR_2W
          sigFigs = 1
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_10kR_2W
          sigFigs = 2
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_100R_2W_LowI
          sigFigs = 3
          displayUnits = "Ω"
        Case R_1kR_2W_LowI
          sigFigs = 1
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_10kR_2W_LowI
          sigFigs = 2
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_100kR_2W
          sigFigs = 3
          displayUnits = "kΩ"
          Factor = 0.001
        Case R_1MR_2W
          sigFigs = 1
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_10MR_2W
          sigFigs = 2
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_100MR_2W
          sigFigs = 3
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_1GR_2W
          sigFigs = 2
          displayUnits = "GΩ"
          Factor = 0.000000001
        Case R_10MR_INT_2W
          sigFigs = 2
          displayUnits = "MΩ"
          Factor = 0.000001
        Case R_10uA_Elec
          Select Case Me.DMM_Electrometer_V
            Case Is <= 15
              sigFigs = 2
              displayUnits = "MΩ"
              Factor = 0.000001
              resolutionDP = 5
            Case Else
              sigFigs = 2
              displayUnits = "MΩ"
              Factor = 0.000001
              resolutionDP = 5
          End Select
        Case R_1uA_Elec
          Select Case Me.DMM_Electrometer_V
            Case Is <= 110
              sigFigs = 3
              displayUnits = "MΩ"
              Factor = 0.000001
              resolutionDP = 4
            Case Else
              sigFigs = 1
              displayUnits = "GΩ"
              Factor = 0.000000001
              resolutionDP = 7
          End Select
        Case R_100nA_Elec
          Select Case Me.DMM_Electrometer_V
            Case Is <= 110
              sigFigs = 1
              displayUnits = "GΩ"
              Factor = 0.000000001
              resolutionDP = 6
            Case Else
              sigFigs = 2
              displayUnits = "GΩ"
              Factor = 0.000000001
              resolutionDP = 6
          End Select
        Case R_10nA_Elec
          sigFigs = 1
          displayUnits = "TΩ"
          Factor = 0.000000000001
          resolutionDP = 7
        ' The PRT ranges set nothing here; their integer digits come from the prt_active override
        ' below when custom units are passed.
        Case R_100R_PRT
        Case R_1kR_PRT
        Case R_10kR_PRT
        Case R_Pressure
          sigFigs = 1
          displayUnits = "bar"
        Case R_Thermocouple
          sigFigs = 4
          displayUnits = getTempUnits()
      End Select

      ' Reading with PRT active and custom units forces three integer digits whatever the range
      ' chose.
      If Settings.prt_active And CustomUnits <> "" Then
        sigFigs = 3
        resolutionDP = 4
      End If

      If Me.Frequency_Mode Then
      End If

      ' Thermocouple decimals follow the digits setting: 4 digits give none, 5 give one, 6 give
      ' two, and any other value none.
      If range = R_Thermocouple Then
        Select Case digits
          Case 4
            resolutionDP = 0
          Case 5
            resolutionDP = 1
          Case 6
            resolutionDP = 2
          Case Else
            resolutionDP = 0
        End Select
      Else
        ' The electrometer ranges keep the resolutionDP set in their own cases above.
        If range = R_10uA_Elec Or range = R_1uA_Elec Or range = R_100nA_Elec Or range = R_10nA_Elec Then

        Else
          ' For all other ranges decimals = (9 - sigFigs) - (8 - digits). With R_10V_DC and digits
          ' 6 that is 9 - 2 - 2 = 5, format 00.00000, so a reading of 1.234567 becomes 01.23457.
          resolutionDP = 9 - sigFigs
          resolutionDP = resolutionDP - (8 - digits)
        End If


      End If


      ' Factor converts base units to the display unit, so 0.0123 A on R_10mA_DC becomes 12.3 mA.
      reading = reading * Factor

      If resolutionDP > 0 Then
        formatstring = StrDup(sigFigs, "0") + "." + StrDup(resolutionDP, "0")
      Else
        formatstring = StrDup(sigFigs, "0")
      End If

      ' Format is given the magnitude; the sign is added back afterwards from the scaled reading.
      displayString = Format(Math.Abs(reading), formatstring)

      If resolutionDP > 0 Then

        ' decimalPos counts integer digits and rightPart decimal digits; either side is padded
        ' with zeros when Format returned fewer than required.
        decimalPos = InStr(displayString, ".") - 1
        rightPart = Len(displayString) - InStr(displayString, ".")

        If decimalPos < sigFigs Then
          displayString = StrDup(sigFigs - decimalPos, "0") + displayString
        End If

        If rightPart < resolutionDP Then
          displayString = displayString & StrDup(resolutionDP - rightPart, "0")
        End If

        Dim x As Integer = 0

        ' Keeps everything up to the point, then appends decimals with a separator after every
        ' third one unless it is the last, so 01.23457 becomes 01.234 57, or 01.234,57 under
        ' UK_comma_and_thou_sep.
        resultString = Microsoft.VisualBasic.Left(displayString, InStr(displayString, "."))

        For I As Integer = InStr(displayString, ".") + 1 To Len(displayString)
          x = x + 1
          resultString = resultString & Mid(displayString, I, 1)

          If x = 3 And I < Len(displayString) Then

            If display_format = display_format_types.UK_comma_and_thou_sep Then
              resultString = resultString & ","
            Else
              resultString = resultString & " "
            End If

            x = 0

          End If

        Next

      Else

        If decimalPos > 0 And decimalPos < sigFigs Then
          displayString = StrDup(sigFigs - decimalPos, "0") + displayString
        End If

        resultString = displayString
      End If
      ' AC readings carry ~ in place of a sign, so they are always shown unsigned; every other
      ' range gets + or - from the scaled reading.
      If CalibratorLimits.isACRange(range) Then
        resultString = "~" + resultString
      ElseIf (prt_active And (CustomUnits = "°C" Or CustomUnits = "°F")) Then
        If reading < 0 Then
          resultString = "-" + resultString
        Else
          resultString = "+" + resultString
        End If

      Else
        If reading < 0 Then
          resultString = "-" + resultString
        Else
          resultString = "+" + resultString
        End If
      End If

      ' The European format swaps the decimal point for a comma after grouping; its group
      ' separator is a space, since only UK_comma_and_thou_sep inserts commas.
      If display_format = display_format_types.EUR_dp_no_thou_sep Then
        resultString = resultString.Replace(".", ",")
      End If

      ' Custom units replace the range's unit text but not its scaling by Factor.
      If CustomUnits <> "" Then
        Return resultString & CustomUnits
      Else
        Return resultString & displayUnits
      End If

    Else
      ' The dash display depends on the reported DMM_Range and electrometer voltage, not on the
      ' range argument: an electrometer range at 0 V shows dashes, everything else OVER-RANGE.
      If CalibratorLimits.isElectrometerResistanceRange(Me.DMM_Range) And Me.DMM_Electrometer_V = 0 Then
        Return "----------"
      Else
        Return "OVER-RANGE"
      End If

    End If


  End Function

  ''' <summary>
  ''' Picks the unit and digits from the size of f_reading in Hz: under 100 and under 1000 in Hz,
  ''' under 10000, 100000 and 999999 in kHz, and MHz above that. Readings of 999999 Hz or more use
  ''' one integer digit. Period mode gives fixed decimals. Counter mode adds one decimal when the
  ''' reading is not a whole number, e.g. 50.5 Hz formats with "00.0" and gives "50.5Hz".
  ''' </summary>
  Public Function FormattedFrequency(ByVal f_reading As Double) As String
    Dim sigFigs As Integer
    Dim resolutionDP As Integer
    Dim formatstring As String
    Dim Factor As Single
    Dim decimalPos As Integer
    Dim rightPart As Integer
    Dim displayUnits As String = ""
    Dim displayString As String = ""
    Dim resultString As String = ""
    Factor = 1

    If f_reading < 1E+15 Then


      If Me.Frequency_Measure_Mode = frequencyMode.Period Then
        Select Case f_reading
          Case Is < 100
            sigFigs = 2
            resolutionDP = 5
            displayUnits = "Hz"
            Factor = 1
          Case Is < 1000
            sigFigs = 3
            resolutionDP = 4
            displayUnits = "Hz"
            Factor = 1
          Case Is < 10000
            sigFigs = 1
            resolutionDP = 5
            displayUnits = "kHz"
            Factor = 1000
          Case Is < 100000
            sigFigs = 2
            resolutionDP = 3
            displayUnits = "kHz"
            Factor = 1000
          Case Is < 999999
            sigFigs = 3
            resolutionDP = 3
            displayUnits = "kHz"
            Factor = 1000
          Case Else
            sigFigs = 1
            resolutionDP = 6
            displayUnits = "MHz"
            Factor = 1000000
        End Select
      Else
        Select Case f_reading
          Case Is < 100
            sigFigs = 2
            resolutionDP = 0
            displayUnits = "Hz"
            Factor = 1
          Case Is < 1000
            sigFigs = 3
            resolutionDP = 0
            displayUnits = "Hz"
            Factor = 1
          Case Is < 10000
            sigFigs = 1
            resolutionDP = 3
            displayUnits = "kHz"
            Factor = 1000
          Case Is < 100000
            sigFigs = 2
            resolutionDP = 3
            displayUnits = "kHz"
            Factor = 1000
          Case Is < 999999
            sigFigs = 3
            resolutionDP = 3
            displayUnits = "kHz"
            Factor = 1000
          Case Else
            sigFigs = 1
            resolutionDP = 6
            displayUnits = "MHz"
            Factor = 1000000
        End Select
        ' Whole readings such as 440 Hz keep their base decimals, while 2500.5 Hz gains a fourth
        ' decimal and gives 2.500 5kHz after grouping.
        If f_reading <> Int(f_reading) Then
          resolutionDP += 1
        End If
      End If
      ' Factor divides here, so 2500 Hz in Counter mode becomes 2.5 with format 0.000, giving
      ' 2.500.
      f_reading = f_reading / Factor

      If resolutionDP > 0 Then
        formatstring = StrDup(sigFigs, "0") + "." + StrDup(resolutionDP, "0")
      Else
        formatstring = StrDup(sigFigs, "0")
      End If

      displayString = Format(Math.Abs(f_reading), formatstring)
      resultString = ""
      Dim decim_found As Boolean = False

      ' Strips leading zeros: characters are kept from the first nonzero digit or decimal point
      ' on, so 05 becomes 5, 00.5 becomes .5, and a reading of exactly 0 becomes empty and returns
      ' only the unit.
      For I As Integer = 1 To Len(displayString)

        If Mid(displayString, I, 1) = "1" _
          Or Mid(displayString, I, 1) = "2" _
          Or Mid(displayString, I, 1) = "3" _
          Or Mid(displayString, I, 1) = "4" _
          Or Mid(displayString, I, 1) = "5" _
          Or Mid(displayString, I, 1) = "6" _
          Or Mid(displayString, I, 1) = "7" _
          Or Mid(displayString, I, 1) = "8" _
          Or Mid(displayString, I, 1) = "9" _
          Or Mid(displayString, I, 1) = "." Then
          decim_found = True
        End If


        If decim_found = True Or Mid(displayString, I, 1) <> "0" Then
          resultString = resultString + Mid(displayString, I, 1)
        End If

      Next

      displayString = resultString

      ' Without a point InStr returns 0, so Left below yields an empty prefix and the loop copies
      ' the whole string; Hz counter readings have at most three digits, so no separator is added.
      decimalPos = InStr(displayString, ".") - 1
      rightPart = Len(displayString) - InStr(displayString, ".")

      ' Pads decimals back to resolutionDP in case stripping and Format left fewer.
      If rightPart < resolutionDP Then
        displayString = displayString & StrDup(resolutionDP - rightPart, "0")
      End If

      Dim x As Integer = 0

      ' Groups decimals in threes as FormattedReading does, so Period mode at 50 Hz formats
      ' 50.00000 and shows 50.000 00Hz.
      resultString = Microsoft.VisualBasic.Left(displayString, InStr(displayString, "."))

      For I As Integer = InStr(displayString, ".") + 1 To Len(displayString)
        x = x + 1
        resultString = resultString & Mid(displayString, I, 1)

        If x = 3 And I < Len(displayString) Then

          If display_format = display_format_types.UK_comma_and_thou_sep Then
            resultString = resultString & ","
          Else
            resultString = resultString & " "
          End If

          x = 0

        End If

      Next

      If display_format = display_format_types.EUR_dp_no_thou_sep Then
        resultString = resultString.Replace(".", ",")
      End If

      Return resultString & displayUnits

    Else

      Return "OVER-RANGE"

    End If

  End Function
  ''' <summary>
  ''' Relative deviation of MainDigits from MainReferenceValue. Below 0.1% it is shown in ppm, so
  ''' 10.0005 against 10 gives 50 ppm; up to 25% as a percentage, so 10.05 gives 0.50 % since the %
  ''' format multiplies by 100; beyond that as &gt;25% or &gt;-25%. Either value being 0 returns an
  ''' empty string.
  ''' </summary>
  Public Function DeviationFromReference() As String

    Dim deviation As Decimal = 0
    If (MainDigits.number <> 0) AndAlso (MainReferenceValue <> 0) Then
      deviation = MainDigits.number - MainReferenceValue
      deviation = deviation / MainReferenceValue
      If Math.Abs(deviation) < 0.001D Then
        Return Format(deviation * 1000000, "##0") + " ppm"
      End If
      If Math.Abs(deviation) <= 0.25D Then
        Return Format(deviation, "##0.00 %")
      Else
        If (deviation < 0) Then
          Return ">-25%"
        Else
          Return ">25%"
        End If
      End If
    End If


    Return ""

  End Function

  Friend Function Uncertainty() As String

  End Function

  Public Sub highlightDigits(ByVal d As Digits, ByVal direction As HighlightDirection)

  End Sub

  ''' <summary>
  ''' Dispatches to the routine for each field; any Digits value without its own case, such as Main
  ''' or ReferenceDeviation, goes to incrementMainDigits.
  ''' </summary>
  Public Sub incrementDigits(ByVal d As Digits, ByVal direction As Integer)
    Select Case d
      Case Digits.Frequency
        incrementFrequencyDigits(direction)
      Case Digits.PowerCurrent
        incrementPowerCurrentDigits(direction)
      Case Digits.PowerPhase
        incrementPowerPhaseDigits(direction)
      Case Digits.ScopePower
        incrementScopePowerDigits(direction)
      Case Else
        incrementMainDigits(direction)
    End Select
  End Sub

  Public Sub rangeUp()

  End Sub

  Public Sub rangeDn()

  End Sub

  ''' <summary>
  ''' Negates the main value and reapplies it through setValue in the unit of the current Range,
  ''' with range changes allowed.
  ''' </summary>
  Public Sub SetPolarity()
    Dim new_value = MainDigits.number * -1
    setValue(new_value, unitForRange(Range), Formatting.prefix.None, True)
  End Sub

  Private Sub incrementMainDigits(ByVal direction As Integer)

  End Sub
  Private Sub incrementFrequencyDigits(ByVal direction As Integer)

  End Sub

  ''' <summary>
  ''' inputErrorState is raised before the attempt and cleared only when the incremented value fits
  ''' power_current_range, so an out-of-range step leaves the number unchanged and the error flag
  ''' set.
  ''' </summary>
  Private Sub incrementPowerCurrentDigits(ByVal direction As Integer)

    inputErrorState = True
    Dim new_number As Decimal = Me.PowerCurrentDigits.increment(direction, power_current_range)

    If CalibratorLimits.isInRange(power_current_range, new_number, False) Then
      PowerCurrentDigits.number = new_number
      setPowerCurrentValue(new_number)
      inputErrorState = False
    End If

  End Sub

  Private Sub incrementPowerPhaseDigits(ByVal direction As Integer)

  End Sub

  Private Sub incrementScopePowerDigits(ByVal direction As Integer)

  End Sub


  Public Sub setValue(ByVal s As String, Optional ByVal R_Change As Boolean = True)

  End Sub

  Public Sub setFrequency(ByVal new_value As Decimal, Optional ByVal AllowRangeChange As Boolean = True)

  End Sub

  Public Sub setValue(ByVal new_value As Decimal, ByVal new_unit As CalibratorLimits.unit, ByVal new_prefix As Formatting.prefix, Optional ByVal AllowRangeChange As Boolean = True, Optional ByVal BypassIsInRange As Boolean = False)

  End Sub

  ''' <summary>
  ''' Sends the new current, then recomputes power_current_range from the value and the present
  ''' frequency, and moves the digit highlight three places when the range's display prefix changes.
  ''' </summary>
  Private Sub setPowerCurrentValue(ByVal new_value As Decimal)
    Dim current_range As Integer = power_current_range
    PowerCurrentDigits.number = new_value

    send_power_current_command()

    inputErrorState = False
    power_current_range = CalibratorLimits.rangeForNumber(DigitsValue(Digits.PowerCurrent), CalibratorLimits.unit.AmpPower, FrequencyDigits.number)

    ' new_prefix is taken from the range held before the change and old_prefix from the range
    ' after it. When the range after has the larger prefix scale the highlight moves right three
    ' times, when smaller left three times, and with equal scales it stays.
    Dim new_prefix = CalibratorLimits.prefixForDisplay(current_range)
    Dim new_prefix_sf As Decimal
    Dim old_prefix As Formatting.prefix = CalibratorLimits.prefixForDisplay(power_current_range)
    Dim old_prefix_sf As Decimal = Formatting.prefixScaleFactor(old_prefix)
    new_prefix_sf = Formatting.prefixScaleFactor(new_prefix)

    If (old_prefix_sf > new_prefix_sf) Then
      PowerCurrentDigits.highlight_right(power_current_range)
      PowerCurrentDigits.highlight_right(power_current_range)
      PowerCurrentDigits.highlight_right(power_current_range)
    ElseIf (new_prefix_sf > old_prefix_sf) Then
      PowerCurrentDigits.highlight_left(power_current_range)
      PowerCurrentDigits.highlight_left(power_current_range)
      PowerCurrentDigits.highlight_left(power_current_range)
    End If
  End Sub

  Public Sub process_command(ByVal CommandData As String)


  End Sub

  ''' <summary>
  ''' Sends RANGE:THERMOCOUPLE with the type and either AUTO or the cold-junction value, then
  ''' records all three settings, the CJC value even when AUTO is chosen.
  ''' </summary>
  Public Sub set_tc_range(ByVal tc_type As String, ByVal CJC As Double, ByVal AutoCJC As Boolean)

    If AutoCJC Then
      calibratorPort.send_string("RANGE:THERMOCOUPLE:" & tc_type & " AUTO")
    Else
      calibratorPort.send_string("RANGE:THERMOCOUPLE:" & tc_type & " " & CJC)
    End If

    Me.thermocouple_type = tc_type
    Me.thermocouple_cj_temp = CJC
    Me.thermocouple_auto_cj = AutoCJC

  End Sub

  ''' <summary>
  ''' CInt rounds the voltage for the command, halves going to the even integer, while the unrounded
  ''' value is kept, so 10.5 is sent as 10 but stored as 10.5.
  ''' </summary>
  Public Sub set_electro_voltage(ByVal vout As Single)
    calibratorPort.send_string("ELECTROMETER:VOLTAGE " & CInt(vout))
    Me.DMM_Electrometer_V = vout
  End Sub

  ''' <summary>
  ''' Scan mode only turns scanning on and sends no terminal choice; front and rear first turn
  ''' scanning off.
  ''' </summary>
  Public Sub set_terminals(ByVal T_Type As TerminalMode)
    Select Case T_Type
      Case TerminalMode.Terminal_F
        calibratorPort.send_string("ROUTE:SCAN OFF")
        calibratorPort.send_string("ROUTE:TERMINALS FRONT")
      Case TerminalMode.Terminal_R
        calibratorPort.send_string("ROUTE:SCAN OFF")
        calibratorPort.send_string("ROUTE:TERMINALS REAR")
      Case TerminalMode.Terminal_Scan
        calibratorPort.send_string("ROUTE:SCAN ON")
    End Select
    Me.Terminal_Mode = T_Type
  End Sub

  ''' <summary>
  ''' Only records the mode and shows a message; no command is sent. setStatus reads trigger_Mode to
  ''' decide whether to accept readings.
  ''' </summary>
  Public Sub set_trigger_mode(ByVal tmode As TriggerMode)
    If tmode = TriggerMode.Trigger_Auto Then
      FormMessage.ShowAutoCloseMessage("Trigger Mode Set to Auto", 1.0, True, 600, 80)
    Else
      FormMessage.ShowAutoCloseMessage("Trigger Mode Set to Manual", 1.0, True, 600, 80)
    End If

    Me.trigger_Mode = tmode
  End Sub

  Public Sub set_guard_mode(ByVal gmode As Calibrator.GuardMode)
    If gmode = GuardMode.Guard_Low Then
      calibratorPort.send_string("INPUT:GUARD LOW")
      FormMessage.ShowAutoCloseMessage("Guard Mode Set to Signal Low", 1.0, True, 600, 80)
    Else
      calibratorPort.send_string("INPUT:GUARD FLOAT")
      FormMessage.ShowAutoCloseMessage("Guard Mode Set to Floating", 1.0, True, 600, 80)
    End If

    Me.guard_Mode = gmode
  End Sub
  Public Sub set_ohms_comp_mode(ByVal omode As Calibrator.OhmsCompMode)
    If omode = OhmsCompMode.Compensation_ON Then
      calibratorPort.send_string("INPUT:OHMSCOMP ON")
      FormMessage.ShowAutoCloseMessage("Ohms Compensation Mode ON", 1.0, True, 600, 80)
    Else
      calibratorPort.send_string("INPUT:OHMSCOMP OFF")
      FormMessage.ShowAutoCloseMessage("Ohms Compensation Mode OFF", 1.0, True, 600, 80)
    End If
    Me.Ohms_Comp_Mode = omode
  End Sub

  ''' <summary>
  ''' Modes other than the four named ones are stored without a message. Entering any ratio mode
  ''' clears both reading lists and the sample count; switching off clears only the ratio list.
  ''' </summary>
  Public Sub set_ratio_mode(ByVal rmode As Calibrator.RatioMode)

    If rmode = RatioMode.Ratio_OFF Then
      FormMessage.ShowAutoCloseMessage("Ratio Mode Set to OFF", 1.0, True, 600, 80)
    ElseIf rmode = RatioMode.Ratio_F_R Then
      FormMessage.ShowAutoCloseMessage("Ratio Mode Set to FRONT:REAR", 1.0, True, 600, 80)
    ElseIf rmode = RatioMode.Ratio_R_F Then
      FormMessage.ShowAutoCloseMessage("Ratio Mode Set to REAR:FRONT", 1.0, True, 600, 80)
    ElseIf rmode = RatioMode.Ratio_Value Then
      FormMessage.ShowAutoCloseMessage("Ratio Mode Set to RATIO TO VALUE", 1.0, True, 600, 80)
    End If

    Me.Ratio_Mode = rmode
    If Me.Ratio_Mode <> RatioMode.Ratio_OFF Then
      DMM_Sample_Count = 0
      DMM_Reading_List.Clear()
      DMM_Reading_List_Ratio.Clear()
      DMM_Reading_List.TrimExcess()
      DMM_Reading_List_Ratio.TrimExcess()
    Else
      DMM_Reading_List_Ratio.Clear()
      DMM_Reading_List_Ratio.TrimExcess()
    End If
  End Sub

  ''' <summary>
  ''' True sends INPUT:ACDC ON and reports DC coupled, False sends OFF and reports AC coupled; the
  ''' field is set before the command goes out.
  ''' </summary>
  Public Sub set_ACDC_coupling(ByVal acdc_state As Boolean)
    Me.acdc_coupling = acdc_state
    If acdc_state Then
      calibratorPort.send_string("INPUT:ACDC ON")
      FormMessage.ShowAutoCloseMessage("DC COUPLED MODE", 1.0, True, 600, 80)
    Else
      calibratorPort.send_string("INPUT:ACDC OFF")
      FormMessage.ShowAutoCloseMessage("AC COUPLED MODE", 1.0, True, 600, 80)

    End If

  End Sub

  ''' <summary>
  ''' Sends R and the range number. DMM_Range is not changed here; it follows the instrument through
  ''' setStatus. On AC ranges counter mode is chosen only when frequency display is off; on other
  ''' ranges counter mode is chosen and frequency display turned off. Port errors become a message.
  ''' </summary>
  Public Sub set_range(ByVal new_range As Integer)
    Try
      calibratorPort.send_string("R" & new_range)
      Me.DMM_Last_Range = new_range
      If CalibratorLimits.isACRange(new_range) Then
        If Me.Frequency_Mode = False Then
          set_frequency_mode(frequencyMode.Counter)
        End If
      Else
        set_frequency_mode(frequencyMode.Counter)
        Me.Frequency_Mode = False
      End If
    Catch ex As Exception
      FormMessage.ShowAutoCloseMessage("Range setting error", 1.0, True, 600, 80)
    End Try
  End Sub


  ''' <summary>
  ''' Any value other than frequencyMode.Counter selects Period.
  ''' </summary>
  Public Sub set_frequency_mode(ByVal frequency_mode As Integer)
    'Set mode to counter
    Try
      If frequency_mode = frequencyMode.Counter Then
        calibratorPort.send_string("dC")
        Me.Frequency_Measure_Mode = frequencyMode.Counter
      Else
        calibratorPort.send_string("dP")
        Me.Frequency_Measure_Mode = frequencyMode.Period
      End If
    Catch ex As Exception
      FormMessage.ShowAutoCloseMessage("An error occurred while setting frequency measurement mode", 1.0, True, 600, 80)
    End Try
  End Sub

  ''' <summary>
  ''' Enabling selects period measurement; disabling only clears the flag and sends nothing.
  ''' </summary>
  Public Sub set_frequency_remote(ByVal enabled As Boolean)
    'Enable or disable frequency measurement
    If enabled = True Then
      set_frequency_mode(frequencyMode.Period)
      Me.Frequency_Mode = True
    Else
      Me.Frequency_Mode = False
    End If
  End Sub
  ''' <summary>
  ''' An empty command or bare FREQ moves to R_1000V_AC with autorange when not already on an AC
  ''' range, then selects period mode. Other commands have FREQ removed and are only acted on when
  ''' they contain RANGE:, whose remainder must be AUTO or a number.
  ''' </summary>
  Public Sub set_frequency_function(Optional ByVal command As String = "")

    If command = "" Or command = "FREQ" Then

      If CalibratorLimits.isACRange(Me.DMM_Range) = False Then
        set_range(R_1000V_AC)
        set_auto_range(True)
      End If

      set_frequency_mode(frequencyMode.Period)
      Me.Frequency_Mode = True
    Else
      'Process secondary commands

      command = command.Replace("FREQ", "")

      If InStr(UCase(command), "RANGE:") > 0 Then

        command = UCase(command)
        command = command.Replace("RANGE:", "")

        If CalibratorLimits.isACRange(Me.DMM_Range) Then

          If CalibratorLimits.isVoltageRange(Me.DMM_Range) Then

            If InStr(UCase(command), "AUTO") > 0 Then
              set_range(R_1000V_AC)
              set_auto_range(True)
              Me.Frequency_Mode = True
              set_frequency_mode(frequencyMode.Period)
            Else
              ' The value picks the smallest range whose limit is at least it, limits inclusive,
              ' so FREQ RANGE:5 leaves 5 and selects R_10V_AC, and RANGE:0.1 selects R_100mV_AC.
              Try
                Dim tval As Double
                tval = Convert.ToDouble(command)
                If tval <= 0.1 Then
                  set_range(R_100mV_AC)
                ElseIf tval <= 1 Then
                  set_range(R_1V_AC)
                ElseIf tval <= 10 Then
                  set_range(R_10V_AC)
                ElseIf tval <= 100 Then
                  set_range(R_100V_AC)
                Else
                  set_range(R_1000V_AC)
                End If
                Me.Frequency_Mode = True
                set_frequency_mode(frequencyMode.Period)
              Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Could not parse command : " & command, 0.5, True, 600, 80)
              End Try
            End If

          ElseIf CalibratorLimits.isCurrentRange(Me.DMM_Range) Then

            If InStr(UCase(command), "AUTO") > 0 Then
              set_range(R_1A_AC)
              set_auto_range(True)
              Me.Frequency_Mode = True
              set_frequency_mode(frequencyMode.Period)
            Else
              Try
                Dim tval As Double
                ' The same rule for current, from range 23 for 0.0001 or less up to range 29
                ' above 10.
                tval = Convert.ToDouble(command)
                If tval <= 0.0001 Then
                  set_range(R_100uA_AC)
                ElseIf tval <= 0.001 Then
                  set_range(R_1mA_AC)
                ElseIf tval <= 0.01 Then
                  set_range(R_10mA_AC)
                ElseIf tval <= 0.1 Then
                  set_range(R_100mA_AC)
                ElseIf tval <= 1 Then
                  set_range(R_1A_AC)
                ElseIf tval <= 10 Then
                  set_range(R_10A_AC)
                Else
                  set_range(R_30A_AC)
                End If
                Me.Frequency_Mode = True
                set_frequency_mode(frequencyMode.Period)
              Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Could not parse command : " & command, 0.5, True, 600, 80)
              End Try
            End If

          Else
            ' Frequency ranging is only accepted while the present AC range is a voltage or
            ' current range; otherwise a message reports the command as invalid.
            FormMessage.ShowAutoCloseMessage("Invalid Command Received [Range Not Configured]", 2.0, True, 600, 80)
          End If
        Else
          FormMessage.ShowAutoCloseMessage("Invalid Command Received [Not in AC Function]", 2.0, True, 600, 80)
        End If

      End If
    End If
  End Sub

  Friend Sub setScopeMode(ByVal p As Boolean)

  End Sub

  Friend Sub setPowerMode(ByVal p As Boolean, Optional ByVal SetDC As Boolean = False)

  End Sub


  Public Sub turn_output_on(Optional ByVal ForceState As Boolean = False)

  End Sub

  ''' <summary>
  ''' S1 is always sent, but outputOnState is only cleared when ForceState is True.
  ''' </summary>
  Public Sub turn_output_off(Optional ByVal ForceState As Boolean = False)
    calibratorPort.send_string("S1")
    If ForceState = True Then
      Me.outputOnState = False
    End If
  End Sub
  ''' <summary>
  ''' RA1 turns autoranging on and RA0 off; with no argument it turns it on.
  ''' </summary>
  Public Sub set_auto_range(Optional ByVal ar_state As Boolean = True)
    If ar_state = True Then
      calibratorPort.send_string("RA1")
    Else
      calibratorPort.send_string("RA0")
    End If
  End Sub

  Private Sub send_reset()
    calibratorPort.send_string_and_readline("*RST")
  End Sub

  Public Sub send_command(ByVal command As String, Optional ByVal triggerstatus As Boolean = True)
    calibratorPort.send_string(command, triggerstatus)
  End Sub

  Public Sub send_frequency_command()
    calibratorPort.send_string("F" & Me.FrequencyDigits.valueString)
  End Sub

  Public Sub send_output_command()

  End Sub

  ''' <summary>
  ''' True sends J0 and False J1, each with a translated message.
  ''' </summary>
  Public Sub send_neg_gnd_command(ByVal ngstate As Boolean)
    If ngstate = True Then
      calibratorPort.send_string("J0")
      FormMessage.ShowAutoCloseMessage(translate("Negative to GND selected"), 0.5, True, 600, 80)
    Else
      calibratorPort.send_string("J1")
      FormMessage.ShowAutoCloseMessage(translate("Negative to GND cancelled"), 0.5, True, 600, 80)

    End If
  End Sub

  ''' <summary>
  ''' With coil turns set the commanded current is divided by them, so 50 A through 10 turns sends
  ''' C5; zero or negative turns send the value unchanged.
  ''' </summary>
  Public Sub send_power_current_command()
    If power_coil_turns > 0 Then
      calibratorPort.send_string("C" & (PowerCurrentDigits.number / power_coil_turns).ToString)
    Else
      calibratorPort.send_string("C" & PowerCurrentDigits.number.ToString)
    End If
  End Sub

  Public Sub send_power_phase_command()

    calibratorPort.send_string("M" & PowerPhaseDigits.valueString)
  End Sub

  ''' <summary>
  ''' Only 0 to 7 are accepted; other values are ignored and the stored selection stays as it was.
  ''' </summary>
  Public Sub send_power_i_waveform_command(ByVal w As Integer)
    If w >= 0 And w <= 7 Then
      selected_power_i_waveform = w
      calibratorPort.send_string("EI" & w)
    End If
  End Sub

  ''' <summary>
  ''' Same 0 to 7 rule as the current waveform, sent with EV.
  ''' </summary>
  Public Sub send_power_v_waveform_command(ByVal w As Integer)
    If w >= 0 And w <= 7 Then
      selected_power_v_waveform = w
      calibratorPort.send_string("EV" & w)
    End If
  End Sub

  ''' <summary>
  ''' In power mode a frequency above 0 sends B1 and a frequency of 0 sends B5; any other calibrator
  ''' mode sends B0.
  ''' </summary>
  Public Sub send_power_mode_command()

    If Settings.Calibrator_Mode = Settings.CalibratorMode.Power Then
      If Me.FrequencyDigits.number > 0 Then
        calibratorPort.send_string("B1")
      Else
        calibratorPort.send_string("B5")
      End If

    Else
      calibratorPort.send_string("B0")
    End If
  End Sub

  Public Sub send_scope_bandwidth_command()

  End Sub

  ''' <summary>
  ''' Sends the command with a line feed, waits 40 ms and reads up to 100 bytes. The reply is only
  ''' written to debugcomments when debug_mode is on, and the function always returns an empty
  ''' string. Only socket errors are handled here; other exceptions, such as SocketClient being
  ''' Nothing before SSG_Open_Socket, reach the caller.
  ''' </summary>
  Public Function SSG_sendCommand(ByVal command As String) As String
    Try
      Dim C_Command() As Byte = System.Text.Encoding.UTF8.GetBytes(command & vbLf)
      SocketClient.Send(C_Command)
      Thread.Sleep(40)
      Dim temprec(99) As Byte
      SocketClient.Receive(temprec)
      Thread.Sleep(10)
      If debug_mode = True Then
        debugcomments += "SSG Out=" & command & vbCr
        debugcomments += "SSG In=" & New String(System.Text.Encoding.UTF8.GetChars(temprec))
      End If

    Catch ex As System.Net.Sockets.SocketException
      FormMessage.ShowAutoCloseMessage("High Bandwidth Module Communication Error", 1.0, True, 600, 80)
    End Try
    Return ""
  End Function
  ''' <summary>
  ''' Skips the exchange when the frequency equals the last one sent; otherwise sets it, waits 100
  ''' ms and queries it back. SSG_Last_Freq is updated even after a socket error, since
  ''' SSG_sendCommand handles that error itself.
  ''' </summary>
  Public Sub SSG_scope_bandwidth(ByVal freq As Decimal)
    Try

      If freq <> SSG_Last_Freq Then

        SSG_sendCommand(":FREQ:" & freq & "Hz")
        Thread.Sleep(100)
        SSG_sendCommand(":FREQ?")

      End If

      SSG_Last_Freq = freq

    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Same caching as SSG_scope_bandwidth, using :PWR: with the amplitude.
  ''' </summary>
  Public Sub SSG_scope_amplitude(ByVal ampl As Decimal)

    Try

      If ampl <> SSG_Last_Amplitude Then
        SSG_sendCommand(":PWR:" & ampl)
        Thread.Sleep(100)
        SSG_sendCommand(":PWR?")
      End If

      SSG_Last_Amplitude = ampl

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Sends RF on or off only when the request differs from SSG_Output_On_State, then records the
  ''' new state.
  ''' </summary>
  Public Sub SSG_output_command(ByVal SetOP As Boolean)

    Try

      If SSG_Output_On_State <> SetOP Then

        If SetOP = True Then
          SSG_sendCommand(":PWR:RF:ON")
        Else
          SSG_sendCommand(":PWR:RF:OFF")
        End If

        SSG_Output_On_State = SetOP
      End If

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Connects over TCP to port 23 of Settings.signalGeneratorIPAddress with a 1000 ms send timeout.
  ''' On failure the socket is closed and SSG_Socket_Open is left as it was.
  ''' </summary>
  Public Sub SSG_Open_Socket()
    Try

      SocketClient = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
      SocketClient.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, 1000)
      remoteIPAddress = Settings.signalGeneratorIPAddress
      Me.remoteEndPoint = New System.Net.IPEndPoint(remoteIPAddress, 23)
      SocketClient.Connect(Me.remoteEndPoint)
      SSG_Socket_Open = True
    Catch ex As Exception
      If SocketClient IsNot Nothing Then SocketClient.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Close errors are ignored and the open flag is cleared regardless.
  ''' </summary>
  Public Sub SSG_Close_Socket()

    Try
      SocketClient.Close()
    Catch ex As Exception

    End Try

    SSG_Socket_Open = False

  End Sub
  Public Sub set_scope_timebase_subrange(ByVal subrange As Integer)

  End Sub

  ''' <summary>
  ''' Only single-character types that Thermocouple.isTypeValid accepts are sent, as L plus the
  ''' type. In simulation the main value is clamped to the type's minimum or maximum in the unit of
  ''' the current Range, resent through setValue and reported; DEG_C labels the message °C and any
  ''' other unit °F.
  ''' </summary>
  Public Sub send_thermocouple_type_command(ByVal ThermocoupleType As String, Optional ByVal IsSim As Boolean = True)
    If Len(ThermocoupleType) = 1 Then
      If Thermocouple.isTypeValid(ThermocoupleType) Then

        Dim units As String
        If Me.TempUnits_Type = TempUnits.DEG_C Then
          units = "°C"
        Else
          units = "°F"
        End If

        Me.thermocouple_type = ThermocoupleType
        calibratorPort.send_string("L" & ThermocoupleType)

        If IsSim Then
          If Me.MainDigits.number < Thermocouple.MinTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range)) Then
            Me.MainDigits.number = Thermocouple.MinTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range))
            Me.setValue(Me.MainDigits.valueString)
            FormMessage.ShowAutoCloseMessage(Me.MainDigits.valueString & units & " too low for Type " & thermocouple_type & " - setting " & Thermocouple.MinTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range)) & units, 2.0, True, 600, 80)
          ElseIf Me.MainDigits.number > Thermocouple.MaxTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range)) Then
            Me.MainDigits.number = Thermocouple.MaxTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range))
            Me.setValue(Me.MainDigits.valueString)
            FormMessage.ShowAutoCloseMessage(Me.MainDigits.valueString & units & " too high for Type " & thermocouple_type & " - setting " & Thermocouple.MaxTemperatureForType(Me.thermocouple_type, CalibratorLimits.unitForRange(Me.Range)) & units, 2.0, True, 600, 80)
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Auto sends K1; manual records the temperature and sends KT with it in general number format,
  ''' so 23.5 gives KT23.5, then reports it to one decimal.
  ''' </summary>
  Public Sub send_thermocouple_cj_command(ByVal AutoCJ As Boolean, Optional ByVal CJTemperature As Double = 0, Optional ByVal showMessage As Boolean = True)
    If AutoCJ Then
      Me.thermocouple_auto_cj = True
      calibratorPort.send_string("K1")
      If showMessage Then
        FormMessage.ShowAutoCloseMessage("Auto Cold Junction Selected", 1.0, True, 600, 80)
      End If
    Else
      Me.thermocouple_auto_cj = False
      Me.thermocouple_cj_temp = CJTemperature
      calibratorPort.send_string("KT" & Format(CJTemperature, ""))
      If Me.TempUnits_Type = TempUnits.DEG_C Then
        If showMessage Then
          FormMessage.ShowAutoCloseMessage("Manual Cold Junction set to " & Format(CJTemperature, "#0.0") + "°C", 2.0, True, 600, 80)
        End If
      Else
        If showMessage Then
          FormMessage.ShowAutoCloseMessage("Manual Cold Junction set to " & Format(CJTemperature, "#0.0") + "°F", 2.0, True, 600, 80)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' DEG_C sends oTC; any other value, Kelvin included, sends oTF and stores DEG_F.
  ''' </summary>
  Public Sub send_tcmeasure_units_command(ByVal TC_Units As Calibrator.TempUnits)

    If TC_Units = Calibrator.TempUnits.DEG_C Then
      send_command("oTC")
      Me.TempUnits_Type = Calibrator.TempUnits.DEG_C
      FormMessage.ShowAutoCloseMessage("°C Selected", 1.0, True, 600, 80)
    Else
      send_command("oTF")
      Me.TempUnits_Type = Calibrator.TempUnits.DEG_F
      FormMessage.ShowAutoCloseMessage("°F Selected", 1.0, True, 600, 80)
    End If

  End Sub

  ''' <summary>
  ''' These latch setters only raise their flag; resetAllStates clears them together.
  ''' </summary>
  Public Sub setOutputError()
    outputErrorState = True
  End Sub

  Public Sub set_hv_timeout()
    hv_timeout_state = True
  End Sub

  Public Sub set_iguard()
    iguard_state = True
  End Sub

  Public Sub set_over_temp()
    over_temp_state = True
  End Sub

  Public Sub set_current_timeout()
    current_timeout_state = True
  End Sub

  Public Sub set_over_comp()
    over_comp_state = True
  End Sub

  Public Sub set_over_load()
    over_load_state = True
  End Sub

  Public Sub set_neg_to_gnd()
    neg_to_gnd_state = True
  End Sub


  ''' <summary>
  ''' Builds the main digits, then the current after a comma in power mode, then the frequency after
  ''' a space on AC ranges or DC otherwise.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim str As New System.Text.StringBuilder
    str.Append(DigitsString(Digits.Main, False))
    If Settings.Calibrator_Mode = CalibratorMode.Power Then
      str.Append(",")
      str.Append(DigitsString(Digits.PowerCurrent, False))
    End If
    If CalibratorLimits.isACRange(Range) Then
      str.Append(" ")
      str.Append(DigitsString(Digits.Frequency, False))
    Else
      str.Append(" DC")
    End If

    Return str.ToString
  End Function

  Public Sub send_all_state()

  End Sub


  ''' <summary>
  ''' Writes the shared mode, so the change applies to every instance.
  ''' </summary>
  Public Sub set_emulation_mode(ByVal mode As Integer)
    RemoteCommandMode = mode
  End Sub

  Friend Sub getStatus()
    send_command("U")
  End Sub

  ''' <summary>
  ''' Kelvin gives K; FormattedReading also uses this for thermocouple units.
  ''' </summary>
  Friend Function getTempUnits() As String
    If Me.TempUnits_Type = Calibrator.TempUnits.DEG_C Then
      Return "°C"
    ElseIf Me.TempUnits_Type = Calibrator.TempUnits.DEG_F Then
      Return "°F"
    Else
      Return "K"
    End If
  End Function

  ''' <summary>
  ''' Counts the True entries of DisplayElements over its whole bounds.
  ''' </summary>
  Public Function DisplayElementCount() As Integer
    Dim c As Integer = 0
    For I As Integer = 0 To UBound(DisplayElements)
      If DisplayElements(I) = True Then
        c = c + 1
      End If
    Next
    Return c
  End Function

  Friend Function setReadingData(ByVal code As String) As Boolean

  End Function
  ''' <summary>
  ''' Parses one semicolon-separated status line. With fewer than 8 fields it reads
  ''' frequency;range;terminals;cold junction;internal temperature;reading and returns 1; otherwise
  ''' frequency;range;terminals;autorange;filter;digits;null;internal temperature;cold
  ''' junction;reading and returns 2. The two temperature fields swap places between the forms. A
  ''' parse failure outside the inner reading block returns 0.
  ''' </summary>
  Friend Function setStatus(ByVal code As String) As Integer
    Try
      Dim newdataSet() As String = Split(code, ";")

      If UBound(newdataSet) < 7 Then
        ' Frequencies of 1,200,000 or more are ignored and the previous DMM_Frequency is kept.
        If CDbl(newdataSet(0)) < 1200000 Then
          DMM_Frequency = CDbl(newdataSet(0))
        End If
        ' On a terminal change the current reading is saved under the side being left, rear when
        ' DMM_Terminals was 1 and front otherwise, and the sample count restarts.
        If CInt(newdataSet(2)) <> DMM_Terminals Then
          If DMM_Terminals = 1 Then
            DMM_Last_Reading_Rear = DMM_Reading
          Else
            DMM_Last_Reading_Front = DMM_Reading
          End If
          DMM_Sample_Count = 0
        End If
        DMM_Range = CInt(newdataSet(1))
        DMM_Terminals = CInt(newdataSet(2))
        DMM_CJ_Temp = CDbl(newdataSet(3))
        DMM_Internal_Temp = CDbl(newdataSet(4))

        ' A reading is taken in auto trigger, or in manual trigger once get_next_reading has been
        ' set; the flag is then cleared, so each manual reading needs a new request.
        If trigger_Mode = TriggerMode.Trigger_Auto Or (trigger_Mode = TriggerMode.Trigger_Manual And get_next_reading = True) Then
          If DMM_Range = R_100MR_2W Or DMM_Range = R_1GR_2W Then
            Dim R_T As Double
            ' On the 100 MΩ and 1 GΩ two-wire ranges the raw value is treated as the target in
            ' parallel with DividerValue and solved as 1/(1/raw - 1/DividerValue). With a 10 MΩ
            ' divider a raw 9.0909 MΩ gives 100 MΩ. Results above 110 MΩ or 1.1 GΩ, or below -100,
            ' become the 1E+15 over-range marker.
            R_T = (1 / CDbl(newdataSet(5))) - (1 / DividerValue)
            R_T = 1 / R_T
            If DMM_Range = R_100MR_2W Then
              If R_T > 110000000 Then R_T = 1.0E+15
            ElseIf DMM_Range = R_1GR_2W Then
              If R_T > 1100000000 Then R_T = 1.0E+15
            End If
            If R_T < -100 Then R_T = 1.0E+15
            DMM_Reading = R_T
          Else
            DMM_Reading = CDbl(newdataSet(5))
          End If
          ' During the 100 MΩ self-calibration the list is cleared at the fifth sample, and once
          ' it holds more than 10 values their average goes to save10MRValue, which ends the
          ' calibration.
          If Ohm100MRCal = True Then
            If DMM_Sample_Count = 5 Then DMM_Reading_List.Clear()
            If DMM_Reading_List.Count > 10 Then
              save10MRValue(NumConv.Calc_Average(DMM_Reading_List))
            End If
          End If
          get_next_reading = False
          DMM_Reading_Nulled = False
          DMM_Sample_Count += 1
        End If
        Return 1

      Else
        If CDbl(newdataSet(0)) < 1200000 Then
          DMM_Frequency = CDbl(newdataSet(0))
        End If

        If CInt(newdataSet(2)) <> DMM_Terminals Then
          If DMM_Terminals = 1 Then
            DMM_Last_Reading_Rear = DMM_Reading
          Else
            DMM_Last_Reading_Front = DMM_Reading
          End If
          DMM_Sample_Count = 0
        End If
        DMM_Range = CInt(newdataSet(1))
        DMM_Terminals = CInt(newdataSet(2))
        DMM_Autorange = CInt(newdataSet(3))
        DMM_Filter = CInt(newdataSet(4))
        DMM_Digits = CInt(newdataSet(5))
        DMM_Null = CInt(newdataSet(6))
        DMM_Internal_Temp = CDbl(newdataSet(7))
        DMM_CJ_Temp = CDbl(newdataSet(8))

        ' The reading has its own handler, so a bad reading field still returns 2 with the status
        ' fields updated. Unlike the short form, only auto trigger takes readings here, the limits
        ' are 101 MΩ and 1.01 GΩ, and the sample count is not incremented.
        Try
          If trigger_Mode = TriggerMode.Trigger_Auto Then
            If DMM_Range = R_100MR_2W Or DMM_Range = R_1GR_2W Then
              Dim R_T As Double = (1 / CDbl(newdataSet(9))) - (1 / DividerValue)
              R_T = 1 / R_T
              If DMM_Range = R_100MR_2W Then
                If R_T > 101000000 Then R_T = 1.0E+15
              ElseIf DMM_Range = R_1GR_2W Then
                If R_T > 1010000000 Then R_T = 1.0E+15
              End If
              If R_T < -100 Then R_T = 1.0E+15
              DMM_Reading = R_T
            Else
              DMM_Reading = CDbl(newdataSet(9))
            End If
            get_next_reading = False
            DMM_Reading_Nulled = False
          End If
        Catch

        End Try

        Return 2
      End If
    Catch
    End Try
  End Function

  ''' <summary>
  ''' Relies on each function's range constants lying in one contiguous block so the To ranges cover
  ''' them. Resistance ranges report PRT while prt_active is set. A range outside every case returns
  ''' the enum's default value.
  ''' </summary>
  Public Function getFunction(ByVal range As Integer) As CalibratorLimits.DMMFunctions
    Select Case range
      Case R_100mV_DC To R_1000V_DC
        Return CalibratorLimits.DMMFunctions.DCV
      Case R_100mV_AC To R_1000V_AC
        Return CalibratorLimits.DMMFunctions.ACV
      Case R_1R_2W To R_10MR_2W, R_100MR_2W To R_1GR_2W, R_10MR_INT_2W
        If Not Settings.prt_active Then
          Return CalibratorLimits.DMMFunctions.RES2
        Else
          Return CalibratorLimits.DMMFunctions.PRT
        End If
      Case R_1R_4W To R_10MR_4W
        If Not Settings.prt_active Then
          Return CalibratorLimits.DMMFunctions.RES4
        Else
          Return CalibratorLimits.DMMFunctions.PRT
        End If
      Case R_10nA_DC To R_30A_DC
        Return CalibratorLimits.DMMFunctions.DCI
      Case R_100uA_AC To R_30A_AC
        Return CalibratorLimits.DMMFunctions.ACI
      Case R_Frequency
        Return CalibratorLimits.DMMFunctions.FREQUENCY
      Case R_100R_PRT To R_10kR_PRT
        Return CalibratorLimits.DMMFunctions.PRT
      Case R_Pressure
        Return CalibratorLimits.DMMFunctions.PRESSURE
      Case R_Thermocouple
        Return CalibratorLimits.DMMFunctions.TC
      Case R_10uA_Elec To R_10nA_Elec
        Return CalibratorLimits.DMMFunctions.ELECTRO_R
    End Select
  End Function

  ''' <summary>
  ''' Filter codes 0 to 9 double the period each step from 125 ms; any other code returns 0.
  ''' </summary>
  Public Function getFilterTime_ms() As Integer
    Select Case Me.DMM_Filter
      Case 0
        '8 meas/sec
        Return 125
      Case 1
        '4 meas/sec
        Return 250
      Case 2
        '2 meas/sec
        Return 500
      Case 3
        '1 meas/sec
        Return 1000
      Case 4
        '0.5 meas/sec
        Return 2000
      Case 5
        '0.25 meas/sec
        Return 4000
      Case 6
        '0.125 meas/sec
        Return 8000
      Case 7
        '0.0625 meas/sec
        Return 16000
      Case 8
        '0.03125 meas/sec
        Return 32000
      Case 9
        '0.015625 meas/sec
        Return 64000
    End Select
  End Function

  ''' <summary>
  ''' Reads the range's factors on first use; a range still missing afterwards, a Nothing list or an
  ''' index past the list's end gives 0.
  ''' </summary>
  Public Function getCalfactor(ByVal range As Integer, ByVal index As Integer) As Integer
    If Not calfactors.ContainsKey(range) Then
      readCalFactorsForRange(range)
    End If
    If calfactors.ContainsKey(range) Then
      Dim thelist As List(Of Integer) = calfactors.Item(range)
      If Not IsNothing(thelist) Then
        If thelist.Count > index Then
          Return thelist.Item(index)
        Else
          Return 0
        End If
      Else
        Return 0
      End If
    Else
      Return 0
    End If
  End Function


  ''' <summary>
  ''' The range only invalidates the cache; the command carries no range number, so it applies to
  ''' whatever range the instrument is on. POS_FACTOR sends P, NEG_FACTOR N, ZERO_FACTOR Z,
  ''' MISC_FACTOR MISCCAL, and any other index falls back to P.
  ''' </summary>
  Public Sub setCalfactor(ByVal range As Integer, ByVal index As Integer, ByVal value As Long)
    If calfactors.ContainsKey(range) Then
      calfactors.Remove(range)
    End If
    If index = POS_FACTOR Then
      calibratorPort.send_string("P" & value)
    ElseIf index = NEG_FACTOR Then
      calibratorPort.send_string("N" & value)
    ElseIf index = ZERO_FACTOR Then
      calibratorPort.send_string("Z" & value)
    ElseIf index = MISC_FACTOR Then
      calibratorPort.send_string("MISCCAL" & value)
    Else
      calibratorPort.send_string("P" & value)
    End If
  End Sub

  ''' <summary>
  ''' Pauses 50 ms, sends Y and passes the text after a leading CAL to setCalfactorResponse; any
  ''' other reply leaves the cache unchanged.
  ''' </summary>
  Public Sub readCalFactorsForRange(ByVal calrange As Integer)
    If Not calfactors.ContainsKey(calrange) Then
      Thread.Sleep(50)
      Dim response As String = calibratorPort.send_string_and_readline("Y")
      If response.StartsWith("CAL") Then
        setCalfactorResponse(response.Substring(3))
      End If
    End If
  End Sub

  Friend Sub setCalfactorResponse(ByVal factorstring As String)


  End Sub

  Friend Sub setOhmsMode(ByVal mode As Calibrator.OhmsMode)
    Me.Ohms_Mode = mode
  End Sub

  Friend Sub setCapsMode(ByVal newCapsMode As Calibrator.CapsMode)
  End Sub

  Friend Sub setPRTMode(ByVal newPRTMode As Calibrator.PRTMode)

  End Sub

  ''' <summary>
  ''' Starts the 100 MΩ self-calibration: shows a 60 s message on its own thread, sets Ohm100MRCal,
  ''' switches to the internal 10 MΩ range, sends F5 and clears the sample statistics. setStatus
  ''' then gathers readings and calls save10MRValue.
  ''' </summary>
  Public Sub cal100MRrange()
    Dim messageThread As New System.Threading.Thread(AddressOf show100MRMessage)
    messageThread.Start()
    Me.Ohm100MRCal = True
    set_range(R_10MR_INT_2W)
    send_command("F5")
    DMM_Sample_Count = 0
    DMM_Reading_List.Clear()
  End Sub

  ''' <summary>
  ''' Ends the self-calibration: stores the averaged value, clears Ohm100MRCal so setStatus stops
  ''' collecting, calls File_io.loadDividerValue and returns to R_100MR_2W, whose readings setStatus
  ''' converts with DividerValue.
  ''' </summary>
  Public Sub save10MRValue(ByVal value As Double)
    'Recorded Resistance Value
    File_io.save10MRValue(value)
    Me.Ohm100MRCal = False
    File_io.loadDividerValue()
    set_range(R_100MR_2W)
  End Sub

  ''' <summary>
  ''' Entry point for the thread that cal100MRrange starts, so the message is shown off the calling
  ''' thread.
  ''' </summary>
  Private Sub show100MRMessage()
    FormMessage.ShowAutoCloseMessage(translate("Performing Auto Calibration") + "...", 60.0, True, 600, 80)
  End Sub

  ''' <summary>
  ''' Splits the command log cmds on CR, removes a leading LF left from CR LF pairs and lists the
  ''' non-empty lines, then lists every line of debugcomments, empties both logs and selects the
  ''' last item. So cmds holding R5, CR, LF, F3, CR lists R5 and F3. Any error is ignored.
  ''' </summary>
  Public Sub DisplayDebugData(ByRef DebugListBox As ListBox, ByVal ShowSerial As Boolean, ByVal ShowVariableData As Boolean)

    Try
      'Display data on debug listbox
      If ShowSerial Then
        'Display Command Data
        Dim cmdset() As String = Split(cmds, vbCr)
        For I As Integer = 0 To UBound(cmdset)
          If Len(cmdset(I)) > 1 Then
            If LSet(cmdset(I), 1) = vbCr Then
              cmdset(I) = Mid(cmdset(I), 2, Len(cmdset(I)))
            End If
          ElseIf cmdset(I) = vbCr Then
            cmdset(I) = ""
          End If

          If Len(cmdset(I)) > 1 Then
            If LSet(cmdset(I), 1) = vbLf Then
              cmdset(I) = Mid(cmdset(I), 2, Len(cmdset(I)))
            End If
          ElseIf cmdset(I) = vbLf Then
            cmdset(I) = ""
          End If

          If cmdset(I) <> "" Then
            DebugListBox.Items.Add(cmdset(I))
          End If
        Next
      End If

      If ShowVariableData Then
        Dim datset() As String = Split(debugcomments, vbCr)
        For I As Integer = 0 To UBound(datset)
          DebugListBox.Items.Add(datset(I))
        Next
      End If

      debugcomments = ""
      cmds = ""

      DebugListBox.SelectedIndex = DebugListBox.Items.Count - 1

    Catch

    End Try
  End Sub

  ''' <summary>
  ''' Computes and writes one corrected factor from a measured value converted to base units. For AC
  ''' ranges above point 3 the zero factor of the current Range is added to the existing factor
  ''' before correction and removed again before writing.
  ''' </summary>
  Public Sub calculateNewCalFactor(ByVal calibration_range As Integer, ByVal calibration_point As Integer, ByVal calibration_nominal As Decimal, ByVal measured_value As String)
    Dim existing_calfactor As Decimal = getCalfactor(calibration_range, calibration_point)
    Dim acZeroFactor As Decimal = 0
    If CalibratorLimits.isACRange(calibration_range) And calibration_point > 3 Then
      acZeroFactor = getCalfactor(Range, 0)
      existing_calfactor += acZeroFactor
    End If
    Dim measured_value_scaled As Decimal
    measured_value_scaled = NumConv.Convert_To_Base(measured_value)
    Dim newCalFactor As Decimal
    Dim added_zbit_val As Decimal = 0
    ' At the zero point the error in base units is divided by the GetZBitCalc value for the
    ' quantity: subtracted for active resistance, written under Me.Range, and for capacitance;
    ' added for DC voltage and current; added with a 1.25 weight for AC.
    If calibration_point = ZERO_FACTOR Then
      If CalibratorLimits.isActiveResistanceRange(calibration_range) = True Then
        newCalFactor = existing_calfactor - ((measured_value_scaled - calibration_nominal) / (NumConv.GetZBitCalc("R", added_zbit_val)))
        WriteCalFactor(Me.Range, calibration_point, newCalFactor)
      ElseIf CalibratorLimits.isActiveCapacitanceRange(calibration_range) Then
        newCalFactor = existing_calfactor - ((measured_value_scaled - calibration_nominal) / (NumConv.GetZBitCalc("F", added_zbit_val)))
        WriteCalFactor(calibration_range, calibration_point, newCalFactor)
      ElseIf CalibratorLimits.isACRange(Range) Then
        Dim calDiff As Decimal = measured_value_scaled - calibration_nominal
        If CalibratorLimits.isVoltageRange(calibration_range) Then
          newCalFactor = existing_calfactor + ((1.25 * calDiff) / (NumConv.GetZBitCalc("V", added_zbit_val)))
        Else
          newCalFactor = existing_calfactor + ((1.25 * calDiff) / (NumConv.GetZBitCalc("A", added_zbit_val)))
        End If
        FormMessage.ShowAutoCloseMessage("Adjusting Zero Calibration Point...", 1.0, True, 600, 80)
        Me.WriteCalFactor(calibration_range, calibration_point, newCalFactor)
        ' After an AC zero change the full-scale factor is rescaled by added_zbit_val /
        ' (added_zbit_val - calDiff), using added_zbit_val as it stands after the GetZBitCalc
        ' call, and written too, so this path makes two flash writes.
        Dim newFSBalanceFactor As Decimal = getCalfactor(calibration_range, POS_FACTOR)
        newFSBalanceFactor = newFSBalanceFactor * (added_zbit_val / (added_zbit_val - calDiff))
        FormMessage.ShowAutoCloseMessage("Adjusting Full Scale / Zero Balance...", 1.0, True, 600, 80)
        Me.WriteCalFactor(calibration_range, POS_FACTOR, newFSBalanceFactor)

      Else
        If CalibratorLimits.isVoltageRange(calibration_range) Then
          newCalFactor = existing_calfactor - (((measured_value_scaled - calibration_nominal) / (NumConv.GetZBitCalc("V", added_zbit_val))) * -1)
        Else
          newCalFactor = existing_calfactor - (((measured_value_scaled - calibration_nominal) / (NumConv.GetZBitCalc("A", added_zbit_val))) * -1)
        End If
        WriteCalFactor(calibration_range, calibration_point, newCalFactor)
      End If
    Else
      ' Other points are corrected in proportion to the measured error. With factor 1,000,000,
      ' nominal 10 and measured 10.001 the change is 0.009999 %, giving 999,900.01, written as
      ' 999900. A measured value of 0 leaves the factor unchanged.
      Dim Percent_Change As Decimal
      If Math.Abs(measured_value_scaled) > 0 Then
        Percent_Change = ((measured_value_scaled - calibration_nominal) / measured_value_scaled) * 100
      Else
        Percent_Change = 0
      End If
      newCalFactor = existing_calfactor - ((existing_calfactor * Percent_Change) / 100)
      If CalibratorLimits.isACRange(calibration_range) And calibration_point > 3 Then
        newCalFactor -= acZeroFactor
      End If
      WriteCalFactor(calibration_range, calibration_point, newCalFactor)
    End If

  End Sub

  ''' <summary>
  ''' Opens flash writing with a1, waits 500 ms, writes the factor truncated toward zero by Fix, so
  ''' -12.7 becomes -12, waits again and closes with a2.
  ''' </summary>
  Public Sub WriteCalFactor(ByVal C_Range As Integer, ByVal C_Point As Integer, ByVal C_Factor As Decimal)
    'Enable Flash Write
    send_command("a1")
    Thread.Sleep(500)
    setCalfactor(C_Range, C_Point, Fix(C_Factor))
    Thread.Sleep(500)
    'Disable Flash Write
    send_command("a2")
  End Sub

  ''' <summary>
  ''' Derives the factor from the measured value alone through GetScaledCalFactor and writes it
  ''' between a1 and a2 without the pauses WriteCalFactor uses.
  ''' </summary>
  Public Sub calculateFixedCalFactor(ByVal calibration_range As Integer, ByVal calibration_point As Integer, ByVal measured_value As String)
    Dim measured_value_scaled As Decimal
    measured_value_scaled = NumConv.Convert_To_Base(measured_value)
    Dim newCalFactor As Decimal
    newCalFactor = NumConv.GetScaledCalFactor(measured_value_scaled, calibration_range)
    'Enable Flash Write
    send_command("a1")
    setCalfactor(calibration_range, calibration_point, Fix(newCalFactor))
    'Disable Flash Write
    send_command("a2")
  End Sub

  ''' <summary>
  ''' Creates the backup folder when needed and stops with a message when a file with the same
  ''' minute-stamped name and .4000cal extension already exists.
  ''' </summary>
  Public Sub downloadCalFactors()

    Dim file_name As String

    file_name = "Backup -" & Format(Now, "yyyyMMdd-HHmm")

    If Not System.IO.Directory.Exists(Settings.calBackupPath) Then
      System.IO.Directory.CreateDirectory(Settings.calBackupPath)
    End If

    '****** CHECK IF FILE ALREADY EXISTS ********
    If System.IO.File.Exists(calBackupPath + file_name + ".4000cal") Then
      FormMessage.ShowAutoCloseMessage("File already found, aborting...", 1.0, True, 600, 80)
      Exit Sub
    End If

  End Sub

  ''' <summary>
  ''' Sends Y with the range number, whereas readCalFactorsForRange sends Y alone.
  ''' </summary>
  Public Function getCalFactorForRange(ByVal range_num As Integer) As String
    Return calibratorPort.send_string_and_readline("Y" & range_num)
  End Function

  Public Function getOptions() As String
    Return calibratorPort.send_string_and_readline("SYSTEM:OPTIONS ?")
  End Function

  Public Sub calibrator_close_port()
    calibratorPort.close_port()
  End Sub

  Public Sub calibrator_open_port()
    calibratorPort.open_port()
  End Sub

  ''' <summary>
  ''' Accepts 1 to 30, saves it and applies it, then sends it as two digits, so 5 sends GPIB 05 and
  ''' 12 sends GPIB 12; other values only show a message and return False.
  ''' </summary>
  Public Function set_gpib_address(ByVal address As Integer, Optional ByVal show_message As Boolean = False) As Boolean
    If (address > 0) And (address <= 30) Then
      create_save_file("setting_gpib", address)
      Settings.gpib_address = address.ToString
      If address > 9 Then
        send_command("GPIB " & address)
      Else
        send_command("GPIB 0" & address)
      End If
      If show_message Then
        FormMessage.ShowAutoCloseMessage("GPIB Address set to " & Settings.gpib_address, 1.0, True, 600, 80)
      End If
      Return True
    Else
      FormMessage.ShowAutoCloseMessage("GPIB Address should be a number between 1 and 30", 1.0, True, 600, 80)
      Return False
    End If
  End Function

  ''' <summary>
  ''' Writes one line per range 1 to 100 into a minute-stamped file, appending if it exists, copies
  ''' the 100 MΩ divider file beside it, then copies both to DataUSBPath when that folder exists. J0
  ''' is sent first and J1 afterwards, also after a failure; these are the codes
  ''' send_neg_gnd_command uses. Returns True on success, False after any exception.
  ''' </summary>
  Public Function backupCalfactors(Optional ByVal factory As Boolean = False) As Boolean


    Dim file_name As String
    Dim fact_range As Integer = 100
    Dim response As String
    Dim count = 0
    Dim valid As Boolean = False
    Try
      send_command("J0")

      If Not System.IO.Directory.Exists(calBackupPath) Then
        System.IO.Directory.CreateDirectory(calBackupPath)
      End If

      If factory = False Then
        file_name = "Backup -" & Format(Now, "yyyyMMdd-HHmm")
      Else
        file_name = "FACTORY -" & Format(Now, "yyyyMMdd-HHmm")
      End If

      Using sw As New System.IO.StreamWriter(calBackupPath & "\" & file_name & calBackupExtension, True)
        For i As Integer = 1 To fact_range
          response = ""
          count = 0
          valid = False
          ' Each range gets up to five Y queries until a reply of at least five characters; the
          ' last reply is written even when it stays short, so every range keeps its own line.
          While valid = False And count < 5
            Try
              response = calibratorPort.send_string_and_readline("Y" & i)
              If response.Length < 5 Then
                valid = False
              Else
                valid = True
              End If
              count = count + 1
            Catch ex As Exception
              count = count + 1
            End Try
          End While

          sw.WriteLine(Trim(response))
        Next
      End Using

      If System.IO.File.Exists(SettingsFlashPath + "\10MRDividerValue.dat") Then
        IO.File.Copy(SettingsFlashPath + "\10MRDividerValue.dat", calBackupPath + "\" + file_name + "100MRCal" + calBackupExtension, True)
      End If

      ' The success message comes before the USB copies, so a later copy failure still reaches the
      ' error handler and returns False.
      FormMessage.ShowAutoCloseMessage("Backup complete successfully", 2.0, True, 600, 80)

      send_command("J1")
      If System.IO.Directory.Exists(DataUSBPath) Then
        'Copy backup file onto USB
        IO.File.Copy(calBackupPath + "\" + file_name + calBackupExtension, DataUSBPath + "\" + file_name + calBackupExtension, True)
        If System.IO.File.Exists(calBackupPath + "\" + file_name + "100MRCal" + calBackupExtension) Then
          IO.File.Copy(calBackupPath + "\" + file_name + "100MRCal" + calBackupExtension, DataUSBPath + "\" + file_name + "100MRCal" + calBackupExtension, True)
        End If

      End If
      Return True

    Catch ex As Exception
      FormMessage.ShowAutoCloseMessage(translate("An error occurred while backing up calibration factors"), 5.0, False, 600, 80)

      send_command("J1")
    End Try

  End Function


End Class

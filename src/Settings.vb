' Holds the program's shared configuration as Shared fields: version parts, passcodes and flags,
' colours and soft-key geometry, storage paths and extensions, serial port names, and measurement
' state such as last ranges, shunt tables and maths settings. Other classes read and write these
' fields directly; ShuntCorrections reads Shunt_Data, and Specifications reads ModelNumber,
' SpecUncertPath and display_format. A few helpers work out an activation countdown from
' DMM_lock_date and DMM_lock_period_days and turn numeric codes into text. The remaining Subs
' slide panels by changing Height or Top and repainting in a blocking loop, which is skipped when
' animateMenus is False.
Imports System.IO
Friend Class Settings
    ''' <summary>
    ''' The display string and the three numeric parts are separate fields, so changing one leaves
    ''' the others as they are.
    ''' </summary>
    Public Shared versionNumber As String = "V 1.3.9 - 17th February 2021"
    Public Shared VerMain As Integer = 1
    Public Shared VerMajor As Integer = 3
    Public Shared VerMinor As Integer = 9

    Private bpos As Integer

    Public Shared Service_Enabled As Boolean = True
    Public Shared System_Passcode As String = "1234"
    Public Shared Stored_Passcode As String = ""
    Public Shared Master_Passcode As String = "814036"
    Public Shared debug_mode As Boolean = False
    Public Shared show_exceptions As Boolean = False

    Public Shared bgColour As Color = Color.White
    Public Shared fgColour As Color = Color.Black
    Public Shared fgSelectedColour As Color = Color.DarkBlue
    Public Shared buttonColour As Color = Color.FromArgb(20, 100, 160)
    Public Shared buttonHighlightColour As Color = Color.FromArgb(20, 160, 200)
    Public Shared buttonTextColour As Color = Color.White
    Public Shared TransBlueColour As Color = Color.FromArgb(19, 101, 159)
    Public Shared LightBlueColour As Color = Color.FromArgb(192, 224, 255)
    Public Shared DarkGreyColour As Color = Color.FromArgb(150, 150, 150)
    Public Shared DarkRedColour As Color = Color.FromArgb(192, 0, 0)
    Public Shared FadedStatusBarBlue As Color = Color.FromArgb(18, 113, 180)
    Public Shared softkeyWidth As Integer = 120
    Public Shared softkeyHeight As Integer = 70
    Public Shared softkeyLeft As Integer = 10
    Public Shared softkeyTop As Integer = 50
    Public Shared softkeyVerticalSpacing As Integer = 85
    Public Enum CalibratorMode
        Std
        Power
        Scope
        SSG
    End Enum
    Public Enum maths_types
        multiply_m = 0
        divide_z
        subtract_n
        rolling_average
        block_average
        db
        dbm
    End Enum
    Public Enum display_format_types
        UK_comma_and_thou_sep = 0
        US_comma_no_thou_sep
        EUR_dp_no_thou_sep
    End Enum
    Public Enum null_types
        range_null = 0
        function_null
        permanent_null
    End Enum
    Public Enum null_terminals
        front_terminals = 0
        rear_terminals
    End Enum
    Public Shared Presets As New List(Of CalibratorState)
    Public Shared selectedProcedure As Procedure
    Public Shared signalGeneratorIPAddress As Net.IPAddress = System.Net.IPAddress.Parse("192.168.1.171")
    Public Shared RemoteSerialportName As String = "COM2"
    Public Shared InstrumentSerialportName As String = "COM6"
    Public Shared multimeterSerialportName As String = "COM7"
    Public Shared GPIBSerialportName As String = "COM7"

    Public Shared networkUpdatePath As String = "\\buildserver.example\c\SoftwareDev\dmm_controller\dmm_controller\bin\Release"
    Public Shared usbUpdatePath As String = "\USBDisk"
    Public Shared DiagramPath As String = "\NANDFlash\Diagrams"
    Public Shared ProcPath As String = "\NANDFlash\Procedures"
    Public Shared ProcFileExtension As String = ".4000proc"
    Public Shared DataFlashPath As String = "\NANDFlash\Data"
    Public Shared DataUSBPath As String = "\USBDisk"
    Public Shared SettingsFlashPath As String = "\NANDFlash\Settings"
    Public Shared CalFileExtension As String = ".8100cal"
    Public Shared LangPath As String = "\NANDFlash\Languages"
    Public Shared SoundPath As String = "\NANDFlash\Sounds"
    Public Shared SpecUncertPath As String = "\NANDFlash\SpecUncert"
    Public Shared calBackupPath As String = "\NANDFlash\CalBackup"
    Public Shared calBackupExtension As String = ".8100bak"
    Public Shared calHistoryPath As String = "\NANDFlash\CalHistory"
    Public Shared calHistoryFilename As String = "calhistory"
    Public Shared calHistoryExtension As String = ".8100CalH"

    Public Shared selected_language As String
    Public Shared TranslationData As String()
    Public Shared language_list(6) As String
    Public Shared keypress_detected As Boolean = False

    Public Shared calTemperature As Integer = 20
    Public Shared internalCalTemperature As Integer = 33
    Public Shared calTCLimit As Integer = 3
    Public Shared ModelNumber As String = "8104"
    Public Shared SerialNumber As String = ""
    Public Shared PIC_VersionMajor As Integer = 1
    Public Shared PIC_VersionMinor As Integer = 0
    Public Shared Calibrator_Mode As CalibratorMode
    Public Shared maxNumAverages As Integer = 100
    Public Shared Ratio_Front_Samples As Integer = 5
    Public Shared Ratio_Rear_Samples As Integer = 5
    Public Shared Ratio_Settle_Front As Integer = 10
    Public Shared Ratio_Settle_Rear As Integer = 10
    Public Shared Ratio_Value_Rear As Double = 0
    ''' <summary>
    ''' Stores a display_format_types value as an Integer; Specifications compares it with
    ''' EUR_dp_no_thou_sep to swap the decimal point for a comma.
    ''' </summary>
    Public Shared display_format As Integer = 0
    Public Shared power_current_range As Integer = 0
    Public Shared meterModel As String
    Public Shared meterAddress As String
    Public Shared system_message As String
    Public Shared cmds As String = ""
    Public Shared cmdsin As String = ""
    Public Shared debugcomments As String = ""
    Public Shared animateMenus As Boolean = True
    Public Shared UseMonoColours As Boolean = False
    Public Shared selected_function As MainForm.RemoteFunctions = MainForm.RemoteFunctions.None
    Public Shared ShowDeviation As Boolean = False
    Public Shared coil_turns As Integer = 0
    Public Shared power_coil_turns As Integer = 0
    Public Shared AbortRead As Boolean = False
    Public Shared DMM_Initialised_OK As Boolean = True
    Public Shared scope_band_max As Long = 620000000
    Public Shared turnOnTime As DateTime
    Public Shared ReturnToFunctionMenu As Boolean = False
    Public Shared NumberEntryMode As Boolean = False
    Public Shared DisplayElements(6) As Boolean
    Public Shared Shunt_Mode As Boolean = False
    Public Shared Shunt_Index As Integer = 0
    ''' <summary>
    ''' Fourteen rows by eleven columns of text. ShuntCorrections uses the row as the shunt index,
    ''' column 4 as the divisor for the measurement, and columns 5 to 10 as ppm corrections at
    ''' frequencies 10, 1000, 10000, 30000, 50000 and 100000.
    ''' </summary>
    Public Shared Shunt_Data(13, 10) As String
    Public Shared prt_active As Boolean = False
    Public Shared PRT_Probe_Selected(6) As Boolean
    Public Shared DividerValue As Double = 10000000
    Public Shared DataInput As String
    Public Shared LastDCVRange As Integer
    Public Shared LastDCIRange As Integer
    Public Shared LastACVRange As Integer
    Public Shared LastACIRange As Integer
    Public Shared Last2WResRange As Integer
    Public Shared Last4WResRange As Integer
    Public Shared LastTCType As Integer
    ''' <summary>
    ''' Seven rows of two columns. Maths_active treats maths as on when column 1 of any row from 0
    ''' to 6 holds the text "1".
    ''' </summary>
    Public Shared Maths_Settings(6, 1) As String
    Public Shared DefeatRemote As Boolean = False
    Public Shared Backlight_Timeout As Integer = 1
    Public Shared gpib_address As String = "22"
    Public Shared key_beep As Boolean = True
    Public Shared reading_beep As Boolean = False
    Public Shared DMM_locked As Boolean = False
    Public Shared DMM_lock_code As String = "1234"
    Public Shared DMM_lock_period_days As Integer = 65
    Public Shared DMM_lock_date As String = "01/01/2017"
    Public Shared shift_active As Boolean = False
    Public Shared show_internal_temp As Boolean = False
    Public Shared null_settings(100, 2, 2) As Double
    Public Shared ErrorList As List(Of String)
    ''' <summary>
    ''' Multiplies 3,600,000 by time_hours in Integer arithmetic, so the default of 1 gives 3600000
    ''' and any value above 596 exceeds the Integer range.
    ''' </summary>
    Public Shared Function hour_to_ms(Optional ByVal time_hours As Integer = 1) As Integer
        Return 60 * 60 * time_hours * 1000
    End Function
    ''' <summary>
    ''' Nonzero codes become (user_code - 100) * 123 as text, so 200 gives "12300" and 100 gives
    ''' "0"; zero returns an empty string.
    ''' </summary>
    Public Shared Function activation_get_encrypted_code(ByVal user_code As Integer) As String
        Dim ret As String
        If user_code <> 0 Then
            ret = CStr((user_code - 100) * 123)
        Else
            Return ""
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Reverses the other code for nonzero input: 12300 / 123 + 100 gives "200". CInt rounds the
    ''' Double to the nearest integer, so input that is not a multiple of 123 still yields a number.
    ''' Zero returns an empty string, so the "0" produced for 100 does not come back as "100".
    ''' </summary>
    Public Shared Function activation_get_decrypted_code(ByVal user_code As Integer) As String
        Dim ret As String
        If user_code <> 0 Then
            ret = CStr(CInt((user_code / 123) + 100))
        Else
            Return ""
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Accepts only codes above 980000 whose excess divides exactly by 43: 980430 gives (980430 -
    ''' 980000) / 43 = 10 and returns "10", while 980431 leaves a fraction and returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function activation_decrypt_extension_days(ByVal user_code As Integer) As String
        Dim code As Double
        Dim ret As String
        If user_code > 980000 Then
            code = (user_code - 980000) / 43
            If InStr(CStr(code), ".") = 0 Then
                ret = CStr(CInt(code))
            Else
                ret = ""
            End If
        Else
            ret = ""
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Subtracts the whole days from DMM_lock_date to the current date string from
    ''' DMM_lock_period_days: a 65-day period with 5 days gone returns 60, and the result goes
    ''' negative once the period has passed. Both dates go through CDate, so each must be text that
    ''' CDate accepts.
    ''' </summary>
    Public Shared Function activation_get_days_remaining() As Integer
        Dim ret As Integer
        ret = DMM_lock_period_days - CInt(DateDiff(DateInterval.Day, CDate(DMM_lock_date), CDate(Program.GetDatestring_mm_dd_yy)))
        Return ret
    End Function
    ''' <summary>
    ''' Locks the unit, restores the default code and period, and starts the period from today's
    ''' date string, so activation_get_days_remaining returns the full period on that same day. The
    ''' return value is always False.
    ''' </summary>
    Public Shared Function activation_set_default_data() As Boolean
        DMM_locked = True
        DMM_lock_code = "1234"
        DMM_lock_period_days = 65
        DMM_lock_date = Program.GetDatestring_mm_dd_yy()
        Return False
    End Function
    ''' <summary>
    ''' When the system settings file is missing, the defaults above are applied and False is
    ''' returned; otherwise the current DMM_locked value is returned unchanged.
    ''' </summary>
    Public Shared Function activation_check_if_unlocked() As Boolean
        If Not File.Exists(SettingsFlashPath & "\system_settings.dat") Then
            activation_set_default_data()
            Return False
        Else
            Return DMM_locked
        End If
    End Function
    Public Shared Function Maths_active() As Boolean
        ' Rows are listed in the order 0, 1, 2, 5, 6, 3, 4, but Or does not short-circuit, so
        ' every row is tested and the order has no effect on the result.
        If Maths_Settings(0, 1) = "1" Or Maths_Settings(1, 1) = "1" Or Maths_Settings(2, 1) = "1" Or Maths_Settings(5, 1) = "1" Or Maths_Settings(6, 1) = "1" Or Maths_Settings(3, 1) = "1" Or Maths_Settings(4, 1) = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The panel is anchored to a bottom edge at y = 384. It shrinks through heights 55, 45 ... 5,
    ''' then 0, recomputing Top each step so the bottom stays put. Refresh is needed because this
    ''' loop blocks normal repainting. With animation off, the panel goes straight to height 0.
    ''' </summary>
    Public Shared Sub panelAnimate_Hide(ByVal fPanel As Control)
        If animateMenus Then
            Dim height As Integer
            height = 55
            Do
                fPanel.Height = height
                fPanel.Top = 384 - fPanel.Height
                fPanel.Refresh()
                height = height - 10
            Loop While height >= 0
        End If
        fPanel.Height = 0
        fPanel.Top = 384 - fPanel.Height
    End Sub

    ''' <summary>
    ''' Grows the panel upward from the bottom edge at y = 384, keeping Top = 384 - Height at each
    ''' step. The loop shows heights 0, 10 ... 50, and the panel then settles at 60 whether or not
    ''' animation ran.
    ''' </summary>
    Public Shared Sub panelAnimate_Show(ByVal fPanel As Control)
        If animateMenus Then
            Dim height As Integer
            height = 0
            While height <= 55
                fPanel.Height = height
                fPanel.Top = 384 - fPanel.Height
                fPanel.Refresh()
                height += 10
            End While
        End If
        fPanel.Height = 60
        fPanel.Top = 384 - fPanel.Height
    End Sub

    ''' <summary>
    ''' Slides the panel up off the top by lowering Top from 7 in steps of 10 until it sits Height +
    ''' 7 pixels above the edge; for Height 30 the steps are 7, -3, -13, -23, -33.
    ''' </summary>
    Public Shared Sub StatusAnimate_Hide(ByVal fPanel As Control)
        If animateMenus Then
            Dim top As Integer
            For top = 7 To ((fPanel.Height + 7) * -1) Step -10
                fPanel.Top = top
                fPanel.Refresh()
            Next

        End If
        ' The loop's last step can fall short of the end value, as -33 against -37 above, so Top
        ' is set exactly here; this also places the panel when animation is off.
        fPanel.Top = ((fPanel.Height + 7) * -1)
    End Sub

    ''' <summary>
    ''' Reverse of StatusAnimate_Hide: Top rises from -(Height + 7) in steps of 10, so for Height 30
    ''' it runs -37, -27 ... 3, and is then set to exactly 7.
    ''' </summary>
    Public Shared Sub StatusAnimate_Show(ByVal fPanel As Control)
        If animateMenus Then
            Dim top As Integer
            For top = ((fPanel.Height + 7) * -1) To 7 Step 10
                fPanel.Top = top
                fPanel.Refresh()
            Next
        End If
        fPanel.Top = 7
    End Sub
End Class

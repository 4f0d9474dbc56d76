' Main runs the device's startup sequence. It holds a power requirement for the run, shows a
' startup screen that advances as each stage ends, opens two serial links (each a SerialInput, a
' CalibratorPort and a Calibrator tied together), loads stored settings, adjusts the model number,
' then runs MainForm and closes both ports and the requirement once the message loop ends. Most
' settings steps have their own Try, so a failing one shows an auto-closing error code and startup
' continues with a fallback. Port failures and steps outside an inner Try end startup through the
' outer catch. The shared helpers wrap the coredll local-time calls to format and set time and
' date, busy-wait, and locate a storage folder.
Imports System
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Diagnostics
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.IO
Imports System.Math

NotInheritable Class Program
    <MTAThread()> _
    <DllImport("coredll.dll")> _
Public Shared Function SetPowerRequirement(ByVal device As String, ByVal deviceState As Int32, ByVal deviceFlags As Int32, ByVal systemState As IntPtr, ByVal stateFlags As Int32) As IntPtr
    End Function

    <DllImport("coredll.dll")> _
    Public Shared Function ReleasePowerRequirement(ByVal handle As IntPtr) As Int32
    End Function

    Public Enum CEDEVICE_POWER_STATE
        PwrDeviceUnspecified = (-1)
        D0 = 0
        D1 = 1
        D2 = 2
        D3 = 3
        D4 = 4
        [PwrDeviceMaximum] = 5
    End Enum

    <StructLayout(LayoutKind.Sequential)> _
Structure SYSTEMTIME
        Public wYear As UInt16
        Public wMonth As UInt16
        Public wDayOfWeek As UInt16
        Public wDay As UInt16
        Public wHour As UInt16
        Public wMinute As UInt16
        Public wSecond As UInt16
        Public wMilliseconds As UInt16
    End Structure

    <DllImport("coredll.dll")> _
           Public Shared Function GetSystemTime( _
       ByRef lpSystemTime As SYSTEMTIME _
       ) As UInt32
    End Function
    ' Pinvokes for setting the time
    <DllImport("coredll.dll")> _
         Public Shared Function SetSystemTime( _
         ByRef lpSystemTime As SYSTEMTIME _
         ) As UInt32
    End Function
    <DllImport("coredll.dll")> _
      Public Shared Function GetLocalTime( _
      ByRef lpSystemTime As SYSTEMTIME _
      ) As UInt32
    End Function
    <DllImport("coredll.dll")> _
          Public Shared Function SetLocalTime( _
          ByRef lpSystemTime As SYSTEMTIME _
      ) As UInt32
    End Function

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    Public Shared Sub Main()
        Try
            ' The handle is kept until after Application.Run returns, so the requested device
            ' state holds for as long as the user interface runs.
            Dim handle As IntPtr = SetPowerRequirement("BKL1:", _
                                                             CInt(CEDEVICE_POWER_STATE.D1), 1, _
                                                             IntPtr.Zero, 0)
            ' Show and Refresh paint the startup screen before the slow steps below, and
            ' CycleSquare later advances its progress marker from 2 to 5 in step with each stage.
            Dim StartupForm As New FormStartup
            StartupForm.Show()
            StartupForm.Refresh()
            StartupForm.DisplayStartText("Initialising Measurement Circuits...")
            System.Threading.Thread.Sleep(100)
            Try
                internalCalTemperature = calTemperature + 13
                turnOnTime = DateTime.Now()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-1", 5, False, 600, 80)
            End Try
            Dim serial As New SerialInput()
            Dim port As CalibratorPort
            Try
                ' Both port failures are rethrown as plain exceptions. The outer catch shows
                ' "StartupForm Error" with their message and Main returns without running MainForm.
                port = New CalibratorPort(serial, InstrumentSerialportName, 38400, 1, vbCr, False)
            Catch ex As UnauthorizedAccessException
                Throw New Exception("Serial Port " + InstrumentSerialportName.ToString() + " Not Available")
            Catch ex As Exception
                Throw New Exception("Serial Port " + InstrumentSerialportName.ToString() + " Error")
            End Try
            Dim calibrator_one As New Calibrator(port)
            ' This completes the two-way link: the port is built around the SerialInput, and that
            ' SerialInput is then given the Calibrator built on the same port.
            serial.calibrator = calibrator_one
            StartupForm.CycleSquare(2)
            StartupForm.DisplayStartText("Initialising Remote Interfaces...")
            Dim serial_two As New SerialInput()
            Dim port_two As CalibratorPort
            Try
                port_two = New CalibratorPort(serial_two, RemoteSerialportName, 9600, 1, vbCr, True)
            Catch ex As UnauthorizedAccessException
                Throw New Exception("Serial Port " + RemoteSerialportName.ToString() + " Not Available")
            Catch ex As Exception
                Throw New Exception("Serial Port " + RemoteSerialportName.ToString() + " Error")
            End Try
            Dim calibrator_two As New Calibrator(port_two)
            serial_two.calibrator = calibrator_two
            'Load settings for each unit
            Try
                Settings.gpib_address = CStr(Trim(File_io.read_file("setting_gpib")))
                ' TryParse also rejects values outside the Short range. For example, "40000"
                ' becomes "22", so the Convert.ToInt16 call below cannot throw and end startup
                ' through the outer catch.
                If Not Short.TryParse(Settings.gpib_address, Nothing) Then
                    Settings.gpib_address = "22"
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-2", 5, False, 600, 80)
                Settings.gpib_address = "22"
            End Try
            Thread.Sleep(1000)
            ' An empty or non-numeric stored address was replaced by 22 above.
            calibrator_one.set_gpib_address(Convert.ToInt16(Settings.gpib_address), False)
            ''get the meter cfg
            StartupForm.CycleSquare(3)
            Try
                ' An empty file leaves System_Passcode at whatever it held before. Only a read
                ' failure forces the fixed fallback.
                Dim panel_cfg As String = (File_io.read_file("setting_password"))
                If (panel_cfg <> "") Then
                    System_Passcode = panel_cfg
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-3", 5, False, 600, 80)
                System_Passcode = "1234"
            End Try
            Try
                ' This reads a different file from "setting_gpib" above, and meterAddress takes
                ' the text as stored, with no numeric check.
                Dim cur_gpib_setting As String = File_io.read_file("gpib_address")
                If Not cur_gpib_setting = "" Then
                    meterAddress = cur_gpib_setting
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-4", 5, False, 600, 80)
                meterAddress = "22"
            End Try

            StartupForm.CycleSquare(4)
            StartupForm.DisplayStartText("Loading User Settings...")
            Try
                File_io.loadlanguages()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error :  File_io.loadlanguages", 1, True, 600, 80)
            End Try
            'load front panal settings

            Try
                Dim response1 As String = File_io.read_file("setting_display_format")
                If response1 <> "" Then
                    ' CInt throws on non-numeric text, and the catch then leaves display_format
                    ' unchanged.
                    display_format = CInt(response1)
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error :  Settings.display_format", 1, True, 600, 80)
            End Try

            'read ID
            Dim model As String = ""
            Try
                ' The serial- and model-number checks below run after this ID query. A failure
                ' here is reported and startup carries on with whatever those values already held.
                model = calibrator_one.readId()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-5", 5, False, 600, 80)
            End Try


            If SerialNumber = "N2020C18" Then
                ' For this unit and model, commands are sent to the instrument and a marker file
                ' is written if absent, and the ID is read again so ModelNumber reflects the
                ' change. Because the marker is written before the check further down, the "R"
                ' suffix is applied during this same startup.
                If ModelNumber.Contains("8071") Then
                    calibrator_one.send_command("SYSTEM:PASSWORD YOUR_PASSWORD", True)
                    calibrator_one.send_command("model 8109", True)
                    calibrator_one.send_command("k0", True)
                    If Not File_io.file_exists(SettingsFlashPath + "\russian_modelno.dat") Then
                        File_io.create_save_file("russian_modelno", "1")
                    End If
                    calibrator_one.readId()
                ElseIf ModelNumber = "8109-RR" Then
                    ModelNumber = "8109R"
                ElseIf ModelNumber = "8109-R" Then
                    ModelNumber = "8109R"
                End If

            End If
            If SerialNumber = "N2050G19" Then

            End If
            StartupForm.DisplayStartText("Loading User Settings...")
            Try
                ' Any non-empty marker content adds the suffix once. "8109" becomes "8109R", while
                ' "8109R" already contains "R" and is left as it is.
                If File_io.read_file("russian_modelno") <> "" Then
                    If Not ModelNumber.Contains("R") Then
                        ModelNumber = ModelNumber + "R"
                    End If
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-6", 5, False, 600, 80)
            End Try
            Try
                File_io.LoadTranslationData()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error :  File_io.LoadTranslationData", 1, True, 600, 80)
            End Try
            Try
                Specifications.LoadSpecifications()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error :  Specifications.LoadSpecifications", 1, True, 600, 80)
            End Try
            StartupForm.CycleSquare(5)
            StartupForm.DisplayStartText("Starting...")
            Try
                ' The setting is a "¦"-separated list of flags, one per display element. For
                ' example, "1¦0¦1" sets elements 0 to 2 to True, False and True. Because the loop
                ' needs UBound above 0, an empty or single-field value leaves DisplayElements
                ' untouched. A list longer than the array throws, and the catch then clears
                ' elements 0 to 6.
                Dim values As String() = Split(File_io.read_file("setting_display"), "¦")
                If UBound(values) > 0 Then
                    For loop_counter As Integer = 0 To UBound(values)
                        If values(loop_counter) = "1" Then
                            DisplayElements(loop_counter) = True
                        Else
                            DisplayElements(loop_counter) = False
                        End If
                    Next
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-7", 5, False, 600, 80)
                DisplayElements(0) = False
                DisplayElements(1) = False
                DisplayElements(2) = False
                DisplayElements(3) = False
                DisplayElements(4) = False
                DisplayElements(5) = False
                DisplayElements(6) = False
            End Try
            Try
                File_io.loadShuntData()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-8", 5, False, 600, 80)
            End Try
            Try
                File_io.loadMathsSettings()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-9", 5, False, 600, 80)
            End Try
            Try
                File_io.loadProbeSettings()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-10", 5, False, 600, 80)
            End Try
            Try
                File_io.loadDividerValue()
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-11", 5, False, 600, 80)
            End Try
            'Loadv settings from setting values. 
            Calibrator.RemoteCommandMode = 0
            Try
                If File_io.read_file("setting_backlight") <> "" Then
                    ' An empty setting gives 1. Non-numeric text makes CInt throw, and the catch
                    ' then leaves Backlight_Timeout unchanged.
                    Backlight_Timeout = CInt(File_io.read_file("setting_backlight"))
                Else
                    Backlight_Timeout = 1
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-12", 5, False, 600, 80)
            End Try
            Try
                Dim unit As String = File_io.read_file("setting_temp_unit")
                ' Any value other than "F" or "K", including an empty file, selects Celsius.
                If unit = "F" Then
                    calibrator_one.TempUnits_Type = Calibrator.TempUnits.DEG_F
                ElseIf unit = "K" Then
                    calibrator_one.TempUnits_Type = Calibrator.TempUnits.Kelvin
                Else
                    calibrator_one.TempUnits_Type = Calibrator.TempUnits.DEG_C
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-13", 5, False, 600, 80)
                calibrator_one.TempUnits_Type = Calibrator.TempUnits.DEG_C
            End Try
            Try
                If File_io.read_file("setting_beeper") <> "" Then
                    Dim beeps As String = File_io.read_file("setting_beeper")
                    ' The first character controls the key beep and the last controls the reading
                    ' beep. "10" gives key on and reading off. A single "1" is both first and
                    ' last, so it turns both on.
                    If Left(beeps, 1) = "1" Then
                        key_beep = True
                    Else
                        key_beep = False
                    End If
                    If Right(beeps, 1) = "1" Then
                        reading_beep = True
                    Else
                        reading_beep = False
                    End If
                Else
                    key_beep = True
                    reading_beep = False
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error Code : Startup-14", 5, False, 600, 80)
                key_beep = True
                reading_beep = False
            End Try
            ' This is only a warning; startup continues whatever PIC_VersionMinor holds.
            If PIC_VersionMinor < 9 Then
                FormMessage.ShowAutoCloseMessage("The low level firmware requires update for correct operation", 10, False, 600, 80)
            End If
            ' The instrument pair is passed first and the remote pair second, matching the order
            ' in which they were opened.
            Dim main_form As New MainForm(calibrator_one, serial, calibrator_two, serial_two)
            Dim main_context As New ApplicationContext(main_form)
            ' Mono ends Application.Run on a quit message, which a DoEvents after the main screen's
            ' Close can take, and which is lost when posted to the screen's closed window; so once the
            ' screen has closed, a timer posts it to Mono's own window until the loop has ended.
            AddHandler main_form.FormClosed, Sub()
                                                 ' Clearing MainForm detaches the context from the
                                                 ' closed form, so only the timer below ends the
                                                 ' loop.
                                                 main_context.MainForm = Nothing
                                                 Dim quit As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                                 AddHandler quit.Tick, Sub() main_context.ExitThread()
                                             End Sub
            Application.Run(main_context)
            ' Closed before Main returns, so that no poll thread starts a handler while the program ends.
            port.close_port()
            port_two.close_port()
            ' This runs only after the loop has ended and both ports are closed.
            ReleasePowerRequirement(handle)
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("StartupForm Error" & vbCr & ex.Message, 1, True, 600, 80)
        End Try
    End Sub

    Private Shared Sub domain_UnhandledException(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
    End Sub
    ''' <summary>
    ''' Each root folder whose name contains "Network" is skipped. Of the rest, the last one
    ''' enumerated that has the Temporary attribute is returned, or String.Empty if none has it.
    ''' Callers must handle the empty result.
    ''' </summary>
    Public Shared Function GetStorageCardFolder() As String
        Dim directoryName As String = String.Empty

        For Each subDir As String In Directory.GetDirectories("\")
            Dim dirInfo As New DirectoryInfo(subDir)
            If (subDir.Contains("Network")) Then Continue For

            If ((dirInfo.Attributes And _
                  FileAttributes.Temporary) = _
                  FileAttributes.Temporary) Then
                directoryName = subDir
            End If
        Next
        Return directoryName
    End Function
    Public Shared Function GetTime() As String
        ' GetLocalTime fills the structure passed ByRef with the device's local time. A "0" is put
        ' before each field before NumConv.Right takes the two-character result.
        Dim t As New Program.SYSTEMTIME()
        GetLocalTime(t)
        Return NumConv.Right(("0" + t.wHour.ToString), 2) _
         + ":" + NumConv.Right(("0" + t.wMinute.ToString), 2)
    End Function
    ''' <summary>
    ''' The year field goes through the same pad-and-Right step as day and month, producing a
    ''' two-digit year.
    ''' </summary>
    Public Shared Function GetDatestring_dd_mm_yy() As String
        Dim t As New Program.SYSTEMTIME()
        GetLocalTime(t)
        Return NumConv.Right(("0" + t.wDay.ToString), 2) _
         + "/" + NumConv.Right(("0" + t.wMonth.ToString), 2) + "/" + NumConv.Right(("0" + t.wYear.ToString), 2)
    End Function
    Public Shared Function GetDatestring_mm_dd_yy() As String
        Dim t As New Program.SYSTEMTIME()
        GetLocalTime(t)
        Return NumConv.Right(("0" + t.wMonth.ToString), 2) _
         + "/" + NumConv.Right(("0" + t.wDay.ToString), 2) + "/" + NumConv.Right(("0" + t.wYear.ToString), 2)
    End Function
    ''' <summary>
    ''' The hour is wrapped with Mod 24, so 25 sets 01, but minutes are not wrapped. Because Mod
    ''' keeps the sign, a negative hour or minute makes Convert.ToUInt16 throw OverflowException
    ''' before SetLocalTime is reached. Seconds and the date come from the current local time.
    ''' </summary>
    Public Shared Sub SetTime(ByVal new_h As Integer, _
                                      ByVal new_m As Integer)
        Dim t As New Program.SYSTEMTIME()
        GetLocalTime(t)
        t.wHour = Convert.ToUInt16(new_h Mod 24)
        t.wMinute = Convert.ToUInt16(new_m)

        SetLocalTime(t)
    End Sub
    ''' <summary>
    ''' The year is taken as an offset from 2000, so new_y = 24 sets 2024. The time fields and
    ''' wDayOfWeek are kept from the current local time read first.
    ''' </summary>
    Public Shared Sub SetDate(ByVal new_d As Integer, _
                                      ByVal new_m As Integer, _
                                      ByVal new_y As Integer)
        Dim t As New Program.SYSTEMTIME()
        GetLocalTime(t)
        t.wDay = Convert.ToUInt16(new_d)
        t.wMonth = Convert.ToUInt16(new_m)
        t.wYear = Convert.ToUInt16((2000 + new_y))
        SetLocalTime(t)
    End Sub
    ''' <summary>
    ''' This spins on the Stopwatch instead of sleeping, so the calling thread stays busy and, on
    ''' the UI thread, no messages are processed during the wait. A zero or negative delay returns
    ''' after one check.
    ''' </summary>
    Public Shared Sub DelayTimer(ByVal delay_ms As Integer)
        Dim stopwatch As New Stopwatch()
        stopwatch.Start()
        Do
        Loop While stopwatch.ElapsedMilliseconds < delay_ms
        stopwatch.Stop()
    End Sub
End Class

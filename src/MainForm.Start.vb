' Builds the main screen, brings the attached calibrator to a known start state, and then enforces
' system activation. The constructor sizes and places the banner panels and keeps the local and
' remote calibrator and serial input pairs. It creates the window handle before subscribing to
' each serial input's update event, then runs a fixed series of calibrator commands and screen
' set-up steps. After the form is shown, it loads activation data and starts TimerUnlock while the
' system is locked. check_activation reloads the same data after checking the clock, then warns,
' opens the unlock page, or stops TimerUnlock once the system is unlocked.
Imports System.Math

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private calibrator As Calibrator
    Private serialInput As SerialInput

    ''' <summary>
    ''' VB array bounds are upper indices, so these arrays hold 7 and 15 controls (indices 0 to 6
    ''' and 0 to 14).
    ''' </summary>
    Dim menuButtons(6) As System.Windows.Forms.Control
    Dim auxmenuButtons(14) As System.Windows.Forms.Control
    Dim UnlockInProgress As Boolean = False
    Dim ramp_progress_PC As Int32 = 0

    Dim MenuLock As Boolean = False
    Dim SampleCount As Int32 = 0
    Dim time_until_sample As Int32 = 0
    Dim countdown_string As String = ""

    Dim ScreenSave_Active As Boolean = False

    Dim InitialMemorySize As Double = 0.0
    Dim CurrentMemorySize As Double = 0.0
    Dim PeakMemorySize As Double = 0.0

    Dim trigger_remote_reading As Boolean = False

    Sub New(ByVal calibrator As Calibrator, ByVal serialInput As SerialInput, ByVal calibrator_remote As Calibrator, ByVal serialInput_remote As SerialInput)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Panel_Test_Data.Width = 1000
        Me.Panel_Test_Data.Height = 51

        ' REARRANAGE THE TOP BANNER OF THE SCREEN
        Me.Panel_Data.Top = 0 'numbers etc
        Me.Panel_Data.Left = 280
        Me.Panel_Data.Width = 230  'number
        Me.Panel_Data.Height = 261  'numbers

        Me.ListBoxSerialData.Top = panelDigits.Top
        Me.ListBoxSerialData.Left = panelDigits.Left
        Me.ListBoxSerialData.Width = panelDigits.Width
        Me.ListBoxSerialData.Height = 274

        Me.PanelMem.Width = Panel_Info_3.Width
        Me.PanelMem.Left = Panel_Info_4.Left
        Me.PanelMem.Top = Panel_Info_3.Top

        Me.PanelMem.Height = 129

        ' These values replace every position and size given to the list box a few lines above, so
        ' they decide where it ends up.
        Me.ListBoxSerialData.Width = 1003
        Me.ListBoxSerialData.Height = 130
        Me.ListBoxSerialData.Left = 274
        Me.ListBoxSerialData.Top = 132

        Me.Image_Shunt.Left = 1
        Me.Image_Shunt.Top = -1
        Me.Image_Shunt.Width = 278
        Me.Image_Shunt.Height = 266

        LabelReading.Text = "- - -"
        LabelFreq.Text = "- - -"
        LabelMode.Text = "- - -"
        labelInfo.Text = Settings.versionNumber

        Me.serialInput = serialInput
        Me.calibrator = calibrator

        ' The window is made here, on the screen's thread, before the handlers are added: until it
        ' exists InvokeRequired is False on every thread, so a handler would run on a serial thread
        ' and make the panels' windows there, where nothing ever paints them.
        Dim formHandle As IntPtr = Me.Handle

        AddHandler serialInput.UpdateEvent, AddressOf Me.HandleSerialInputEvent

        Me.serialInput_remote = serialInput_remote
        Me.calibrator_remote = calibrator_remote

        AddHandler serialInput_remote.UpdateEvent, AddressOf Me.HandleSerialInputEvent_remote


        listenToSerialInput = True

        ' Each start-up step sits in its own Try, so a failing command or set-up call only shows
        ' its numbered error code for five seconds and the remaining steps still run. The codes 1
        ' to 10 follow the order of the steps.
        Try
            calibrator.setBeeperMode()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-1", 5, False, 600, 80)
        End Try

        Try
            calibrator.send_command("B1", True)
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-2", 5, False, 600, 80)
        End Try


        Try
            set_backlight_timeout()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-3", 5, False, 600, 80)
        End Try


        Try
            calibrator.send_command("J1", True)
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-4", 5, False, 600, 80)
        End Try

        Try
            InitialiseMenu()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-5", 5, False, 600, 80)
        End Try

        Try
            SetMenuPage(menuPages.DCV)
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-6", 5, False, 600, 80)
        End Try

        Try
            calibrator.getStatus()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-7", 5, False, 600, 80)
        End Try

        'load up the panels
        Try
            Elements_Init_Panels()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-8", 5, False, 600, 80)
        End Try

        Try
            SetupMathsDisplay()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-9", 5, False, 600, 80)
        End Try


        ' The first PRT probe slot is marked selected on every start-up; the other slots are left
        ' as they are.
        Settings.PRT_Probe_Selected(0) = True


        Try
            labelInfo.Text = "V" + Settings.versionNumber
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("Error Code : MainScreen-10", 5, False, 600, 80)
        End Try


        ' READ IN THE SYSTEM ACTIVATION
        Me.Show()
        ' Showing the form and letting pending messages run paints the screen before the
        ' activation file is read and before any warning appears over it.
        Application.DoEvents()

        Try
            File_io.load_activation_data()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error occurred while reading system locking data", 2, False, 600, 80)
            ' A read failure counts as locked, so the unlock timer below is started.
            Settings.DMM_locked = True
        End Try

        ' Warns only while locked with at least one day left. At zero or fewer days nothing is
        ' shown here, and the expiry case is left to check_activation.
        If ((Settings.DMM_locked = True) And (Settings.activation_get_days_remaining() > 0)) Then
            FormMessage.ShowAutoCloseMessage("SYSTEM ACTIVATION REQUIRED IN " + CStr(Settings.activation_get_days_remaining()) + " DAYS", 5, False, 600, 80)
        End If

        If Settings.DMM_locked Then
            ' The timer fires every 2000 ms, that is every 2 seconds.
            TimerUnlock.Interval = 2000
            TimerUnlock.Enabled = True
        End If

    End Sub



    Private Sub check_activation()
        Try
            ' A clock set before 1 January 2017 opens the date setting page and returns before any
            ' activation data is read.
            If (DateTime.Compare(CDate(Program.GetDatestring_mm_dd_yy()), CDate("01/01/2017")) < 0) Then
                start_settings_mode(FormMenu.menuPages.ConfigMenu_TimeDate, "SET_DATE")
                Exit Sub
            End If

            File_io.load_activation_data()
            If (Settings.DMM_locked = True) Then
                ' Zero or negative days means expired. Abs turns, for example, -3 into "EXPIRED 3
                ' DAYS", and then the unlock page of the service menu opens.
                If (Settings.activation_get_days_remaining() < 1) Then
                    FormMessage.ShowAutoCloseMessage("SYSTEM ACTIVATION NOW REQUIRED" + Chr(13) + "[EXPIRED " + CStr(Abs(Settings.activation_get_days_remaining())) + " DAYS]", 3, False, 600, 80)
                    start_settings_mode(FormMenu.menuPages.ServiceMenu, "UNLOCK")
                ElseIf (Settings.activation_get_days_remaining() < 11) Then
                    FormMessage.ShowAutoCloseMessage("SYSTEM ACTIVATION REQUIRED IN " + CStr(Settings.activation_get_days_remaining()) + " DAYS", 3, False, 600, 80)
                End If
            Else
                ' Once the system is unlocked, TimerUnlock, which the constructor starts only for
                ' a locked system, is stopped.
                TimerUnlock.Enabled = False
            End If
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error occurred during activation check.", 1, True, 600, 80)
        End Try
    End Sub
End Class

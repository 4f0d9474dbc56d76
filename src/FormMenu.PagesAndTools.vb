' Holds the menu form's page and button identifiers along with its service tools: the product
' activation prompt, toggling of display elements, export of calibration files to USB, a printer
' test page, an information summary, and a backup of calibration factors. Each tool reads or
' changes the shared Settings and calibrator objects and reports its result through
' FormMessage.ShowAutoCloseMessage with translated text. File tools take files from flash or
' backup folders and copy them to Settings.DataUSBPath. Two timers poll state on each tick and
' call exit_to_main_screen when their condition holds.
Imports System.Threading
Imports System.IO
Imports System.Text
Imports Microsoft.WindowsCE.Forms

Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

    Private Delegate Sub SerialCommandCallback(ByVal e As SerialInputEventArgs)

    ''' <summary>
    ''' Values are explicit, so None = 0 is also the value of any variable of this type that has not
    ''' been assigned.
    ''' </summary>
    Public Enum settingsPages
        None = 0
        SetPasscode = 1
        EnterPasscode = 2
        ActivationCode = 3
        SetLockCode = 4
        OSKey = 5
    End Enum

    ''' <summary>
    ''' No values are given, so members are numbered from 0 in declaration order; inserting a member
    ''' anywhere but the end shifts every later value, which matters wherever these are stored or
    ''' compared as numbers.
    ''' </summary>
    Public Enum menuPages

        FunctionMenu

        'Configuration pages
        ConfigMenu_P1
        ConfigMenu_P2
        ConfigMenu_Language
        ConfigMenu_Language_Type
        ConfigMenu_Language_Separator
        ConfigMenu_Interface
        ConfigMenu_Interface_Ethernet
        ConfigMenu_Sound
        ConfigMenu_Backlight
        ConfigMenu_TimeDate

        '2 settings menu
        SettingsMenu
        SettingsMenu_Maths
        SettingsMenu_Terminals
        SettingsMenu_Display
        SettingsMenu_Trigger
        SettingsMenu_Guard
        SettingsMenu_Ohms_Comp
        SettingsMenu_Temp_Units
        SettingsMenu_Ratio

        'service page
        ServiceMenu
        'service pages
        PRT_Main
        PRT_Config
        PRT_Config_Info
        PRT_Config_Meas_Mode
        PRT_Config_Input_Term
        PRT_Config_Lin
        PRT_Config_Lin_IEC751
        PRT_Config_Lin_ITS90

        Shunt_Page_1
        Shunt_Page_2

        'Calibration Page
        CalibrationMenu

        'New Settings Menu
        SettingsMenu2
        SettingsMenu3
        SettingsMenu4
        SettingsMenu_Resolution
        SettingsMenu_Filter1
        SettingsMenu_Filter2
        SettingsMenu_Coupling
        SettingsMenu_FrequencyGate
        SettingsMenu_OhmsCurrent

        'New Shunt pages
        Shunt_Details_Config
        Shunt_ACDC_Config

    End Enum

    ''' <summary>
    ''' Numbered implicitly from 0 in declaration order, like menuPages, so only appending keeps
    ''' existing values stable.
    ''' </summary>
    Public Enum menuPagesButton
        MainMenu
        SelectMenu
        ShuntMenu
        MathMenu
        PRT_Main_Menu
        PRT_Select_Menu
        data_entry
        inst_info
        RatioMenu
    End Enum

    ''' <summary>
    ''' Sets settingPage to ActivationCode before opening the input panel, so the panel is shown
    ''' with the form already in activation mode. While days remain (greater than zero) the prompt
    ''' shows the count; at zero or below it says activation is now required. Chr(13) splits the
    ''' prompt into lines.
    ''' </summary>
    Public Sub perform_unlock()
        settingPage = settingsPages.ActivationCode
        If Settings.activation_get_days_remaining() > 0 Then
            Init_Input_Panel("PRODUCT ACTIVATION", "ENTER THE ACTIVATION CODE TO UNLOCK MULTIMETER" & Chr(13) & "CONTACT YOUR LOCAL REPRESENTATIVE FOR ASSISTANCE" & Chr(13) & Chr(13) & Settings.activation_get_days_remaining() & " DAYS REMAINING BEFORE ACTIVATION REQUIRED", False, "", True)
        Else
            Init_Input_Panel("PRODUCT ACTIVATION", "ENTER THE ACTIVATION CODE TO UNLOCK MULTIMETER" & Chr(13) & "CONTACT YOUR LOCAL REPRESENTATIVE FOR ASSISTANCE" & Chr(13) & Chr(13) & "ACTIVATION NOW REQUIRED", False, "", True)
        End If
    End Sub

    ''' <summary>
    ''' Switching an element off is always allowed; switching one on is allowed only while fewer
    ''' than 4 are shown. With 3 shown, a fourth is turned on; with 4 shown, the message appears and
    ''' nothing changes.
    ''' </summary>
    Public Sub ToggleSelectedElement(ByVal EType As Calibrator.Display_Elements)
        If Settings.DisplayElements(EType) = True Then
            'disable element
            Settings.DisplayElements(EType) = False
        Else
            'limit to 4 elements displayed at once
            If calibrator.DisplayElementCount() < 4 Then
                Settings.DisplayElements(EType) = True
            Else
                ' The setting is left unchanged here, so the limit holds however often the user
                ' retries.
                FormMessage.ShowAutoCloseMessage(File_io.translate("A maximum 4 display elements can be selected"), 1, True, 600, 80)
            End If
        End If
    End Sub

#Region "LOGSheet Menu"

#Region " Calibration Export to USB "
    ''' <summary>
    ''' Copies every *.4000cal file from Settings.DataFlashPath to Settings.DataUSBPath, overwriting
    ''' files of the same name, and deletes each original when DeleteOriginal is True. Any exception
    ''' stops the loop: files handled before it stay copied (and deleted, if requested), and one
    ''' generic failure message is shown.
    ''' </summary>
    Private Sub ExportCalToUSB(ByVal DeleteOriginal As Boolean)
        Try
            Dim retVal() As String
            Dim CoreFile As String
            Dim SourceName As FileInfo
            retVal = IO.Directory.GetFiles(Settings.DataFlashPath, "*.4000cal")
            ' GetFiles returns an empty array when nothing matches, and UBound of an empty array
            ' is -1, so this branch runs only when at least one file exists.
            If UBound(retVal) >= 0 Then
                For Each CoreFile In retVal
                    SourceName = New IO.FileInfo(CoreFile)
                    FormMessage.ShowAutoCloseMessage(File_io.translate("Copying") & "..." & Chr(13) & Settings.DataUSBPath & "\" & SourceName.Name, 1, True, 600, 80)
                    File.Copy(CoreFile, Settings.DataUSBPath & "\" & SourceName.Name, True)

                    'allow buffer to run to flash
                    Thread.Sleep(500)
                    ' The delete happens only after File.Copy has returned and the pause has
                    ' passed; a failed copy throws first, so its original is never deleted.
                    If DeleteOriginal = True Then
                        File.Delete(CoreFile)
                    End If
                Next
                FormMessage.ShowAutoCloseMessage(File_io.translate("Calibration files copied to USB OK"), 3, True, 600, 80)
            Else
                FormMessage.ShowAutoCloseMessage(File_io.translate("No Calibration files available"), 3, True, 600, 80)
            End If

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("A problem occurred while copying calibration files to USB") & Chr(13) & File_io.translate("Please check device is available"), 4, True, 600, 80)
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Opens the parallel port as a file and writes escape sequences and sample text as bytes. The
    ''' outer Catch handles a failure to open the port ("No Printer Found"); the inner Catch handles
    ''' failures while writing and shows the exception text.
    ''' </summary>
    Private Sub PrinterTest()
        Try
            Dim Printer As FileStream = File.Open("LPT1:", FileMode.Open, FileAccess.ReadWrite)
            Try
                Dim PrintLine As Byte()
                Dim PrintCmd As Encoding
                FormMessage.ShowAutoCloseMessage("Printing Test Page...", 1, True, 600, 80)
                ' Encoding.Default turns each string into bytes using the device's default code
                ' page, so how non-ASCII characters come out depends on that code page.
                PrintCmd = Encoding.Default
                'Font Pitch 12
                PrintLine = PrintCmd.GetBytes(Chr(27).ToString + "(s12H")
                Printer.Write(PrintLine, 0, PrintLine.Length)

                ' Left margin at character 0
                PrintLine = PrintCmd.GetBytes(Chr(27).ToString + "&d0D")
                Printer.Write(PrintLine, 0, PrintLine.Length)

                ' Time in bold
                PrintLine = PrintCmd.GetBytes(Chr(27).ToString + "(s3B" + DateTime.Now.ToLongTimeString + Chr(27).ToString + "(s0B" + vbNewLine)
                Printer.Write(PrintLine, 0, PrintLine.Length)

                PrintLine = PrintCmd.GetBytes(Chr(27).ToString + "&d@")
                Printer.Write(PrintLine, 0, PrintLine.Length)

                PrintLine = PrintCmd.GetBytes(Chr(27).ToString + "(10U")
                Printer.Write(PrintLine, 0, PrintLine.Length)
                ' print sample text
                Dim s As String = "100 μV 100kΩ 100°C"
                ' The symbols are swapped for other characters before encoding, and three
                ' characters given by their code points are appended afterwards, so the printed
                ' line shows how the printer renders both sets.
                s = s.Replace("μ", "æ")
                s = s.Replace("Ω", "ê")
                s = s.Replace("°", "ø")
                s = s & " 200 " & ChrW(230).ToString & " " & ChrW(234).ToString & " " & ChrW(248).ToString
                PrintLine = PrintCmd.GetBytes(s + vbNewLine)
                Printer.Write(PrintLine, 0, PrintLine.Length)

                ' Chr(12) is a form feed, which ejects the page after the final "End" line.
                PrintLine = PrintCmd.GetBytes(vbNewLine + vbLf + vbLf + "End" + Chr(12))
                Printer.Write(PrintLine, 0, PrintLine.Length)
                ' The port is closed on both the success path and the inner error path; Exit Sub
                ' leaves the method at once in each case.
                Printer.Close()
                Exit Sub
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage(File_io.translate("Error printing") + " " + ex.ToString(), 3, True, 600, 80)
                Printer.Close()
                Exit Sub
            End Try
        Catch
            FormMessage.ShowAutoCloseMessage(File_io.translate("No Printer Found"), 3, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one multi-line message: UI version, firmware text, OS key, system time and date, lock
    ''' status, and a comma-separated list of enabled options, then shows it for 5 seconds.
    ''' </summary>
    Private Sub DisplaySettings()
        Dim retVal As String
        Dim msg As String
        retVal = calibrator.readId()
        msg = File_io.translate("UI Version") + " " + Settings.versionNumber + vbNewLine

        ' When the ID text contains "Version", everything before it is dropped; for example "XYZ
        ' Version 2.1" becomes "Version 2.1". Otherwise the whole ID is shown.
        If retVal.Contains("Version") = True Then
            msg = msg + File_io.translate("Firmware") + " " + retVal.Substring(retVal.IndexOf("Version"))
        Else
            msg = msg + File_io.translate("Firmware") + " " + retVal
        End If

        ' show the current OS key, so that it can be read over the phone...
        msg = msg + Chr(13) + Chr(10) + "OS Key = " + File_io.read_file("setting_oskey")

        ' show data on date and time
        msg = msg + Chr(13) + Chr(10) + "System : Time=" + Program.GetTime + " : Date=" + Program.GetDatestring_dd_mm_yy

        If calibrator.Get_lock_Status Then
            msg = msg + Chr(13) + Chr(10) + "Lock Status = Evaluation : " + calibrator.Get_lock_Remaining.ToString + " Days Remaining"
        Else
            msg = msg + Chr(13) + Chr(10) + "Lock Status = Unlocked"
        End If

        msg = msg + Chr(13) + Chr(10) + File_io.translate("Options") + ":" + Chr(13) + Chr(10)

        ' The power option is reported once, as PWRDDS when the DDS flag is also set and PWRSINE
        ' otherwise.
        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_POWER) = True Then
            If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_POWER_DDS) = True Then
                msg = msg + "PWRDDS, "
            Else
                msg = msg + "PWRSINE, "
            End If
        End If

        ' Only one scope label is added; the high-bandwidth flag is checked before the HF flag, so
        ' it wins when both are set.
        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_SCOPE) = True Then
            If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_HIGH_BANDWIDTH) Then
                msg = msg + "SCP6400, "
            Else
                If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_HF_SCOPE) Then
                    msg = msg + "SCP600, "
                Else
                    msg = msg + "SCP350, "
                End If
            End If
        End If

        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_ACTIVE_RESISTANCE) = True Then
            msg = msg + "SIMULATED RESISTANCE, "
        End If

        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_PRT) = True Then
            msg = msg + "PRT, "
        End If

        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_CAPACITANCE) Then
            msg = msg + "CAPACITANCE, "
        End If

        If calibrator.isOptionEnabled(Calibrator.CalibratorOptions.OPTION_INDUCTANCE) Then
            msg = msg + "INDUCTANCE, "
        End If

        ' Removes the ", " left after the last option. If no option is enabled the message ends
        ' with "Options:" and a line break, and nothing is removed.
        If msg.Length > 2 Then
            If msg.EndsWith(", ") Then
                msg = msg.Substring(0, msg.Length - 2)
            End If
        End If

        FormMessage.ShowAutoCloseMessage(msg, 5, True, 600, 80)
    End Sub

#End Region

    ''' <summary>
    ''' Shows a notice and does nothing else.
    ''' </summary>
    Private Sub SyncDateTime()
        FormMessage.ShowAutoCloseMessage("Option Not Enabled", 1, True, 600, 80)

    End Sub


    ''' <summary>
    ''' Polls remoteMode on every tick; once it is set, the remote function is selected and the menu
    ''' returns to the main screen.
    ''' </summary>
    Private Sub TimerRemote_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerRemote.Tick
        If (calibrator.remoteMode = True) Then
            Settings.selected_function = MainForm.RemoteFunctions.Set_Remote
            Me.exit_to_main_screen()
        End If
    End Sub

    ''' <summary>
    ''' Writes the cal factors for ranges 1 to 201 to a new time-stamped file in
    ''' Settings.calBackupPath, showing progress in PanelUpdate, then copies the file to USB when
    ''' that drive exists. Each exit path hides the panel and progress bar.
    ''' </summary>
    Private Sub BackupCalFactors()
        Dim i As Integer
        Dim calFactorString As String
        Dim numRanges As Integer = 201
        Dim printbuffer As String
        Dim CalFileName As String
        Dim calfile As StreamWriter

        ' The name has one-second resolution, so two backups started in the same second get the
        ' same name and the second one stops at the existence check below.
        CalFileName = "Backup-" & Format(Now, "yyyyMMdd-HHmmss")
        PanelUpdate.Visible = True
        LabelUpdateHeading.Text = File_io.translate("CALIBRATION FACTOR BACKUP")
        LabelUpdateHeading.Refresh()
        LabelProgBG.Visible = True
        LabelProgBar.Visible = True

        LabelUpdate.Text = ""
        Me.Refresh()

        'try creating directory
        Try
            If IO.Directory.Exists(Settings.calBackupPath) = False Then
                Directory.CreateDirectory(Settings.calBackupPath)
            End If

            LabelUpdate.Text = File_io.translate("Calibration Factor backup started at ") & Format(Now, "h:mm tt MMMM dd, yyyy") & vbCrLf & vbCrLf
            LabelUpdate.Refresh()

            'check if  file already exists.
            If File.Exists(Settings.calBackupPath & "\" & CalFileName & Settings.calBackupExtension) Then
                FormMessage.ShowAutoCloseMessage(File_io.translate("File already found, aborting") & "...", 3, True, 600, 80)
                LabelProgBar.Width = 0
                LabelProgBG.Visible = False
                LabelProgBar.Visible = False
                PanelUpdate.Visible = False
                Exit Sub
            End If

            LabelUpdate.Text = LabelUpdate.Text & File_io.translate("Saving to file") & " :" & Chr(13) & Settings.calBackupPath & "\" & CalFileName & Settings.calBackupExtension & vbCrLf & vbCrLf
            LabelUpdate.Refresh()

            printbuffer = LabelUpdate.Text
            ' The writer opens in append mode, but the check above has already made sure the file
            ' does not exist.
            calfile = New StreamWriter(Settings.calBackupPath & "\" & CalFileName & Settings.calBackupExtension, True)
            Try
                LabelProgBar.Width = 0
                LabelProgBG.Visible = True
                LabelProgBG.Refresh()
                LabelProgBar.Visible = True
                LabelProgBar.Refresh()

                For i = 1 To numRanges
                    ' 3 pixels per range; range 201 would give 603, so the width is clamped to the
                    ' 600-pixel bar.
                    LabelProgBar.Width = i * 3
                    If LabelProgBar.Width > 600 Then
                        LabelProgBar.Width = 600
                    End If
                    LabelProgBar.Refresh()

                    calFactorString = calibrator.getCalFactorForRange(i)
                    ' Ranges that return an empty string are skipped and write no line. A
                    ' non-empty string shorter than 3 characters makes Substring throw, which is
                    ' caught by the outer Catch.
                    If calFactorString <> "" Then
                        'strip dummy ID at beginning
                        calfile.WriteLine(calFactorString.Substring(3))
                        'show
                        LabelUpdate.Text = printbuffer & "Storing : " & calFactorString.Substring(3)
                        LabelUpdate.Refresh()
                        ' A 100 ms pause for each stored range keeps every entry visible on
                        ' screen.
                        System.Threading.Thread.Sleep(100)
                    End If
                Next
                calfile.Close()
            Finally
                If calfile IsNot Nothing Then
                    calfile.Dispose()
                End If
            End Try

            LabelProgBar.Width = 0
            LabelProgBG.Visible = False
            LabelProgBar.Visible = False

            ' If the USB path is missing, the backup stays only in calBackupPath and is still
            ' reported as completed.
            If IO.Directory.Exists(Settings.DataUSBPath) = True Then
                printbuffer = printbuffer & File_io.translate("Copying backup to USB drive") & Chr(13) & Chr(10)
                LabelUpdate.Text = printbuffer
                LabelUpdate.Refresh()
                ' copy the file to the USB for safe keeping
                File.Copy(Settings.calBackupPath & "\" & CalFileName & Settings.calBackupExtension, Settings.DataUSBPath & "\" & CalFileName & Settings.calBackupExtension, True)
            End If

            LabelUpdate.Text = printbuffer & Chr(13) & File_io.translate("Completed OK") & Chr(13)
            LabelUpdate.Refresh()
            System.Threading.Thread.Sleep(2000)
            FormMessage.ShowAutoCloseMessage(File_io.translate("Backup Completed Successfully." + vbCr + vbCr + "Click OK to continue."), 3, True, 600, 80)
            PanelUpdate.Visible = False

        Catch
            ' Any failure, including directory creation, writing or the USB copy, shows one
            ' message and hides the progress display.
            FormMessage.ShowAutoCloseMessage("An error occurred during cal factor backup", 1, True, 600, 80)
            LabelProgBar.Width = 0
            LabelProgBG.Visible = False
            LabelProgBar.Visible = False
            PanelUpdate.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Leaves only while number entry is not active, so the timer never interrupts a value being
    ''' typed; prt_active is cleared before the exit.
    ''' </summary>
    Private Sub TimerExit_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerExit.Tick
        If Not Settings.NumberEntryMode Then
            FormMessage.ShowAutoCloseMessage("Returning to measurement screen...", 1, True, 600, 80)
            Settings.prt_active = False
            Me.exit_to_main_screen()
        End If
    End Sub

    Private Sub LabelInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelInput.TextChanged
        ' Mirrors the input length as asterisks, for example 4 typed characters give "****".
        LabelInputMask.Text = StrDup(Len(LabelInput.Text), "*")
    End Sub

    Private Sub FormMenu_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub

    Private Sub FormMenu_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub

End Class

Imports System.Threading
Imports System.IO

Partial Public Class FormMenu
    Inherits System.Windows.Forms.Form

#Region " Do Update from USB & Network (8100 Update)"

    ''' <summary>
    ''' Stages the firmware file from the USB or network update folder into \NANDFlash\Update as
    ''' Calibrator.exe and compares it byte by byte with its source. It then imports language and
    ''' spec/uncertainty files from the same folder. It ends in one of three ways: the form closes
    ''' with DialogResult.Yes, a cancel is reported, or a "no updates" notice is shown. Any
    ''' sourceType other than "USB" is handled as a network update.
    ''' </summary>
    Private Sub RunUpdate(ByVal sourceType As String)
        'Check for Update File and copy to NANDFlash if valid
        Dim updatePath8100 As String = "\NANDFlash\Update"
        Dim updateMessage As String = ""
        Dim CopyFromNetwork As Boolean = False
        ' Starts True so that a run with no firmware file is not treated as a failed verify; only
        ' the length check or the byte compare sets it False.
        Dim updateVerified As Boolean = True
        ' Set only when the firmware file is found. Together with updateVerified it picks one of
        ' the three outcomes tested after the imports.
        Dim FilesToUpdate As Boolean = False
        ' Declared outside the Try so the Catch can close whichever streams were opened before a
        ' failure.
        Dim streamUpdate As FileStream = Nothing
        Dim streamCurrent As FileStream = Nothing
        ' Stays False on the verify-failed and exception paths. That makes the block after the Try
        ' delete the staged Calibrator.exe and show "Update Cancelled".
        Dim updateComplete As Boolean = False
        Dim sourcepath As String

        Settings.debug_mode = False
        Me.PanelUpdate.Visible = True
        ' The label starts empty here. The final branch relies on it still being empty to tell
        ' that neither the firmware nor any import produced output.
        Me.LabelUpdate.Text = ""
        Me.Refresh()

        If sourceType = "USB" Then
            sourcepath = Settings.usbUpdatePath
            CopyFromNetwork = False
        Else
            sourcepath = Settings.networkUpdatePath
            ' CopyFromNetwork is passed as DeleteFiles to the importers. A network update
            ' therefore removes the existing language and spec/uncert files first, while a USB
            ' update only overwrites files with the same names.
            CopyFromNetwork = True
        End If

        Try
            If IO.File.Exists(sourcepath + "\8100 Update.exe") Then
                FilesToUpdate = True
                Me.LabelUpdate.Text = File_io.translate("Updating Firmware from") + " " + sourcepath + "..."
                Me.LabelUpdate.Refresh()

                'Make sure the path exists
                If Not IO.Directory.Exists(updatePath8100) Then
                    ' File.Copy does not create missing folders, so the staging folder must exist
                    ' before the copy.
                    IO.Directory.CreateDirectory(updatePath8100)
                End If
                ' copy file from source
                File.Copy(sourcepath + "\8100 Update.exe", updatePath8100 + "\Calibrator.exe", True)
                ' "OK" here only means the copy returned; the copy is checked against its source
                ' in the steps below.
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("OK") + vbCr
                Me.LabelUpdate.Refresh()

                'Verify
                Dim fileNew As FileInfo = New FileInfo(updatePath8100 + "\Calibrator.exe")
                ' fileCurrent is the source file on the USB or network path, not the file
                ' currently installed on the unit.
                Dim fileCurrent As FileInfo = New FileInfo(sourcepath + "\8100 Update.exe")
                ' Both files are opened read-only and read in step, one byte each per loop pass.
                streamUpdate = File.Open(updatePath8100 + "\Calibrator.exe", FileMode.Open, FileAccess.Read)
                streamCurrent = File.Open(sourcepath + "\8100 Update.exe", FileMode.Open, FileAccess.Read)

                'Verify
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("Verifying Firmware") + "..."
                Me.LabelUpdate.Refresh()
                ' A zero-length copy, or a length that differs from the source, fails verification
                ' without reading any bytes. Equal lengths also mean neither ReadByte call can
                ' reach the end before the other.
                If fileNew.Length > 0 AndAlso fileNew.Length = fileCurrent.Length Then
                    'Show Progress Bar
                    LabelProgBar.Width = 0
                    LabelProgBG.Visible = True
                    LabelProgBG.Refresh()
                    LabelProgBar.Visible = True
                    LabelProgBar.Refresh()

                    Dim i As Long
                    For i = 0 To streamUpdate.Length - 1
                        If i Mod 4000 = 0 Then
                            ' The bar is redrawn once every 4000 bytes. For example, a 400 px
                            ' background at byte 8000 of 16000 gives a width of 400 * 8000 / 16000
                            ' = 200.
                            Me.LabelProgBar.Width = CInt((LabelProgBG.Width * i) / streamUpdate.Length)
                            If sourceType = "USB" Then
                                ' USB adds a 10 ms pause per 4000 bytes. A 400000-byte file gets
                                ' 100 pauses, about 1 s in all; network updates get no pause.
                                Thread.Sleep(10)
                            End If
                            Me.LabelProgBar.Refresh()
                        End If
                        ' The first differing byte ends the compare at once and marks the update
                        ' unverified.
                        If streamCurrent.ReadByte() <> streamUpdate.ReadByte() Then
                            updateVerified = False
                            Exit For
                        End If
                    Next
                Else
                    updateVerified = False
                End If

                'Hide Progress Bar
                LabelProgBar.Width = 0
                LabelProgBG.Visible = False
                LabelProgBar.Visible = False

                'Close Streams
                streamUpdate.Close()
                ' On the normal path both streams are released here, before the cleanup after the
                ' Try may delete the staged file.
                streamCurrent.Close()

                ' "OK" is appended even when verification failed; that failure is reported later
                ' by the outcome branches.
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("OK") + vbCr + vbCr
                Me.LabelUpdate.Refresh()
            End If

            ' ImportLanguages does the copying before this text appears. ShowProgress afterwards
            ' is a fixed-time animation, not a measure of the copy.
            If ImportLanguages(sourcepath, CopyFromNetwork) Then
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("Importing Languages...")
                Me.LabelUpdate.Refresh()
                ShowProgress()
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("OK") + vbCr
                Me.LabelUpdate.Refresh()
            End If

            ' Same order as the language import: the copy runs inside ImportSpecUncert, then the
            ' label and timed bar follow.
            If ImportSpecUncert(sourcepath, CopyFromNetwork) Then
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("Importing Specifications && Uncertainties...")
                Me.LabelUpdate.Refresh()
                ShowProgress()
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("OK") + vbCr
                Me.LabelUpdate.Refresh()
            End If

            ' Firmware found and verified leads to a restart. Found but not verified leads to a
            ' cancel. No firmware file leads to the "imports only" branch below.
            If FilesToUpdate And updateVerified Then
                Me.LabelUpdate.Text = Me.LabelUpdate.Text + File_io.translate("Update Complete") + vbCr
                Me.LabelUpdate.Refresh()

                If sourceType = "USB" Then
                    'Prompt Remove USB Device
                    While IO.File.Exists(sourcepath + "\8100 Update.exe")
                        ' Blinks LabelUSBMsg once a second for as long as the update file is still
                        ' visible. The loop ends only when the file disappears, for example when
                        ' the USB device is removed.
                        Me.LabelUSBMsg.Visible = Not Me.LabelUSBMsg.Visible
                        Me.LabelUSBMsg.Refresh()
                        Thread.Sleep(1000)
                    End While

                    ' The text is captured once so that each countdown step replaces the previous
                    ' one instead of adding to it.
                    updateMessage = Me.LabelUpdate.Text

                    'Update and restart

                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...3" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Me.LabelUpdate.Refresh()
                    ' Lets pending window messages run before the blocking sleeps of the
                    ' countdown.
                    System.Windows.Forms.Application.DoEvents()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...2" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...1" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting...Wait") + vbCr + File_io.translate("Note : Screen will go blank during restart")

                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(500)

                    ' DialogResult.Yes tells the caller that a verified firmware update is in
                    ' place.
                    Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                    Me.Close()
                Else
                    'Update and restart
                    updateMessage = Me.LabelUpdate.Text
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...3" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...2" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting") + "...1" + vbCr + File_io.translate("Note : Screen will go blank during restart")
                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(1000)
                    Me.LabelUpdate.Text = updateMessage + File_io.translate("System Restarting...Wait") + vbCr + File_io.translate("Note : Screen will go blank during restart")

                    Me.LabelUpdate.Refresh()
                    Thread.Sleep(500)
                End If
                Me.PanelUpdate.Visible = False
                Me.Refresh()

                ' Marking the run complete keeps the staged Calibrator.exe, since the cleanup
                ' after the Try is skipped.
                updateComplete = True
                Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                Me.Close()
            ElseIf FilesToUpdate And Not updateVerified Then
                Me.PanelUpdate.Visible = False
                ' updateComplete stays False, so the staged file is deleted below and a second
                ' "Update Cancelled" message follows this one.
                FormMessage.ShowAutoCloseMessage(sourceType + File_io.translate(" Verify Failed - Update Cancelled"), 2.0, True, 600, 80)
                updateComplete = False
            Else
                Me.PanelUpdate.Visible = False

                Me.Refresh()
                ' A non-empty label means an import ran and its own messages were already shown.
                ' Only a run that found nothing at all gets the notice.
                If Me.LabelUpdate.Text <> "" Then
                Else
                    FormMessage.ShowAutoCloseMessage(File_io.translate("No updates performed (no files detected)"), 2.0, True, 600, 80)
                End If
                ' Nothing was staged, so there is nothing to delete and the run counts as
                ' complete.
                updateComplete = True
            End If
        Catch ex As Exception
            ' The importers catch their own errors. Exceptions reaching here come from the
            ' firmware copy, the file opens, the compare or the UI calls.
            LabelProgBar.Width = 0
            Me.PanelUpdate.Visible = False

            FormMessage.ShowAutoCloseMessage(File_io.translate("Error transferring file from") & " " + sourceType + vbCr + "Update Cancelled.", 2.0, True, 600, 80)

            ' Either stream may still be Nothing if the failure happened before it was opened.
            If streamUpdate IsNot Nothing Then streamUpdate.Close()
            If streamCurrent IsNot Nothing Then streamCurrent.Close()

        End Try
        ' Runs after every failure path: it removes a partial or unverified Calibrator.exe so it
        ' is not left in the staging folder.
        If Not updateComplete Then
            Try
                If File.Exists(updatePath8100 + "\Calibrator.exe") Then
                    File.Delete(updatePath8100 + "\Calibrator.exe")
                End If
                Me.PanelUpdate.Visible = False
                ' Both branches show the same text, prefixed with the source type.
                If sourceType = "USB" Then
                    FormMessage.ShowAutoCloseMessage(sourceType + " " + File_io.translate("Update Cancelled"), 3, True, 600, 80)
                Else
                    'Network Cancelled
                    FormMessage.ShowAutoCloseMessage(sourceType + " " + File_io.translate("Update Cancelled"), 3, True, 600, 80)
                End If
            Catch
                'Ignore
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies every *.4000proc file from sourceDIR into Settings.ProcPath, overwriting same-named
    ''' files. With DeleteFiles, the existing *.4000proc files there are removed first. An exception
    ''' stops the remaining copies.
    ''' </summary>
    Private Sub ImportProcedures(ByVal sourceDIR As String, Optional ByVal DeleteFiles As Boolean = False)
        Dim files() As String
        Dim fileName As String
        Dim fileinfo As FileInfo
        Try
            If Not IO.Directory.Exists("\NANDFlash\Procedures") Then
                IO.Directory.CreateDirectory("\NANDFlash\Procedures")
            End If
            If DeleteFiles Then
                files = IO.Directory.GetFiles(Settings.ProcPath, "*.4000proc")
                For Each fileName In files
                    If File.Exists(fileName) Then File.Delete(fileName)
                Next
            End If
            ' If sourceDIR does not exist, GetFiles throws, so nothing is copied and the Catch
            ' runs.
            files = IO.Directory.GetFiles(sourceDIR, "*.4000proc")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then File.Copy(fileName, Settings.ProcPath + "\" + fileinfo.Name, True)
            Next

        Catch ex As Exception
            ' Errors are silent unless debug_mode is set, and RunUpdate clears debug_mode at its
            ' start.
            If Settings.debug_mode Then FormMessage.ShowAutoCloseMessage("A problem occurred while importing procedures.", 3, True, 600, 80)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True once at least one *.dmmlang file was found in sourceDIR. On an exception a
    ''' message is shown and the value reached so far is returned. For example, it is True if the
    ''' first file copied and the second failed.
    ''' </summary>
    Private Function ImportLanguages(ByVal sourceDIR As String, Optional ByVal DeleteFiles As Boolean = False) As Boolean
        Dim newfiles As Boolean = False
        Try
            Dim files() As String
            Dim fileName As String
            Dim fileinfo As FileInfo

            If Not IO.Directory.Exists(Settings.LangPath) Then
                IO.Directory.CreateDirectory(Settings.LangPath)
            End If
            If DeleteFiles Then
                ' With DeleteFiles, all current language files go before any copy, so languages
                ' missing from the source end up removed.
                files = IO.Directory.GetFiles(Settings.LangPath, "*.dmmlang")
                For Each fileName In files
                    If File.Exists(fileName) Then File.Delete(fileName)
                Next
            End If
            files = IO.Directory.GetFiles(sourceDIR, "*.dmmlang")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then
                    File.Copy(fileName, Settings.LangPath + "\" + fileinfo.Name, True)
                End If
                ' Set for every file GetFiles lists, even one that vanished before the Exists
                ' check and was not copied.
                newfiles = True
            Next

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("A problem occurred while importing languages.", 3, True, 600, 80)

        End Try
        Return newfiles
    End Function

    ''' <summary>
    ''' Imports *.spec files, then *.uncert files, into Settings.SpecUncertPath and returns True if
    ''' either pattern matched anything. With DeleteFiles, each pattern's old files are cleared just
    ''' before that pattern is copied.
    ''' </summary>
    Private Function ImportSpecUncert(ByVal sourceDIR As String, Optional ByVal DeleteFiles As Boolean = False) As Boolean
        Dim newfiles As Boolean = False
        Try
            Dim files() As String
            Dim fileName As String
            Dim fileinfo As FileInfo

            If Not IO.Directory.Exists(Settings.SpecUncertPath) Then
                IO.Directory.CreateDirectory(Settings.SpecUncertPath)
            End If

            If DeleteFiles Then
                files = IO.Directory.GetFiles(Settings.SpecUncertPath, "*.spec")
                For Each fileName In files
                    If File.Exists(fileName) Then File.Delete(fileName)
                Next
            End If
            files = IO.Directory.GetFiles(sourceDIR, "*.spec")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then File.Copy(fileName, Settings.SpecUncertPath + "\" + fileinfo.Name, True)
                newfiles = True
            Next
            If DeleteFiles Then
                ' The deletion only matches *.uncert, so the *.spec files copied just above are
                ' kept.
                files = IO.Directory.GetFiles(Settings.SpecUncertPath, "*.uncert") 'Delete existing *.uncert files
                For Each fileName In files
                    If File.Exists(fileName) Then File.Delete(fileName)
                Next
            End If
            files = IO.Directory.GetFiles(sourceDIR, "*.uncert")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then File.Copy(fileName, Settings.SpecUncertPath + "\" + fileinfo.Name, True)
                newfiles = True
            Next

        Catch ex As Exception
            ' A failure during the spec stage skips the whole uncert stage, since both stages
            ' share this one Try.
            FormMessage.ShowAutoCloseMessage("A problem occurred while importing specifications & uncertainties.", 3, True, 600, 80)

        End Try
        Return newfiles
    End Function

    ''' <summary>
    ''' Replaces the whole *.wav set in Settings.SoundPath with the files from sourceDIR. It returns
    ''' True if any were found.
    ''' </summary>
    Private Function ImportSounds(ByVal sourceDIR As String) As Boolean
        Dim newfiles As Boolean = False
        Try
            Dim files() As String
            Dim fileName As String
            Dim fileinfo As FileInfo

            If Not IO.Directory.Exists(Settings.SoundPath) Then
                IO.Directory.CreateDirectory(Settings.SoundPath)
            End If
            ' The deletion is unconditional. If the source holds no .wav files, or does not exist,
            ' the sound folder is left without any.
            files = IO.Directory.GetFiles(Settings.SoundPath, "*.wav")
            For Each fileName In files
                If File.Exists(fileName) Then File.Delete(fileName)
            Next

            files = IO.Directory.GetFiles(sourceDIR, "*.wav")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then File.Copy(fileName, Settings.SoundPath + "\" + fileinfo.Name, True)
                newfiles = True
            Next

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("A problem occurred while importing sounds.", 3, True, 600, 80)
        End Try
        Return newfiles
    End Function

    ''' <summary>
    ''' Copies only connections_*.jpg files into Settings.DiagramPath and returns True if any were
    ''' found. Any failure is swallowed without a message and returns the flag as reached.
    ''' </summary>
    Private Function ImportDiagrams(ByVal sourceDIR As String, Optional ByVal DeleteFiles As Boolean = False) As Boolean
        Dim newfiles As Boolean = False
        Try
            Dim files() As String
            Dim fileName As String
            Dim fileinfo As FileInfo

            If Not IO.Directory.Exists(Settings.DiagramPath) Then
                IO.Directory.CreateDirectory(Settings.DiagramPath)
            End If
            If DeleteFiles Then
                files = IO.Directory.GetFiles(Settings.DiagramPath, "connections_*.jpg")
                For Each fileName In files
                    If File.Exists(fileName) Then File.Delete(fileName)
                Next
            End If
            files = IO.Directory.GetFiles(sourceDIR, "connections_*.jpg")
            For Each fileName In files
                fileinfo = New FileInfo(fileName)
                If File.Exists(fileName) Then File.Copy(fileName, Settings.DiagramPath + "\" + fileinfo.Name, True)
                newfiles = True
            Next

        Catch ex As Exception

        End Try
        Return newfiles
    End Function

    ''' <summary>
    ''' Copies the product key text file to setting_oskey.dat in Settings.SettingsFlashPath. It then
    ''' shows the key as read back through File_io.read_file.
    ''' </summary>
    Private Sub ImportOSKey()
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            ' The network update path is checked first; the USB path is used only when the network
            ' path lacks the file.
            If File.Exists(Settings.networkUpdatePath + "\WEC7 PRODUCT KEY.txt") Then
                File.Copy(Settings.networkUpdatePath + "\WEC7 PRODUCT KEY.txt", Settings.SettingsFlashPath + "\setting_oskey.dat", True)
                FormMessage.ShowAutoCloseMessage("OS Product Key datafile copied OK" + vbCr + vbCr + "Key = " + File_io.read_file("setting_oskey"), 3, True, 600, 80)
            ElseIf File.Exists(Settings.usbUpdatePath + "\WEC7 PRODUCT KEY.txt") Then
                File.Copy(Settings.usbUpdatePath + "\WEC7 PRODUCT KEY.txt", Settings.SettingsFlashPath + "\setting_oskey.dat", True)
                FormMessage.ShowAutoCloseMessage("OS Product Key datafile copied OK" + vbCr + vbCr + "Key = " + File_io.read_file("setting_oskey"), 3, True, 600, 80)
            Else
                ' Only the network path appears in the not-found message, although the USB path
                ' was checked too.
                FormMessage.ShowAutoCloseMessage("OS Product Key datafile : " + vbCr + vbCr + Settings.networkUpdatePath + "\WEC7 PRODUCT KEY.txt" + vbCr + vbCr + "Not Found.", 3, True, 600, 80)
            End If

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("A problem occurred while importing OS Product Key Datafile.", 3, True, 600, 80)
        End Try

    End Sub

    ''' <summary>
    ''' A timed bar animation with no link to any work. It lasts about 2.5 s and leaves both bar
    ''' labels hidden and zero width.
    ''' </summary>
    Private Sub ShowProgress()
        LabelProgBar.Width = 0
        LabelProgBG.Visible = True
        LabelProgBG.Refresh()
        LabelProgBar.Visible = True
        LabelProgBar.Refresh()
        ' 50 steps of 50 ms each. The width is the rounded 1% unit times the step; a 400 px
        ' background gives 4 * 99 = 396 at the last step.
        For step_num As Integer = 1 To 100 Step 2
            LabelProgBar.Width = CInt(LabelProgBG.Width / 100) * step_num
            LabelProgBar.Refresh()
            Thread.Sleep(50)
        Next
        LabelProgBar.Width = LabelProgBG.Width
        LabelProgBar.Width = 0
        LabelProgBG.Visible = False
        LabelProgBG.Refresh()
        LabelProgBar.Visible = False
        LabelProgBar.Refresh()
    End Sub

    ''' <summary>
    ''' Writes a four-line test file into Settings.DataFlashPath, with fixed pauses around the
    ''' write; a failure shows a short message.
    ''' </summary>
    Private Sub CreateUSBTestFile()
        'Create USB Test Confirmation File
        Try
            Dim file As String = "\testfile.4000cal"
            ' The StreamWriter constructor creates the file, or overwrites one already there.
            Dim sw As StreamWriter = New StreamWriter(Settings.DataFlashPath + "\" + file)
            ' Together with the two later sleeps, the call blocks the UI thread for 1.5 s.
            Thread.Sleep(500)
            sw.Write("TEST LINE 1" + vbCrLf + "TEST LINE 2" + vbCrLf + "TEST LINE 3" + vbCrLf + "TEST LINE 4")
            Thread.Sleep(500)
            Thread.Sleep(500)
            sw.Close()
        Catch ex As System.Exception
            FormMessage.ShowAutoCloseMessage("Error creating test file", 3, True, 600, 80)

        End Try
    End Sub

#End Region

    'Update marker position to match mouse pointer position
    Private Sub panelFunctions_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelFunctions.MouseMove
        ' Only pointer positions right of x = 100 move the selection; the marker column to the
        ' left is ignored.
        If e.X > 100 Then
            ' Rows are tested top down, and the first label whose Bottom is at or below the
            ' pointer wins. A Y between Label2.Bottom and Label3.Bottom selects item 3.
            If e.Y <= Label1.Bottom Then
                ' A row past Max_Menu_Index leaves the current selection unchanged, and a pointer
                ' below Label7 selects nothing.
                If Max_Menu_Index >= 1 Then
                    SetMenuSelection(1)
                End If
            ElseIf e.Y <= Label2.Bottom Then
                If Max_Menu_Index >= 2 Then
                    SetMenuSelection(2)
                End If
            ElseIf e.Y <= Label3.Bottom Then
                If Max_Menu_Index >= 3 Then
                    SetMenuSelection(3)
                End If
            ElseIf e.Y <= Label4.Bottom Then
                If Max_Menu_Index >= 4 Then
                    SetMenuSelection(4)
                End If
            ElseIf e.Y <= Label5.Bottom Then
                If Max_Menu_Index >= 5 Then
                    SetMenuSelection(5)
                End If
            ElseIf e.Y <= Label6.Bottom Then
                If Max_Menu_Index >= 6 Then
                    SetMenuSelection(6)
                End If
            ElseIf e.Y <= Label7.Bottom Then
                If Max_Menu_Index >= 7 Then
                    SetMenuSelection(7)
                End If
            End If
        End If
    End Sub

    'Mark the selected menu item
    Private Sub SetMenuSelection(ByVal SelectedIndex As Integer)
        'Update Marker position
        Dim CTRLindex As Integer = 0 'current control index
        ' Only Label1 to Label7 are styled; other controls in the panel are never touched.
        Const MaxMenuItems As Integer = 7 'Maximum number of menu items

        For CTRLindex = 1 To MaxMenuItems
            ' Each name is matched by scanning all the panel's controls, so the work is 7 times
            ' the control count. Hidden labels keep their old colours.
            For Each ctrl As Control In Me.panelFunctions.Controls 'Each menu item Control
                If ctrl.Name = "Label" + CTRLindex.ToString And ctrl.Visible Then 'Find the visible LabelX in the panel
                    If CTRLindex = SelectedIndex Then
                        'Select the function and set appearance
                        ctrl.BackColor = Settings.TransBlueColour
                        ctrl.ForeColor = Color.White
                        LabelMenuMarker.Visible = False
                        Select Case CTRLindex
                            Case 4
                                ' Item 4 puts the marker further right than the other items.
                                LabelMenuMarker.Left = 85
                            Case Else
                                LabelMenuMarker.Left = 45
                        End Select
                        LabelMenuMarker.Top = ctrl.Top + 13 'DON'T CHANGE
                        LabelMenuMarker.Visible = True
                    Else
                        'Set appearance of Labels not selected
                        ctrl.BackColor = Settings.LightBlueColour
                        ctrl.ForeColor = Settings.TransBlueColour
                    End If
                End If
            Next
        Next
        ' Stored for panelFunctions_Click, which acts on this index.
        Selected_Menu_Index = SelectedIndex
        ' Shows the position as index over count, for example "3/5".
        LabelDial.Text = SelectedIndex.ToString + "/" + Max_Menu_Index.ToString

        ' Both images are hidden first and the shunt image is shown again only where one of the
        ' cases below applies. PanelImage is always left hidden.
        Image_Shunt.Visible = False
        PanelImage.Visible = False
        Select Case menuPage
            Case menuPages.FunctionMenu
                Select Case Selected_Menu_Index
                    Case 4
                        Image_Shunt.Visible = True
                End Select
            Case menuPages.Shunt_Page_1, menuPages.Shunt_Page_2
                Image_Shunt.Visible = True
        End Select
    End Sub

    'Execute Selected Function
    Private Sub panelFunctions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelFunctions.Click
        ' A click acts on the item last selected by SetMenuSelection, typically through a mouse
        ' move, not on the click position itself.
        SelectFunction(Selected_Menu_Index)
    End Sub

End Class

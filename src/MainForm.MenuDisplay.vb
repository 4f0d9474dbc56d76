' Keeps the on-screen soft-key menu in step with the calibrator's state, and watches the form's
' managed memory. UpdateMenuDisplay reads calibrator.DMM_Range and picks the menu page for that
' range band through SetMenuPage, unless MenuLock holds another page. It then marks the active
' button by painting it yellow and wrapping its text in "- " and " -". After that it marks cursors
' on the configuration pages and the autorange button, working through the shared menuButtons
' array and the menuPage field. ResetButtonHighlight resets only colours, so branches that test
' for yellow before marking avoid wrapping a label twice. MonitorMemory forces a collection,
' tracks the initial, current and peak sizes in kb, and closes the form once growth passes a fixed
' limit.
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports System.Math


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "METHODS"

    ''' <summary>
    ''' Returns the DMM statistics to an empty state. Min, max and peak go back to zero, the stored
    ''' readings are cleared, TrimExcess releases the list's spare capacity, and the sample count
    ''' restarts at zero so the next reading begins a fresh run.
    ''' </summary>
    Public Sub Elements_Reset_Data(Optional ByVal Reset_Seconds As Boolean = False)

        calibrator.DMM_Data_Min_Reading = 0.0#
        calibrator.DMM_Data_Max_Reading = 0.0#
        calibrator.DMM_Data_Peak_Reading = 0.0#
        calibrator.DMM_Reading_List.Clear()
        calibrator.DMM_Reading_List.TrimExcess()
        calibrator.DMM_Sample_Count = 0

    End Sub


    ''' <summary>
    ''' Maps the current range number to a menu page and a button. Bands are tested in an ElseIf
    ''' chain and do not overlap, so their order does not change the result. A range outside every
    ''' band, such as 17 or 30, changes no range page, and only the configuration cursors below run.
    ''' Inside a band the button index is the range's offset from the band start plus a base, so
    ''' range 20 on ACV gives (20 - 18) + 1 = 3.
    ''' </summary>
    Public Sub UpdateMenuDisplay()
        Dim screen_id_loc As Integer
        Dim dmmRange As Integer
        Dim row_loc As Integer
        Dim yellow_cursor_start As String
        Dim yellow_cursor_end As String
        Dim y As Integer

        Try

            ' Markers wrapped around the label of the active button. The terminals and ratio
            ' buttons remove them by writing their plain label back.
            yellow_cursor_start = "- "
            yellow_cursor_end = " -"

            dmmRange = calibrator.DMM_Range

            If dmmRange >= 1 AndAlso dmmRange <= 5 Then

                ' In shunt mode the voltage ranges show the shunt page instead, and no range
                ' button is marked.
                If Settings.Shunt_Mode = False Then

                    ' With the menu unlocked, or already on DCV, the page is set to DCV. When the
                    ' menu is locked on another page, that page stays and the next check fails, so
                    ' no button is marked.
                    If MenuLock = False Or menuPage = menuPages.DCV Then SetMenuPage(menuPages.DCV)

                    If menuPage = menuPages.DCV Then

                        ' Range 1 maps to button 1 and range 5 to button 5, which leaves button 0
                        ' for the autorange marker at the end.
                        screen_id_loc = (calibrator.DMM_Range - 1) + 1

                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                    End If

                Else

                    ' The shunt page is set only when it is not already shown, and MenuLock is not
                    ' consulted here.
                    If menuPage <> menuPages.shunt_mode Then SetMenuPage(menuPages.shunt_mode)

                End If


            ElseIf dmmRange >= 18 AndAlso dmmRange <= 22 Then

                If Settings.Shunt_Mode = False Then

                    If MenuLock = False Or menuPage = menuPages.ACV Then SetMenuPage(menuPages.ACV)

                    If menuPage = menuPages.ACV Then

                        ' Range 18 maps to button 1 and range 22 to button 5, matching the DCV
                        ' layout.
                        screen_id_loc = (calibrator.DMM_Range - 18) + 1

                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                    End If

                Else

                    If menuPage <> menuPages.shunt_mode Then SetMenuPage(menuPages.shunt_mode)

                End If


                ' --- Resistance 2W (4W) Page 1
            ElseIf dmmRange >= 45 AndAlso dmmRange <= 48 Then

                If MenuLock = False Or menuPage = menuPages.RES2_P1 Then SetMenuPage(menuPages.RES2_P1)

                If menuPage = menuPages.RES2_P1 Then
                    screen_id_loc = (calibrator.DMM_Range - 45) + 1
                    ' A button is marked only when it is not yet yellow, so repeated updates do
                    ' not wrap the same label in markers again. ResetButtonHighlight first whitens
                    ' any button left yellow from an earlier range; for example, range 45 gives
                    ' button 1 and range 48 gives button 4.
                    If menuButtons(screen_id_loc).ForeColor <> Color.Yellow Then
                        ResetButtonHighlight()
                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end
                    End If
                End If


            ElseIf dmmRange >= 49 AndAlso dmmRange <= 51 Then

                If MenuLock = False Or menuPage = menuPages.RES2_P1 Then SetMenuPage(menuPages.RES2_P1)

                If menuPage = menuPages.RES2_P1 Then
                    ' This band shares buttons 2 to 4 with the previous one. Range 49 gives (49 -
                    ' 49) + 2 = 2, the same button as range 46.
                    screen_id_loc = (calibrator.DMM_Range - 49) + 2
                    If menuButtons(screen_id_loc).ForeColor <> Color.Yellow Then
                        ResetButtonHighlight()
                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end
                    End If
                End If

            ElseIf dmmRange = 52 Then

                If MenuLock = False Or menuPage = menuPages.RES2_P1 Then SetMenuPage(menuPages.RES2_P1)

                If menuPage = menuPages.RES2_P1 Then
                    ' Range 52 takes the last button of page 1.
                    screen_id_loc = 5
                    If menuButtons(screen_id_loc).ForeColor <> Color.Yellow Then
                        ResetButtonHighlight()
                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end
                    End If
                End If

            ElseIf (dmmRange >= 53 AndAlso dmmRange <= 54) OrElse (dmmRange = 70) OrElse (dmmRange = 71) Then

                If MenuLock = False Or menuPage = menuPages.RES2_P2 Then SetMenuPage(menuPages.RES2_P2)

                If menuPage = menuPages.RES2_P2 Then
                    ResetButtonHighlight()
                    ' Ranges 53, 54, 70 and 71 map one by one to buttons 2 to 5 of page 2; button
                    ' 1 is never marked here.
                    Select Case calibrator.DMM_Range
                        Case 53
                            menuButtons(2).ForeColor = Color.Yellow
                            menuButtons(2).Text = yellow_cursor_start + menuButtons(2).Text + yellow_cursor_end

                        Case 54
                            menuButtons(3).ForeColor = Color.Yellow
                            menuButtons(3).Text = yellow_cursor_start + menuButtons(3).Text + yellow_cursor_end

                            'Resistance 2W Ex & SP Excluded from Page1
                        Case 70
                            menuButtons(4).ForeColor = Color.Yellow
                            menuButtons(4).Text = yellow_cursor_start + menuButtons(4).Text + yellow_cursor_end

                        Case 71
                            menuButtons(5).ForeColor = Color.Yellow
                            menuButtons(5).Text = yellow_cursor_start + menuButtons(5).Text + yellow_cursor_end

                    End Select
                End If

                ' --- Resistance 4W Ex
            ElseIf dmmRange >= 33 AndAlso dmmRange <= 37 Then

                If MenuLock = False Or menuPage = menuPages.RES4_P1 Then SetMenuPage(menuPages.RES4_P1)

                If menuPage = menuPages.RES4_P1 Then

                    ResetButtonHighlight()

                    ' Ranges 33 to 37 map to buttons 1 to 5, so range 35 gives (35 - 33) + 1 = 3.
                    screen_id_loc = (calibrator.DMM_Range - 33) + 1
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If


            ElseIf dmmRange >= 38 AndAlso dmmRange <= 40 Then

                If MenuLock = False Or menuPage = menuPages.RES4_P1 Then SetMenuPage(menuPages.RES4_P1)

                If menuPage = menuPages.RES4_P1 Then

                    ResetButtonHighlight()

                    ' Ranges 38 to 40 land on buttons 3 to 5, which are shared with ranges 35 to
                    ' 37. For example, range 40 gives (40 - 38) + 3 = 5.
                    screen_id_loc = (calibrator.DMM_Range - 38) + 3
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If

            ElseIf dmmRange = 41 Then

                If MenuLock = False Or menuPage = menuPages.RES4_P2 Then SetMenuPage(menuPages.RES4_P2)

                If menuPage = menuPages.RES4_P2 Then

                    ResetButtonHighlight()

                    ' Range 41 always takes button 2 of page 2.
                    menuButtons(2).ForeColor = Color.Yellow
                    menuButtons(2).Text = yellow_cursor_start + menuButtons(2).Text + yellow_cursor_end

                End If


            ElseIf dmmRange >= 56 AndAlso dmmRange <= 59 Then


                ' While the menu is locked on RESE_P2, this path stays on page 2 even when the
                ' voltage is below 200. For example, 150 V there falls to Case Else and marks
                ' button 5, which page 2 leaves blank. Unlocked, page 1 shows such a voltage.
                If calibrator.DMM_Electrometer_V < 200 And (menuPage <> menuPages.RESE_P2 Or MenuLock = False) Then

                    ' --- Resistance E Page 1
                    If MenuLock = False Or menuPage = menuPages.RESE_P1 Then SetMenuPage(menuPages.RESE_P1)

                    If menuPage = menuPages.RESE_P1 Then

                        ' Only 0, 10, 50, 100 and 150 V are matched. Any other voltage leaves
                        ' screen_id_loc at its starting 0, so button 0 is marked. Button 1 is
                        ' skipped, because 10 V goes to button 2.
                        Select Case calibrator.DMM_Electrometer_V
                            Case 0
                                screen_id_loc = 0
                            Case 10
                                screen_id_loc = 2
                            Case 50
                                screen_id_loc = 3
                            Case 100
                                screen_id_loc = 4
                            Case 150
                                screen_id_loc = 5
                        End Select

                        ResetButtonHighlight()

                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                    End If


                Else

                    ' Resistance E Page 2
                    If MenuLock = False Or menuPage = menuPages.RESE_P2 Then SetMenuPage(menuPages.RESE_P2)

                    If menuPage = menuPages.RESE_P2 Then

                        ' On page 2, any voltage other than 0, 200, 250 or 300 falls to Case Else
                        ' and marks button 5.
                        Select Case calibrator.DMM_Electrometer_V

                            Case 0
                                screen_id_loc = 0
                            Case 200
                                screen_id_loc = 2
                            Case 250
                                screen_id_loc = 3
                            Case 300
                                screen_id_loc = 4
                            Case Else
                                screen_id_loc = 5
                        End Select

                        ResetButtonHighlight()

                        menuButtons(screen_id_loc).ForeColor = Color.Yellow
                        menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                    End If

                End If

            ElseIf dmmRange >= 10 AndAlso dmmRange <= 13 Then

                If MenuLock = False Or menuPage = menuPages.DCI_P1 Then SetMenuPage(menuPages.DCI_P1)

                If menuPage = menuPages.DCI_P1 Then

                    ResetButtonHighlight()
                    ' DCI page 1 starts at button 2, so range 10 gives button 2 and range 13 gives
                    ' (13 - 10) + 2 = 5.
                    screen_id_loc = (calibrator.DMM_Range - 10) + 2
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If
                ' --- DCI Page 2
            ElseIf dmmRange >= 14 AndAlso dmmRange <= 16 Then

                If MenuLock = False Or menuPage = menuPages.DCI_P2 Then SetMenuPage(menuPages.DCI_P2)

                If menuPage = menuPages.DCI_P2 Then

                    ResetButtonHighlight()
                    ' Range 14 gives button 2 and range 16 gives (16 - 14) + 2 = 4.
                    screen_id_loc = (calibrator.DMM_Range - 14) + 2
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If
                ' --- DCI Page 3
            ElseIf dmmRange >= 6 AndAlso dmmRange <= 9 Then

                If MenuLock = False Or menuPage = menuPages.DCI_P3 Then SetMenuPage(menuPages.DCI_P3)

                If menuPage = menuPages.DCI_P3 Then

                    ResetButtonHighlight()
                    ' Range 6 gives button 1 and range 9 gives (9 - 6) + 1 = 4.
                    screen_id_loc = (calibrator.DMM_Range - 6) + 1
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If
                ' --- ACI Page 1
            ElseIf dmmRange >= 23 AndAlso dmmRange <= 27 Then

                If MenuLock = False Or menuPage = menuPages.ACI_P1 Then SetMenuPage(menuPages.ACI_P1)

                If menuPage = menuPages.ACI_P1 Then

                    ResetButtonHighlight()
                    ' Range 23 gives button 1 and range 27 gives (27 - 23) + 1 = 5.
                    screen_id_loc = (calibrator.DMM_Range - 23) + 1
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If
                ' --- ACI Page 2
            ElseIf dmmRange >= 28 AndAlso dmmRange <= 29 Then

                If MenuLock = False Or menuPage = menuPages.ACI_P2 Then SetMenuPage(menuPages.ACI_P2)

                If menuPage = menuPages.ACI_P2 Then

                    ResetButtonHighlight()
                    ' Range 28 gives button 2 and range 29 gives button 3.
                    screen_id_loc = (calibrator.DMM_Range - 28) + 2
                    menuButtons(screen_id_loc).ForeColor = Color.Yellow
                    menuButtons(screen_id_loc).Text = yellow_cursor_start + menuButtons(screen_id_loc).Text + yellow_cursor_end

                End If
                ' --- FREQUENCY 
            ElseIf dmmRange = 999 Then

                ' The frequency, PRT and pressure pages are set on every update regardless of
                ' MenuLock, and no button is marked for them.
                SetMenuPage(menuPages.FREQ)

                ' --- PRT
            ElseIf dmmRange >= 60 AndAlso dmmRange <= 62 Then

                SetMenuPage(menuPages.PRT)

            ElseIf dmmRange = 63 Then

                SetMenuPage(menuPages.Pressure)

                ' TC
            ElseIf dmmRange = 64 Then

                ' Unlike the other bands, TC_P1 is set only when the menu is unlocked and the page
                ' is not already shown. While locked, the current page stays, which lets the
                ' thermocouple type pages below remain open and receive their cursors.
                If MenuLock = False And menuPage <> menuPages.TC_P1 Then SetMenuPage(menuPages.TC_P1)

                If menuPage = menuPages.config_tc_types_P1 Then

                    ' 9 is a no-match flag. Types B, E, J, K and N map to buttons 0 to 4, so type
                    ' K marks button 3. Any other type clears every highlight instead.
                    row_loc = 9
                    Select Case calibrator.thermocouple_type
                        Case "B"
                            row_loc = 0
                        Case "E"
                            row_loc = 1
                        Case "J"
                            row_loc = 2
                        Case "K"
                            row_loc = 3
                        Case "N"
                            row_loc = 4
                    End Select

                    If row_loc <> 9 Then
                        If menuButtons(row_loc).ForeColor <> Color.Yellow Then
                            ResetButtonHighlight()
                            menuButtons(row_loc).ForeColor = Color.Yellow
                            menuButtons(row_loc).Text = yellow_cursor_start + menuButtons(row_loc).Text + yellow_cursor_end
                        End If
                    Else
                        ResetButtonHighlight()
                    End If

                End If

                If menuPage = menuPages.config_tc_types_P2 Then

                    ' Page 2 holds R, S and T on buttons 1 to 3, so type S marks button 2. Page 1
                    ' types leave row_loc at 9 and clear the highlights.
                    row_loc = 9
                    Select Case calibrator.thermocouple_type
                        Case "R"
                            row_loc = 1
                        Case "S"
                            row_loc = 2
                        Case "T"
                            row_loc = 3
                    End Select

                    If row_loc <> 9 Then
                        If menuButtons(row_loc).ForeColor <> Color.Yellow Then
                            ResetButtonHighlight()
                            menuButtons(row_loc).ForeColor = Color.Yellow
                            menuButtons(row_loc).Text = yellow_cursor_start + menuButtons(row_loc).Text + yellow_cursor_end
                        End If
                    Else
                        ResetButtonHighlight()
                    End If

                End If


            End If

            ' CONFIG OHMS-COMP CURSORS

            If menuPage = menuPages.config_ohmscomp Then

                ' Compensation on marks button 0 and compensation off marks button 1; any other
                ' mode marks nothing.
                Select Case calibrator.Ohms_Comp_Mode

                    Case Calibrator.OhmsCompMode.Compensation_ON
                        menuButtons(0).ForeColor = Color.Yellow
                        menuButtons(0).Text = yellow_cursor_start + menuButtons(0).Text + yellow_cursor_end

                    Case Calibrator.OhmsCompMode.Compensation_OFF
                        menuButtons(1).ForeColor = Color.Yellow
                        menuButtons(1).Text = yellow_cursor_start + menuButtons(1).Text + yellow_cursor_end

                End Select

            End If

            ' CONFIG DIGITS CURSORS 

            If menuPage = menuPages.config_digits Then

                ' Digits 4 to 8 map to buttons 0 to 4, so 6 digits marks button 2. Any other count
                ' leaves y at 0 and marks button 0.
                Select Case calibrator.DMM_Digits
                    Case 4
                        y = 0
                    Case 5
                        y = 1
                    Case 6
                        y = 2
                    Case 7
                        y = 3
                    Case 8
                        y = 4
                End Select

                menuButtons(y).ForeColor = Color.Yellow
                menuButtons(y).Text = yellow_cursor_start + menuButtons(y).Text + yellow_cursor_end

            End If

            ' CONFIG TERMINALS CURSORS

            If menuPage = menuPages.config_terminals Then

                ' Terminal setting 0 marks FRONT, and any other value marks REAR. The unselected
                ' button gets its plain label written back, which strips markers left from an
                ' earlier selection.
                If calibrator.DMM_Terminals = 0 Then

                    menuButtons(0).ForeColor = Color.Yellow
                    menuButtons(0).Text = yellow_cursor_start + menuButtons(0).Text + yellow_cursor_end

                    menuButtons(1).ForeColor = Color.White
                    menuButtons(1).Text = "REAR"

                Else

                    menuButtons(1).ForeColor = Color.Yellow
                    menuButtons(1).Text = yellow_cursor_start + menuButtons(1).Text + yellow_cursor_end

                    menuButtons(0).ForeColor = Color.White
                    menuButtons(0).Text = "FRONT"

                End If

                ' The ratio button is rebuilt from its plain label each time, so its markers never
                ' pile up. It is marked for every ratio mode other than Ratio_OFF.
                If calibrator.Ratio_Mode <> Calibrator.RatioMode.Ratio_OFF Then
                    menuButtons(2).Text = yellow_cursor_start + "RATIO" + yellow_cursor_end
                    menuButtons(2).ForeColor = Color.Yellow
                Else
                    menuButtons(2).Text = "RATIO"
                    menuButtons(2).ForeColor = Color.White
                End If

            End If

            ' This compares the menuPages value in order, so only the range pages, DCV to ACI_P2,
            ' get the autorange marker. Reordering or inserting members in menuPages changes which
            ' pages get it. The RESE pages are excluded because they use button 0 for the 0 V
            ' setting.
            If menuPage <= menuPages.ACI_P2 And menuPage <> menuPages.RESE_P1 And menuPage <> menuPages.RESE_P2 Then
                ' Autorange adds a mark on button 0, on top of any range button already marked
                ' above.
                If calibrator.DMM_Autorange = 1 Then
                    menuButtons(0).ForeColor = Color.Yellow
                    menuButtons(0).Text = yellow_cursor_start + menuButtons(0).Text + yellow_cursor_end
                End If
            End If

        Catch ex As Exception

        End Try

        ' This runs even when the Try block above caught an exception, because the Catch discards
        ' it and falls through; it is skipped only when Settings.prt_active is set.
        If Settings.prt_active = False Then
            Elements_Init_Panels()
        End If


    End Sub

    ''' <summary>
    ''' Turns every menu button white and has Refresh redraw each one at once. Only the colour is
    ''' reset, so labels keep any "- " markers they carry.
    ''' </summary>
    Public Sub ResetButtonHighlight()
        Dim i As Integer

        For i = 0 To menuButtons.Length - 1
            menuButtons(i).ForeColor = Color.White
            menuButtons(i).Refresh()
        Next

    End Sub

    ''' <summary>
    ''' Shows the memory panel only in debug mode, measures managed memory after forcing a
    ''' collection, and records the first, current and peak figures. It writes all four figures to
    ''' the label and closes the form when growth passes the limit.
    ''' </summary>
    Public Sub MonitorMemory()

        If PanelMem.Visible <> Settings.debug_mode Then PanelMem.Visible = Settings.debug_mode
        ' Waiting for finalizers before collecting lets objects whose finalizers have just run be
        ' reclaimed in the same pass. GetTotalMemory(True) then collects again before measuring,
        ' so the figure reflects live data.
        GC.WaitForPendingFinalizers()
        GC.Collect()

        ' Bytes are divided by 1000, so 1,600,000 bytes shows as 1600 kb.
        CurrentMemorySize = GC.GetTotalMemory(True) / 1000.0#

        ' A zero initial size means no figure has been taken yet, so the first call records the
        ' baseline that INC and the close limit are measured from.
        If InitialMemorySize = 0.0# Then InitialMemorySize = CurrentMemorySize
        If CurrentMemorySize > PeakMemorySize Then PeakMemorySize = CurrentMemorySize

        ' Chr(13) puts each of the four figures on its own line of the label. INC is shown without
        ' decimals.
        LabelMemInfo1.Text = " INI=" & Format(InitialMemorySize, "####0.000") & "kb" & Chr(13)
        LabelMemInfo1.Text &= " SYS=" & Format(CurrentMemorySize, "####0.000") & "kb" & Chr(13)
        LabelMemInfo1.Text &= " PK=" & Format(PeakMemorySize, "####0.000") & "kb" & Chr(13)
        LabelMemInfo1.Text &= " INC=" & Format(CurrentMemorySize - InitialMemorySize, "####0") & "kb"

        ' The form is closed whenever usage has grown by more than 1500 kb since the first figure
        ' (the INC above), whether or not the debug panel is visible.
        If CurrentMemorySize - InitialMemorySize > 1500.0# Then
            FormMessage.ShowAutoCloseMessage("Starting Screen Saver...", 2.0#, True, 600, 80)
            Me.Close()
        End If

        ' Pumps pending window messages so the updated label is painted before control returns to
        ' the caller.
        Application.DoEvents()

    End Sub

#End Region

End Class

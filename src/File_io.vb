' Stores the instrument's settings and logs as plain text files. One-value settings live in small
' ".dat" files. Shunt corrections, maths settings, probe settings and activation data are tables
' with fields joined by "¦". Calibration history and serial commands are appended, timestamped
' logs. Each save creates the settings folder if needed, pauses 250 ms, writes with a StreamWriter
' and reports a failure in an auto-closing message instead of throwing. Loaders fill the shared
' arrays on Settings and Temperature in place, fall back to built-in defaults when a file is
' absent, and each save writes whatever those arrays hold.
Imports System.IO

Public Class File_io


    ''' <summary>
    ''' Appends one comma-separated line per calibration change to the history file, creating its
    ''' folder first. For example, range 3, factor 2, old 100, new 105 and temperature 31.5 give
    ''' "yyyyMMdd-HHmmss,R3,2,100,105,31.5". A failure shows a 3-second message and nothing is
    ''' thrown to the caller.
    ''' </summary>
    Public Shared Sub addCalHistory(ByVal Range As Integer, ByVal Factor As Integer, ByVal OldValue As Integer, ByVal newValue As Integer, ByVal internalTemp As Double)
        Dim saveLine As String
        Dim saveFileName As String = Settings.calHistoryPath & "\" & Settings.calHistoryFilename & Settings.calHistoryExtension
        saveLine = Format(Now(), "yyyyMMdd-HHmmss") & ",R" & Range & "," & Factor & "," & OldValue & "," & newValue & "," & internalTemp
        'if we have everything add it to the file
        Try
            If Not IO.Directory.Exists(Settings.calHistoryPath) Then
                IO.Directory.CreateDirectory(Settings.calHistoryPath)
            End If
            ' The same 250 ms pause comes before every file write and settings read in this class.
            Threading.Thread.Sleep(250)
            ' True opens in append mode, so earlier history lines are kept and the file is created
            ' on the first call.
            Dim objWriter As New System.IO.StreamWriter(saveFileName, True)
            objWriter.WriteLine(saveLine)
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An issue was encountered whilst saving calibration history", 3, True, 600, 80)
        End Try
    End Sub


    ''' <summary>
    ''' Logs "timestamp - command" to serialhistory.dat on the data USB path. This is done only when
    ''' that folder already exists; unlike the other writers it never creates the folder, so with no
    ''' drive present the call does nothing and shows no message.
    ''' </summary>
    Public Shared Sub recordSerialCommandToUsb(ByVal command As String)
        Dim saveFilename As String = Settings.DataUSBPath & "\serialhistory.dat"
        Dim saveLine As String = Format(Now(), "yyyyMMdd-HHmmss") & " - " & command

        'do we have something

        If IO.Directory.Exists(Settings.DataUSBPath) Then
            'if we have everything add it to the file
            Try
                Threading.Thread.Sleep(250)
                Dim objWriter As New System.IO.StreamWriter(saveFilename, True)
                objWriter.WriteLine(saveLine)
                objWriter.Flush()
                objWriter.Close()
            Catch ex As Exception
                ' The error message stays up for half a second, shorter than most others here,
                ' because this runs per serial command.
                FormMessage.ShowAutoCloseMessage("An issue was encountered whilst saving serial command info", 0.5, True, 600, 80)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Overwrites FName.dat in the settings folder with FData exactly as given, with no line break
    ''' added. read_file reads back only the first line, so FData should be a single line. For
    ''' example, ("gpib_address", "22") writes gpib_address.dat containing 22.
    ''' </summary>
    Public Shared Sub create_save_file(ByVal FName As String, ByVal FData As String)
        FName = FName & ".dat"
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            Dim objWriter As New System.IO.StreamWriter(Settings.SettingsFlashPath & "\" & FName)
            objWriter.Write(FData)
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An issue was encountered whilst saving settings file " & FName, 3, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first line of FName.dat, or a per-file default when the file is missing, empty
    ''' or blank. Even a read creates the settings folder. If an exception is raised, the result is
    ''' "" and a 3-second message is shown.
    ''' </summary>
    Public Shared Function read_file(ByVal FName As String) As String
        Dim Fdata As String = ""
        FName = FName & ".dat"
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            If File.Exists(Settings.SettingsFlashPath & "\" & FName) Then
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\" & FName)
                ' On an empty file ReadLine gives Nothing. Trim of Nothing is "", so the default
                ' branch below still applies.
                Fdata = objReader.ReadLine
                read_file = Fdata
                objReader.Close()
            End If

            ' Whitespace-only content counts as empty. For example, a meter_model.dat holding "
            ' " returns "8081". Only the four names below have defaults; any other blank or
            ' missing file returns "".
            If Trim(Fdata) = "" Then
                ' FName already carries the ".dat" suffix at this point, so the comparisons
                ' include it.
                If FName = "meter_model.dat" Then
                    read_file = "8081"
                ElseIf FName = "gpib_address.dat" Then
                    read_file = "22"
                ElseIf FName = "setting_display_format.dat" Then
                    read_file = "0"
                ElseIf FName = "setting_backlight.dat" Then
                    read_file = "1"
                Else
                    read_file = ""
                End If
            End If

        Catch ex As Exception
            read_file = ""
            FormMessage.ShowAutoCloseMessage("An issue was encountered whilst loading settings file " & FName, 3, True, 600, 80)
        End Try
    End Function

    ''' <summary>
    ''' Takes a full path, unlike delete_save_file, which builds one under the settings folder.
    ''' </summary>
    Public Shared Function file_exists(ByVal filename As String) As Boolean
        Dim RVal As Boolean = False
        If File.Exists(filename) Then
            RVal = True
        End If
        Return RVal
    End Function

    ''' <summary>
    ''' The name is given without extension. A missing file is ignored, so repeated calls do not
    ''' throw on that account.
    ''' </summary>
    Public Shared Sub delete_save_file(ByVal filename As String)
        Dim loc As String = Settings.SettingsFlashPath & "\" & filename & ".dat"
        If File.Exists(loc) Then
            File.Delete(loc)
        End If
    End Sub

    ''' <summary>
    ''' Takes a full path; a missing file is ignored.
    ''' </summary>
    Public Shared Sub delete_file(ByVal filename As String)
        If File.Exists(filename) Then
            File.Delete(filename)
        End If
    End Sub

    ''' <summary>
    ''' Fills Settings.Shunt_Data from shunt_corrections.dat, one row per line, in the layout
    ''' saveShuntData writes. x starts at -1 and is raised before each read, so the first line lands
    ''' in row 0. The x &lt; 14 test means at most 15 lines are read, into rows 0 to 14.
    ''' </summary>
    Public Shared Sub loadShuntData()
        Dim x As Integer = -1
        Dim data_temp As String
        Dim shunt_temp(1) As String
        Try
            ' Without a file, rows 0 to 13 get a range label in column 0 and a value in column 4,
            ' from 1mA in row 0 up to 100A in row 13. The rest of each row gets the placeholders
            ' set in the loop below.
            If File.Exists(Settings.SettingsFlashPath & "\shunt_corrections.dat") Then
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\shunt_corrections.dat")
                While (Not objReader.EndOfStream) And (x < 14)
                    x = x + 1
                    data_temp = objReader.ReadLine
                    ' A line without "¦" is skipped but still uses up its row index, so that row
                    ' keeps its earlier contents.
                    If InStr(data_temp, "¦") > 0 Then
                        shunt_temp = Split(data_temp, "¦")
                        ' Each line needs at least 11 fields. A shorter line throws, and the catch
                        ' below leaves earlier rows loaded and later rows untouched.
                        For y As Integer = 0 To 10
                            Settings.Shunt_Data(x, y) = shunt_temp(y)
                        Next
                    End If
                End While
                objReader.Close()
            Else
                'load defaults
                Settings.Shunt_Data(13, 0) = "100A"
                Settings.Shunt_Data(13, 4) = "0.007143"
                Settings.Shunt_Data(12, 0) = "50A"
                Settings.Shunt_Data(12, 4) = "0.014286"
                Settings.Shunt_Data(11, 0) = "20A"
                Settings.Shunt_Data(11, 4) = "0.035714"
                Settings.Shunt_Data(10, 0) = "10A"
                Settings.Shunt_Data(10, 4) = "0.071429"
                Settings.Shunt_Data(9, 0) = "5A"
                Settings.Shunt_Data(9, 4) = "0.142857"
                Settings.Shunt_Data(8, 0) = "2A"
                Settings.Shunt_Data(8, 4) = "0.357143"
                Settings.Shunt_Data(7, 0) = "1A"
                Settings.Shunt_Data(7, 4) = "0.714286"
                Settings.Shunt_Data(6, 0) = "500mA"
                Settings.Shunt_Data(6, 4) = "1.428571"
                Settings.Shunt_Data(5, 0) = "200mA"
                Settings.Shunt_Data(5, 4) = "3.571429"
                Settings.Shunt_Data(4, 0) = "100mA"
                Settings.Shunt_Data(4, 4) = "7.142857"
                Settings.Shunt_Data(3, 0) = "50mA"
                Settings.Shunt_Data(3, 4) = "14.285714"
                Settings.Shunt_Data(2, 0) = "20mA"
                Settings.Shunt_Data(2, 4) = "35.714286"
                Settings.Shunt_Data(1, 0) = "10mA"
                Settings.Shunt_Data(1, 4) = "71.428571"
                Settings.Shunt_Data(0, 0) = "1mA"
                Settings.Shunt_Data(0, 4) = "714.285714"
                ' Columns 1 to 3 of every default row get placeholder text, and columns 5 to 10
                ' get "0".
                For y As Integer = 0 To 13
                    Settings.Shunt_Data(y, 1) = "DEFAULT"
                    Settings.Shunt_Data(y, 2) = "01/01/18"
                    Settings.Shunt_Data(y, 3) = "EXAMPLE"
                    Settings.Shunt_Data(y, 5) = "0"
                    Settings.Shunt_Data(y, 6) = "0"
                    Settings.Shunt_Data(y, 7) = "0"
                    Settings.Shunt_Data(y, 8) = "0"
                    Settings.Shunt_Data(y, 9) = "0"
                    Settings.Shunt_Data(y, 10) = "0"
                Next
            End If


        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading shunt data", 1, True, 600, 80)
            ' A second message shows the full exception text for 5 seconds after the short notice.
            FormMessage.ShowAutoCloseMessage("The error was " & ex.ToString, 5, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Overwrites shunt_corrections.dat with one line per row, from 0 to the upper bound of the
    ''' first dimension. Each line joins columns 0 to 10 with "¦" and ends with CRLF, which is the
    ''' split loadShuntData expects.
    ''' </summary>
    Public Shared Sub saveShuntData()
        Dim y As Integer
        Dim FILE_NAME As String
        Dim objWriter As System.IO.StreamWriter

        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            FILE_NAME = Settings.SettingsFlashPath & "\shunt_corrections.dat"
            objWriter = New System.IO.StreamWriter(FILE_NAME)
            For y = 0 To UBound(Settings.Shunt_Data, 1)
                objWriter.Write(Settings.Shunt_Data(y, 0) & "¦" & Settings.Shunt_Data(y, 1) & "¦" & Settings.Shunt_Data(y, 2) & "¦" & Settings.Shunt_Data(y, 3) & "¦" & Settings.Shunt_Data(y, 4) & "¦" & Settings.Shunt_Data(y, 5) & "¦" & Settings.Shunt_Data(y, 6) & "¦" & Settings.Shunt_Data(y, 7) & "¦" & Settings.Shunt_Data(y, 8) & "¦" & Settings.Shunt_Data(y, 9) & "¦" & Settings.Shunt_Data(y, 10) & vbCrLf)
                objWriter.Flush()
            Next
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error ocurred whilst saving shunt data"), 1, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reads exactly seven lines into rows 0 to 6 of Settings.Maths_Settings, with two "¦" fields
    ''' each. If the file has fewer lines, ReadLine gives Nothing, InStr returns 0, and those rows
    ''' are left as they were. Without a file, only the two average counts are set, to "10".
    ''' </summary>
    Public Shared Sub loadMathsSettings()
        Dim data_temp As String
        Dim temp(1) As String
        Try
            If File.Exists(Settings.SettingsFlashPath & "\maths_settings.dat") Then
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\maths_settings.dat")
                Dim counter As Integer = 0
                Do
                    data_temp = objReader.ReadLine
                    If InStr(data_temp, "¦") > 0 Then
                        temp = Split(data_temp, "¦")
                        ' Val returns 0 for "0", "" or non-numeric text, so a stored line "0¦1" in
                        ' the rolling- or block-average row loads as "10" and "1".
                        If counter = maths_types.rolling_average And Val(temp(0)) = 0 Then temp(0) = "10"
                        If counter = maths_types.block_average And Val(temp(0)) = 0 Then temp(0) = "10"
                        Settings.Maths_Settings(counter, 0) = temp(0)
                        ' A blank second field is stored as "0" so later numeric use sees a
                        ' number.
                        If Trim(temp(1)) = "" Then temp(1) = "0"
                        Settings.Maths_Settings(counter, 1) = temp(1)
                    End If
                    counter = counter + 1
                Loop Until counter > 6
                objReader.Close()
            Else
                Settings.Maths_Settings(maths_types.rolling_average, 0) = "10"
                Settings.Maths_Settings(maths_types.block_average, 0) = "10"
            End If


        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading maths settings", 1, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Blank entries are replaced with "0" in Settings.Maths_Settings itself before writing, so
    ''' saving also changes the in-memory values. All rows up to the array's upper bound are
    ''' written, but loadMathsSettings reads back only rows 0 to 6.
    ''' </summary>
    Public Shared Sub saveMathsSettings()
        Dim x As Integer
        Dim FILE_NAME As String
        Dim objWriter As System.IO.StreamWriter

        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            FILE_NAME = Settings.SettingsFlashPath & "\maths_settings.dat"
            objWriter = New System.IO.StreamWriter(FILE_NAME)
            For x = 0 To UBound(Settings.Maths_Settings, 1)
                If Settings.Maths_Settings(x, 0) = "" Then Settings.Maths_Settings(x, 0) = "0"
                If Settings.Maths_Settings(x, 1) = "" Then Settings.Maths_Settings(x, 1) = "0"
                objWriter.Write(Settings.Maths_Settings(x, 0) & "¦" & Settings.Maths_Settings(x, 1) & vbCrLf)
                objWriter.Flush()
            Next
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error ocurred whilst saving maths settings"), 1, True, 600, 80)
        End Try
        Exit Sub
    End Sub


    ''' <summary>
    ''' Overwrites preset_setting.dat with the 19 arguments, one per line and in parameter order.
    ''' That order is the file format, so any reader must take the lines in the same sequence.
    ''' Booleans are written as "True" or "False", and Doubles through ToString in the current
    ''' culture.
    ''' </summary>
    Public Shared Sub savePreset(ByVal range As Integer, ByVal autorange As Boolean, ByVal resolution As Integer, ByVal filter As Integer, ByVal trigger As Integer, ByVal terminals As Integer, ByVal freqmeasuremode As Integer, ByVal maths_multiply As Double, ByVal maths_divide As Double, ByVal maths_subtract As Double, ByVal maths_rollavg As Integer, ByVal maths_blockavg As Integer, ByVal disp_element1 As Integer, ByVal disp_element2 As Integer, ByVal disp_element3 As Integer, ByVal disp_element4 As Integer, ByVal ratiostate As Integer, ByVal tctype As String, ByVal prtprobenum As Integer)

        Dim FILE_NAME As String
        Dim objWriter As System.IO.StreamWriter
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            ' Save programmed startup setting file
            FILE_NAME = Settings.SettingsFlashPath & "\preset_setting.dat"
            objWriter = New StreamWriter(FILE_NAME)
            objWriter.Write(range.ToString & vbCrLf)
            objWriter.Write(autorange.ToString & vbCrLf)
            objWriter.Write(resolution.ToString & vbCrLf)
            objWriter.Write(filter.ToString & vbCrLf)
            objWriter.Write(trigger.ToString & vbCrLf)
            objWriter.Write(terminals.ToString & vbCrLf)
            objWriter.Write(freqmeasuremode.ToString & vbCrLf)
            objWriter.Write(maths_multiply.ToString & vbCrLf)
            objWriter.Write(maths_divide.ToString & vbCrLf)
            objWriter.Write(maths_subtract.ToString & vbCrLf)
            objWriter.Write(maths_rollavg.ToString & vbCrLf)
            objWriter.Write(maths_blockavg.ToString & vbCrLf)
            objWriter.Write(disp_element1.ToString & vbCrLf)
            objWriter.Write(disp_element2.ToString & vbCrLf)
            objWriter.Write(disp_element3.ToString & vbCrLf)
            objWriter.Write(disp_element4.ToString & vbCrLf)
            objWriter.Write(ratiostate.ToString & vbCrLf)
            objWriter.Write(tctype & vbCrLf)
            objWriter.Write(prtprobenum.ToString & vbCrLf)
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error occurred while setting new Preset Configuration"), 1, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Only addresses 1 to 28 are stored; anything else is ignored and the file keeps its previous
    ''' value. The Integer is turned into text for create_save_file. A blank file later reads back
    ''' as "22" through read_file.
    ''' </summary>
    Sub saveGPIBAddress(ByVal address As Integer)
        If address > 0 AndAlso address < 29 Then
            create_save_file("gpib_address", address)
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads seven probes, one line each, as 16 "¦" fields. Fields 0 to 5 go to Probe_Config_Data
    ''' and fields 6 to 15 to Probe_Lin_Data. Both arrays are indexed (field, probe), the other way
    ''' round from Shunt_Data. A line with fewer fields throws into the catch, leaving later probes
    ''' unchanged.
    ''' </summary>
    Public Shared Sub loadProbeSettings()
        Dim data_temp As String
        Dim probe_temp() As String
        Try
            If File.Exists(Settings.SettingsFlashPath & "\probe_settings.dat") Then
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\probe_settings.dat")
                Dim counter As Integer = 0
                Do
                    data_temp = objReader.ReadLine
                    ' A blank or missing line still moves counter on, so the file line number
                    ' always matches the probe index.
                    If InStr(data_temp, "¦") > 0 Then
                        probe_temp = Split(data_temp, "¦")
                        Temperature.Probe_Config_Data(0, counter) = probe_temp(0)
                        Temperature.Probe_Config_Data(1, counter) = probe_temp(1)
                        Temperature.Probe_Config_Data(2, counter) = probe_temp(2)
                        Temperature.Probe_Config_Data(3, counter) = probe_temp(3)
                        Temperature.Probe_Config_Data(4, counter) = probe_temp(4)
                        Temperature.Probe_Config_Data(5, counter) = probe_temp(5)
                        Temperature.Probe_Lin_Data(0, counter) = probe_temp(6)
                        Temperature.Probe_Lin_Data(1, counter) = probe_temp(7)
                        Temperature.Probe_Lin_Data(2, counter) = probe_temp(8)
                        Temperature.Probe_Lin_Data(3, counter) = probe_temp(9)
                        Temperature.Probe_Lin_Data(4, counter) = probe_temp(10)
                        Temperature.Probe_Lin_Data(5, counter) = probe_temp(11)
                        Temperature.Probe_Lin_Data(6, counter) = probe_temp(12)
                        Temperature.Probe_Lin_Data(7, counter) = probe_temp(13)
                        Temperature.Probe_Lin_Data(8, counter) = probe_temp(14)
                        Temperature.Probe_Lin_Data(9, counter) = probe_temp(15)
                    End If
                    counter = counter + 1
                Loop Until counter > 6
                objReader.Close()
            Else
                ' Without a file, probe y gets the name "PROBE y+1" and the number y+1. It also
                ' gets the fixed values "4", "F" and "IEC", and both default coefficient sets are
                ' applied through Temperature.
                Dim y As Integer
                For y = 0 To 6
                    If y = 0 Then
                        Temperature.Probe_Config_Data(1, y) = "PROBE " & y + 1
                    Else
                        Temperature.Probe_Config_Data(1, y) = "PROBE " & y + 1
                    End If
                    Temperature.Probe_Config_Data(0, y) = ""
                    Temperature.Probe_Config_Data(2, y) = y + 1
                    If y = 0 Then
                        Temperature.Probe_Config_Data(4, y) = "F"
                        Temperature.Probe_Config_Data(3, y) = "4"
                    Else
                        Temperature.Probe_Config_Data(4, y) = "F"
                        Temperature.Probe_Config_Data(3, y) = "4"
                    End If
                    Temperature.Probe_Config_Data(5, y) = "IEC"
                    Temperature.set_default_ITS_coefficients(y)
                    Temperature.set_default_IEC_coefficients(y)
                Next

            End If


        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading probe settings", 1, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites probe_settings.dat with seven lines, probes 0 to 6. Each line has the six config
    ''' fields followed by the ten linearisation fields, in the order loadProbeSettings splits them.
    ''' </summary>
    Public Shared Sub saveProbeSettings()
        Dim objWriter As System.IO.StreamWriter

        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            objWriter = New System.IO.StreamWriter(Settings.SettingsFlashPath & "\probe_settings.dat")
            For x As Integer = 0 To 6
                objWriter.Write(Temperature.Probe_Config_Data(0, x) & "¦" & Temperature.Probe_Config_Data(1, x) & "¦" & Temperature.Probe_Config_Data(2, x) & "¦" & Temperature.Probe_Config_Data(3, x) & "¦" & Temperature.Probe_Config_Data(4, x) & "¦" & Temperature.Probe_Config_Data(5, x) & "¦" & Temperature.Probe_Lin_Data(0, x) & "¦" & Temperature.Probe_Lin_Data(1, x) & "¦" & Temperature.Probe_Lin_Data(2, x) & "¦" & Temperature.Probe_Lin_Data(3, x) & "¦" & Temperature.Probe_Lin_Data(4, x) & "¦" & Temperature.Probe_Lin_Data(5, x) & "¦" & Temperature.Probe_Lin_Data(6, x) & "¦" & Temperature.Probe_Lin_Data(7, x) & "¦" & Temperature.Probe_Lin_Data(8, x) & "¦" & Temperature.Probe_Lin_Data(9, x) & vbCrLf)
                objWriter.Flush()
            Next
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error ocurred whilst saving probe settings"), 1, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears the translation table first, so if no language is chosen, the file is missing or
    ''' loading fails, translate returns its input unchanged. The language name comes from
    ''' setting_language.dat through read_file, which has no default for it, so a blank file means
    ''' no translation.
    ''' </summary>
    Public Shared Sub LoadTranslationData()
        Dim counter As Integer = -1
        Dim data_temp As String
        Settings.TranslationData = Nothing

        Settings.selected_language = read_file("setting_language")
        Try
            If (Settings.selected_language <> "") Then
                If File.Exists(Settings.LangPath & "\" & Settings.selected_language & ".dmmlang") Then
                    Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.LangPath & "\" & Settings.selected_language & ".dmmlang")
                    While (Not objReader.EndOfStream)
                        counter = counter + 1
                        ' The array grows by one slot per line read. A line without ";" leaves its
                        ' slot as Nothing, and translate skips such slots.
                        ReDim Preserve Settings.TranslationData(counter)
                        data_temp = objReader.ReadLine
                        If InStr(data_temp, ";") > 0 Then
                            Settings.TranslationData(counter) = data_temp
                        End If
                    End While
                    objReader.Close()
                End If
            End If

        Catch ex As Exception
            ' Shown untranslated because the table has just been cleared.
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading language file ''", 3, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the text after ";" of the loaded translation line whose text before ";" is tword,
    ''' or tword itself when no language is loaded or no line matches.
    ''' </summary>
    Public Shared Function translate(ByVal tword As String) As String
        If Settings.TranslationData IsNot Nothing Then
            For Each line As String In Settings.TranslationData
                ' The first matching line wins, and text after a second ";" is dropped. For
                ' example, tword "Hello" with the line "Hello;Bonjour" returns "Bonjour".
                If line IsNot Nothing AndAlso Split(line, ";")(0) = tword Then Return Split(line, ";")(1)
            Next
        End If
        Return tword
    End Function

    ''' <summary>
    ''' Clears the list box and fills it with the upper-case base names of files with the given
    ''' extension. The folder depends on the extension: procedures, calibration data, languages or
    ''' calibration backups. For languages, "ENGLISH" is put first. Any other extension leaves
    ''' fileArray as Nothing, so the loop throws into the catch.
    ''' </summary>
    Public Shared Sub showFiles(ByVal file_extension As String, ByVal CName As System.Windows.Forms.ListBox)
        'Call open_dir_list and then fill in the data in a wanted list box CName
        Dim fileArray() As String = Nothing
        'get file name
        Dim path As String
        Dim baseName As String

        Try
            CName.Items.Clear()
            If file_extension = ".4000proc" Then
                fileArray = IO.Directory.GetFiles(Settings.ProcPath, "*" & file_extension)
            ElseIf file_extension = ".4000cal" Then
                fileArray = IO.Directory.GetFiles(Settings.DataFlashPath, "*" & file_extension)
            ElseIf file_extension = ".4000lang" Then
                fileArray = IO.Directory.GetFiles(Settings.LangPath, "*" & file_extension)
            ElseIf file_extension = Settings.calBackupExtension Then
                fileArray = IO.Directory.GetFiles(Settings.calBackupPath, "*" & file_extension)
            End If
            If file_extension = ".4000lang" Then
                CName.Items.Add("ENGLISH")
                CName.SelectedIndex = 0
            End If
            ' With no matching files, and except for languages, the list stays empty. Setting
            ' SelectedIndex to 0 below then throws, and the catch shows the listing message. The
            ' backup extension has no message of its own there.
            For Each path In fileArray
                Dim fileInfo As New IO.FileInfo(path)
                If fileInfo.Name.Contains(file_extension) Then
                    ' The base name is everything before the last dot, so "MY.TEST.4000cal" is
                    ' listed as "MY.TEST".
                    baseName = fileInfo.Name.Substring(0, fileInfo.Name.LastIndexOf("."c))
                    CName.Items.Add(UCase(baseName))
                End If
            Next
            CName.SelectedIndex = 0
        Catch ex As Exception
            If file_extension = ".4000proc" Then
                FormMessage.ShowAutoCloseMessage("A problem occurred while listing procedure files.", 1, True, 600, 80)
            ElseIf file_extension = ".4000cal" Then
                FormMessage.ShowAutoCloseMessage("A problem occurred while listing calibration files.", 1, True, 600, 80)
            ElseIf file_extension = ".4000lang" Then
                FormMessage.ShowAutoCloseMessage("A problem occurred while listing languages.", 1, True, 600, 80)
            End If
        End Try
        Exit Sub
    End Sub

    Public Shared Sub loadlanguages()
        ' ENGLISH first, then each .dmmlang file in LangPath in upper case without its extension,
        ' as showFiles lists languages; the language page has room for seven.
        Dim index As Integer = 0
        ' Slot 0 is always "ENGLISH". Unused slots stay Nothing when fewer than six language files
        ' exist.
        ReDim Settings.language_list(6)
        Settings.language_list(0) = "ENGLISH"
        For Each path As String In IO.Directory.GetFiles(Settings.LangPath, "*.dmmlang")
            index = index + 1
            ' With more than six files, only the first six returned by GetFiles are kept, in slots
            ' 1 to 6.
            If index > 6 Then Exit For
            Settings.language_list(index) = UCase(IO.Path.GetFileNameWithoutExtension(path))
        Next
    End Sub

    ''' <summary>
    ''' Reads the first line of system_settings.dat as four "¦" fields: the locked flag, the code,
    ''' the period in days and the date. A CBool or CInt failure goes to the catch, leaving the
    ''' earlier fields already assigned.
    ''' </summary>
    Public Shared Sub load_activation_data()
        Dim data_temp As String
        Dim temp() As String
        Try
            If File.Exists(Settings.SettingsFlashPath & "\system_settings.dat") Then
                'load system settings
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\system_settings.dat")
                data_temp = objReader.ReadLine
                If InStr(data_temp, "¦") > 0 Then
                    temp = Split(data_temp, "¦")
                    Settings.DMM_locked = CBool(temp(0))
                    Settings.DMM_lock_code = temp(1)
                    Settings.DMM_lock_period_days = CInt(temp(2))
                    Settings.DMM_lock_date = Trim(temp(3))
                Else
                    ' The defaults are set in memory only and the file is not rewritten, so each
                    ' start repeats this until a save runs.
                    Settings.activation_set_default_data()
                End If
                objReader.Close()
            Else
                ' The evaluation starts today and its lock date is stored, so later starts count
                ' from it.
                Settings.activation_set_default_data()
                save_activation_data()
            End If

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading activation data", 1, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites system_settings.dat with a single line in the field order load_activation_data
    ''' reads.
    ''' </summary>
    Public Shared Sub save_activation_data()
        Dim data As String = ""
        Dim objWriter As System.IO.StreamWriter
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            objWriter = New System.IO.StreamWriter(Settings.SettingsFlashPath & "\system_settings.dat")
            objWriter.Write(CStr(Settings.DMM_locked) & "¦" & Settings.DMM_lock_code & "¦" & CStr(Settings.DMM_lock_period_days) & "¦" & Settings.DMM_lock_date & vbCrLf)
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error ocurred whilst saving activation data"), 1, True, 600, 80)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes any old file and writes the value as text with no line break; loadDividerValue reads
    ''' it back with ReadLine. CStr formats the Double in the current culture.
    ''' </summary>
    Public Shared Sub save10MRValue(ByVal DividerValue As Double)
        Try
            If Not IO.Directory.Exists(Settings.SettingsFlashPath) Then
                IO.Directory.CreateDirectory(Settings.SettingsFlashPath)
            End If
            Threading.Thread.Sleep(250)
            If File.Exists(Settings.SettingsFlashPath & "\10MRDividerValue.dat") Then
                File.Delete(Settings.SettingsFlashPath & "\10MRDividerValue.dat")
            End If
            Dim objWriter As New System.IO.StreamWriter(Settings.SettingsFlashPath & "\10MRDividerValue.dat")
            objWriter.Write(CStr(DividerValue))
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage(File_io.translate("An error ocurred whilst saving 100MR / 1GR Calibration"), 1, True, 600, 80)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a stored value only between 9,000,000 and 11,000,000, which is 10,000,000 plus or
    ''' minus 1,000,000. A value outside that range leaves Settings.DividerValue unchanged rather
    ''' than resetting it. Only a missing file sets it to 1.0E+07.
    ''' </summary>
    Public Shared Sub loadDividerValue()
        Dim data_temp As String
        Try
            If File.Exists(Settings.SettingsFlashPath & "\10MRDividerValue.dat") Then
                Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Settings.SettingsFlashPath & "\10MRDividerValue.dat")
                data_temp = objReader.ReadLine
                ' data_temp is text, so this comparison converts it to a number. Non-numeric text
                ' throws and is reported by the catch below.
                If data_temp >= 9000000 AndAlso data_temp <= 11000000 Then
                    Settings.DividerValue = data_temp
                End If
                objReader.Close()
            Else
                Settings.DividerValue = 1.0E+07
            End If

        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An error ocurred whilst loading 100MR Cal Data", 1, True, 600, 80)
        End Try


    End Sub

End Class

Imports System.IO
Imports System.Reflection

''' <summary>J11-J13 and J18: the menus as a user drives them (MENU key, dial, Enter, soft keys, digits).</summary>
<TestFixture>
Public Class MenuTests

    <Test>
    Public Sub ConfigMenuAsksThePasscodeAndItsSettingsAreReadBackAfterRestart()
        ' Soft key 1 of the main menu asks for the passcode first. Keys 15, 16, 17 and 20 are the
        ' codes FrontPanel.Type maps to digits 1, 2, 3 and 4, so the entry reads "1234" while
        ' LabelInputMask hides it.
        OpenMenu()
        SoftKey(1)
        Harness.WaitFor(Function() Field("settingPage").ToString() = "EnterPasscode", 10, "the passcode panel")
        Keys(15, 16, 17, 20)
        Harness.WaitFor(Function() Input() = "1234", 10, "the passcode typed")
        Assert.IsTrue(Harness.OnUi(Function() DirectCast(Field("LabelInputMask"), Control).Visible), "passcode masked")
        ' Soft key 5 and then soft key 1 lead past the passcode to configuration page 1.
        SoftKey(5)
        SoftKey(1)
        Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
        Choose(5) : Choose(4)                     ' backlight time-out 4 hours
        Choose(3) : Choose(2) : Choose(2)         ' regional settings, separator 0.000 000 00
        SoftKey(1)
        Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
        Choose(4) : Choose(1)                     ' GPIB address: an empty entry refused, then 15
        ' Key 28 opens the number entry and Enter follows at once. Entry mode must end with
        ' nothing stored, and Settled waits out any message before the dial is used again.
        Keys(28, 5)
        Harness.WaitFor(Function() Not Settings.NumberEntryMode, 10, "the empty address refused")
        Settled()
        Choose(1)
        ' Codes 15 and 21 map to digits 1 and 5, giving "15".
        Keys(28, 15, 21)
        Harness.WaitFor(Function() Input() = "15", 10, "the address typed")
        Harness.Instrument("key 5")
        Harness.WaitFor(Function() Settings.gpib_address = "15", 10, "the GPIB address")
        Harness.WaitFor(Function() Harness.InstrumentGot().Contains("GPIB 15"), 10, "the address sent to the instrument")
        Settled()
        SoftKey(6)
        Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
        Choose(1) : Choose(1)                     ' system time 07:45
        ' Codes 11, 25, 20 and 21 map to 0, 7, 4 and 5. The entry field shows them as "07:45".
        Keys(11, 25, 20, 21)
        Harness.WaitFor(Function() Input() = "07:45", 10, "the time typed")
        Harness.Instrument("key 5")
        ' Comparing only "07:4" allows the clock to pass a minute between entry and readback.
        Harness.WaitFor(Function() Program.GetTime().StartsWith("07:4"), 10, "the clock read back")
        Settled()
        File.WriteAllText("/USBDisk/SERVICE.TML", "")   ' the date may be set in the evaluation period
        Choose(2)                                 ' then, in the same visit, the system date 17/12/26
        ' Codes 15, 25, 15, 16, 16 and 22 map to 1, 7, 1, 2, 2 and 6, shown as "17/12/26".
        Keys(15, 25, 15, 16, 16, 22)
        Harness.WaitFor(Function() Input() = "17/12/26", 10, "the date typed")
        Harness.Instrument("key 5")
        Harness.WaitFor(Function() Program.GetDatestring_dd_mm_yy() = "17/12/26", 10, "the date read back")
        Settled()
        CloseMenu()
        ' Removes the marker file and the clock file the time and date settings left in the run
        ' folder, so later tests see neither.
        File.Delete("/USBDisk/SERVICE.TML")
        File.Delete(Path.Combine(Harness.RunDir, "coredll.clock"))
        ' What Program.Main reads at the next start.
        Assert.AreEqual("4", File_io.read_file("setting_backlight"))
        ' display_format 1 is the separator choice made on the regional settings entry above.
        Assert.AreEqual("1", File_io.read_file("setting_display_format"))
        Assert.AreEqual("15", File_io.read_file("setting_gpib"))
        ' Restores both the settings in memory and their files. Backlight and display format lose
        ' their files, and the GPIB file is written with 22, the address the start uses when its
        ' file holds no number.
        Settings.Backlight_Timeout = 1 : Settings.display_format = 0 : Settings.gpib_address = "22"
        File_io.delete_save_file("setting_backlight") : File_io.delete_save_file("setting_display_format")
        File_io.create_save_file("setting_gpib", "22")
    End Sub

    <Test>
    Public Sub LanguageChosenFromTheListTranslatesTheMenuAndComesBackAfterRestart()
        ' The first line holds no semicolon; the other two pair a word with its translation. MAIN
        ' has no pair, so it must come back unchanged.
        File.WriteAllLines("/NANDFlash/Languages/TESTLANG.dmmlang", {"no translation here", "SERVICE;DIENST", "CONFIG;KONFIG"})
        File.WriteAllText("/USBDisk/SERVICE.TML", "")
        Try
            File_io.loadlanguages()
            ' ENGLISH comes first in the list, so TESTLANG is the second entry chosen below.
            Assert.AreEqual({"ENGLISH", "TESTLANG"}, Settings.language_list.Take(2).ToArray())
            OpenMenu()
            SoftKey(1)
            Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
            ' Entry 3 of configuration page 1 opens the language list, entry 1 moves on in it, and
            ' entry 2 picks TESTLANG. The choice is then written to setting_language.
            Choose(3) : Choose(1) : Choose(2)
            Harness.WaitFor(Function() File_io.translate("SERVICE") = "DIENST", 10, "the language in force")
            Assert.AreEqual("TESTLANG", File_io.read_file("setting_language"))
            Assert.AreEqual("MAIN", File_io.translate("MAIN"))
            SoftKey(1)
            Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
            ' The soft key shows the translated text yet still opens the service page.
            Assert.AreEqual("DIENST", Harness.OnUi(Function() SoftKeyControl(3).Text))
            SoftKey(3)
            Harness.WaitFor(Function() Page() = "ServiceMenu", 10, "the service page from its translated key")
            CloseMenu()
            ' Clearing TranslationData and reloading from disk reproduces a start. "KONFIG" then
            ' proves the stored choice is read back.
            Settings.TranslationData = Nothing
            File_io.LoadTranslationData()             ' as Program.Main does at the next start
            Assert.AreEqual("KONFIG", File_io.translate("CONFIG"))
        Finally
            ' Removes the test language and the stored choice and reloads both, so later tests see
            ' English text and the usual language list.
            File.Delete("/USBDisk/SERVICE.TML")
            File.Delete("/NANDFlash/Languages/TESTLANG.dmmlang")
            File_io.delete_save_file("setting_language")
            File_io.LoadTranslationData()
            File_io.loadlanguages()
        End Try
    End Sub

    <Test>
    Public Sub CalibrationMenuTogglesCalModeAndBacksUpTwiceToFlashAndUsb()
        File.WriteAllText("/USBDisk/SERVICE.TML", "")
        ' The divider file holds the value the backup must carry; the test later checks that the
        ' flash backup contains exactly this one line.
        File.WriteAllText("/NANDFlash/Settings/10MRDividerValue.dat", "10000000")
        Try
            SwitchCalMode(True)
            ' Existing USB backups are deleted after calibration mode is on, so the file counts
            ' below measure only this test's backups.
            For Each f As String In Directory.GetFiles("/USBDisk", "Backup*")
                File.Delete(f)
            Next
            Choose(2)
            ' Entry 2 makes the backup. One file matching 100MRCal must appear on USB, and the
            ' second run must leave two Backup files in total.
            Harness.WaitFor(Function() Directory.GetFiles("/USBDisk", "Backup*100MRCal*").Length = 1, 30, "the first backup on USB")
            For Each f As String In Directory.GetFiles("/USBDisk", "Backup*")
                File.Delete(f)
            Next
            Choose(2)
            Harness.WaitFor(Function() Directory.GetFiles("/USBDisk", "Backup*").Length = 2, 30, "the second backup on USB")
            Assert.AreEqual({"10000000"}, File.ReadAllLines(Directory.GetFiles("/NANDFlash/CalBackup", "Backup*100MRCal*").First()))
            ' Entry 1 toggles calibration mode again, this time off.
            Choose(1)
            Harness.WaitFor(Function() Not CalMode(), 10, "calibration mode off")
            CloseMenu()
        Finally
            File.Delete("/USBDisk/SERVICE.TML")
            File.Delete("/NANDFlash/Settings/10MRDividerValue.dat")
        End Try
    End Sub

    <Test>
    Public Sub DividerCalibrationOfThe100MegohmRangeEndsAndSavesWithNoMathsFile()
        File.WriteAllText("/USBDisk/SERVICE.TML", "")
        Try
            SwitchCalMode(True)
            ' Key 13 closes the menu and key 27 shows an ohms page. From RES2_P1, soft key 6 moves
            ' to the page where soft key 4 is 100 MΩ.
            Harness.Instrument("key 13")
            Harness.WaitFor(Function() Menu() Is Nothing, 15, "the menu to close")
            Harness.Instrument("key 27")
            Harness.WaitFor(Function() MainPage().StartsWith("RES2_P"), 10, "the ohms page")
            If MainPage() = "RES2_P1" Then Harness.ClickSoftKey(6)
            Harness.ClickSoftKey(4)                   ' 100 MΩ
            ' Soft key 0 opens the CAL MODE page and soft key 1 starts the +FS step.
            Harness.ClickSoftKey(0)
            Harness.WaitFor(Function() MainPage() = "calibration_menu", 10, "the CAL MODE page")
            Harness.ClickSoftKey(1)                   ' +FS
            ' Readings of the internal range sooner than the F5 stream gives them.
            Harness.WaitFor(Function()
                                If Not RemoteTests.Meter().Ohm100MRCal Then Return True
                                Harness.Instrument("line RD0;73;0;22.8;23.5;10012345")
                                Return False
                            End Function, 30, "the calibration to end")
            ' The stored divider value is the last field of the pushed line.
            Assert.AreEqual("10012345", File.ReadAllText("/NANDFlash/Settings/10MRDividerValue.dat").Trim())
            ' SkipWhile drops every command before the first "R73". "R70" must come after it, so
            ' the meter returns to range 70 once the internal range is done.
            Harness.WaitFor(Function() Harness.InstrumentGot().SkipWhile(Function(c) c <> "R73").Contains("R70"), 10, "back on range 70")
            SwitchCalMode(False)
            Harness.Instrument("key 13")
            Harness.WaitFor(Function() Menu() Is Nothing, 15, "the menu to close")
            Harness.Instrument("key 17")
            Harness.WaitFor(Function() MainPage() = "config_filter_P1", 10, "the filter page")
            ' The filter page's soft key 1 restores the filter before the panel goes back to DCV
            ' 10 V.
            Harness.ClickSoftKey(1)
            Harness.BackToDcv10V()
        Finally
            File.Delete("/USBDisk/SERVICE.TML")
            File.Delete("/NANDFlash/Settings/10MRDividerValue.dat")
            ' Reloads the divider after its file is deleted, so the calibrator keeps no test
            ' value.
            File_io.loadDividerValue()
        End Try
    End Sub

    <Test>
    Public Sub ServiceMenuShowsDiagnosticDataFromTheInstrument()
        File.WriteAllText("/USBDisk/SERVICE.TML", "")
        Try
            OpenMenu()
            ' With the marker file present, soft key 3 of the main menu reads SERVICE.
            Assert.AreEqual("SERVICE", Harness.OnUi(Function() SoftKeyControl(3).Text))
            SoftKey(3)
            Harness.WaitFor(Function() Page() = "ServiceMenu", 10, "the service page")
            ' Entry 4 requests diagnostic data from the instrument. The wait looks for the success
            ' text in LabelUpdate.
            Choose(4)
            Harness.WaitFor(Function() UpdateText().Contains("Communication Success"), 10, "the diagnostic data")
            SoftKey(6)
            ' Soft key 6 hides the update panel; the test then closes the menu.
            Harness.WaitFor(Function() Not Harness.OnUi(Function() DirectCast(Field("PanelUpdate"), Control).Visible), 10, "the panel closed")
            CloseMenu()
        Finally
            File.Delete("/USBDisk/SERVICE.TML")
        End Try
    End Sub

    <Test>
    Public Sub UpdateFromUsbAddsFilesAndKeepsTheInstalledOnes()
        ' One language and one uncertainty file already installed, plus a new language on the USB
        ' disk. After the passcode, entry 2 of configuration page 1 must add the new file and keep
        ' both old ones.
        File.WriteAllText("/NANDFlash/Languages/Old.dmmlang", "A;B")
        File.WriteAllText("/NANDFlash/SpecUncert/Old.uncert", "1")
        File.WriteAllText("/USBDisk/New.dmmlang", "A;C")
        Try
            OpenMenu()
            SoftKey(1)
            Harness.WaitFor(Function() Field("settingPage").ToString() = "EnterPasscode", 10, "the passcode panel")
            Keys(15, 16, 17, 20)
            Harness.WaitFor(Function() Input() = "1234", 10, "the passcode typed")
            SoftKey(5)
            SoftKey(1)
            Harness.WaitFor(Function() Page() = "ConfigMenu_P1", 10, "configuration page 1")
            Choose(2)
            Harness.WaitFor(Function() File.Exists("/NANDFlash/Languages/New.dmmlang"), 20, "the new language")
            Assert.IsTrue(File.Exists("/NANDFlash/Languages/Old.dmmlang"), "installed language kept")
            Assert.IsTrue(File.Exists("/NANDFlash/SpecUncert/Old.uncert"), "installed uncertainties kept")
            CloseMenu()
        Finally
            ' All four files go whatever the outcome, so the language list of later tests is
            ' unchanged.
            For Each f As String In {"/NANDFlash/Languages/Old.dmmlang", "/NANDFlash/Languages/New.dmmlang", "/NANDFlash/SpecUncert/Old.uncert", "/USBDisk/New.dmmlang"}
                File.Delete(f)
            Next
        End Try
    End Sub

    <Test>
    Public Sub InformationPageShowsVersionsModelSerialOptionsAndLockStatus()
        OpenMenu()
        ' Sends one dial-forward key for each index from the current one to 7, that is 8 minus the
        ' index, without waiting between them. From index 1 that is 7 presses. The wait after
        ' checks that the menu has paged to SettingsMenu2.
        For i As Integer = CInt(Field("Selected_Menu_Index")) To 7
            Harness.Instrument("key 30")
        Next
        Harness.WaitFor(Function() Page() = "SettingsMenu2", 10, "main menu page 2")
        ' Entry 5 of page 2 shows the information text, which is complete once "CLICK OK" appears.
        Choose(5)
        Harness.WaitFor(Function() UpdateText().Contains("CLICK OK"), 10, "the information page")
        Dim info As String = UpdateText()
        For Each part As String In {"Model : 8104", "UI Version : " & Settings.versionNumber, "Firmware Version : 6.9", "Serial Number : SN00001", "Options : OPTIONS 0", "Product NOT activated"}
            Assert.That(info, Does.Contain(part))
        Next
        SoftKey(6)
        Harness.WaitFor(Function() Not Harness.OnUi(Function() DirectCast(Field("PanelUpdate"), Control).Visible), 10, "the page closed")
        CloseMenu()
    End Sub

    ' ---- helpers: the open menu, driven as a user does ----

    Friend Shared Function Menu() As FormMenu
        Return Harness.OnUi(Function() Application.OpenForms.OfType(Of FormMenu)().FirstOrDefault())
    End Function

    Friend Shared Function Field(ByVal name As String) As Object
        ' The whole reflection read runs on the screen's thread.
        Return Harness.OnUi(Function() Harness.Field(Menu(), name))
    End Function

    Friend Shared Function Page() As String
        ' The menu's own page, unlike the main screen's menuPage read by MainPage.
        Return Field("menuPage").ToString()
    End Function

    Friend Shared Function Input() As String
        Return Harness.OnUi(Function() DirectCast(Field("LabelInput"), Control).Text)
    End Function

    Private Shared Function CalMode() As Boolean
        ' Calibration_Mode is read straight from the calibrator, not through OnUi.
        Return DirectCast(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator).Calibration_Mode
    End Function

    ''' <summary>MENU, CAL and its first entry, which switches calibration mode on or off.</summary>
    Private Shared Sub SwitchCalMode(ByVal [on] As Boolean)
        ' Opens the menu from the main screen, and CAL is soft key 2. Entry 1 toggles, so the wait
        ' for the requested state fails if the mode was already there.
        OpenMenu()
        SoftKey(2)
        Harness.WaitFor(Function() Page() = "CalibrationMenu", 10, "the calibration page")
        Choose(1)
        Harness.WaitFor(Function() CalMode() = [on], 10, "calibration mode " & If([on], "on", "off"))
    End Sub

    Private Shared Function UpdateText() As String
        Return Harness.OnUi(Function() DirectCast(Field("LabelUpdate"), Control).Text)
    End Function

    Friend Shared Sub OpenMenu()
        Harness.Instrument("key 12")
        ' Waits for both the form and its first page, so a menu still closing from a previous step
        ' does not count.
        Harness.WaitFor(Function() Menu() IsNot Nothing AndAlso Page() = "SettingsMenu", 15, "the menu")
    End Sub

    Friend Shared Sub CloseMenu()
        Harness.Instrument("key 13")
        Harness.WaitFor(Function() Menu() Is Nothing, 15, "the menu to close")
        ' Closing is complete only when the main screen is back on DCV, the page the next test
        ' starts from.
        Harness.WaitFor(Function() Harness.Field(Harness.Main, "menuPage").ToString() = "DCV", 10, "the DCV page")
    End Sub

    ''' <summary>
    ''' Sends the keys without waiting in between; callers wait on the result afterwards.
    ''' </summary>
    Friend Shared Sub Keys(ByVal ParamArray codes() As Integer)
        For Each code As Integer In codes
            Harness.Instrument("key " & code)
        Next
    End Sub

    Friend Shared Function SoftKeyControl(ByVal n As Integer) As Control
        Return DirectCast(Harness.Field(Menu(), "menuButtons"), Control())(n)
    End Function

    ''' <summary>Clicks soft key n (0-6) of the menu's bottom bar.</summary>
    Friend Shared Sub SoftKey(ByVal n As Integer)
        ' OnClick is protected on Control, so it is found by reflection and invoked on the
        ' screen's thread, raising Click as a tap would.
        Harness.OnUi(Function() GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(SoftKeyControl(n), {EventArgs.Empty}))
    End Sub

    ''' <summary>Turns the dial to entry n of the page shown and presses Enter.</summary>
    Friend Shared Sub Choose(ByVal n As Integer)
        ' The page name is captured first, so the timeout message names the page where the dial
        ' was turned.
        Dim shown As String = Page()
        Dim now As Integer = CInt(Field("Selected_Menu_Index"))
        ' Sends the difference in dial keys, forward when n is higher. From entry 2 to 5 that is
        ' three key 30 presses, followed by the wait, Enter and Settled.
        For i As Integer = 1 To Math.Abs(n - now)
            Harness.Instrument(If(n > now, "key 30", "key 31"))
        Next
        Harness.WaitFor(Function() CInt(Field("Selected_Menu_Index")) = n, 10, "entry " & n & " of " & shown)
        Harness.Instrument("key 5")
        Settled()
    End Sub

    ''' <summary>Waits until the key sent has been acted on and no message is showing.</summary>
    Friend Shared Sub Settled()
        ' Counts polls 300 ms apart that find no FormMessage open. Three in a row, at least 0.9 s,
        ' end the wait, and any message resets the count. There is no time limit, so a message
        ' that stays open keeps it waiting.
        Dim quiet As Integer = 0
        Do While quiet < 3
            Threading.Thread.Sleep(300)
            quiet = If(Harness.OnUi(Function() Application.OpenForms.OfType(Of FormMessage)().Any()), 0, quiet + 1)
        Loop
    End Sub

End Class

''' <summary>J10 shunt mode from the FUNCTION menu, and the frequency bands of its AC corrections.</summary>
<TestFixture>
Public Class ShuntTests

    ''' <summary>FUNCTION key, AC/DC SHUNT, SELECT: the first shunt page with shunt 1 highlighted.</summary>
    Private Shared Sub OpenShunts()
        ' Each Key waits for its condition, so the next Choose acts on the page just opened.
        Key(24, Function() MenuPage() = "FunctionMenu", "the function menu")
        Choose(3)
        Key(3, Function() MenuPage() = "Shunt_Page_1", "the shunt page")
        Choose(1)
    End Sub

    <Test>
    Public Sub OneKilohertzCorrectionIsSavedAndAppliedToTheAcCurrent()
        OpenShunts()
        Key(8, Function() MenuPage() = "Shunt_Details_Config", "the shunt's details")
        Choose(6)
        Key(3, Function() MenuPage() = "Shunt_ACDC_Config", "the AC/DC differences")
        Choose(2)
        ' The entry field appears after SELECT on the second item.
        Key(3, Function() Menu().menuPageButton.ToString() = "data_entry", "the 1 kHz entry")
        ' This key empties the input, so "100" is not appended to a value already there.
        Key(28, Function() TextOf(Menu(), "LabelInput") = "", "the entry cleared")
        Type(Menu(), "100")
        Key(3, Function() TextOf(Menu(), "Label2") = "1kHz : 100 ppm", "100 ppm at 1 kHz")
        ' The saved file separates its fields with ¦, so the new correction shows up as "¦100¦".
        Assert.That(IO.File.ReadAllText("/NANDFlash/Settings/shunt_corrections.dat"), Does.Contain("¦100¦"))
        Key(4, Function() Menu() Is Nothing, "the menu closed")
        OpenShunts()
        ' 1000.3 Hz falls just above 1 kHz, in the band where the 100 ppm entered above applies.
        Harness.Instrument("freq 1000.3")
        Key(6, Function() Menu() Is Nothing AndAlso Settings.Shunt_Mode, "AC shunt mode")
        ' 0.714285714 V on the 714.285714 Ω shunt is 1 mA, 100 ppm more just above 1 kHz.
        Harness.Instrument("value 0.714285714")
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("1.000,100mA"), 10, "the corrected current")
        OpenShunts()
        Key(3, Function() Menu() Is Nothing AndAlso Not Settings.Shunt_Mode, "shunt mode off")
        ' The correction is set back to 0 and written to the file again, so later tests see no 100
        ' ppm.
        Settings.Shunt_Data(0, 6) = "0"
        File_io.saveShuntData()
        Harness.Instrument("freq 0")
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub ShuntModeStartedFromThePrtPageShowsTheCurrent()
        Key(29, Function() MenuPage() = "PRT_Main", "the PRT menu")
        ' With the PRT probe active, shunt mode must still switch the display to current.
        Key(3, Function() Menu() Is Nothing AndAlso Settings.prt_active, "the probe in use")
        OpenShunts()
        Harness.Instrument("freq 505")
        Key(6, Function() Menu() Is Nothing AndAlso Settings.Shunt_Mode, "AC shunt mode")
        Harness.Instrument("value 0.5")
        ' 0.5 at 505 Hz must read in mA and not as a temperature.
        Harness.WaitFor(Function() Harness.Text("LabelReading").EndsWith("mA"), 10, "the current in mA")
        OpenShunts()
        Key(3, Function() Menu() Is Nothing AndAlso Not Settings.Shunt_Mode, "shunt mode off")
        Harness.Instrument("freq 0")
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub BandsMeetSoEveryFrequencyUpTo100kHzTakesItsOwnCorrections()
        Dim row(10) As String
        ' Row 13 is copied whole and put back in Finally, because the test overwrites its band
        ' corrections.
        For c As Integer = 0 To 10 : row(c) = Settings.Shunt_Data(13, c) : Next
        Try
            Dim ppm As String() = {"", "", "", "", "1", "10", "20", "30", "40", "50", "60"}
            ' Only columns 4 to 10 are written, 1 to 60 ppm; columns 0 to 3 keep their stored
            ' values.
            For c As Integer = 4 To 10 : Settings.Shunt_Data(13, c) = ppm(c) : Next
            ' Below 10 Hz the first band goes on: (10 × 995 + 20 × -5) / 990 ppm.
            Assert.AreEqual(1.00000995, ShuntCorrections.correctedACValue(5, 1, 13), 0.0000001)
            ' Between 1000 and 1001 Hz the second band: about 20 ppm.
            Assert.AreEqual(1.00002, ShuntCorrections.correctedACValue(1000.3, 1, 13), 0.0000001)
            ' Each band gives 1 + ppm × 1e-6: 10000.5 Hz takes 30 ppm, so 1.00003.
            Assert.AreEqual(1.00003, ShuntCorrections.correctedACValue(10000.5, 1, 13), 0.0000001)
            Assert.AreEqual(1.00004, ShuntCorrections.correctedACValue(30000.5, 1, 13), 0.0000001)
            ' At 100000 Hz the last band's 60 ppm applies, giving 1.00006.
            Assert.AreEqual(1.00006, ShuntCorrections.correctedACValue(100000, 1, 13), 0.0000001)
        Finally
            For c As Integer = 0 To 10 : Settings.Shunt_Data(13, c) = row(c) : Next
        End Try
    End Sub

End Class

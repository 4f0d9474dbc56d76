''' <summary>J7 maths, set on the MATHS page of the menu as a user does.</summary>
<TestFixture>
Public Class MathsTests

    Private Shared Sub OpenMaths()
        Key(11, Function() MainPage() = "config_general", "the config page")
        Harness.ClickSoftKey(3)
        Harness.WaitFor(Function() MenuPage() = "SettingsMenu_Maths", 10, "the maths page")
    End Sub

    ''' <summary>BACK on the menu and on the main screen, so that the next CONFIG key changes the page.</summary>
    Private Shared Sub CloseMaths()
        Key(4, Function() Menu() Is Nothing, "the menu closed")
        Harness.ClickSoftKey(6)
        Harness.WaitFor(Function() MainPage() = "DCV", 10, "the DCV page")
    End Sub

    ''' <summary>SET VALUE, the number, ENTER and SELECT for the highlighted entry.</summary>
    Private Shared Sub SetAndSelect(ByVal entry As Integer, ByVal number As String, ByVal shown As String)
        Choose(entry)
        Key(2, Function() Menu().menuPageButton.ToString() = "data_entry", "the number entry")
        Type(Menu(), number)
        Key(3, Function() TextOf(Menu(), "Label" & entry).EndsWith(shown), shown)
        Key(3, Function() TextOf(Menu(), "Label" & entry).StartsWith("» "), "entry " & entry & " on")
    End Sub

    <Test>
    Public Sub MultiplyAndRollingAverageApplyToTheReadingAndAreSaved()
        Harness.Instrument("value 1.5")
        Dim meter As Object = Harness.Field(Harness.Main, "calibrator")
        ' The list keeps the last 10 readings, the averages' default count.
        Harness.WaitFor(Function() meter.DMM_Reading_List.Count >= 10, 20, "readings gathered")
        OpenMaths()
        SetAndSelect(1, "2", "[VALUE = 2]")
        SetAndSelect(4, "4", "[4 Samples]")
        CloseMaths()
        Assert.AreEqual("2¦1", File_io.read_file("maths_settings"))
        ' Four samples of 2.5 V come within about a second; the average must not hold older ones.
        Harness.Instrument("value 2.5")
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("05.000,00"), 5, "2 × 2.5 V averaged")
        OpenMaths()
        Choose(1)
        Key(3, Function() Settings.Maths_Settings(0, 1) = "0", "multiply off")
        Choose(4)
        Key(3, Function() Settings.Maths_Settings(3, 1) = "0", "average off")
        CloseMaths()
    End Sub

    <Test>
    Public Sub AveragesHaveTenSamplesWhenNoMathsAreSaved()
        File_io.delete_save_file("maths_settings")
        Try
            File_io.loadMathsSettings()
            Assert.AreEqual({"10", "10"}, {Settings.Maths_Settings(3, 0), Settings.Maths_Settings(4, 0)})
        Finally
            File_io.saveMathsSettings()
        End Try
    End Sub

    <Test>
    Public Sub SavedMathsAreLoadedAgainAtStart()
        Dim row5 As String() = {Settings.Maths_Settings(5, 0), Settings.Maths_Settings(5, 1)}
        Try
            Settings.Maths_Settings(5, 0) = "3" : Settings.Maths_Settings(5, 1) = "1"
            File_io.saveMathsSettings()
            Settings.Maths_Settings(5, 0) = "" : Settings.Maths_Settings(5, 1) = "0"
            File_io.loadMathsSettings()
            Assert.AreEqual({"3", "1"}, {Settings.Maths_Settings(5, 0), Settings.Maths_Settings(5, 1)})
        Finally
            Settings.Maths_Settings(5, 0) = row5(0) : Settings.Maths_Settings(5, 1) = row5(1)
            File_io.saveMathsSettings()
        End Try
    End Sub

End Class

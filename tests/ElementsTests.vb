''' <summary>J6 display elements, chosen on the DISPLAY page of the menu as a user does.</summary>
<TestFixture>
Public Class ElementsTests

    ''' <summary>CONFIG, DISPLAY, the dial to the entry, SELECT, BACK and BACK again on the main screen.</summary>
    Private Shared Sub ToggleElement(ByVal entry As Integer)
        ' The flag is read first, so the wait after SELECT works whether the element is being
        ' turned on or off.
        Dim was As Boolean = Settings.DisplayElements(entry - 1)
        ' Key 11 opens the config page, and soft key 4 then opens its DISPLAY page.
        Key(11, Function() MainPage() = "config_general", "the config page")
        Harness.ClickSoftKey(4)
        Harness.WaitFor(Function() MenuPage() = "SettingsMenu_Display", 10, "the display page")
        Choose(entry)
        ' The list is zero-based, so entry 5 is element index 4.
        Key(3, Function() Settings.DisplayElements(entry - 1) <> was, "the element toggled")
        Key(4, Function() Menu() Is Nothing, "the menu closed")
        Harness.ClickSoftKey(6)
        Harness.WaitFor(Function() MainPage() = "DCV", 10, "the DCV page")
    End Sub

    <Test>
    Public Sub AccuracyPanelShowsTheSpecificationFromTheSpecFileAndTheChoiceIsSaved()
        Dim turnOn As DateTime = Settings.turnOnTime
        Settings.turnOnTime = DateTime.Now.AddMinutes(-10)
        Try
            Harness.Instrument("value 1.5")
            ToggleElement(5)
            ' With only entry 5 chosen, the fifth of the seven saved fields is 1.
            Assert.AreEqual("0¦0¦0¦0¦1¦0¦0", File_io.read_file("setting_display"))
            ' Range 3 of the spec file: 8 ppm of 1.5 V and 1 ppm of the 10 V range, 12 + 10 µV.
            Harness.WaitFor(Function() Harness.Text("Label_Info_Data_1") = "±22μV", 10, "the accuracy panel")
            Assert.AreEqual(" SPECIFICATION", Harness.Text("Label_Info_Header_1"))
            ToggleElement(5)
            ' The second toggle turns the element off again, which hides the accuracy panel.
            Harness.WaitFor(Function() Not Harness.OnUi(Function() DirectCast(Harness.Field(Harness.Main, "Panel_Info_1"), Control).Visible), 10, "the panel gone")
        Finally
            Settings.turnOnTime = turnOn
        End Try
    End Sub

    <Test>
    Public Sub MinimumOnAThermocouplePageFollowsTheReadingIntoFahrenheit()
        ToggleElement(1)
        Try
            Harness.Instrument("value 100")
            Key(23, Function() MainPage() = "TC_P1", "the TC page")
            ' With element 1 on, panel 1 shows the minimum, here the only reading of 100 °C.
            Harness.WaitFor(Function() Harness.Text("Label_Info_Data_1").Contains("100.00"), 10, "the minimum of 100 °C")
            Harness.ClickSoftKey(0)
            Harness.ClickSoftKey(1)
            ' 100 °C is 100 × 9/5 + 32 = 212 °F.
            Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("212.00"), 10, "100 °C shown in °F")
            ' The minimum is converted along with the reading, so the two labels match.
            Harness.WaitFor(Function() Harness.Text("Label_Info_Data_1") = Harness.Text("LabelReading"), 10, "the minimum as the reading")
        Finally
            Harness.ClickSoftKey(0)
            Harness.ClickSoftKey(0)
            Harness.BackToDcv10V()
            ' Toggling element 1 again returns the display settings to how the test found them.
            ToggleElement(1)
        End Try
    End Sub

End Class

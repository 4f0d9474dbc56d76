Imports System.Reflection
Imports System.Threading

''' <summary>J3 function and range, J4 measurement settings, through the program as Program.Main joins it.</summary>
<TestFixture>
Public Class FunctionTests

    ''' <summary>
    ''' Reads the main screen's private menuPage field by reflection. Its ToString is the page name
    ''' the waits compare, such as "DCV" or "config_terminals".
    ''' </summary>
    Private Shared Function Page() As String
        Return Harness.Field(Harness.Main, "menuPage").ToString()
    End Function

    ''' <summary>Runs a private method of the open settings menu on the screen's thread.</summary>
    Private Shared Sub OnMenu(ByVal method As String, ByVal ParamArray args() As Object)
        ' Binding both public and non-public instance members lets private handlers of FormMenu be
        ' driven by name. First throws when no menu is open, so callers press key 12 and wait for
        ' the form beforehand. The call goes through OnUi because the menu belongs to the screen's
        ' thread.
        Harness.OnUi(Function() GetType(FormMenu).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
            .Invoke(Application.OpenForms.OfType(Of FormMenu)().First(), args))
    End Sub

    ''' <summary>The TERM key, then the ratio soft key.</summary>
    Private Shared Sub OpenRatioPage()
        Harness.Instrument("key 19")
        Harness.WaitFor(Function() Page() = "config_terminals", 10, "the terminals page")
        ' Soft key 2 of the terminals page leads to the ratio page; the wait confirms it before
        ' any ratio soft key is clicked.
        Harness.ClickSoftKey(2)
        Harness.WaitFor(Function() Page() = "config_ratio", 10, "the ratio page")
    End Sub

    ''' <summary>The ratio counts back to their defaults, ratio off, and the front terminals on the DCV page.</summary>
    Private Shared Sub RatioOffOnTheFront()
        ' The three ratio counts are reset in Settings before the pages are driven, so the next
        ' test starts from 5 front samples and 10 settle counts whatever this test set.
        Settings.Ratio_Front_Samples = 5
        Settings.Ratio_Settle_Front = 10
        Settings.Ratio_Settle_Rear = 10
        OpenRatioPage()
        Harness.ClickSoftKey(6)
        ' After the ratio page, TERM is pressed again, soft key 0 selects the front terminals and
        ' soft key 6 leaves. The final wait needs both FRONT and the DCV page, so the next test
        ' starts from the main DCV page.
        Harness.Instrument("key 19")
        Harness.WaitFor(Function() Page() = "config_terminals", 10, "the terminals page")
        Harness.ClickSoftKey(0)
        Harness.ClickSoftKey(6)
        Harness.WaitFor(Function() Harness.Text("LabelTerm") = "FRONT" And Page() = "DCV", 10, "front terminals on the DCV page")
    End Sub

    <Test>
    Public Sub SoftKeysAndFrontPanelKeysChooseFunctionAndRange()
        ' On the DCV page soft key 2 picks the 1 V range and soft key 0 turns on autorange.
        ' Autorange shows only as LabelAuto becoming visible, which is read on the screen's
        ' thread.
        Harness.ClickSoftKey(2)
        Harness.WaitFor(Function() Harness.Text("labelRange").Contains("1V DC"), 10, "the 1 V range")
        Harness.ClickSoftKey(0)
        Harness.WaitFor(Function() Harness.OnUi(Function() DirectCast(Harness.Field(Harness.Main, "LabelAuto"), Control).Visible), 10, "AUTO")
        Harness.Instrument("key 28")
        Harness.WaitFor(Function() Harness.Text("labelRange").Contains("4-WIRE"), 10, "4-wire ohms")
        Harness.Instrument("key 20")
        Harness.WaitFor(Function() Page().StartsWith("DCI"), 10, "a DCI page")
        ' Leaves the panel on DCV 10 V, the state the other tests expect.
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub OneOhmTwoWireAndTheMegohmFourWireRangesAreOhmRanges()
        ' The range number goes into the message, so a failure names which of the three constants
        ' lacks the ohm unit.
        For Each r As Integer In {CalibratorLimits.R_1R_2W, CalibratorLimits.R_1MR_4W, CalibratorLimits.R_10MR_4W}
            Assert.AreEqual("Ω", CalibratorLimits.unitForRange(r), "range " & r)
        Next
    End Sub

    <Test>
    Public Sub FrequencyRangeOnAnAcCurrentRangeKeepsToAcCurrent()
        ' The calibrator is a private field of the main form, reached by reflection so its methods
        ' can be called directly instead of through keys.
        Dim cal As Calibrator.Calibrator = CType(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator)
        Try
            ' CObj makes the call late-bound, so set_range and set_frequency_function are found by
            ' name at run time and run on the screen's thread.
            Harness.OnUi(Function() CObj(cal).set_range(27))
            Harness.WaitFor(Function() cal.DMM_Range = 27, 10, "range 27")
            Harness.OnUi(Function() CObj(cal).set_frequency_function("FREQ RANGE:0.0001"))
            ' Waiting for the range to leave 27 keeps the assertion from reading the old range
            ' before the frequency function has acted. An AC current range must lead to the 100 µA
            ' AC range, not to another function.
            Harness.WaitFor(Function() cal.DMM_Range <> 27, 10, "a new range")
            Assert.AreEqual(CalibratorLimits.R_100uA_AC, cal.DMM_Range)
        Finally
            ' The Finally clears frequency mode and returns to DCV 10 V even when the assertion
            ' fails.
            cal.Frequency_Mode = False
            Harness.BackToDcv10V()
        End Try
    End Sub

    <Test>
    Public Sub OutputOffIsStoredAndAStateIsNotEqualToNothing()
        Dim cal As Calibrator.Calibrator = CType(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator)
        Harness.OnUi(Function() CObj(cal).turn_output_off(True))
        Assert.IsFalse(cal.stateOutputOn)
        ' Equals must answer False for Nothing rather than throw.
        Assert.IsFalse(New CalibratorState().Equals(Nothing))
    End Sub

    <Test>
    Public Sub DigitsFilterAndTermKeysChangeTheSettings()
        ' Digits key, then soft key 1, gives 5 digits; the filter key and soft key 3 give a 1 s
        ' filter; the terminals soft keys go to rear and back to front. Filter soft key 1 and
        ' digits soft key 2 then restore the defaults. The last wait checks both labels at once.
        Harness.Instrument("key 16")
        Harness.WaitFor(Function() Page() = "config_digits", 10, "the digits page")
        Harness.ClickSoftKey(1)
        Harness.WaitFor(Function() Harness.Text("LabelInfoDigit") = "5 DIGITS", 10, "5 digits")
        Harness.Instrument("key 17")
        Harness.WaitFor(Function() Page() = "config_filter_P1", 10, "the filter page")
        Harness.ClickSoftKey(3)
        Harness.WaitFor(Function() Harness.Text("LabelInfoFilter") = "F:1s", 10, "filter 1 s")
        Harness.Instrument("key 19")
        Harness.WaitFor(Function() Page() = "config_terminals", 10, "the terminals page")
        Harness.ClickSoftKey(1)
        Harness.WaitFor(Function() Harness.Text("LabelTerm") = "REAR", 10, "rear terminals")
        Harness.ClickSoftKey(0)
        Harness.WaitFor(Function() Harness.Text("LabelTerm") = "FRONT", 10, "front terminals")
        ' Soft key 6 leaves the terminals page before the filter key is pressed again.
        Harness.ClickSoftKey(6)
        Harness.Instrument("key 17")
        Harness.WaitFor(Function() Page() = "config_filter_P1", 10, "the filter page")
        Harness.ClickSoftKey(1)
        Harness.Instrument("key 16")
        Harness.WaitFor(Function() Page() = "config_digits", 10, "the digits page")
        Harness.ClickSoftKey(2)
        Harness.WaitFor(Function() Harness.Text("LabelInfoDigit") = "6 DIGITS" And Harness.Text("LabelInfoFilter") = "F:250ms", 10, "6 digits, filter 1")
    End Sub

    <Test>
    Public Sub EightDigitsEntryOfTheResolutionMenuSendsEightDigits()
        Harness.Instrument("key 12")
        Harness.WaitFor(Function() Application.OpenForms.OfType(Of FormMenu)().Any(), 10, "the menu")
        Try
            ' The menu is driven through its private methods rather than the dial. The page is
            ' set, entry 5 is selected, and panelFunctions_Click runs as a tap would, with Nothing
            ' as sender.
            OnMenu("SetMenuPage", FormMenu.menuPages.SettingsMenu_Resolution)
            OnMenu("SetMenuSelection", 5)
            OnMenu("panelFunctions_Click", Nothing, EventArgs.Empty)
            Harness.WaitFor(Function() CType(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator).DMM_Digits = 8, 10, "8 digits")
        Finally
            ' The Finally reselects entry 3 of the same page and exits. The wait then requires 6
            ' DIGITS on the main screen and no menu, leaving the resolution other tests expect.
            OnMenu("SetMenuPage", FormMenu.menuPages.SettingsMenu_Resolution)
            OnMenu("SetMenuSelection", 3)
            OnMenu("panelFunctions_Click", Nothing, EventArgs.Empty)
            OnMenu("exit_to_main_screen")
            Harness.WaitFor(Function() Harness.Text("LabelInfoDigit") = "6 DIGITS" And Not Application.OpenForms.OfType(Of FormMenu)().Any(), 10, "6 digits on the main screen")
        End Try
    End Sub

    <Test>
    Public Sub RatioSamplesLeftEmptyAreRefusedAndTheEntryEnds()
        Harness.Instrument("key 12")
        Harness.WaitFor(Function() Application.OpenForms.OfType(Of FormMenu)().Any(), 10, "the menu")
        Try
            OnMenu("SetMenuPage", FormMenu.menuPages.SettingsMenu_Ratio)
            OnMenu("SetMenuSelection", 1)
            OnMenu("panelFunctions_Click", Nothing, EventArgs.Empty)
            ' Key 28 opens the number entry and Enter follows with nothing typed. The entry mode
            ' must end on its own.
            Harness.Instrument("key 28")
            Harness.Instrument("key 5")
            Harness.WaitFor(Function() Not Settings.NumberEntryMode, 10, "the empty entry refused")
            ' The count must still be 5, the value RatioOffOnTheFront restores after each ratio
            ' test.
            Assert.AreEqual(5, Settings.Ratio_Front_Samples)
        Finally
            ' Exits whatever happened, and waits until the menu is gone and the main screen is on
            ' DCV.
            OnMenu("exit_to_main_screen")
            Harness.WaitFor(Function() Not Application.OpenForms.OfType(Of FormMenu)().Any() And Page() = "DCV", 10, "the DCV page")
        End Try
    End Sub

    <Test>
    Public Sub RatioSwitchesToRearAfterTheFrontSamplesSetInTheMenu()
        Dim cal As Calibrator.Calibrator = CType(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator)
        ' Twelve front samples with a settle count of 2 let the switch to rear come within the 20
        ' s wait.
        Settings.Ratio_Front_Samples = 12
        Settings.Ratio_Settle_Front = 2
        Try
            OpenRatioPage()
            Harness.ClickSoftKey(0)
            Harness.WaitFor(Function() Harness.Text("LabelTerm") = "REAR", 20, "rear terminals")
            ' Once REAR shows, the reading list must hold at least the 12 front samples. The count
            ' is taken on the screen's thread.
            Assert.That(Harness.OnUi(Function() cal.DMM_Reading_List.Count), Iz.GreaterThanOrEqualTo(12))
        Finally
            RatioOffOnTheFront()
        End Try
    End Sub

    <Test>
    Public Sub RearToFrontRatioIsNamedRearToFront()
        ' Small counts keep the rear-to-front switch within the 20 s wait; the mode label is the
        ' only check.
        Settings.Ratio_Front_Samples = 3
        Settings.Ratio_Settle_Front = 2
        Settings.Ratio_Settle_Rear = 2
        Try
            OpenRatioPage()
            ' On the ratio page soft key 1 starts the rear-to-front ratio, where soft key 0 starts
            ' the front-first one.
            Harness.ClickSoftKey(1)
            Harness.WaitFor(Function() Harness.Text("LabelMode") = "Ratio Rear : Front", 20, "the rear : front ratio")
        Finally
            RatioOffOnTheFront()
        End Try
    End Sub

End Class

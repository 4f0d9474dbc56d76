''' <summary>J8 thermocouple and J9 PRT, driven from the TC and PRT keys as a user does.</summary>
<TestFixture>
Public Class TemperatureTests

    Private Shared Function Unit() As Object
        ' The unit is read by reflection from the calibrator's TempUnits_Type and compared through
        ' its ToString name.
        Return Harness.Field(Harness.Field(Harness.Main, "calibrator"), "TempUnits_Type")
    End Function

    <Test>
    Public Sub ThermocoupleInKelvinTakesAManualColdJunctionAndShowsKelvin()
        Dim meter As Object = Harness.Field(Harness.Main, "calibrator")
        ' The cold-junction settings are saved so they can be put back at the end.
        Dim auto As Boolean = meter.thermocouple_auto_cj, cj As Double = meter.thermocouple_cj_temp
        Key(23, Function() MainPage() = "TC_P1", "the TC page")
        Harness.ClickSoftKey(0)
        Harness.ClickSoftKey(2)
        Harness.WaitFor(Function() Unit().ToString() = "Kelvin", 10, "kelvin")
        Harness.ClickSoftKey(2)
        Harness.ClickSoftKey(0)
        Harness.WaitFor(Function() MainPage() = "numeric_input", 10, "the cold junction entry")
        ' 296.15 K entered in kelvin is stored in °C: 296.15 - 273.15 = 23.0.
        Type(Harness.Main, "296.15")
        Harness.ClickSoftKey(5)
        Harness.WaitFor(Function() MainPage() = "TC_P1", 10, "back on the TC page")
        Assert.AreEqual(23.0, CDbl(meter.thermocouple_cj_temp), 0.000001)
        ' Entering a value by hand turns the automatic cold junction off.
        Assert.IsFalse(CBool(meter.thermocouple_auto_cj))
        Harness.Instrument("value 25")
        ' The instrument's 25 °C is shown in kelvin: 25 + 273.15 = 298.15.
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("298.15"), 10, "25 °C shown as 298.15 K")
        Assert.That(Harness.Text("LabelReading"), Does.EndWith("K"))
        Harness.ClickSoftKey(0)
        Harness.ClickSoftKey(0)
        ' The unit goes back to °C, so the later tests read in °C.
        Harness.WaitFor(Function() Unit().ToString() = "DEG_C", 10, "°C again")
        meter.thermocouple_auto_cj = auto
        meter.thermocouple_cj_temp = cj
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub EnterKeyEndsTheColdJunctionEntryAndSendsTheValue()
        Dim meter As Object = Harness.Field(Harness.Main, "calibrator")
        Dim auto As Boolean = meter.thermocouple_auto_cj, cj As Double = meter.thermocouple_cj_temp
        Key(23, Function() MainPage() = "TC_P1", "the TC page")
        Harness.ClickSoftKey(2)
        Harness.ClickSoftKey(0)
        Harness.WaitFor(Function() MainPage() = "numeric_input", 10, "the cold junction entry")
        Type(Harness.Main, "23.5")
        ' ENTER ends the entry in place of the soft key used in the test above.
        Key(5, Function() MainPage() = "TC_P1", "the entry ended by ENTER")
        ' In Like, "?" matches a single character, here the thermocouple type letter in front of
        ' 23.5.
        Harness.WaitFor(Function() Harness.InstrumentGot().Any(Function(c) c Like "RANGE:THERMOCOUPLE:? 23.5"), 10, "the cold junction sent")
        meter.thermocouple_auto_cj = auto
        meter.thermocouple_cj_temp = cj
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub PrtProbeOnAScannerChannelIsSavedAndShowsTheTemperature()
        Key(29, Function() MenuPage() = "PRT_Main", "the PRT menu")
        Choose(2)
        Key(2, Function() MenuPage() = "PRT_Config", "the probe configuration")
        Choose(3)
        Key(3, Function() MenuPage() = "PRT_Config_Input_Term", "the terminals page")
        Choose(3)
        Key(3, Function() Menu().menuPageButton.ToString() = "data_entry", "the channel entry")
        ' Channel 5 is typed into the menu's own entry field.
        Type(Menu(), "5")
        Key(3, Function() TextOf(Menu(), "Label3") = "» SCANNER [5]", "the scanner channel chosen")
        Key(4, Function() MenuPage() = "PRT_Config", "back")
        Key(4, Function() MenuPage() = "PRT_Main", "saved and back")
        ' The record written on leaving the pages holds the probe's name, its fields and scanner
        ' channel 5.
        Assert.That(IO.File.ReadAllText("/NANDFlash/Settings/probe_settings.dat"), Does.Contain("¦PROBE 2¦2¦4¦5¦IEC¦"))
        Key(3, Function() Menu() Is Nothing AndAlso Settings.prt_active, "the probe in use")
        ' 110 Ω on an IEC751 Pt100 is 25.684 °C.
        Harness.Instrument("value 110")
        ' The probe's linearisation turns the 110 on the instrument into the temperature shown.
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("25.684"), 10, "the temperature")
        Harness.ClickSoftKey(6)
        Key(4, Function() Menu() Is Nothing AndAlso Not Settings.prt_active, "the probe out of use")
        ' The changed field of probe row 4 is set back and the probe file rewritten.
        Temperature.Probe_Config_Data(4, 1) = "F"
        File_io.saveProbeSettings()
        Key(19, Function() MainPage() = "config_terminals", "the terminals page")
        Harness.ClickSoftKey(0)
        ' The terminals go back to FRONT, undoing the scanner input chosen above.
        Harness.WaitFor(Function() Harness.Text("LabelTerm") = "FRONT", 10, "front terminals")
        Harness.BackToDcv10V()
    End Sub

    <Test>
    Public Sub PrtCoefficientsReadTheSameUnderADecimalCommaCulture()
        Dim saved(9) As String, culture = Threading.Thread.CurrentThread.CurrentCulture
        ' Column 6 of the linearisation table is saved, because the default coefficients below
        ' overwrite it.
        For r As Integer = 0 To 9 : saved(r) = Temperature.Probe_Lin_Data(r, 6) : Next
        Try
            Temperature.set_default_IEC_coefficients(6)
            Temperature.set_default_ITS_coefficients(6)
            ' The ITS result is taken under the starting culture, to compare against once the
            ' culture changes.
            Dim its As Double = Temperature.PRT_to_temperature_ITS(138.5, 6)
            ' de-DE uses a comma as decimal separator, so any culture-bound conversion of the
            ' stored coefficients would change the results below.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ' 138.5055 Ω on an IEC751 Pt100 is 100 °C.
            Assert.AreEqual(100.0, Temperature.PRT_to_temperature_IEC(138.5055, 6), 0.001)
            ' The ITS result must not depend on the culture.
            Assert.AreEqual(its, Temperature.PRT_to_temperature_ITS(138.5, 6), 0.000001)
        Finally
            ' The culture and column are restored even when an assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
            For r As Integer = 0 To 9 : Temperature.Probe_Lin_Data(r, 6) = saved(r) : Next
        End Try
    End Sub

End Class

Imports System.Threading

''' <summary>J2 live reading and J5 null, through the program as Program.Main joins it.</summary>
<TestFixture>
Public Class ReadingTests

    <Test>
    Public Sub AcReadingShowsItsFrequencyAndOhmsRangesTheirMode()
        ' The frequency and value go in before the key, so the AC page opens with a signal already
        ' present.
        Harness.Instrument("freq 500000")
        Harness.Instrument("value 1")
        Harness.Instrument("key 26")
        Try
            ' 500000 Hz is shown in kHz with three decimals: 500000 / 1000 gives "500.000kHz".
            Harness.WaitFor(Function() Harness.Text("LabelFreq") = "500.000kHz", 10, "500 kHz in kHz")
            ' An AC reading is marked by a leading "~" and ends in its unit, V.
            Assert.That(Harness.Text("LabelReading"), Does.StartWith("~").And.EndWith("V"))
            Harness.Instrument("key 27")
            Harness.WaitFor(Function() Harness.Text("labelRange").Contains("2-WIRE"), 10, "2-wire ohms")
            Harness.ClickSoftKey(4)
            ' The fifth soft key, index 4, brings up a range label starting "100M".
            Harness.WaitFor(Function() Harness.Text("labelRange").StartsWith("100M"), 10, "the 100 MΩ range")
            ' The range change must not alter the 2-wire mode chosen before it.
            Assert.AreEqual("2-WIRE", Harness.Text("LabelMode"))
        Finally
            ' Frequency and value go back to 0, so later tests start from a plain DC signal.
            Harness.Instrument("freq 0")
            Harness.Instrument("value 0")
            Harness.BackToDcv10V()
        End Try
    End Sub

    <Test>
    Public Sub NullKeyNullsTheReadingOnceAlsoWhileItIsHeld()
        Harness.Instrument("value 1.5")
        ' 1.5 V on the 10 V range shows as "01.500,00": two integer digits, then thousandths after
        ' the dot and the last digits after the comma.
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("01.500,00"), 10, "the reading")
        Harness.Instrument("key 15")
        Try
            ' The null subtracts the 1.5 V standing at that moment, so the same input now reads
            ' zero.
            Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("00.000,00"), 10, "the nulled reading")
            Harness.Instrument("key 18")
            Harness.WaitFor(Function() Harness.Field(Harness.Main, "menuPage").ToString() = "config_trigger", 10, "the trigger page")
            Harness.ClickSoftKey(1)
            Harness.WaitFor(Function() Harness.Text("LabelInfoSample") = "HOLD", 10, "HOLD")
            ' The wait gives held samples time to arrive; a null applied a second time would move
            ' the reading away from zero.
            Thread.Sleep(1500)
            Assert.That(Harness.Text("LabelReading"), Does.Contain("00.000,00"))
        Finally
            ' The first trigger soft key leaves HOLD before the null is pressed off.
            Harness.ClickSoftKey(0)
            ' A second press of the null key removes the null, and the wait confirms the raw 1.5 V
            ' is back.
            Harness.Instrument("key 15")
            Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("01.500,00"), 10, "the reading without null")
            Harness.Instrument("value 0")
        End Try
    End Sub

End Class

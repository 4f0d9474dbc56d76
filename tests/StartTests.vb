Imports System.Threading

''' <summary>J1 start-up and the live reading it leads to, through the program as Program.Main joins it.</summary>
<TestFixture>
Public Class StartTests

    <Test>
    Public Sub StartsOnTheDcvPageAndShowsTheValueGivenToTheInstrument()
        ' These come from the settings loaded at start-up, before any key is pressed.
        Assert.AreEqual("8104", Settings.ModelNumber)
        Assert.AreEqual(6, Settings.PIC_VersionMajor)
        Assert.AreEqual("22", Settings.gpib_address)
        Assert.AreEqual("DCV", Harness.Field(Harness.Main, "menuPage").ToString())
        ' The fourth soft key, index 3, selects the 10 V range, so the reading below has a known
        ' format.
        Harness.ClickSoftKey(3)
        Harness.WaitFor(Function() Harness.Text("labelRange").Contains("10V DC"), 10, "the 10 V range")
        Harness.Instrument("value 1.234567")
        ' 1.234567 is rounded to five decimals: "1.234,57".
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("1.234,57"), 10, "the reading")
        Assert.That(Harness.Text("LabelReading"), Does.EndWith("V"))
        Assert.AreEqual("FRONT", Harness.Text("LabelTerm"))
        Harness.Instrument("value -2.5")
        ' A negative value keeps the two-digit integer part after its sign: -2.5 becomes
        ' "-02.500,00".
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("-02.500,00"), 10, "the new reading")
    End Sub

End Class

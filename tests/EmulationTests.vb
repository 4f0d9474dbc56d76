''' <summary>J16 remote emulation modes, switched and used through the remote link.</summary>
<TestFixture>
Public Class EmulationTests

    <TearDown>
    Public Sub Restore()
        Harness.Instrument("freq 0")
        Harness.RemoteWrite("SYSTEM:EMULATION 81XX")
        ' A remote write only queues the command, so waiting for RemoteCommandMode to read 0 shows
        ' the program has handled the switch before BackToLocal runs.
        Harness.WaitFor(Function() Calibrator.Calibrator.RemoteCommandMode = 0, 10, "the 81XX mode")
        RemoteTests.BackToLocal()
    End Sub

    <Test>
    Public Sub SwitchesTo3458AAndAnswersItsCommands()
        Harness.RemoteWrite("SYSTEM:EMULATION 3458A")
        Assert.AreEqual("3458A", RemoteTests.Ask("SYSTEM:EMULATION?"))
        Assert.AreEqual("AGILENT 3458A", RemoteTests.Ask("ID?"))
        Harness.RemoteWrite("SYSTEM:EMULATION 81XX")
        Assert.AreEqual("81XX", RemoteTests.Ask("SYSTEM:EMULATION?"))
    End Sub

    <Test>
    Public Sub The8508AAnd1281ModesTakeThe81XXCommands()
        For Each mode As String In {"8508A", "1281"}
            Harness.RemoteWrite("SYSTEM:EMULATION " & mode)
            ' The mode name is the assertion message, so a failure names which of the two modes
            ' answered otherwise.
            Assert.That(RemoteTests.Ask("*IDN?"), Does.StartWith("CYVONIA,"), mode)
        Next
    End Sub

    <Test>
    Public Sub FuncFreqIn3458AModeAnswersTheFrequencyUntilFuncDcv()
        Harness.Instrument("value 1.5")
        Harness.Instrument("freq 1000")
        Harness.RemoteWrite("SYSTEM:EMULATION 3458A")
        Harness.RemoteWrite("FUNC ACV")
        Harness.WaitFor(Function() RemoteTests.Meter().DMM_Range = 22, 10, "the instrument on range 22")
        Harness.RemoteWrite("FUNC FREQ")
        Harness.WaitFor(Function() RemoteTests.Meter().Frequency_Mode, 10, "frequency mode")
        Assert.AreEqual("1.0E3", RemoteTests.Ask("TRIG SGL"))
        Harness.RemoteWrite("FUNC DCV")
        ' The range has to change before triggering again; otherwise TRIG SGL could still answer
        ' the frequency.
        Harness.WaitFor(Function() RemoteTests.Meter().DMM_Range = 5, 10, "the instrument on range 5")
        Assert.AreEqual("1.5E0", RemoteTests.Ask("TRIG SGL"))
    End Sub

End Class

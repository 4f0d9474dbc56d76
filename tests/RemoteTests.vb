''' <summary>J15 remote control with the 81XX set, as a controlling PC drives it through the remote link.</summary>
<TestFixture>
Public Class RemoteTests

    ''' <summary>Writes a command and gives the first line answered, or Nothing.</summary>
    Friend Shared Function Ask(ByVal command As String, Optional ByVal seconds As Double = 5) As String
        ' Old answers are cleared first, so a line left by an earlier write is not taken as this
        ' command's reply.
        Harness.RemoteClear()
        Harness.RemoteWrite(command)
        Return Harness.RemoteReadLine(seconds)
    End Function

    Friend Shared Function Meter() As Calibrator.Calibrator
        ' The calibrator is read by reflection, so tests can check its state directly and not only
        ' through the screen.
        Return DirectCast(Harness.Field(Harness.Main, "calibrator"), Calibrator.Calibrator)
    End Function

    ''' <summary>LOCAL on the remote page, then the DCV key and the 10 V range, as a user takes the panel back.</summary>
    Friend Shared Sub BackToLocal()
        ' A command whose answer is already out may still be running (sending pumps the screen's
        ' messages) and sets remote mode again as it ends, so LOCAL is pressed until it holds.
        Harness.WaitFor(Function()
                            ' The seventh soft key, index 6, is LOCAL on the remote page; it is
                            ' pressed only while remote mode is still set.
                            If Meter().remoteMode Then Harness.ClickSoftKey(6)
                            Threading.Thread.Sleep(500)
                            ' Local mode counts only when the flag is clear and the REMOTE label
                            ' is hidden; the label is read on the UI thread.
                            Return Not Meter().remoteMode And Not Harness.OnUi(Function() DirectCast(Harness.Field(Harness.Main, "LabelRemoteStatus"), Control).Visible)
                        End Function, 10, "local mode")
        Harness.BackToDcv10V()
        Harness.RemoteClear()
    End Sub

    ''' <summary>
    ''' Runs after every test, so each one starts in local mode on DCV 10 V with no answers waiting.
    ''' </summary>
    <TearDown>
    Public Sub Restore()
        BackToLocal()
    End Sub

    <Test>
    Public Sub AnswersQueriesAndSendsSettingsToTheInstrument()
        Harness.Instrument("value 1.5")
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("1.500,00"), 10, "the reading")
        Assert.That(Ask("*IDN?"), Does.StartWith("CYVONIA,8104,SN00001,"))
        ' The first remote command alone puts the panel into remote, shown by the REMOTE label.
        Harness.WaitFor(Function() Harness.OnUi(Function() DirectCast(Harness.Field(Harness.Main, "LabelRemoteStatus"), Control).Visible), 10, "REMOTE on the panel")
        ' READ? answers in exponent form: 1.5 becomes "1.5E0".
        Assert.AreEqual("1.5E0", Ask("READ?"))
        ' No answer is read here; the wait on range 22 shows that the setting reached the
        ' calibrator.
        Harness.RemoteWrite("FUNC:ACV")
        Harness.WaitFor(Function() Meter().DMM_Range = 22, 10, "the instrument on range 22")
        Assert.AreEqual("ACV 1.0E+3", Ask("RANG?"))
    End Sub

    <Test>
    Public Sub CommandsWrittenTogetherAreEachCarriedOut()
        Harness.RemoteClear()
        ' Both commands go in one write, separated by CR LF, and their answers come back in the
        ' same order.
        Harness.RemoteWrite("ROUT:TERM?" & vbCrLf & "*IDN?")
        Assert.AreEqual("FRONT", Harness.RemoteReadLine())
        Assert.That(Harness.RemoteReadLine(), Does.StartWith("CYVONIA,"))
    End Sub

    <Test>
    Public Sub CommandsThePanelCarriesOutAreAnsweredWithStarZero()
        Harness.Instrument("value 1.5")
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("1.500,00"), 10, "the reading")
        ' CALC:NULL is handled by the panel, which answers "*0" and stores a nonzero null in this
        ' entry of the null settings.
        Assert.AreEqual("*0", Ask("CALC:NULL"))
        Assert.AreNotEqual(0.0, Settings.null_settings(3, 0, 0))
        Assert.AreEqual("*0", Ask("CALC:NULL CLEAR"))
        Assert.AreEqual(0.0, Settings.null_settings(3, 0, 0))
    End Sub

    <Test>
    Public Sub XcurrentAcSelectsTheAcShunt()
        Harness.RemoteWrite("FUNC:XCURRENT:AC")
        ' FUNC:XCURRENT:AC both sets range 19 and turns shunt mode on.
        Harness.WaitFor(Function() Meter().DMM_Range = 19 And Settings.Shunt_Mode, 10, "the AC shunt on range 19")
        Assert.AreEqual("XCURR AC 1.0E+0", Ask("RANG?"))
        Harness.RemoteWrite("FUNC:DCV")
        ' FUNC:DCV goes back to range 5 and must also clear shunt mode.
        Harness.WaitFor(Function() Meter().DMM_Range = 5 And Not Settings.Shunt_Mode, 10, "DCV again")
    End Sub

    <Test>
    Public Sub RtdProbeTakesOnlyTheProbesThereAre()
        Assert.AreEqual("0", Ask("RTD:PROB?"))
        ' 7 is refused and the stored probe stays 0; 6 is accepted, and 0 sets it back.
        Harness.RemoteWrite("RTD:PROB 7")
        Assert.AreEqual("0", Ask("RTD:PROB?"))
        Harness.RemoteWrite("RTD:PROB 6")
        Assert.AreEqual("6", Ask("RTD:PROB?"))
        Harness.RemoteWrite("RTD:PROB 0")
        Assert.AreEqual("0", Ask("RTD:PROB?"))
    End Sub

    <Test>
    Public Sub NoEmptyLineComesBackAmongTheAnswers()
        ' The count is reset, so only empty lines from this test's answers are counted.
        Harness.EmptyRemoteLines = 0
        For i As Integer = 1 To 20
            ' Writes alternate between ACV and DCV, so each RANG? follows a function change.
            Harness.RemoteWrite(If(i Mod 2 = 0, "FUNC:DCV", "FUNC:ACV"))
            Ask("RANG?")
        Next
        ' The pause lets any late line arrive before the count is checked.
        Threading.Thread.Sleep(500)
        Assert.AreEqual(0, Harness.EmptyRemoteLines)
    End Sub

    <Test>
    Public Sub FuncTcSendsTheStoredThermocoupleType()
        Harness.RemoteWrite("TC:TYPE J")
        Harness.WaitFor(Function() Meter().thermocouple_type = "J", 10, "type J")
        ' Only commands sent after this point are checked, so the TC:TYPE command above is not
        ' counted.
        Dim before As Integer = Harness.InstrumentGot().Length
        Harness.RemoteWrite("FUNC:TC")
        Harness.WaitFor(Function() Meter().DMM_Range = 64, 10, "the thermocouple range")
        Dim sent As String() = Harness.InstrumentGot().Skip(before).Where(Function(c) c.StartsWith("RANGE:THERMOCOUPLE:")).ToArray()
        ' At least one thermocouple range command must have gone out, and every one of them must
        ' carry the stored type J.
        Assert.IsTrue(sent.Length > 0 And sent.All(Function(c) c.StartsWith("RANGE:THERMOCOUPLE:J ")), String.Join(", ", sent))
        Assert.AreEqual("J", Ask("TC:TYPE?"))
    End Sub

    <Test>
    Public Sub TInManualTriggerAnswersANewReading()
        Harness.Instrument("value 1.5")
        Harness.WaitFor(Function() Harness.Text("LabelReading").Contains("1.500,00"), 10, "the reading")
        ' In manual trigger the reading is not renewed by itself; the value changes to 3.3 only
        ' after the switch.
        Harness.RemoteWrite("TRIG:MANUAL")
        Harness.WaitFor(Function() Meter().trigger_Mode = Calibrator.Calibrator.TriggerMode.Trigger_Manual, 10, "manual trigger")
        Harness.Instrument("value 3.3")
        Threading.Thread.Sleep(1000)
        Try
            ' "t" must trigger a new reading, so the answer is 3.3E0 and not the 1.5 taken before.
            Assert.AreEqual("3.3E0", Ask("t"))
        Finally
            ' Auto trigger is restored even when the assertion fails, so later tests keep live
            ' readings.
            Harness.RemoteWrite("TRIG:AUTO")
            Harness.WaitFor(Function() Meter().trigger_Mode = Calibrator.Calibrator.TriggerMode.Trigger_Auto, 10, "auto trigger")
        End Try
    End Sub

    <Test>
    Public Sub SignalQueryReachesItsHandler()
        Assert.AreEqual("ACV", Ask("ROUT:SIGN:FREQ?"))
    End Sub

    <Test>
    Public Sub OneLetterCommandIsPassedOnAndAnswered()
        Assert.AreEqual("*0", Ask("Q"))
    End Sub

    <Test>
    Public Sub DisplayMessageShowsTheWholeMessage()
        Harness.RemoteWrite("DISP:MSG:START TESTING")
        ' The open message form is found on the UI thread; its label must hold the whole text,
        ' including the part after the space.
        Harness.WaitFor(Function() Harness.OnUi(Function() Application.OpenForms.OfType(Of FormMessage)().Any(Function(f) DirectCast(Harness.Field(f, "labelMessage"), Control).Text = "START TESTING")), 10, "the message")
    End Sub

    <Test>
    Public Sub SimulatedColdJunctionTakesTheTemperatureBeforeItsUnit()
        ' The cold-junction settings are saved, because the simulate command changes them.
        Dim cj As Double = Meter().thermocouple_cj_temp, auto As Boolean = Meter().thermocouple_auto_cj
        Try
            Harness.RemoteWrite("TC:RJUN:SIM 24 C")
            ' "24 C" gives the number before the unit, and 24 is the value that must be stored.
            Harness.WaitFor(Function() Meter().thermocouple_cj_temp = 24, 10, "the cold junction at 24")
        Finally
            ' Both settings are written back directly on the calibrator and not sent through the
            ' remote link.
            Meter().thermocouple_cj_temp = cj : Meter().thermocouple_auto_cj = auto
        End Try
    End Sub

End Class

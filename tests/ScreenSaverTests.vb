Imports System.Drawing
Imports System.Reflection

''' <summary>J17 screen saver, through the program as Program.Main joins it.</summary>
<TestFixture>
Public Class ScreenSaverTests

    ''' <summary>
    ''' Controls belong to the UI thread, so the colour is read through OnUi.
    ''' </summary>
    Private Shared Function BackColour(ByVal control As String) As Color
        Return Harness.OnUi(Function() DirectCast(Harness.Field(Harness.Main, control), Control).BackColor)
    End Function

    <Test>
    Public Sub SaverDimsAfterTheTimeOutKeepsItsColoursAndAKeyWakesIt()
        ' The backlight timer's tick, as when the hour of the time-out has run.
        Harness.OnUi(Function() GetType(MainForm).GetMethod("TimerSave_Tick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(Harness.Main, {Nothing, EventArgs.Empty}))
        ' While the saver is active, the panel and the range label take LightSteelBlue as their
        ' back colour.
        Try
            Harness.WaitFor(Function() CBool(Harness.Field(Harness.Main, "ScreenSave_Active")), 10, "the saver")
            Assert.AreEqual(Color.LightSteelBlue, BackColour("panelFunctions"))
            Assert.AreEqual(Color.LightSteelBlue, BackColour("labelRange"))
        Finally
            ' Any front-panel key should wake the screen; sending the key in Finally means a
            ' failed check still leaves the screen awake.
            Harness.Instrument("key 17")
            Harness.WaitFor(Function() Not CBool(Harness.Field(Harness.Main, "ScreenSave_Active")), 10, "the screen woken")
        End Try
        ' Waking restores the normal back colour, and the page is still DCV as before the saver.
        Assert.AreEqual(Settings.TransBlueColour, BackColour("panelFunctions"))
        Assert.AreEqual("DCV", Harness.Field(Harness.Main, "menuPage").ToString())
    End Sub

End Class

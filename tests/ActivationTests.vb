Imports System.IO
Imports System.Reflection

''' <summary>J14: the evaluation lock stays in force; nothing here unlocks the unit.</summary>
<TestFixture>
Public Class ActivationTests

    ''' <summary>
    ''' The stored lock record that the startup activation load reads; both tests put it back as
    ''' they found it.
    ''' </summary>
    Private Const ActivationFile As String = "/NANDFlash/Settings/system_settings.dat"

    <Test>
    Public Sub EvaluationCountsFromTheStoredLockDateAndForcesTheUnlockPageWhenExpired()
        Harness.WaitFor(Function() File.Exists(ActivationFile), 15, "the activation file this fresh start writes")
        Dim stored As String = File.ReadAllText(ActivationFile)
        Try
            ' A fresh start has written a locked record with a 65-day period, stamped with today's
            ' date in the mm/dd/yy form that Program gives.
            Assert.That(stored, Does.StartWith("True¦1234¦65¦" & Program.GetDatestring_mm_dd_yy()))
            File_io.load_activation_data()
            Assert.AreEqual(65, Settings.activation_get_days_remaining())
            ' Backdating the lock date by 70 days against a 65-day period leaves 65 − 70 = −5
            ' days, which the next assertion checks after reloading.
            File.WriteAllText(ActivationFile, "True¦1234¦65¦" & Now.AddDays(-70).ToString("MM\/dd\/yy") & vbCrLf)
            File_io.load_activation_data()
            Assert.AreEqual(-5, Settings.activation_get_days_remaining())
            ' check_activation is private, so it is called by reflection on the screen's thread;
            ' with −5 days it takes the expired branch and opens the UNLOCK page of the service
            ' menu.
            Harness.OnUi(Function() GetType(MainForm).GetMethod("check_activation", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Harness.Main, Nothing))
            Harness.WaitFor(Function() MenuTests.Menu() IsNot Nothing AndAlso MenuTests.Field("settingPage").ToString() = "ActivationCode", 15, "the unlock page")
            MenuTests.SoftKey(6)
            ' Soft key 6 leaves PanelInput showing, so an expired unit cannot cancel out of the
            ' unlock page.
            Assert.IsTrue(Harness.OnUi(Function() DirectCast(MenuTests.Field("PanelInput"), Control).Visible), "cancel refused")
            Assert.IsTrue(Settings.DMM_locked)
            MenuTests.CloseMenu()
        Finally
            ' The Finally restores the original record and reloads it, so later tests start from
            ' the fresh lock.
            File.WriteAllText(ActivationFile, stored)
            File_io.load_activation_data()
        End Try
    End Sub

    <Test>
    Public Sub WrongUnlockAndExtensionCodesAreRefusedAndTheUnitStaysLocked()
        Harness.WaitFor(Function() File.Exists(ActivationFile), 15, "the activation file")
        Dim stored As String = File.ReadAllText(ActivationFile)
        MenuTests.OpenMenu()
        ' On the opened menu, soft key 3 is the UNLOCK entry while the unit is locked.
        Assert.AreEqual("UNLOCK", Harness.OnUi(Function() MenuTests.SoftKeyControl(3).Text))
        MenuTests.SoftKey(3)
        Harness.WaitFor(Function() MenuTests.Field("settingPage").ToString() = "ActivationCode", 10, "the unlock page")
        MenuTests.Keys(15, 16, 17)
        Harness.WaitFor(Function() MenuTests.Input() = "123", 10, "the unlock code typed")
        MenuTests.SoftKey(5)
        MenuTests.Keys(28, 27, 26, 11, 11, 11, 15)
        Harness.WaitFor(Function() MenuTests.Input() = "980001", 10, "the extension code typed")
        MenuTests.SoftKey(5)
        ' After both wrong codes the page, the lock and the 65-day period are all unchanged.
        Assert.AreEqual("ActivationCode", MenuTests.Field("settingPage").ToString())
        Assert.IsTrue(Settings.DMM_locked)
        Assert.AreEqual(65, Settings.DMM_lock_period_days)
        MenuTests.SoftKey(6)
        MenuTests.CloseMenu()
        ' The refused codes leave the stored record byte for byte the same.
        Assert.AreEqual(stored, File.ReadAllText(ActivationFile))
    End Sub

End Class

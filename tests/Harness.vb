Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Collections

''' <summary>
''' Starts the program once for all tests as the README's start command does: the two links as pty
''' pairs, the instrument stand-in on COM6, and Program.Main on its own thread in the run folder.
''' </summary>
<SetUpFixture>
Public Class Harness
    Public Shared Top As String
    Public Shared RunDir As String
    Public Shared Main As MainForm
    Private Shared stand_in As Process
    Private Shared links As New List(Of Process)
    Private Shared remote As FileStream

    <OneTimeSetUp>
    Public Sub Start()
        Top = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", ".."))
        RunDir = Path.Combine(Top, "run-tests")
        For Each d As String In {"/NANDFlash/Settings", "/NANDFlash/Languages", "/NANDFlash/SpecUncert", "/NANDFlash/CalBackup", "/NANDFlash/CalHistory", "/USBDisk", RunDir}
            Directory.CreateDirectory(d)
        Next
        File.Copy(Path.Combine(Top, "src", "SpecUncert", "8104_Specifications.spec"), "/NANDFlash/SpecUncert/8104_Specifications.spec", True)
        For Each f As String In Directory.GetFiles("/NANDFlash/Settings")
            File.Delete(f)
        Next
        ' A stored GPIB address that is no number, as a corrupted file holds: the start goes on with 22.
        File.WriteAllText("/NANDFlash/Settings/setting_gpib.dat", "2x")
        For Each f As String In {"COM6", "COM6.dev", "COM2", "REMOTE", "coredll.clock"}
            File.Delete(Path.Combine(RunDir, f))
        Next
        links.Add(Launch("socat", "pty,link=COM6,raw,echo=0 pty,link=COM6.dev,raw,echo=0", False))
        links.Add(Launch("socat", "pty,link=COM2,raw,echo=0 pty,link=REMOTE,raw,echo=0", False))
        WaitFor(Function() File.Exists(Path.Combine(RunDir, "COM6.dev")) And File.Exists(Path.Combine(RunDir, "REMOTE")), 10)
        stand_in = Launch("mono", Path.Combine(TestContext.CurrentContext.TestDirectory, "Instrument.exe") & " COM6.dev", True)
        AddHandler stand_in.ErrorDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then received.Enqueue(e.Data)
        stand_in.BeginErrorReadLine()
        remote = New FileStream(Path.Combine(RunDir, "REMOTE"), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Dim reader As New Thread(AddressOf ReadRemote) With {.IsBackground = True}
        reader.Start()
        Environment.CurrentDirectory = RunDir
        Dim ui As New Thread(AddressOf Program.Main)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        WaitFor(Function() OpenMain() IsNot Nothing, 90)
        Main = OpenMain()
        WaitFor(Function() Main.IsHandleCreated, 30)
    End Sub

    <OneTimeTearDown>
    Public Sub [Stop]()
        For Each p As Process In links.Concat({stand_in})
            If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
        Next
    End Sub

    Private Shared Function Launch(ByVal file As String, ByVal args As String, ByVal input As Boolean) As Process
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = RunDir, .RedirectStandardInput = input, .RedirectStandardError = input}
        Return Process.Start(info)
    End Function

    Private Shared Function OpenMain() As MainForm
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is MainForm Then Return DirectCast(f, MainForm)
        Next
        Return Nothing
    End Function

    ''' <summary>A line to the instrument stand-in: value, freq, key or line.</summary>
    Public Shared Sub Instrument(ByVal line As String)
        stand_in.StandardInput.WriteLine(line)
        stand_in.StandardInput.Flush()
    End Sub

    Private Shared received As New Concurrent.ConcurrentQueue(Of String)

    ''' <summary>The commands the instrument stand-in was sent, all but the status request U.</summary>
    Public Shared Function InstrumentGot() As String()
        Return received.ToArray()
    End Function

    ''' <summary>Waits until the condition holds, or fails the test after the given seconds.</summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Double, Optional ByVal what As String = "condition")
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until Try_(condition)
            If DateTime.Now > until Then Assert.Fail("timed out waiting for " & what)
            Thread.Sleep(100)
        Loop
    End Sub

    Private Shared Function Try_(ByVal condition As Func(Of Boolean)) As Boolean
        Try
            Return condition()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Runs on the screen's thread and returns what the function gives.</summary>
    Public Shared Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return DirectCast(Main.Invoke(f), T)
    End Function

    ''' <summary>A private field of an object, such as a label of the main screen.</summary>
    Public Shared Function Field(ByVal owner As Object, ByVal name As String) As Object
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim t As Type = owner.GetType()
        Do
            ' A WithEvents control keeps its value in a field named with a leading underscore.
            Dim fi As FieldInfo = If(t.GetField(name, flags), t.GetField("_" & name, flags))
            If fi IsNot Nothing Then Return fi.GetValue(owner)
            t = t.BaseType
        Loop While t IsNot Nothing
        Throw New MissingFieldException(owner.GetType().Name, name)
    End Function

    ''' <summary>Clicks soft key n (0-6) of the main screen's bottom bar.</summary>
    Public Shared Sub ClickSoftKey(ByVal n As Integer)
        OnUi(Function() GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(DirectCast(Field(Main, "menuButtons"), Control())(n), {EventArgs.Empty}))
    End Sub

    ''' <summary>The DCV key and the 10 V soft key, as each test leaves the panel.</summary>
    Public Shared Sub BackToDcv10V()
        ' On the DCV page the key changes nothing to wait for, and when handled late it would end
        ' the shunt mode the next test has set.
        If Field(Main, "menuPage").ToString() <> "DCV" Then
            Instrument("key 25")
            WaitFor(Function() Field(Main, "menuPage").ToString() = "DCV", 10, "the DCV page")
        End If
        ClickSoftKey(3)
        WaitFor(Function() Text("labelRange").Contains("10V DC"), 10, "the 10 V range")
    End Sub

    ''' <summary>The text of a private control of the main screen, read on its thread.</summary>
    Public Shared Function Text(ByVal control As String) As String
        Return OnUi(Function() DirectCast(Field(Main, control), Control).Text)
    End Function

    ''' <summary>Writes a command line to the remote link, as a controlling PC does.</summary>
    Public Shared Sub RemoteWrite(ByVal line As String)
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(line & vbCrLf)
        remote.Write(bytes, 0, bytes.Length)
        remote.Flush()
    End Sub

    ''' <summary>The next line the program wrote on the remote link, or Nothing after the given seconds.</summary>
    Public Shared Function RemoteReadLine(Optional ByVal seconds As Double = 5) As String
        Dim line As String = Nothing
        If remoteLines.TryTake(line, TimeSpan.FromSeconds(seconds)) Then Return line
        Return Nothing
    End Function

    ''' <summary>Forgets what the program wrote on the remote link so far.</summary>
    Public Shared Sub RemoteClear()
        Dim line As String = Nothing
        Do While remoteLines.TryTake(line)
        Loop
    End Sub

    Private Shared remoteLines As New Concurrent.BlockingCollection(Of String)

    ''' <summary>How many empty lines the program wrote on the remote link.</summary>
    Public Shared EmptyRemoteLines As Integer

    Private Shared Sub ReadRemote()
        ' A stream of its own: Mono's FileStream buffers 8 bytes even at buffer size 1, and a
        ' write on the same stream throws away what it had read ahead.
        Dim input As New FileStream(remote.Name, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Global.Instrument.Instrument.ReadLines(input, Sub(line) If line = "" Then Interlocked.Increment(EmptyRemoteLines) Else remoteLines.Add(line))
    End Sub
End Class

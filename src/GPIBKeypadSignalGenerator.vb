' Holds the front-panel timer handlers of MainForm together with small helper classes for a GPIB
' serial adapter, keypad entry and a network signal generator. TimerSample counts down to the next
' sample, and TimerSave turns the screensaver on through SetScreenSave. SetScreenSave sets
' ScreenSave_Active, sends a command to the calibrator, recolours the display and then rebuilds
' the menu. GPIBControl opens its serial port in the constructor, so read, readValue and
' gpib_write depend on that open port. MiniCircuitsSSG sends each setting as an HTTP request to
' the address held in Settings, and remembers the last frequency and level so that repeated values
' are not sent.
Imports Microsoft.WindowsCE.Forms
Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Enum RemoteFunctions
        None
        TC
        PRT
        pA
        High_Res
        Shunt_Mode_DC
        Shunt_Mode_AC
        SetMathsDisplay
        DCV
        Configure_Backlight
        Activate_Screensaver
        SetDisplayTriggerMode
        Set_Remote
    End Enum

    Private Delegate Sub SerialCommandCallback(ByVal e As SerialInputEventArgs)
    Private Delegate Sub SerialCommandCallback_remote(ByVal e As SerialInputEventArgs)

    Public Enum menuPages
        DCV
        ACV
        RES2_P1
        RES2_P2
        RES4_P1
        RES4_P2
        RESE_P1
        RESE_P2
        DCI_P1
        DCI_P2
        DCI_P3
        ACI_P1
        ACI_P2
        FREQ
        PRT
        TC_P1
        TC_P2
        TC_CJ
        Pressure
        shunt_mode
        config_general
        config_ac
        config_res_2
        config_res_4
        config_digits
        config_filter_P1
        config_filter_P2
        config_trigger
        config_terminals
        config_null
        calibration_menu
        numeric_input
        Remote
        config_ohmscomp
        config_frequencyTechnique
        config_ratio
        config_tempunits
        config_tc_types_P1
        config_tc_types_P2
    End Enum

#End Region

    Private Sub TimerSample_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSample.Tick
        ' Any exception raised while updating the countdown is caught and dropped here, so it does
        ' not leave the timer event.
        Try

        time_until_sample = time_until_sample + 1

#Region "count down seconds till next sample taken"
        ' The countdown length depends on the filter mode: 4, 8, 16, 32 or 64 ticks. For example,
        ' with filt_med and time_until_sample at 3, the text is "5". A filter mode not listed here
        ' leaves countdown_string as it was.
        Select Case (calibrator.DMM_Filter)
            Case Calibrator.filtermodes.filt_high
                countdown_string = (4 - time_until_sample).ToString()
            Case Calibrator.filtermodes.filt_med
                countdown_string = (8 - time_until_sample).ToString()
            Case Calibrator.filtermodes.filt_low
                countdown_string = (16 - time_until_sample).ToString()
            Case Calibrator.filtermodes.filt_vlow
                countdown_string = (32 - time_until_sample).ToString()
            Case Calibrator.filtermodes.filt_slow
                countdown_string = (64 - time_until_sample).ToString()
        End Select
        ' Auto trigger shows "SMPL:5s". Otherwise the label changes only while a triggered reading
        ' is pending ("TRG:5s"), and in every other case it keeps its old text.
        If (calibrator.trigger_Mode = Calibrator.TriggerMode.Trigger_Auto) Then
            countdown_string = "SMPL:" + countdown_string + "s"
            LabelInfoSample.Text = countdown_string
        ElseIf (calibrator.get_next_reading) Then
            countdown_string = "TRG:" + countdown_string + "s"
            LabelInfoSample.Text = countdown_string
        End If
        LabelInfoSample.Refresh()
#End Region

        ' Pumps pending window messages so the refreshed label is painted during the tick.
        Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TimerSave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSave.Tick
        'screen blanking
        If (Not ScreenSave_Active And listenToSerialInput) Then
            If (Not ImageHV.Visible) Then
                If (TimerSave.Interval >= Settings.hour_to_ms(1)) Then
                    FormMessage.ShowAutoCloseMessage("Screensaver Starting...Press Any Key To Activate", 2, True, 700, 80)
                    Application.DoEvents()
                    SetScreenSave(True)
                    Application.DoEvents()
                    ' The timer is switched off once the screensaver is on, so the start message
                    ' is not shown again on later ticks.
                    TimerSave.Enabled = False
                End If
            End If
        End If
    End Sub

    ' Sets whether Screen Saver Active or not and updates the colour of various labels
    ' depending on the screen saver state or range
    Public Sub SetScreenSave(ByVal SetState As Boolean)
        ScreenSave_Active = SetState
        ' One command is sent to the calibrator when the screensaver turns on and another when it
        ' turns off, before any recolouring.
        If ScreenSave_Active Then
            calibrator.send_command("B0", True)
        Else
            calibrator.send_command("B1", True)
        End If
        Dim ColourScreenSaver As Color
        ' Accent colour cases: active with an electrometer range gives LightGreen, and active
        ' otherwise gives LightSteelBlue. Inactive with an electrometer range gives Green, and
        ' inactive otherwise gives Settings.TransBlueColour.
        If ScreenSave_Active Then
            If CalibratorLimits.IsElectrometerRange(calibrator.DMM_Range) Then
                ColourScreenSaver = Color.LightGreen
            Else
                ColourScreenSaver = Color.LightSteelBlue
            End If
        Else
            If CalibratorLimits.IsElectrometerRange(calibrator.DMM_Range) Then
                ' Colourise to Green
                ColourScreenSaver = Color.Green
            Else
                ColourScreenSaver = Settings.TransBlueColour
            End If
        End If

        ' When the screensaver is off, reading text is black and maths/memory text is DarkGreen.
        ' When it is on, the same labels take LightSteelBlue (electrometer range) or the accent
        ' colour.
        If Not ScreenSave_Active Then
            'Set the Text lables to Black
            LabelReading.ForeColor = Color.Black
            LabelFreq.ForeColor = Color.Black
            LabelMode.ForeColor = Color.Black
            Label_Info_Data_1.ForeColor = Color.Black
            Label_Info_Data_2.ForeColor = Color.Black
            Label_Info_Data_3.ForeColor = Color.Black
            Label_Info_Data_4.ForeColor = Color.Black
            LabelMathsSettings.ForeColor = Color.DarkGreen
            LabelMemInfo1.ForeColor = Color.DarkGreen
        Else
            If CalibratorLimits.IsElectrometerRange(calibrator.DMM_Range) Then
                'Set the Text lables to LightSteelBlue
                LabelReading.ForeColor = Color.LightSteelBlue
                LabelFreq.ForeColor = Color.LightSteelBlue
                LabelMode.ForeColor = Color.LightSteelBlue
                Label_Info_Data_1.ForeColor = Color.LightSteelBlue
                Label_Info_Data_2.ForeColor = Color.LightSteelBlue
                Label_Info_Data_3.ForeColor = Color.LightSteelBlue
                Label_Info_Data_4.ForeColor = Color.LightSteelBlue
                LabelMathsSettings.ForeColor = Color.LightSteelBlue
                LabelMemInfo1.ForeColor = Color.LightSteelBlue
            Else
                LabelReading.ForeColor = ColourScreenSaver
                LabelFreq.ForeColor = ColourScreenSaver
                LabelMode.ForeColor = ColourScreenSaver
                Label_Info_Data_1.ForeColor = ColourScreenSaver
                Label_Info_Data_2.ForeColor = ColourScreenSaver
                Label_Info_Data_3.ForeColor = ColourScreenSaver
                Label_Info_Data_4.ForeColor = ColourScreenSaver
                LabelMathsSettings.ForeColor = ColourScreenSaver
                LabelMemInfo1.ForeColor = ColourScreenSaver
            End If

        End If

        ' The panels, headers and status labels below take the accent colour in every state.
        Panel1.BackColor = ColourScreenSaver
        panelFunctions.BackColor = ColourScreenSaver
        labelRange.BackColor = ColourScreenSaver
        LabelTerm.ForeColor = ColourScreenSaver
        LabelAuto.ForeColor = ColourScreenSaver
        LabelNull.ForeColor = ColourScreenSaver
        LabelLOI.ForeColor = ColourScreenSaver
        LabelRemoteStatus.ForeColor = ColourScreenSaver
        lblGPIBAddr.ForeColor = ColourScreenSaver
        LabelIntTemp.ForeColor = ColourScreenSaver

        Label_Info_Header_1.ForeColor = ColourScreenSaver
        Label_Info_Header_2.ForeColor = ColourScreenSaver
        Label_Info_Header_3.ForeColor = ColourScreenSaver
        Label_Info_Header_4.ForeColor = ColourScreenSaver
        Label25.ForeColor = ColourScreenSaver

        Panel_Info_1.BackColor = ColourScreenSaver
        Panel_Info_2.BackColor = ColourScreenSaver
        Panel_Info_3.BackColor = ColourScreenSaver
        Panel_Info_4.BackColor = ColourScreenSaver
        PanelMem.BackColor = ColourScreenSaver
        labelInfo.ForeColor = ColourScreenSaver
        LabelInfoFilter.ForeColor = ColourScreenSaver
        LabelInfoDigit.ForeColor = ColourScreenSaver
        LabelInfoSample.ForeColor = ColourScreenSaver
        Label19.BackColor = ColourScreenSaver
        Label20.BackColor = ColourScreenSaver
        Label22.BackColor = ColourScreenSaver
        PanelMaths.BackColor = ColourScreenSaver
        LabelMathsHeader.ForeColor = ColourScreenSaver
        PanelSaver.Visible = ScreenSave_Active
        ' Image_Shunt is changed only in shunt mode. Outside it, its visibility is left as it was.
        If Settings.Shunt_Mode Then
            Image_Shunt.Visible = ScreenSave_Active
        End If

        ' The menu is rebuilt and redrawn after every change of state, so it picks up the new
        ' colours.
        InitialiseMenu()
        UpdateMenuDisplay()
    End Sub

    Private Sub LabelNull_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelNull.ParentChanged

    End Sub

#Region "Screen blanking"

    Public Sub ClearScreen(ByVal enable As Boolean)
        ' Enabling stretches PanelBlank to 1280 by 384 and records the start time that
        ' timerPanelBlank compares against.
        If enable Then
            PanelBlank.Visible = True
            PanelBlank.Height = 384
            PanelBlank.Width = 1280
            timeBlankStart = DateTime.Now
            timerPanelBlank.Enabled = True
        Else
            PanelBlank.Visible = False
        End If
    End Sub

    Private Sub timerPanelBlank_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerPanelBlank.Tick
        ' One hour after ClearScreen(True), the blank panel is hidden. Both this timer and
        ' TimerSave are then stopped.
        If Date.Now > timeBlankStart.AddHours(1) Then
            PanelBlank.Visible = False
            timerPanelBlank.Enabled = False
            TimerSave.Enabled = False
        End If
    End Sub

#End Region

End Class

#Region "GPIBControl"
''' <summary>
''' Wraps a serial port that talks to a GPIB adapter. The "++" lines are adapter commands, and other
''' lines are passed on to the instrument.
''' </summary>
Class GPIBControl
    Private port As SerialPort

    Public Sub New()
        ' If the first initialisation throws, the port is closed and initialisation is tried once
        ' more after a one-second pause. A second failure only shows a message.
        Try
            initialise_device()
        Catch ex As Exception
            Try
                ' The port the failed attempt opened is closed, so that the retry can open it.
                close()
                Thread.Sleep(1000)
                initialise_device()
            Catch innerEx As Exception
                FormMessage.ShowMessage("Could not initialise GPIB.", 80)
            End Try
        End Try
    End Sub

    Public Sub initialise_device()

        FormMessage.ShowAutoCloseMessage("Initialising GPIB...", 1, True, 600, 80)
        Dim resp As String = ""
        port = New SerialPort(Settings.GPIBSerialportName)
        ' Every WriteLine ends in a carriage return. A ReadLine that gets no reply within 10
        ' seconds throws a TimeoutException, and that exception drives the retry in New.
        port.BaudRate = 9600
        port.NewLine = vbCr
        port.ReadTimeout = 10000
        port.Open()
        port.WriteLine("++addr 22")
        port.WriteLine("++addr")
        port.WriteLine("++read eoi")
        ' The reply read here answers the bare "++addr" query and is shown to the user as the
        ' address in use.
        resp = port.ReadLine()
        FormMessage.ShowAutoCloseMessage("Commmunicating with address " + resp, 1, True, 600, 80)
    End Sub

    Public Sub close()
        If port IsNot Nothing Then
            If port.IsOpen Then port.Close()
        End If
    End Sub

    Function readStableValue() As Decimal
        ' The first reading is a baseline. Up to 10 more readings follow, so at most 11 readings
        ' are taken.
        Dim ReadingAccuracy As Decimal = 0.01D
        Dim read_attempts As Integer = 0
        Dim max_attempts As Integer = 10
        Dim last_value As Decimal = Decimal.MaxValue
        Dim current_value As Decimal = readValue()

        While (read_attempts < max_attempts)
            last_value = current_value
            current_value = readValue()
            read_attempts += 1
            Try
                ' The loop stops when a reading is zero or the relative change is under 1%. For
                ' example, last 10.00 and current 10.05 gives 0.05 / 10.05 ≈ 0.005, which stops
                ' the loop. OrElse skips the division when current is zero. An exception from the
                ' division is swallowed, and the loop goes on.
                If current_value = 0 OrElse (Math.Abs(last_value - current_value) / Math.Abs(current_value)) < ReadingAccuracy Then
                    Exit While
                End If
            Catch

            End Try
        End While
        ' If the readings never settle, the result is the tenth follow-up reading.
        Return current_value
    End Function


    Function readValue() As Decimal
        ' Two failures are kept apart: a reply that cannot be parsed becomes 0, which
        ' readStableValue treats as settled, while a failed port read is passed to the caller.
        Try
            Dim resp As String = read()
            Try
                ' The reply is parsed as a Double and then converted to Decimal. A value too large
                ' for Decimal throws, is caught and becomes 0.
                Return CDec(Double.Parse(resp))
            Catch ex As Exception
                Return 0
            End Try

        Catch ex As Exception
            ' A read that times out or fails is no reading: the caller is told.
            Throw
        End Try
    End Function

    Function read() As String
        ' Asks the instrument for a measurement, then tells the adapter to read the reply up to
        ' EOI. ReadLine blocks for up to the 10-second timeout.
        port.WriteLine("READ?")
        port.WriteLine("++read eoi")
        Return port.ReadLine()
    End Function


    ''' <summary>
    ''' Sends the command unchanged, ending with the port's carriage return.
    ''' </summary>
    Sub gpib_write(ByVal gpibCommand As String)
        port.WriteLine(gpibCommand)
    End Sub

End Class
#End Region

#Region "KeypadInput"

''' <summary>
''' Collects keypad presses into a sign, a digit string, a prefix and a unit. ToString joins them in
''' that order.
''' </summary>
Public Class KeypadInput
    Private Const MAXDIGITS As Integer = 10

    Public negative As Boolean = False
    Public digits As String = ""
    Public unit As String = ""
    Public prefix As String = ""

    Public Sub clear()
        negative = False
        digits = ""
        unit = ""
        prefix = ""
    End Sub

    Public Sub backspace()
        ' Only the last digit is removed. The sign, prefix and unit stay unchanged.
        If digits.Length > 0 Then digits = digits.Remove(digits.Length - 1, 1)
    End Sub

    Public Sub add(ByVal item As String)
        ' The digit test is a substring check, so it runs before the unit and prefix checks. An
        ' item matching none of the three is ignored.
        If "-01234567890.".Contains(item) Then
            add_digit(item)
        ElseIf CalibratorLimits.units.Contains(item) Then
            add_unit(item)
        ElseIf Formatting.prefixes.Contains(item) Then
            add_prefix(item)
        End If
    End Sub

    Public Sub add_digit(ByVal digit As String)
        If digit.Equals("-") Then
            ' The minus key flips the sign instead of adding a character, so the sign always comes
            ' first in ToString.
            negative = Not negative
        Else
            digits += digit
        End If
    End Sub

    Public Sub add_unit(ByVal new_unit As String)
        ' Repeated ohm presses cycle through Ohm, Ohm4W, OhmAct and back to Ohm, so ohm units are
        ' never cleared by pressing again. From no unit or another unit, an ohm press selects Ohm.
        If (new_unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.Ohm)) AndAlso unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.Ohm))) Then
            unit = CalibratorLimits.unitString(CalibratorLimits.unit.Ohm4W)
        ElseIf (new_unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.Ohm)) AndAlso unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.Ohm4W))) Then
            unit = CalibratorLimits.unitString(CalibratorLimits.unit.OhmAct)
        ElseIf (new_unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.Ohm)) AndAlso unit.Equals(CalibratorLimits.unitString(CalibratorLimits.unit.OhmAct))) Then
            unit = CalibratorLimits.unitString(CalibratorLimits.unit.Ohm)
        ElseIf unit.Equals(new_unit) Then
            ' If the same button is pressed, act as a toggle and deselect the unit
            unit = ""
        Else
            unit = new_unit
        End If
    End Sub

    ' If the same button is pressed, act as a toggle and deselect the prefix
    Public Sub add_prefix(ByVal new_prefix As String)
        If prefix.Equals(new_prefix) Then
            prefix = ""
        Else
            prefix = new_prefix
        End If
    End Sub

    Public Overrides Function ToString() As String
        ' For example, negative True and digits "12.5" give "-12.5", followed by any prefix and
        ' unit.
        Return If(negative, "-", "") & digits & prefix & unit
    End Function

End Class
#End Region

#Region "Mini Circuits SSG Functions"

Class MiniCircuitsSSG

    ' IPAddress of the Mini Circuits Signal Generator (SSG)
    Dim signalgeneratorIPAddress As IPAddress = Nothing
    ''' <summary>
    ''' Controls whether locate reports a missing module. The shown code only ever sets it to True.
    ''' </summary>
    Dim Display_SSG_Errors As Boolean = True
    'to reduce amount of commands sent to SSG record last output level.
    Friend LastFreq As Decimal
    Friend LastAmplitude As Decimal


    Private outputOnState As Boolean = False
    Public ReadOnly Property stateOutputOn As Boolean
        Get
            Return outputOnState
        End Get
    End Property

    Public Shared Function isFreqInRange(ByVal value As Decimal) As Boolean
        ' Frequency limits in Hz are inclusive, from 250 kHz up to 6.4 GHz.
        Return value >= 250000 And value <= 6400000000D
    End Function

    Public Shared Function isPowerInRange(ByVal value As Decimal) As Boolean
        ' The level limits of -75 and 10 are both inclusive.
        Return value >= -75 And value <= 10
    End Function

    ''' <summary>
    ''' Broadcasts a UDP query to port 4950 from local port 4951, waits half a second, then checks
    ''' whether any datagram has arrived.
    ''' </summary>
    Function locate() As IPAddress

        Dim ssgIPAddress As IPAddress = Nothing
        Dim ssgClient As UdpClient = Nothing

        Try

            Dim ipBroadcast As IPEndPoint

            Dim remoteServerPort As Integer
            Dim remoteBroadcastPort As Integer
            remoteServerPort = 4950
            remoteBroadcastPort = 4951

            ' Try to start communication using our UDP COMMS Client
            ssgClient = New UdpClient(remoteBroadcastPort)

            Dim commandStringBytes As Byte() = _
            System.Text.Encoding.UTF8.GetBytes("MCL_SSG?")

            ' Initialise the IPEndpoint with Broadcast Address and use the Remote Server Port
            ipBroadcast = New IPEndPoint(IPAddress.Broadcast, remoteServerPort)

            ' Send out the bytes as UDP
            ssgClient.Send(commandStringBytes, commandStringBytes.Length, ipBroadcast)

            ' To receive the "SSG_IP, COM=<address>" string we must wait a bit !
            Const numSecondsToWait As Double = 0.5
            Thread.Sleep(CInt(numSecondsToWait * 1000))

            Dim ipListen As IPEndPoint
            ipListen = New IPEndPoint(IPAddress.Any, 0)
            ssgClient.Connect(ipListen)

            ' Only the arrival of a reply is tested. The address returned is the one in Settings,
            ' not the sender's address. With no reply, the result is Nothing.
            If ssgClient.Client.Available > 0 Then
                Dim b As Byte() = ssgClient.Receive(ipListen)
                Dim receivedMCLString As String = Encoding.UTF8.GetString(b, 0, b.Length)

                FormMessage.ShowMessage("High Bandwidth Module Detected" + vbCr + receivedMCLString, 80)
                ssgIPAddress = Settings.signalGeneratorIPAddress
                Display_SSG_Errors = True
            Else
                If Display_SSG_Errors = True Then
                    FormMessage.ShowMessage("High Bandwidth Module not detected", 80)
                End If
                ssgIPAddress = Nothing
            End If
            ssgClient.Close()

        Catch ex As Exception
            If ssgClient IsNot Nothing Then ssgClient.Close()
            FormMessage.ShowMessage("An issue occurred initialising High Bandwidth Module.", 80)
        End Try

        Return ssgIPAddress
    End Function

    'send command to SSG, check its response and receive message from SSG if relevant.
    Function sendCommand(ByVal command As String) As String
        Dim responseDescription As String = ""
        Try
            FormMessage.ShowAutoCloseMessage("Sending : " + command, 1, True, 600, 80)
            ' The command goes into the URL path after "COMMAND=", and the address comes from
            ' Settings. The response is requested after a 500 ms pause.
            Dim HTTPReq As WebRequest = WebRequest.Create("http://" & Settings.signalGeneratorIPAddress.ToString() & "/COMMAND=" & command)
            Thread.Sleep(500)
            FormMessage.ShowAutoCloseMessage("Reading Response", 1, True, 600, 80)
            Dim resp As WebResponse = HTTPReq.GetResponse()
            responseDescription = CType(resp, HttpWebResponse).StatusDescription
            FormMessage.ShowAutoCloseMessage("Response = " + responseDescription, 1, True, 600, 80)
            resp.Close()

        Catch e As Exception
            FormMessage.ShowMessage("An error occurred during SSG communication.", 80)

        End Try
        Return responseDescription
    End Function

    Sub setFrequency(ByVal freq As Decimal)

        ' For example, 10000000 is shown as "10000000Hz [10MHz]" and sent as ":FREQ:10000000Hz".
        ' Asking for the same value again sends nothing.
        If (freq <> LastFreq) Then
            FormMessage.ShowAutoCloseMessage("Setting Bandwidth to " & freq.ToString() + "Hz [" & (freq / 1000000).ToString() + "MHz]", 1, True, 600, 80)
            sendCommand(":FREQ:" & freq & "Hz")
        End If
        ' The cached value is updated even when no command was sent, whatever sendCommand
        ' returned.
        LastFreq = freq
    End Sub
    Sub setAmplitude(ByVal ampl As Decimal)
        ' The level is sent as a bare number after ":PWR:", with no unit. A repeated value is
        ' skipped.
        If (ampl <> LastAmplitude) Then
            FormMessage.ShowAutoCloseMessage("Setting Level to " & ampl.ToString(), 1, True, 600, 80)
            sendCommand(":PWR:" & ampl)
        End If
        LastAmplitude = ampl
    End Sub
    Sub setOutput(ByVal [on] As Boolean)
        ' Output commands are never cached: each call sends one, and the recorded state follows
        ' the request, not the reply.
        If ([on]) Then
            FormMessage.ShowAutoCloseMessage("Setting SSG ON", 1, True, 600, 80)
            sendCommand(":PWR:RF:ON")
            outputOnState = True
        Else
            FormMessage.ShowAutoCloseMessage("Setting SSG OFF", 1, True, 600, 80)
            sendCommand(":PWR:RF:OFF")
            outputOnState = False
        End If

    End Sub


End Class
#End Region

#Region "Exceptions"

''' <summary>
''' A plain exception type with no message or extra data.
''' </summary>
Class SerialPortException
    Inherits Exception

    Public Sub New()
        MyBase.New()

    End Sub
End Class

#End Region

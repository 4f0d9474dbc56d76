' Drives a bench multimeter over a TCP socket, choosing command syntax and line terminator from
' Settings.meterModel: the value "8081" gets CR-terminated SCPI-style commands, and any other
' value gets LF-terminated ones. The constructor loads the model and runs initialise_device, which
' connects, may send a bus address, reads the identification reply and sends a DC-voltage
' configure command with range 1000. The range setters turn a test function and range text into
' one configure command sent through write. Readings flow from GetSingleReading through readValue
' to readStableValue. Every exchange is a send, a fixed sleep, then one Receive into a 100-byte
' buffer, so timing rather than parsing keeps replies apart.
Imports System.Net.Sockets
Imports System.Net
Class Multimeter

    ''' <summary>
    ''' Socket shared by every method below. It is created and connected only in initialise_device,
    ''' so any call made before that finds it Nothing and throws.
    ''' </summary>
    Private DMMSocketClient As Socket
    Private remoteIPAddress As IPAddress
    Private remoteEndPoint As IPEndPoint

    Public Sub New()
        ' The model must be known before initialise_device runs, because every command choice
        ' there branches on it.
        Settings.meterModel = File_io.read_file("meter_model")
        Try
            ' Any exception from connecting, sending, address conversion or a receive timeout
            ' lands here and marks the meter as not initialised. DMM_Initialised_OK becomes True
            ' only if initialise_device runs to its end.
            initialise_device()
        Catch ex As Exception
            Settings.DMM_Initialised_OK = False
        End Try

    End Sub

    Public Sub initialise_device()
        Dim ID As String = ""
        ' A 100-byte receive buffer. A longer reply stays in the socket and would be picked up by
        ' the next Receive.
        Dim ID_byte() As Byte = New Byte(99) {}
        Try
            DMMSocketClient = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' With a 100 ms receive timeout, each Receive below throws a SocketException if
            ' nothing has arrived. Each send is therefore followed by a sleep, so the reply is
            ' already buffered when Receive is called.
            DMMSocketClient.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 100)
            remoteIPAddress = IPAddress.Parse("192.168.1.123")
            remoteEndPoint = New IPEndPoint(remoteIPAddress, 1234)
            ' Connection errors are swallowed here. An unreachable endpoint instead surfaces at
            ' the first Send, which throws on an unconnected socket.
            DMMSocketClient.Connect(remoteEndPoint)
        Catch ex As Exception
        End Try
        Threading.Thread.Sleep(500)

        ' The address step runs only for a value from 1 to 30, so "12" sends "++addr 12" and a CR,
        ' while "0" or "31" are skipped. Non-numeric text makes CInt throw, which the constructor
        ' treats as a failed initialisation.
        If Settings.meterAddress <> "" Then
            If CInt(Settings.meterAddress) > 0 And CInt(Settings.meterAddress) <= 30 Then
                FormMessage.ShowAutoCloseMessage("Setting system address to " & Trim(Settings.meterAddress), 1, True, 600, 80)
                Dim toSendBytes() As Byte = System.Text.Encoding.UTF8.GetBytes("++addr " & Trim(Settings.meterAddress) & vbCr)
                DMMSocketClient.Send(toSendBytes)
                Threading.Thread.Sleep(500)
            End If
        End If

        ' The "8081" branch ends commands with CR and the other branch with LF. The reply to
        ' "*IDN?" is received into ID_byte, so it is consumed and not read back later as a
        ' measurement.
        If Settings.meterModel = "8081" Then
            Dim toSendBytes() As Byte = System.Text.Encoding.UTF8.GetBytes("*IDN?" & vbCr)
            DMMSocketClient.Send(toSendBytes)
            Threading.Thread.Sleep(500)
            DMMSocketClient.Receive(ID_byte)
            ID = New String(System.Text.Encoding.UTF8.GetChars(ID_byte))
            toSendBytes = System.Text.Encoding.UTF8.GetBytes("CONF:VOLT:DC 1000" & vbCr)
            DMMSocketClient.Send(toSendBytes)
            write("CONF:VOLT:DC 1000" & vbCr)
            Threading.Thread.Sleep(500)
        Else
            Dim toSendBytes() As Byte = System.Text.Encoding.UTF8.GetBytes("*IDN?" & vbLf)
            DMMSocketClient.Send(toSendBytes)
            Threading.Thread.Sleep(500)
            DMMSocketClient.Receive(ID_byte)
            ID = New String(System.Text.Encoding.UTF8.GetChars(ID_byte))
            Threading.Thread.Sleep(500)
            toSendBytes = System.Text.Encoding.UTF8.GetBytes("DCV 1000" & vbLf)
            DMMSocketClient.Send(toSendBytes)
            Threading.Thread.Sleep(500)
        End If

        Settings.DMM_Initialised_OK = True

        FormMessage.ShowAutoCloseMessage("Initialising " & Settings.meterModel & " Multimeter [GPIB " & Settings.meterAddress & "]...", 3, False, 600, 80)

    End Sub

    ''' <summary>
    ''' Errors are ignored, so close can be called when the socket was never created or is already
    ''' closed.
    ''' </summary>
    Public Sub close()
        Try
            FormMessage.ShowAutoCloseMessage("Closing " & Settings.meterModel & " Multimeter...", 3, False, 600, 80)
            DMMSocketClient.Close()
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Keeps reading until two consecutive readings differ by less than 1% of the newer one. It
    ''' takes at most 21 readings (one plus 20 retries), each waiting about a second. For example,
    ''' 10.00 then 10.05 gives |-0.05 / 10.05| ≈ 0.005, below 0.01, so 10.05 is returned. If no pair
    ''' settles, the last reading is returned. Exceptions from readValue are outside the Try and
    ''' reach the caller.
    ''' </summary>
    Public Function readStableValue() As Decimal
        Dim Tolerance As Decimal = 0.01
        Dim Retries As Integer = 0
        Dim MaxRetries As Integer = 20
        Dim OldReading As Decimal = Decimal.MaxValue
        Dim NewReading As Decimal = readValue()
        While Retries < MaxRetries
            OldReading = NewReading
            NewReading = readValue()
            Retries = Retries + 1
            Try
                ' A zero reading is returned at once, which also avoids dividing by zero. A garbled
                ' reply makes readValue throw, and any arithmetic exception just lets the loop go on.
                If NewReading = 0 Then Return NewReading
                If Math.Abs((OldReading - NewReading) / NewReading) < Tolerance Then Return NewReading
            Catch
            End Try
        End While
        Return NewReading
    End Function

    Public Function readValue() As Decimal
        Try
            Dim msg = GetSingleReading()
            ' The meter answers with a decimal point whatever the culture. Unparseable text is a
            ' failure like one of the socket exchange and is rethrown as SerialPortException.
            Return CDec(Double.Parse(msg, Globalization.CultureInfo.InvariantCulture))
        Catch e As Exception
            Throw New SerialPortException()
        End Try
    End Function
    ''' <summary>
    ''' Sends the model's read query, waits a full second for the measurement, then decodes whatever
    ''' is in the 100-byte buffer. Unused buffer bytes stay zero and decode as NUL characters at the
    ''' end of the string.
    ''' </summary>
    Public Function GetSingleReading() As String
        Dim read As String = ""
        Dim ReadArray() As Byte = New Byte(99) {}
        If Settings.meterModel = "8081" Then
            Dim readInput() As Byte = System.Text.Encoding.UTF8.GetBytes("READ?" & vbCr)
            DMMSocketClient.Send(readInput)
            Threading.Thread.Sleep(1000)
            DMMSocketClient.Receive(ReadArray)
            read = New String(System.Text.Encoding.UTF8.GetChars(ReadArray))
        Else
            Dim readInput() As Byte = System.Text.Encoding.UTF8.GetBytes("RDG?" & vbLf)
            DMMSocketClient.Send(readInput)
            Threading.Thread.Sleep(1000)
            DMMSocketClient.Receive(ReadArray)
            read = New String(System.Text.Encoding.UTF8.GetChars(ReadArray))
            ' For the LF model, text after the first LF is dropped. InStr is 1-based, so the LF
            ' itself is kept: for "1.234E+0" followed by LF, InStr gives 9 and Left keeps all 9
            ' characters. Double.Parse accepts that trailing LF as whitespace.
            If InStr(read, vbLf) > 0 Then
                read = NumConv.Left(read, InStr(read, vbLf))
            End If
        End If
        Return read
    End Function

    ''' <summary>
    ''' Appends the terminator for the configured model, CR for "8081" and LF otherwise, before
    ''' sending.
    ''' </summary>
    Public Sub write(ByVal Command As String)
        Dim sReceivedData As String = ""
        Dim output_Array() As Byte = New Byte(99) {}
        Dim writeCommand() As Byte
        If Settings.meterModel = "8081" Then
            writeCommand = System.Text.Encoding.UTF8.GetBytes(Command & vbCr)
        Else
            writeCommand = System.Text.Encoding.UTF8.GetBytes(Command & vbLf)
        End If
        DMMSocketClient.Send(writeCommand)
        Threading.Thread.Sleep(100)
        ' Only the "8081" model's reply to a command is read back. It is received and discarded so
        ' that a later reading does not pick it up. If nothing arrives within the 100 ms timeout,
        ' Receive throws to the caller.
        If Settings.meterModel = "8081" Then
            DMMSocketClient.Receive(output_Array)
            sReceivedData = New String(System.Text.Encoding.UTF8.GetChars(output_Array))
        End If
    End Sub

    ''' <summary>
    ''' Maps a test function and range text to the smallest range covering it and sends one
    ''' configure command, then always sends "D7" and "F3".
    ''' </summary>
    Public Sub Set8000Range(ByVal TestFunction As ProcedureItem.TestFuncs, ByVal TestRange As String)
        Dim Range1 As String = ""
        Dim FunctionType As String = ""
        Dim Fine As Boolean = False
        Dim NumericRange As Boolean = False

        ' A range text ending in the character "4" loses it before conversion, so "10V4" is
        ' treated as "10V".
        If NumConv.Right(TestRange, 1) = "4" Then
            TestRange = NumConv.Left(TestRange, Len(TestRange) - 1)
            Fine = True
        End If

        ' Convert_To_Base applies any SI prefix, so "100mV" becomes 0.1.
        Dim NumericTestRange As Double = NumConv.Convert_To_Base(TestRange)

        Select Case TestFunction
            Case ProcedureItem.TestFuncs.DCV
                ' Each threshold sits about 1% above a nominal range, so a value slightly over
                ' full scale still uses that range. For example, 10.005 selects "10" while 10.02
                ' selects "100", and anything above 1000.01 stays at "1000".
                Select Case NumericTestRange
                    Case Is <= 0.101
                        Range1 = "0.1"
                    Case Is <= 1.01
                        Range1 = "1"
                    Case Is <= 10.01
                        Range1 = "10"
                    Case Is <= 100.01
                        Range1 = "100"
                    Case Is <= 1000.01
                        Range1 = "1000"
                    Case Else
                        Range1 = "1000"
                End Select
            Case ProcedureItem.TestFuncs.ACV
                Select Case NumericTestRange
                    Case Is <= 0.101
                        Range1 = "0.1"
                    Case Is <= 1.01
                        Range1 = "1"
                    Case Is <= 10.01
                        Range1 = "10"
                    Case Is <= 100.01
                        Range1 = "100"
                    Case Is <= 1000.01
                        Range1 = "1000"
                    Case Else
                        Range1 = "1000"
                End Select
            Case ProcedureItem.TestFuncs.DCI
                Select Case NumericTestRange
                    Case Is <= 0.0000000101 : Range1 = "10E-9"
                    Case Is <= 0.000000101 : Range1 = "100E-9"
                    Case Is <= 0.00000101 : Range1 = "1E-6"
                    Case Is <= 0.0000101 : Range1 = "10E-6"
                    Case Is <= 0.000101 : Range1 = "100E-6"
                    Case Is <= 0.00101 : Range1 = "1E-3"
                    Case Is <= 0.0101 : Range1 = "10E-3"
                    Case Is <= 0.101 : Range1 = "100E-3"
                    Case Is <= 1.01 : Range1 = "1"
                    Case Is <= 10.1 : Range1 = "10"
                    Case Is <= 30.1 : Range1 = "30"
                    ' Currents above 30.1 fall back to the "1" range rather than the largest one.
                    Case Else
                        Range1 = "1"
                End Select
            Case ProcedureItem.TestFuncs.ACI
                Select Case NumericTestRange
                    Case Is <= 0.0000301 : Range1 = "30E-6"
                    Case Is <= 0.000101 : Range1 = "100E-6"
                    Case Is <= 0.000301 : Range1 = "300E-6"
                    Case Is <= 0.00101 : Range1 = "1E-3"
                    Case Is <= 0.00301 : Range1 = "3E-3"
                    Case Is <= 0.0101 : Range1 = "10E-3"
                    Case Is <= 0.0301 : Range1 = "30E-3"
                    Case Is <= 0.101 : Range1 = "100E-3"
                    Case Is <= 0.301 : Range1 = "300E-3"
                    Case Is <= 1.01 : Range1 = "1"
                    Case Is <= 10.1 : Range1 = "10"
                    Case Is <= 30.1 : Range1 = "30"
                    Case Else
                        Range1 = "1"
                End Select
            Case ProcedureItem.TestFuncs.OHM
                Select Case NumericTestRange
                    Case Is <= 1.1 : Range1 = "1"
                    Case Is <= 10.1 : Range1 = "10"
                    Case Is <= 101 : Range1 = "100"
                    Case Is <= 1001 : Range1 = "1000"
                    Case Is <= 10100 : Range1 = "10E3"
                    Case Is <= 100100 : Range1 = "100E3"
                    Case Is <= 1010000 : Range1 = "1E6"
                    Case Is <= 10010000 : Range1 = "1E7"
                    Case Is <= 100010000 : Range1 = "1E8"
                    Case Is <= 1000010000 : Range1 = "1E9"
                    ' Resistances above 1000010000 fall back to "100E6".
                    Case Else
                        Range1 = "100E6"
                End Select

            ' The T-prefixed function cases, PRT and FREQ leave Range1 empty here. The next Select
            ' decides what, if anything, is sent for them.
            Case ProcedureItem.TestFuncs.TK, ProcedureItem.TestFuncs.TJ, ProcedureItem.TestFuncs.TB, ProcedureItem.TestFuncs.TE, ProcedureItem.TestFuncs.TN, ProcedureItem.TestFuncs.TR, ProcedureItem.TestFuncs.TS, ProcedureItem.TestFuncs.TT, ProcedureItem.TestFuncs.TC, ProcedureItem.TestFuncs.TL, ProcedureItem.TestFuncs.TU

            Case ProcedureItem.TestFuncs.PRT

            Case ProcedureItem.TestFuncs.FREQ

            Case Else
                Range1 = ""
        End Select

        Select Case TestFunction
            Case ProcedureItem.TestFuncs.DCV
                FunctionType = "CONF:VOLT:DC"
            Case ProcedureItem.TestFuncs.ACV
                FunctionType = "CONF:VOLT:AC"
            Case ProcedureItem.TestFuncs.DCI
                FunctionType = "CONF:CURRENT:DC"
            Case ProcedureItem.TestFuncs.ACI
                FunctionType = "CONF:CURRENT:AC"
            Case ProcedureItem.TestFuncs.OHM
                FunctionType = "CONF:RES"
            Case ProcedureItem.TestFuncs.FREQ
                FunctionType = "CONF:FREQ"
            ' Functions without a command of their own, including the T-prefixed ones and PRT, are
            ' configured as DC volts on range 1000. FREQ gets a command name, but its Range1 is
            ' still empty, so the check below sends nothing for it.
            Case Else
                FunctionType = "CONF:VOLT:DC"
                Range1 = "1000"
        End Select

        If FunctionType <> "" And Range1 <> "" Then
            write(FunctionType & " " & Range1)
        End If

        ' "D7" and "F3" go out on every call, with 500 ms pauses, whether or not a configure
        ' command was sent.
        Threading.Thread.Sleep(500)
        write("D7")
        Threading.Thread.Sleep(500)
        write("F3")
    End Sub

    ''' <summary>
    ''' Same mapping as Set8000Range, but each threshold sits at twice the nominal range and the
    ''' command names differ; no trailing commands are sent. For example, 1.5 V selects "1" and 2.5
    ''' V selects "10".
    ''' </summary>
    Public Sub Set8508Range(ByVal TestFunction As ProcedureItem.TestFuncs, ByVal TestRange As String)
        Dim Range1 As String = ""
        Dim FunctionType As String = ""
        Dim Fine As Boolean = False
        Dim CustomSettingsString As String = ""

        If NumConv.Right(TestRange, 1) = "4" Then
            TestRange = NumConv.Left(TestRange, Len(TestRange) - 1)
            Fine = True
        End If

        Dim NumericTestRange As Double = NumConv.Convert_To_Base(TestRange)


        Select Case TestFunction
            Case ProcedureItem.TestFuncs.DCV, ProcedureItem.TestFuncs.ACV
                Select Case NumericTestRange
                    Case Is <= 0.2
                        Range1 = "0.1"
                    Case Is <= 2.0
                        Range1 = "1"
                    Case Is <= 20
                        Range1 = "10"
                    Case Is <= 200
                        Range1 = "100"
                    Case Is <= 1000
                        Range1 = "1000"
                    Case Else
                        Range1 = "1000"
                End Select
            Case ProcedureItem.TestFuncs.DCI, ProcedureItem.TestFuncs.ACI
                Select Case NumericTestRange
                    Case Is <= 0.0002 : Range1 = "0.0001"
                    Case Is <= 0.002 : Range1 = "0.001"
                    Case Is <= 0.02 : Range1 = "0.01"
                    Case Is <= 0.2 : Range1 = "0.1"
                    Case Is <= 2.0 : Range1 = "1"
                    ' Currents above 2 use the "1" range.
                    Case Else : Range1 = "1"
                End Select
            Case ProcedureItem.TestFuncs.OHM
                ' Resistance ranges are written as 100 times a power of ten. For example, 5000
                ' falls under 10000 and selects "100E2", that is 10000.
                Select Case NumericTestRange
                    Case Is <= 100 : Range1 = "100"
                    Case Is <= 1000 : Range1 = "100E1"
                    Case Is <= 10000 : Range1 = "100E2"
                    Case Is <= 100000 : Range1 = "100E3"
                    Case Is <= 1000000 : Range1 = "100E4"
                    Case Is <= 10000000 : Range1 = "100E5"
                    Case Is <= 100000000 : Range1 = "100E6"
                    Case Else
                        Range1 = "100E6"
                End Select
        End Select

        Select Case TestFunction
            Case ProcedureItem.TestFuncs.DCV
                FunctionType = "DCV"
            Case ProcedureItem.TestFuncs.ACV
                FunctionType = "ACV"
            Case ProcedureItem.TestFuncs.DCI
                FunctionType = "DCI"
            Case ProcedureItem.TestFuncs.ACI
                FunctionType = "ACI"
            Case ProcedureItem.TestFuncs.OHM
                FunctionType = "OHMS"
                CustomSettingsString = "TWR"
            ' Every other function, FREQ included, is sent as "DCV 1000", overriding whatever the
            ' first Select chose.
            Case Else
                FunctionType = "DCV"
                Range1 = "1000"
        End Select

        Select Case TestFunction
            Case ProcedureItem.TestFuncs.DCV
                CustomSettingsString = "TWO_WR,FAST,RESL7"
            Case ProcedureItem.TestFuncs.ACV
                CustomSettingsString = "TWO_WR,FILT40HZ,TFR_ON,ACCP,RESL6"
            Case ProcedureItem.TestFuncs.DCI
                CustomSettingsString = "FAST,RESL7"
            Case ProcedureItem.TestFuncs.ACI
                CustomSettingsString = "FILT40HZ,ACCP,RESL6"
            Case ProcedureItem.TestFuncs.OHM
                CustomSettingsString = "TWR,FAST,RESL7"
            Case ProcedureItem.TestFuncs.FREQ
                CustomSettingsString = "FILT1HZ"
        End Select

        ' The terminator is added by write, which still picks it from Settings.meterModel.
        If FunctionType <> "" And Range1 <> "" Then
            write(FunctionType & " " & Range1)
        End If
    End Sub

End Class

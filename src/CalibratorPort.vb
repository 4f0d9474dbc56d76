Imports System
Imports System.Threading
Imports System.IO.Ports
Imports System.Windows.Forms

''' <summary>
''' Serial communication with the calibrator
''' </summary>

Public Class CalibratorPort
    ''' <summary>
    ''' Whoever owns this object owns the SerialPort. The DataReceived handler reads from it on the
    ''' port's event thread, while the send methods write to it from the caller's thread.
    ''' </summary>
    Public port As SerialPort
    Dim serial_reply As String
    Dim prev_command As String

    Private serialHandler As SerialInput
    Private read_lock As Boolean
    Private message_mode As Boolean
    Private readingbuffer As String = ""
    Private poll As Thread
    Private polling As Boolean = True
    ' Held while the handler reads a line and while a caller takes the port for send-and-read.
    Private port_lock As New Object
    Public Sub New(ByVal handler As SerialInput, ByVal portname As String, ByVal User_BaudRate As Integer, ByVal User_Timeout As Integer, Optional ByVal term_char As String = vbCr, Optional ByVal messageMode As Boolean = False)
        port = New SerialPort

        port.PortName = portname
        port.BaudRate = User_BaudRate
        port.DataBits = 8
        port.Handshake = Handshake.None
        port.Parity = Parity.None
        port.StopBits = StopBits.One
        port.ReadTimeout = User_Timeout
        port.WriteTimeout = User_Timeout
        port.NewLine = term_char
        port.ReadBufferSize = 400000
        ' With messageMode set, the timeouts and terminator given as arguments are replaced by a 1 ms
        ' read timeout, a 500 ms write timeout and CR LF. If setting them fails, the earlier
        ' values stay.
        If messageMode Then
            Try
                ' Set the read/write timeouts
                port.DtrEnable = True
                port.ReadTimeout = 1
                port.WriteTimeout = 500
                port.NewLine = vbCrLf


            Catch d As Exception
            End Try
        End If

        AddHandler port.DataReceived, New SerialDataReceivedEventHandler(AddressOf port_DataReceived)
        ' The handler and the message mode are stored before Open, so an event raised as soon as
        ' the port opens already has somewhere to deliver data, read in the right mode.
        serialHandler = handler
        message_mode = messageMode

        port.Open()
        read_lock = False
        ' Mono never raises DataReceived, so a background loop hands waiting bytes to the handler.
        poll = New Thread(AddressOf PollPort)
        poll.IsBackground = True
        poll.Start()
    End Sub

    Private Sub PollPort()
        Do While polling AndAlso port.IsOpen
            If Not read_lock AndAlso port.BytesToRead > 0 Then
                port_DataReceived(port, Nothing)
            Else
                Thread.Sleep(10)
            End If
        Loop
    End Sub

    Private Sub port_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        ' While send_string_and_readline holds read_lock, incoming data is left in the buffer so
        ' that call's own ReadLine receives the reply.
        If read_lock = True Then
            Return
        Else
            Try
                ' Chunks build up in readingbuffer. Each complete line, ended by CR or LF, goes out
                ' as its own command; an unfinished tail stays for the next chunk.
                If (message_mode) Then
                    Dim count As Int32 = port.BytesToRead
                    Dim buff(count - 1) As Char
                    Dim c As Int32 = port.Read(buff, 0, count)
                    readingbuffer = readingbuffer & New String(buff, 0, c)

                    Dim lines() As String = readingbuffer.Split(New Char() {vbCr, vbLf})
                    readingbuffer = lines(lines.Length - 1)
                    For i As Integer = 0 To lines.Length - 2
                        If Not lines(i) = "" Then
                            serialHandler.SerialCommand(lines(i))
                        End If
                    Next
                    Return
                End If
                ' A timeout or closed port here is swallowed by the catches below, and the event
                ' simply ends.
                ' The line goes to the handler itself: send_string clears serial_reply meanwhile.
                ' Under the lock, so that no send-and-read starts while this read runs.
                Dim line As String
                SyncLock port_lock
                    If read_lock Then Return
                    line = port.ReadLine()
                End SyncLock
                Dim thrd As New Thread(AddressOf processincoming)
                ' In the background, so that a handler still waiting on the closed main form does
                ' not keep the program from ending.
                thrd.IsBackground = True
                thrd.Start(line)
                ' Join blocks the event thread until the handler returns, so replies are handled
                ' one at a time.
                thrd.Join()
            Catch s As InvalidOperationException
            Catch l As TimeoutException
            Catch f As Exception
            End Try
        End If
    End Sub

    Sub processincoming(ByVal line As Object)
        serialHandler.SerialCommand(CStr(line))
    End Sub

    Function send_string_and_readline(ByVal s As String) As String
        SyncLock port_lock
            read_lock = True     ' Don't allow asynchronous reads
        End SyncLock
        ' Because the reply is cleared first, any failure below returns an empty string.
        serial_reply = ""   ' Clear first
        Try
            If Not port.IsOpen Then
                port.Open()
            End If

            port.DiscardOutBuffer()
            port.DiscardInBuffer()

            prev_command = s
            port.WriteLine(s)
            Thread.Sleep(50)
            serial_reply = port.ReadLine()
            GC.Collect()
            Application.DoEvents()
        Catch e As Exception
            If show_exceptions Then
                FormMessage.ShowMessage(e.ToString(), 80)
            End If
        End Try
        ' This runs on both the success and the failure path, because every exception is caught
        ' above.
        read_lock = False
        Return serial_reply
    End Function ' Send string to instrument

    Sub send_string(ByVal s As String, Optional ByVal getstatus As Boolean = True)
        Try
            If Not port.IsOpen Then
                port.Open()
            End If

            serial_reply = ""   ' Clear first
            prev_command = s
            port.WriteLine(s)
            GC.Collect()
            Application.DoEvents()
            ' The status command is not sent twice when the command itself is "U".
            If getstatus AndAlso s <> "U" Then
                port.WriteLine("U")    ' Always send 'Report status' command to get status echo without reading the serial port
            End If
        Catch e As Exception
            If show_exceptions Then
                MessageBox.Show(e.ToString())
            End If
        End Try
    End Sub

    Sub close_port()
        ' The poll loop ends first, so that it reads no more from the port; a handler it still
        ' waits on is given a second.
        polling = False
        poll.Join(1000)
        port.DiscardOutBuffer()
        port.DiscardInBuffer()
        port.Close()
    End Sub

    Sub open_port()
        port.Open()
        port.DiscardOutBuffer()
        port.DiscardInBuffer()

    End Sub

End Class

' Stand-in for the multimeter's measurement board: it speaks the instrument link (38400 baud, lines
' ending in CR) on the device path it is given, answers queries at once from its own state, keeps
' the settings the panel sends and streams the short status line. What it measures comes from its
' standard input, a line each: value <number>, freq <hertz>, key <code>, line <text>. Each command
' it gets, but the status request U, is written to its standard error.
Imports System.Globalization
Imports System.IO
Imports System.Threading

Public Module Instrument

    Private link As FileStream
    Private output As FileStream
    Private ReadOnly gate As New Object
    Private model As String = "8104"
    Private value As Double = 0
    Private frequency As Double = 0
    Private range As Integer = 3
    Private autorange As Integer = 0
    Private filter As Integer = 1
    Private digits As Integer = 6
    Private terminals As Integer = 0
    Private nullOn As Integer = 0
    Private period As Boolean = False
    Private calibration As Boolean = False
    Private streaming As Boolean = True
    Private Const internalTemp As Double = 23.5
    Private Const internalColdJunction As Double = 22.8
    Private coldJunction As Double = internalColdJunction
    Private Const divider As Double = 10000000.0

    Sub Main(ByVal args() As String)
        If args.Length > 1 Then model = args(1)
        ' Reading and writing go through their own streams: a write on the reading stream drops
        ' the bytes it has read ahead, such as the start of the command after a "U".
        link = New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        output = New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim reader As New Thread(AddressOf ReadLink)
        reader.IsBackground = True
        reader.Start()
        Dim streamer As New Thread(AddressOf Stream)
        streamer.IsBackground = True
        streamer.Start()
        Do
            Dim input As String = Console.ReadLine()
            If input Is Nothing Then Exit Do
            Dim parts() As String = input.Trim().Split(New Char() {" "c}, 2)
            Select Case parts(0).ToLowerInvariant()
                Case "value" : value = Double.Parse(parts(1), CultureInfo.InvariantCulture)
                Case "freq" : frequency = Double.Parse(parts(1), CultureInfo.InvariantCulture)
                Case "key" : Send("K" & parts(1).Trim())
                Case "line" : Send(parts(1))
            End Select
        Loop
    End Sub

    Private Function Num(ByVal d As Double) As String
        Return d.ToString("R", CultureInfo.InvariantCulture)
    End Function

    ' Ranges 70 and 71 measure in parallel with the 10 MΩ divider.
    Private Function Reading() As Double
        If (range = 70 Or range = 71) And value > 0 Then Return 1 / (1 / value + 1 / divider)
        Return value
    End Function

    ' dP only changes how the frequency is measured (the panel shows it in Hz in either mode).
    Private Function ShownFrequency() As Double
        Return frequency
    End Function

    Private Function LongStatus() As String
        Return "SD" & Num(ShownFrequency()) & ";" & range & ";" & terminals & ";" & autorange & ";" & filter & ";" & _
            digits & ";" & nullOn & ";" & Num(internalTemp) & ";" & Num(coldJunction) & ";" & Num(Reading())
    End Function

    Private Function ShortStatus() As String
        Return "RD" & Num(ShownFrequency()) & ";" & range & ";" & terminals & ";" & Num(coldJunction) & ";" & _
            Num(internalTemp) & ";" & Num(Reading())
    End Function

    Private Sub Send(ByVal message As String)
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(message & vbCr)
        SyncLock gate
            output.Write(bytes, 0, bytes.Length)
            output.Flush()
        End SyncLock
    End Sub

    Private Sub Stream()
        Do
            Thread.Sleep(Math.Max(250, CInt(125 * 2 ^ filter)))
            If streaming Then Send(ShortStatus())
        Loop
    End Sub

    Private Sub ReadLink()
        ReadLines(link, Sub(line) If line.Trim() <> "" Then Answer(line.Trim()))
    End Sub

    ''' <summary>Hands each line read from the source, ended by CR, LF or CR LF, to handle.</summary>
    Public Sub ReadLines(ByVal source As Stream, ByVal handle As Action(Of String))
        Dim line As New Text.StringBuilder
        Dim last As Integer = 0
        Do
            Dim b As Integer = source.ReadByte()
            If b < 0 Then Thread.Sleep(10) : Continue Do
            If b = 13 Or b = 10 Then
                If Not (b = 10 And last = 13) Then handle(line.ToString())
                line.Clear()
            Else
                line.Append(ChrW(b))
            End If
            last = b
        Loop
    End Sub

    Private Sub Answer(ByVal cmd As String)
        Dim upper As String = cmd.ToUpperInvariant()
        If cmd <> "U" Then Console.Error.WriteLine(cmd)
        If cmd = "*IDN?" Then
            Send("Stand-in," & model & ",SN00001,6.9")
        ElseIf cmd = "U" Then
            Send(LongStatus())
        ElseIf cmd = "TEMP?" Then
            Send(Num(internalTemp))
        ElseIf upper = "SYSTEM:UNLOCK:STATUS" Then
            Send("STATUS: 2")
        ElseIf upper = "SYSTEM:UNLOCK:REMAINING" Then
            Send("REMAINING: 65")
        ElseIf upper = "SYSTEM:UNLOCK:CODE" Then
            Send("CODE: 40213")
        ElseIf upper.StartsWith("SYSTEM:UNLOCK ") Then
            Send("STATUS: 2")
        ElseIf cmd = "Y" Or (cmd.StartsWith("Y") And IsNumeric(cmd.Substring(1))) Then
            Send("CAL" & range & ";1.000000;0.000000")
        ElseIf cmd = "pa" Then
            Send("R" & range & " GAIN 1.000000 OFFSET 0.000000")
        ElseIf cmd = "T" Then
            Send("Stand-in firmware Version 6.9")
        ElseIf upper = "SYSTEM:OPTIONS ?" Then
            Send("OPTIONS 0")
        ElseIf upper = "CALIBRATE:ELMEASURED ?" Then
            Send(Num(value))
        ElseIf cmd = "v" Or upper = "READ?" Then
            Send(Num(Reading()))
        ElseIf cmd = "*RST" Then
            range = 3 : autorange = 0 : filter = 1 : digits = 6 : terminals = 0 : nullOn = 0 : period = False
            Send("*0")
        ElseIf cmd = "RA1" Or cmd = "RA0" Then
            autorange = CInt(cmd.Substring(2))
        ElseIf cmd.StartsWith("R") And cmd.Length > 1 AndAlso IsNumeric(cmd.Substring(1)) Then
            ' A range given by hand ends autoranging; the panel sends RA1 after it when it wants auto.
            range = CInt(cmd.Substring(1)) : autorange = 0
        ElseIf upper.StartsWith("RANGE:THERMOCOUPLE:") Then
            Dim cj As String = upper.Substring(upper.IndexOf(" ") + 1)
            coldJunction = If(cj = "AUTO", internalColdJunction, Val(cj))
        ElseIf cmd = "K1" Then
            coldJunction = internalColdJunction
        ElseIf cmd.StartsWith("KT") Then
            coldJunction = Val(cmd.Substring(2))
        ElseIf cmd.Length = 2 And cmd.StartsWith("F") AndAlso Char.IsDigit(cmd(1)) Then
            filter = CInt(cmd.Substring(1))
        ElseIf cmd.Length = 2 And cmd.StartsWith("D") AndAlso Char.IsDigit(cmd(1)) Then
            digits = CInt(cmd.Substring(1))
        ElseIf upper.StartsWith("DISPLAY:DIGITS ") Then
            digits = CInt(cmd.Substring(15))
        ElseIf upper = "ROUTE:TERMINALS FRONT" Or cmd = "f" Then
            terminals = 0
        ElseIf upper = "ROUTE:TERMINALS REAR" Or cmd = "r" Then
            terminals = 1
        ElseIf cmd = "n" Then
            nullOn = 1 - nullOn
        ElseIf cmd = "dC" Or cmd = "dP" Then
            period = (cmd = "dP")
        ElseIf cmd = "k0324" Or cmd = "k0" Then
            calibration = (cmd = "k0324")
        ElseIf cmd = "J0" Or cmd = "J1" Then
            streaming = (cmd = "J1")
        End If
    End Sub

End Module

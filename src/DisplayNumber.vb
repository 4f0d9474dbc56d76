' Holds an editable number and renders it as a digit pattern with one highlighted digit; the
' subclasses change only the per-range hooks for prefix, unit, digit count, decimal places and
' pattern. The highlight position feeds both increment, which takes its step size from it, and
' formattedString, which marks it in the pattern and resets it to 1 if it falls outside.
Imports System
Imports System.Text

Public Class DisplayFrequencyNumber : Inherits DisplayNumber
    Protected Overrides Function displayPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function commandPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function unit(ByVal range As Integer) As CalibratorLimits.unit
        Return CalibratorLimits.unit.Hertz
    End Function
    ''' <summary>
    ''' In the global Power mode the frequency is held to three digits whatever the range.
    ''' </summary>
    Protected Overrides Function MAXDIGITS(ByVal range As Integer) As Integer
        If Calibrator_Mode = CalibratorMode.Power Then
            Return 3
        Else
            Return maxDigitsForRange(range)
        End If

    End Function
    Protected Overrides Function formatString(ByVal range As Integer) As StringBuilder
        Dim s As StringBuilder
        s = New StringBuilder
        For i As Integer = 0 To MAXDIGITS(range) - 1
            s.Append("0")
        Next
        Return s
    End Function
    Protected Overrides Function decimalPlaces(ByVal range As Integer) As Integer
        Return 0
    End Function
End Class
Public Class DisplayPhaseNumber : Inherits DisplayNumber
    Protected Overrides Function displayPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function commandPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function unit(ByVal range As Integer) As CalibratorLimits.unit
        Return CalibratorLimits.unit.Phase
    End Function
    Protected Overrides Function MAXDIGITS(ByVal range As Integer) As Integer
        Return 4
    End Function
    Protected Overrides Function decimalPlaces(ByVal range As Integer) As Integer
        Return 1
    End Function
End Class
''' <summary>
''' Takes digit count and pattern from the base class, so its pattern ends in two decimal places.
''' </summary>
Public Class DisplayScopePowerNumber : Inherits DisplayNumber
    Protected Overrides Function displayPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function commandPrefix(ByVal range As Integer) As Formatting.prefix
        Return Formatting.prefix.None
    End Function
    Protected Overrides Function unit(ByVal range As Integer) As CalibratorLimits.unit
        Return CalibratorLimits.unit.dBm
    End Function
    Protected Overrides Function decimalPlaces(ByVal range As Integer) As Integer
        Return 2
    End Function
End Class
Public Class DisplayNumber


    Public number As Decimal = 0
    Private highlight_pos As Integer = 1    ' 0 = no highlight; >0 = digit position; <0 = decimal position

    ''' <summary>
    ''' Returns the stepped value without storing it in number. The step is the place value of the
    ''' highlighted digit times the display prefix factor, e.g. position 3 gives 100 and position -2
    ''' gives 0.01; with no highlight the value comes back unchanged.
    ''' </summary>
    Public Function increment(ByVal direction As Integer, ByVal range As Integer) As Decimal
        Dim Inc As Decimal

        Inc = 0
        If highlight_pos > 0 Then
            Inc = CDec(10 ^ (highlight_pos - 1))
        ElseIf highlight_pos < 0 Then
            Inc = CDec(10 ^ highlight_pos)
        End If
        Inc = Inc * prefixScaleFactor(displayPrefix(range))

        If direction > 0 Then
            Return number + Inc
        Else
            Return number - Inc
        End If
    End Function

    ''' <summary>
    ''' Jumps from -1 straight to 1, skipping the no-highlight value 0, and stops at the count of
    ''' integer digits, e.g. 3 for four digits with one decimal place.
    ''' </summary>
    Public Sub highlight_left(ByVal range As Integer)
        If highlight_pos = -1 Then
            highlight_pos = 1
        ElseIf highlight_pos < MAXDIGITS(range) - decimalPlaces(range) Then
            highlight_pos += 1
        End If
    End Sub

    ''' <summary>
    ''' With no decimal places the cursor stays on the units digit; otherwise it jumps from 1 to -1
    ''' and stops at the last decimal place, e.g. -2 with two places.
    ''' </summary>
    Public Sub highlight_right(ByVal range As Integer)
        If decimalPlaces(range) = 0 AndAlso highlight_pos <= 1 Then
            Return
        End If

        If highlight_pos = 1 Then
            highlight_pos = -1
        ElseIf highlight_pos > -decimalPlaces(range) Then
            highlight_pos -= 1
        End If
    End Sub

    Public Function valueString() As String
        Return number.ToString
    End Function

    Protected Overridable Function displayPrefix(ByVal range As Integer) As Formatting.prefix
        Return prefixForDisplay(range)
    End Function

    Protected Overridable Function commandPrefix(ByVal range As Integer) As Formatting.prefix
        Return prefixForCommand(range)
    End Function

    Protected Overridable Function unit(ByVal range As Integer) As CalibratorLimits.unit
        Return CType(unitForRange(range), CalibratorLimits.unit)
    End Function
    Protected Overridable Function formatString(ByVal range As Integer) As StringBuilder
        Dim s As StringBuilder
        s = New StringBuilder

        For i As Integer = 0 To MAXDIGITS(range) - decimalPlaces(range) - 1
            s.Append("0")
        Next
        If decimalPlaces(range) > 0 Then
            s.Append(".")
        End If
        For i As Integer = 0 To decimalPlaces(range) - 1
            s.Append("0")
        Next

        Return s
    End Function

    Protected Overridable Function decimalPlaces(ByVal range As Integer) As Integer
        Return dpForRange(range)
    End Function

    Protected Overridable Function MAXDIGITS(ByVal range As Integer) As Integer
        Return maxDigitsForRange(range)
    End Function

    ''' <summary>
    ''' Divides by the prefix factor, builds the pattern for the range, marks the highlighted digit
    ''' with &amp; when focused, and formats the value with prefix and unit text after it. Any
    ''' failure shows a message and yields 0.
    ''' </summary>
    Private Function formattedString(ByVal range As Integer, ByVal hasFocus As Boolean, ByVal prefix As Formatting.prefix, ByVal IsFreqDisplay As Boolean) As String
        Dim fval As Decimal, ival As Decimal, fract As Decimal, tstr As StringBuilder
        Dim scaleindex As Integer
        Try
            fval = number / prefixScaleFactor(prefix)
            ival = CInt(Fix(fval))
            fract = Math.Abs(fval - ival)

            tstr = formatString(range)
            ' Index counted from the left of the pattern: with 000.0, position 1 gives 2 (before
            ' the units digit) and position -1 gives 4, past the decimal point.
            scaleindex = MAXDIGITS(range) - decimalPlaces(range) - highlight_pos
            Try
                If hasFocus AndAlso highlight_pos <> 0 Then
                    If scaleindex >= 0 AndAlso scaleindex < tstr.Length Then
                        tstr.Insert(scaleindex, "&"c)
                    Else
                        ' An out-of-range position marks the units digit instead and is reset to
                        ' 1, so later calls stay inside the pattern.
                        tstr.Insert(MAXDIGITS(range) - decimalPlaces(range) - 1, "&"c)
                        highlight_pos = 1
                    End If
                End If
            Catch ex As Exception
                FormMessage.ShowAutoCloseMessage("Error setting digit cursor", 0.5, True, 600, 80)
            End Try

            ' Leading zeros become # so they print only when significant; the scan stops at the
            ' marker, the decimal point or the digit just before it, so digits from the highlight
            ' on stay as 0.
            If IsFreqDisplay Then
                ' Stops one short of the end because each step also reads the next character,
                ' which leaves the last digit as 0.
                For i As Integer = 0 To tstr.Length - 1 - 1
                    If tstr.Chars(i) = "."c Then
                        Exit For
                    ElseIf tstr.Chars(i) = "&"c Then
                        Exit For
                    ElseIf tstr.Chars(i + 1) = "."c Then
                        Exit For
                    ElseIf tstr.Chars(i) = "0"c Then
                        tstr.Replace("0"c, "#"c, i, 1) 'Replace leading 0's with #'s so they aren't shown
                    End If
                Next
            End If

            ' The & is not a numeric format specifier, so ToString copies it as literal text, and
            ' the pattern rounds the value to its decimal places.
            Return fval.ToString(tstr.ToString) + Formatting.prefixString(prefix) + unitString(unit(range))
        Catch ex As Exception
            FormMessage.ShowMessage("A problem occurred while formatting display (formattedstring)." + vbCr + "Parameters : " + range.ToString + " : " + hasFocus.ToString + " : " + prefix.ToString + " : " + IsFreqDisplay.ToString + " : " + vbCr + "Click OK to continue.", 80)
            Return "0"
        End Try
    End Function

    Public Function formattedStringForDisplay(ByVal range As Integer, ByVal hasFocus As Boolean, ByVal IsFreqDisplay As Boolean) As String
        Return formattedString(range, hasFocus, displayPrefix(range), IsFreqDisplay)
    End Function

    ''' <summary>
    ''' Uses the command prefix, not the display one, then divides by coil_turns when it is
    ''' positive, e.g. 5 with 10 turns gives 0.5.
    ''' </summary>
    Public Function formattedStringForCommand(ByVal range As Integer) As String
        Dim d As Decimal
        d = number / prefixScaleFactor(commandPrefix(range))
        If coil_turns > 0 Then
            d = d / coil_turns
        End If
        Return d.ToString
    End Function

End Class

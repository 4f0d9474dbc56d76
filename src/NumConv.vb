''' <summary>
''' Shared numeric helpers for the measurement code. Convert_To_Base turns text such as "10mV" into
''' a base-unit Decimal by peeling off trailing letters with this class's own IsNumeric, Left and
''' Right, and ExtractUnits returns those trailing letters. Left and Right return the whole string
''' for lengths they cannot cut. The remaining functions stand alone: a population standard
''' deviation, an average, a per-unit resolution lookup and temperature conversions.
''' </summary>
Public Class NumConv

    ''' <summary>
    ''' Population standard deviation: the squared deviations are divided by Count, not Count - 1.
    ''' For {1, 3} the mean is 2, the squares sum to 2, and sqrt(2 / 2) = 1. An empty list skips the
    ''' block and returns 0, and a caught failure shows a message and also returns 0.
    ''' </summary>
    Public Shared Function CalcStdDev(ByVal ListOfValues As List(Of Double)) As Double
        Try
            If ListOfValues.Count >= 1 Then
                Dim avg As Double = ListOfValues.Average()
                Dim StdDev As Double = 0.0
                For Each val As Double In ListOfValues
                    StdDev += (val - avg) ^ 2
                Next
                StdDev = Math.Sqrt(StdDev / ListOfValues.Count)
                Return StdDev
            End If
        Catch ex As Exception
            FormMessage.ShowAutoCloseMessage("An issue was encountered whilst calculating the standard deviation", 1, True, 600, 80)
        End Try
    End Function

    Public Shared Function Calc_Average(ByVal ListOfValues As List(Of Double)) As Double
        ' An empty list makes Average throw InvalidOperationException, which is not caught here.
        Return ListOfValues.Average()
    End Function

    Public Shared Function Convert_To_Base(ByVal Value_String As String) As Decimal
        Dim Code As String
        Dim Value As Decimal
        Dim Multiplier As Decimal
        Dim After As String
        After = ""


        Code = Value_String

        ' At most two trailing non-digit characters move into After. "10mV" leaves Code "10" and
        ' After "mV", while "5V" gives After "V", whose multiplier is 1. A third letter, as in
        ' "10kHz", stays in Code, and the Decimal conversion below throws. An empty string makes
        ' Asc in IsNumeric throw.
        If Not IsNumeric(Right(Code, 1)) Then
            After = Right(Code, 1)
            Code = Left(Code, Len(Code) - 1)
        End If

        If Not IsNumeric(Right(Code, 1)) Then
            After = Right(Code, 1) + After
            Code = Left(Code, Len(Code) - 1)
        End If

        ' Code already excludes After, so this Left returns Code unchanged. Trim lets "10 mV"
        ' parse as 10.
        Value = CType(Trim(Left(Code, Len(Value_String) - Len(After))), Decimal)

        If After <> "" Then
            ' Only the first suffix character picks the scale. The match is case-sensitive except
            ' for kilo, so "M" is 1E6 and "m" is 1E-3, and "10mV" becomes 10 × 0.001 = 0.01.
            Select Case Left(After, 1)
                Case "T" : Multiplier = 1000000000000D
                Case "G" : Multiplier = 1000000000D
                Case "M" : Multiplier = 1000000D
                Case "k" : Multiplier = 1000D
                Case "K" : Multiplier = 1000D
                Case "m" : Multiplier = 0.001D
                Case "u" : Multiplier = 0.000001D
                Case "μ" : Multiplier = 0.000001D
                Case "n" : Multiplier = 0.000000001D
                Case "p" : Multiplier = 0.000000000001D
                Case "f" : Multiplier = 0.000000000000001D
                Case "a" : Multiplier = 0.000000000000000001D
                Case Else
                    Multiplier = 1D
            End Select

            Value = Value * Multiplier
        End If

        Convert_To_Base = Value

    End Function

    ''' <summary>
    ''' True only when the first character is an ASCII digit 0 to 9, so ".", "-" and "E" all count
    ''' as non-digits.
    ''' </summary>
    Public Shared Function IsNumeric(ByVal Check_Char As String) As Boolean
        Dim Value As Integer
        Value = Asc(Check_Char)
        If Value >= 48 And Value <= 57 Then
            IsNumeric = True
        Else
            IsNumeric = False
        End If

    End Function

    ''' <summary>
    ''' Walks back from the end, collecting characters until the first digit. "1.5 kV" gives " kV"
    ''' with the space kept, and text with no digit is returned whole.
    ''' </summary>
    Public Shared Function ExtractUnits(ByVal NumberPlusUnits As String) As String
        Dim counter As Integer
        Dim CurrentString As String = ""
        For counter = Len(NumberPlusUnits) To 1 Step -1
            If IsNumeric(Mid(NumberPlusUnits, counter, 1)) Then Exit For
            CurrentString = Mid(NumberPlusUnits, counter, 1) & CurrentString
        Next counter
        Return CurrentString
    End Function


    ' Returns the requested number of characters from the left end of a string.
    '  Str:    String to analyze.
    '  Length: Number of characters to return.
    '  Returns: Requested number of left-most characters, or entire string if
    '           Length is >= string length.
    Public Shared Function Left(ByVal Str As String, ByVal Length As Integer) As String
        Try
            Return Str.Substring(0, Math.Min(Length, Str.Length))
        Catch ex As Exception
            ' Reached for a negative Length, where Substring throws; the whole string comes back.
            Return Str
        End Try
    End Function

    ' Returns the requested number of characters from the right end of a string.
    '  Str:    String to analyze.
    '  Length: Number of characters to return.
    '  Returns: Requested number of right-most characters, or entire string if
    '           Length is >= string length.
    Public Shared Function Right(ByVal Str As String, ByVal Length As Integer) As String
        Try
            If Length > 0 Then
                Return Str.Substring(Str.Length - Length, Length)
            Else
                Return ""
            End If
        Catch ex As Exception
            ' A Length longer than the string gives a negative start index, so Substring throws
            ' and the whole string is returned.
            Return Str
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed resolution step for the absolute range in unit "V", "A", "R" or "F". For
    ''' example, 15 in "V" falls below 100 and gives 1E-7. Any other unit code matches no branch,
    ''' and the function returns 0.
    ''' </summary>
    Public Shared Function GetZBitCalc(ByVal base_unit As String, ByVal base_range As Double) As Double
        Dim base_range_value As Double
        If base_unit = "V" Then
            base_range_value = Math.Abs(base_range)
            If base_range_value < 1.0 Then Return 0.000000001
            If base_range_value < 10 Then Return 0.00000001
            If base_range_value < 100 Then Return 0.0000001
            If base_range_value < 500 Then Return 0.000001
            Return 0.00001

        ElseIf base_unit = "A" Then
            base_range_value = Math.Abs(base_range)
            If base_range_value < 0.001 Then Return 2.0E-12
            If base_range_value < 0.01 Then Return 1.0E-11
            If base_range_value < 0.1 Then Return 1.0E-10
            If base_range_value < 1.0 Then Return 1.0E-9
            If base_range_value < 10.0 Then Return 0.00000002
            Return 0.0000002

        ElseIf base_unit = "R" Then
            base_range_value = Math.Abs(base_range)
            If base_range_value < 25 Then Return 0.000001
            If base_range_value < 250 Then Return 0.00001
            If base_range_value < 2500 Then Return 0.0001
            If base_range_value < 25000 Then Return 0.001
            If base_range_value < 250000 Then Return 0.01
            If base_range_value < 2500000 Then Return 0.1
            If base_range_value < 25000000 Then Return 1
            If base_range_value < 250000000 Then Return 10
            Return 100

        ElseIf base_unit = "F" Then
            base_range_value = Math.Abs(base_range)
            If base_range_value < 25 Then Return 0.000001
            If base_range_value < 250 Then Return 0.00001
            If base_range_value < 2500 Then Return 0.0001
            If base_range_value < 25000 Then Return 0.001
            If base_range_value < 250000 Then Return 0.01
            If base_range_value < 2500000 Then Return 0.1
            Return 1
        End If
    End Function

    Public Shared Function CtoF(ByRef Degrees_C As Double) As Double
        Dim Scale As Double = 1.8
        ' Degrees_C is passed ByRef but not changed; 100 °C gives 100 × 1.8 + 32 = 212.
        CtoF = ((Degrees_C * Scale) + 32)
    End Function

    Public Shared Function FtoC(ByRef Degrees_F As Double) As Double
        ' 0.5555... is 5/9, so 212 °F gives 180 × 5/9 = 100.
        Dim Scale As Double = 0.5555555555555556
        FtoC = ((Degrees_F - 32) * Scale)
    End Function

    Public Shared Function CtoK(ByRef Degrees_C As Double) As Double
        CtoK = Degrees_C + 273.15
    End Function

    Public Shared Function GetScaledCalFactor(ByVal MeasuredBaseValue As Decimal, ByVal SelectedRange As Integer) As Decimal
    End Function

End Class

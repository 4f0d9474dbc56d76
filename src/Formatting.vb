''' <summary>
''' SI prefixes for display and entry. The enum steps one prefix per factor of 1000, so None is 5.
''' </summary>
Public Module Formatting

    Public Enum prefix
        Femto
        Pico
        Nano
        Micro
        Milli
        None
        Kilo
        Mega
        Giga
    End Enum

    Public ReadOnly prefixes() As String = {"f", "p", "n", "μ", "m", "", "k", "M", "G"}

    Public Function prefixScaleFactor(ByVal p As prefix) As Decimal
        Return CDec(10 ^ (3 * (p - prefix.None)))
    End Function

    ''' <summary>
    ''' A value outside the enum gives an empty string.
    ''' </summary>
    Public Function prefixString(ByVal p As prefix) As String
        If p < prefix.Femto Or p > prefix.Giga Then Return ""
        Return prefixes(p)
    End Function

    ''' <summary>
    ''' Scales the value into 1 to 999.x with its prefix and the given decimals, without a unit:
    ''' 0.0025 with 2 digits gives "2.50m". Zero has no prefix.
    ''' </summary>
    Public Function FormatNumberWithPrefix(ByVal value As Decimal, ByVal digits As Integer) As String
        Dim p As prefix = prefix.None
        If value <> 0 Then
            Do While Math.Abs(value) / prefixScaleFactor(p) >= 1000 And p < prefix.Giga
                p += 1
            Loop
            Do While Math.Abs(value) / prefixScaleFactor(p) < 1 And p > prefix.Femto
                p -= 1
            Loop
        End If
        Return (value / prefixScaleFactor(p)).ToString("F" & digits) & prefixString(p)
    End Function

End Module

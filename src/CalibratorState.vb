' Holds the calibrator display values, renders them as one line of text and compares two states
' field by field.
Imports System.Text

''' <summary>
''' Describes the state of the calibrator i.e. what's on the LCD's only
''' </summary>
''' <remarks>LCD-only state info</remarks>
Public Class CalibratorState

    Public range As Integer
    Public Main, Frequency, PowerCurrent, PowerPhase As Decimal

    ''' <summary>
    ''' The global calibrator mode, not a field, decides whether the power current is added; an AC
    ''' range ends in frequency and Hz, any other in DC. PowerPhase is never shown.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim b As StringBuilder
        b = New StringBuilder
        b.Append(FormatNumberWithPrefix(Me.Main, 5))
        b.Append(units(CInt(unitForRange(Me.range))))
        If Calibrator_Mode = CalibratorMode.Power Then
            b.Append(",")
            b.Append(FormatNumberWithPrefix(Me.PowerCurrent, 5))
            b.Append("A")
        End If
        If isACRange(Me.range) Then
            b.Append(" ")
            b.Append(FormatNumberWithPrefix(Me.Frequency, 0))
            b.Append("Hz")
        Else
            b.Append(" DC")
        End If


        Return b.ToString
    End Function

    ''' <summary>
    ''' Needs the exact same runtime type and equal values in all five fields, PowerPhase included.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Not obj.GetType Is Me.GetType Then
            Return False
        End If

        With CType(obj, CalibratorState)

            If .range <> Me.range OrElse .Main <> Me.Main OrElse .Frequency <> Me.Frequency _
            OrElse .PowerCurrent <> Me.PowerCurrent OrElse .PowerPhase <> Me.PowerPhase Then
                Return False
            End If

            Return True
        End With
    End Function
End Class

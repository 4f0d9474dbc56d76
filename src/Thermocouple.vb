''' <summary>
''' Converts between Celsius and Fahrenheit, checks thermocouple types and temperatures against
''' per-type limits, and turns a raw reading into a cold-junction temperature. MaxTemperatureForType
''' and MinTemperatureForType keep their limits in degrees C and convert them when Fahrenheit is
''' asked for, and isTemperatureValid combines the two. VoltageToColdJunctionTemperature reads the
''' shared thermistor table and interpolates linearly between neighbouring entries.
''' </summary>
Class Thermocouple

    ' Cold junction temperatures in thousandths of a degree C,
    ' indexed by scaled voltage from 560 to 1020 in steps of 20
    Private Shared NTC_thermistor_table_start As Integer = 560
    Private Shared NTC_thermistor_table_step As Integer = 20
    Private Shared NTC_thermistor_table_end As Integer = 1020
    ''' <summary>
    ''' Counts entries including both ends: (1020 - 560 + 20) \ 20 = 24, the length of the table
    ''' below.
    ''' </summary>
    Private Shared NTC_thermistor_table_size As Integer = _
        ((NTC_thermistor_table_end - NTC_thermistor_table_start) + NTC_thermistor_table_step) \ NTC_thermistor_table_step

    Private Shared NTC_thermistor_table() As Integer = {30500, 30261, 29339, 28407, 27257, 26154, 25137, 24142, _
  23168, 22208, 21269, 20346, 19598, 18535, 17651, 16762, 15899, 15048, 14210, 13379, 12530, 11686, 10871, 10000}

    ''' <summary>
    ''' The ByRef argument is only read; e.g. 100 C gives 100 * 1.8 + 32 = 212 F.
    ''' </summary>
    Public Shared Function CtoF(ByRef Degrees_C As Double) As Double
        Dim Factor As Double = 1.8
        Return Degrees_C * Factor + 32
    End Function

    Public Shared Function FtoC(ByRef Degrees_F As Double) As Double
        Dim Factor As Double = 5 / 9
        Return (Degrees_F - 32) * Factor
    End Function

    Public Shared Function isTypeValid(ByVal thermocouple_type As String) As Boolean
        ' Exactly one of the listed letters passes; an empty type or a run such as "JK" fails.
        If Len(thermocouple_type) = 1 AndAlso "JKTRSBNELUC".Contains(thermocouple_type) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlisted types fall back to 1000 C. The Fahrenheit limit is converted from the Celsius one
    ''' and rounded by CInt, e.g. type K gives 1370 * 1.8 + 32 = 2498 F.
    ''' </summary>
    Public Shared Function MaxTemperatureForType(ByVal thermocouple_type As String, ByVal T_Units As CalibratorLimits.unit) As Integer
        Dim maxt As Double

        Select Case thermocouple_type
            Case "J"
                maxt = 1200.0
            Case "K"
                maxt = 1370.0
            Case "T"
                maxt = 400.0
            Case "R"
                maxt = 1760.0
            Case "S"
                maxt = 1760.0
            Case "B"
                maxt = 1820.0
            Case "N"
                maxt = 1300.0
            Case "E"
                maxt = 1000.0
            Case "L"
                maxt = 900.0
            Case "U"
                maxt = 600.0
            Case "C"
                maxt = 2316.0
            Case Else
                maxt = 1000.0
        End Select

        If T_Units = CalibratorLimits.unit.TempF Then
            maxt = CtoF(maxt)
        End If

        Return CInt(maxt)
    End Function

    ''' <summary>
    ''' Unlisted types fall back to 0 C; e.g. type J in Fahrenheit gives -210 * 1.8 + 32 = -346 F.
    ''' </summary>
    Public Shared Function MinTemperatureForType(ByVal thermocouple_type As String, ByVal T_Units As CalibratorLimits.unit) As Integer
        Dim mint As Double

        Select Case thermocouple_type
            Case "J"
                mint = -210.0
            Case "K"
                mint = -200.0
            Case "T"
                mint = -250.0
            Case "R"
                mint = 0.0
            Case "S"
                mint = 0.0
            Case "B"
                mint = 600.0
            Case "N"
                mint = -200.0
            Case "E"
                mint = -250.0
            Case "L"
                mint = -200.0
            Case "U"
                mint = -200.0
            Case "C"
                mint = 0.0
            Case Else
                mint = 0.0
        End Select

        If T_Units = CalibratorLimits.unit.TempF Then
            mint = CtoF(mint)
        End If

        Return CInt(mint)
    End Function

    ''' <summary>
    ''' Both limits are inclusive and come in TCUnit, so the temperature is compared in that unit as
    ''' given.
    ''' </summary>
    Public Shared Function isTemperatureValid(ByVal temperature As Decimal, ByVal thermocouple_type As String, ByVal TCUnit As CalibratorLimits.unit) As Boolean
        Dim maxt As Integer, mint As Integer

        maxt = MaxTemperatureForType(thermocouple_type, TCUnit)
        mint = MinTemperatureForType(thermocouple_type, TCUnit)

        If temperature < mint OrElse temperature > maxt Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Accepts 0 up to but not including 100, whatever the unit.
    ''' </summary>
    Public Shared Function isCJTemperatureValid(ByVal temperature As Double) As Boolean
        If Not (temperature >= 0 AndAlso temperature < 100) Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function VoltageToColdJunctionTemperature(ByVal voltage As Double, ByVal T_Units As TempUnits) As Double
        Dim t1 As Double, t2 As Double, temperature As Double
        Dim ind As Integer

        ' Example: 3,000,000 / 4866 is about 616.52; Int gives 616 and the step rounding gives vv
        ' = 600, so ind = (600 - 560) \ 20 = 2.
        voltage /= 4866
        'Integer division rounds the voltage down to a table step
        Dim vv As Integer = CInt(Int(voltage)) \ NTC_thermistor_table_step * NTC_thermistor_table_step
        ind = (vv - NTC_thermistor_table_start) \ NTC_thermistor_table_step
        ' ind < 0 means vv is below 560, and 30.5 is returned. ind >= 23 means vv is 1020 or
        ' more, and 10.0 is returned.
        If ind < 0 Then
            'Temperature is below NTC_thermistor_table_start
            'OOR
            temperature = NTC_thermistor_table(0) / 1000.0
        ElseIf ind >= NTC_thermistor_table_size - 1 Then
            'Temperature is above NTC_thermistor_table_end
            'OOR
            temperature = NTC_thermistor_table(NTC_thermistor_table_size - 1) / 1000.0
        Else
            'interpolate
            t1 = NTC_thermistor_table(ind)
            t2 = NTC_thermistor_table(ind + 1)
            temperature = t1
            ' The offset uses the unrounded voltage, so it runs from 0 to just under one step; in
            ' the example, 29339 + (28407 - 29339) * 16.52 / 20 is about 28569, or 28.569 C.
            temperature += (t2 - t1) * (voltage - vv) / NTC_thermistor_table_step
            temperature /= 1000.0
        End If

        ' Any unit other than DEG_C is treated as Fahrenheit.
        If T_Units = TempUnits.DEG_C Then
            Return temperature
        Else
            Return CtoF(temperature)
        End If
    End Function

End Class

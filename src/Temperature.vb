Imports System.Math
Class Temperature
    ''' <summary>
    ''' Rows follow ProbeDataType (ten values, 0 to 9) and columns are probe indexes 0 to 6. Values
    ''' are kept as numeric text and converted to Double each time a conversion reads them.
    ''' </summary>
    Public Shared Probe_Lin_Data(9, 6) As String     'A(9,x) means each row contains parameters for one configuration
    ''' <summary>
    ''' Rows follow ProbeConfigType (six values, 0 to 5) and columns are probe indexes 0 to 6.
    ''' </summary>
    Public Shared Probe_Config_Data(5, 6) As String  'List of 6 fixed descriptors for probes - need to match cells to
    ' vareiable array for fixed legends

    Enum ProbeConfigType
        ''' <summary>
        ''' Member order is the Probe_Config_Data row number, so reordering or inserting members
        ''' changes which stored field every probe reads.
        ''' </summary>
        Manufacturer
        Description
        Serial_Number
        Probe_Type
        Terminal_Type
        Lin_Type
    End Enum
    ''' <summary>
    ''' Member order is the Probe_Lin_Data row number, and the ITS and IEC coefficient sets share
    ''' one column per probe.
    ''' </summary>
    Enum ProbeDataType
        ITS_R0
        ITS_a_low
        ITS_b_low
        ITS_a_high
        ITS_b_high
        ITS_c_high
        IEC_R0
        IEC_a
        IEC_b
        IEC_c
    End Enum
    Public Shared active_prt_probe As Integer = 0   'Index of active probe OR NO probe is 0 or polled probe if active = 7
    Public Shared probe_selection_array() As Boolean   'Controls visibility of probe literals on OM108 block allows setting of up to 6 PRT probes
    'RTS calculations from IEC 60751:2008
    Public Shared Function PRT_to_temperature_ITS(ByVal resistance As Double, _
                                          ByVal prt_index As Integer) As Double
        'Conversion of resistance to temperature for OM108 equipped with active PRT sensors. 
        'Below R0 (below 0.00 deg C) the low range deviation coefficients and the
        'series expansion for the Alpha range are used; otherwise the high range
        'deviation coefficients and the series expansion for the Beta range
        '(0.00 deg C to 660.00 deg C) are used.

        '****************************************************************
        Dim beta_coeffs As New List(Of Double)
        Dim alpha_coeffs As New List(Of Double)
        Dim i As Integer
        Dim r0, a_low, b_low, a_high, b_high, c_high As Double
        Dim z, W_x, t As Double

        ' prt_index must be 0 to 6 or the array read throws.
        r0 = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_R0, prt_index), Globalization.CultureInfo.InvariantCulture)
        a_high = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_a_high, prt_index), Globalization.CultureInfo.InvariantCulture)
        b_high = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_b_high, prt_index), Globalization.CultureInfo.InvariantCulture)
        c_high = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_c_high, prt_index), Globalization.CultureInfo.InvariantCulture)
        a_low = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_a_low, prt_index), Globalization.CultureInfo.InvariantCulture)
        b_low = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.ITS_b_low, prt_index), Globalization.CultureInfo.InvariantCulture)

        ' Sixteen entries: index 0 is the constant term and 1 to 15 multiply the powers.
        beta_coeffs.Add(+0.183324722)
        beta_coeffs.Add(+0.240975303)
        beta_coeffs.Add(+0.209108771)
        beta_coeffs.Add(+0.190439972)
        beta_coeffs.Add(+0.142648498)
        beta_coeffs.Add(+0.077993465)
        beta_coeffs.Add(+0.012475611)
        beta_coeffs.Add(-0.032267127)
        beta_coeffs.Add(-0.075291522)
        beta_coeffs.Add(-0.05647067)
        beta_coeffs.Add(+0.076201285)
        beta_coeffs.Add(0.123893204)
        beta_coeffs.Add(-0.029201193)
        beta_coeffs.Add(-0.091173542)
        beta_coeffs.Add(+0.001317696)
        beta_coeffs.Add(0.026025526)

        ' Ten entries: index 0 is the constant term and 1 to 9 multiply the powers.
        alpha_coeffs.Add(+439.932854)
        alpha_coeffs.Add(+472.41802)
        alpha_coeffs.Add(+37.684494)
        alpha_coeffs.Add(+7.472018)
        alpha_coeffs.Add(+2.920828)
        alpha_coeffs.Add(+0.005184)

        alpha_coeffs.Add(-0.963864)
        alpha_coeffs.Add(-0.188732)
        alpha_coeffs.Add(+0.191203)
        alpha_coeffs.Add(+0.049025)
        ' A resistance exactly equal to r0 takes the high range branch with W_x = 1.
        W_x = resistance / r0
        t = 0.0
        If (resistance < r0) Then
            '  Alpha range calculation below 0.0 deg C: 
            'z = R / R0 - [ A low ( R / R0 - 1 )+ B low( R / R0 - 1 )*ln(R / R0) ]
            '  T = ((as above) ^(1/6)- 0.65 )/ 0.35
            z = W_x - (a_low * (W_x - 1) + b_low * (W_x - 1) * Log(W_x))
            For i = 1 To 15
                ' The exponent 0.16666666 stands for 1/6. At z = 1 the rescaled base is (1 -
                ' 0.65)/0.35 = 1.
                t = t + beta_coeffs(i) * ((z ^ 0.16666666 - 0.65) / 0.35) ^ i
            Next
            t = t + beta_coeffs(0)
            ' This series gives T/273.16, so scaling by 273.16 gives kelvin and subtracting 273.15
            ' gives deg C.
            t = t * 273.16
            PRT_to_temperature_ITS = t - 273.15          '#Temp in deg C
        Else
            'Beta range calculation 0.0 to 660.00 deg C
            'Z =  W_x - [A HIGH * (W_x - 1)+ B HIGH *(W_x - 1) ^2+ C HIGH(W_x - 1) ^3]
            'T =((z) - 2.64 )/1.64
            z = W_x - (a_high * (W_x - 1) + b_high * (W_x - 1) * (W_x - 1) + c_high * (W_x - 1) * (W_x - 1) * (W_x - 1))
            ' At z = 1 the base is (1 - 2.64)/1.64 = -1.
            For i = 1 To 9
                t = t + alpha_coeffs(i) * ((z - 2.64) / 1.64) ^ i
            Next i
            t = t + alpha_coeffs(0)
            ' This series already gives deg C, so there is no kelvin step as in the low range.
            PRT_to_temperature_ITS = t
        End If
    End Function
    ' Temperature to resistance IEC
    Public Shared Function Temperature_to_Resistance(ByVal temperature As Double, _
                                                     ByVal prt_index As Integer) As Double
        Dim r0, a, b, c, v As Double

        r0 = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_R0, prt_index), Globalization.CultureInfo.InvariantCulture)
        a = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_a, prt_index), Globalization.CultureInfo.InvariantCulture)
        b = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_b, prt_index), Globalization.CultureInfo.InvariantCulture)
        c = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_c, prt_index), Globalization.CultureInfo.InvariantCulture)

        'Temperature to resistance conversion 
        'R = R0(1 + A * t + B * t ^2) for t >= 0
        'R = R0[1 + A * t + B * t ^ 2 - 100C * t ^ 3 + C * t ^ 4] for t<0
        If (temperature >= 0.0) Then
            ' Exactly 0 uses this form. Both forms give r0 at 0. With the default coefficients,
            ' 100 deg C gives 100 * 1.3850549 = 138.5055 ohms.
            v = r0 * (1 + a * temperature + b * temperature * temperature)
        Else
            ' The two C terms together equal C * t^3 * (t - 100).
            v = r0 * (1 + a * temperature + b * temperature * temperature - 100 * c * temperature * temperature * temperature + c * temperature * temperature * temperature * temperature)
        End If
        Temperature_to_Resistance = v
    End Function
    'Convert PRT resistance to temperature using the IEC solution 
    Public Shared Function PRT_to_temperature_IEC(ByVal resistance As Double, _
                                               ByVal prt_index As Integer) As Double
        'This function converts measured resistance to temperature
        'according to IEC 60751 - 2008 B - 5 formula 
        ' B.5 Formulae for computing temperature from resistance
        'This is a numerical solution to the quadradic equation solution of the Callendar Van Dusen
        'equations
        Dim r0, a, b, c, new_r, old_r As Double
        Dim temp_deg0, temp_deg1 As Double

        r0 = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_R0, prt_index), Globalization.CultureInfo.InvariantCulture)
        a = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_a, prt_index), Globalization.CultureInfo.InvariantCulture)
        b = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_b, prt_index), Globalization.CultureInfo.InvariantCulture)
        c = Convert.ToDouble(Probe_Lin_Data(ProbeDataType.IEC_c, prt_index), Globalization.CultureInfo.InvariantCulture)

        ' Rearranged as r0*b*t^2 + r0*a*t + (r0 - R) = 0 and solved with the + root, so b must be
        ' non-zero. With the defaults, 138.5055 ohms gives 100 deg C.
        If resistance > r0 Then
            'Equivalent temperature is positive so use a single step solution
            PRT_to_temperature_IEC = (-r0 * a + Math.Sqrt(r0 * r0 * a * a - 4 * r0 * b * (r0 - resistance))) / (2 * r0 * b)
        Else
            'Equivalent temperature below 0C, so uwe numerical solution to find crossover point

            For temp_deg1 = -200.0 To 9.0
                ' Steps one whole degree at a time from -200 until the model resistance first
                ' exceeds the reading. old_r keeps the previous step's value.
                new_r = Temperature_to_Resistance(temp_deg1, prt_index)
                If new_r > resistance Then
                    PRT_to_temperature_IEC = temp_deg1
                    Exit For
                Else
                    old_r = new_r
                End If
            Next
            ' The crossing lies between the previous whole degree and temp_deg1. For a reading
            ' equal to r0, R(0) is not greater but R(1) is, so interpolation over 0 to 1 gives
            ' exactly 0.
            temp_deg0 = temp_deg1 - 1
            'Interpolate to set the departure point. We will do one iteration in an attempt
            'to speed up the algorithm.
            PRT_to_temperature_IEC = temp_deg0 + ((temp_deg1 - temp_deg0) * (resistance - old_r)) / (new_r - old_r)
        End If
    End Function
    'Sets standard coefficients for IEC operation.
    Public Shared Sub set_default_IEC_coefficients(ByVal probeindex As Integer)
        'Sets R0, a, b and c per IEC-60751 Appendix A
        'This table comes from IEC 60751 Appendix A

        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.IEC_R0, probeindex) = "100"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.IEC_a, probeindex) = "3.908299e-3"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.IEC_b, probeindex) = "-5.774999e-7"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.IEC_c, probeindex) = "-4.183e-12"
    End Sub
    'Sets standard coefficients for ITS operation.
    Public Shared Sub set_default_ITS_coefficients(ByVal probeindex As Integer)
        'Sets R0 and the low and high range deviation coefficients

        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_R0, probeindex) = "100"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_a_low, probeindex) = "-1.039314E-04"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_b_low, probeindex) = "0"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_a_high, probeindex) = "-1.202809E-04"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_b_high, probeindex) = "-1.314307E-05"
        Temperature.Probe_Lin_Data(Temperature.ProbeDataType.ITS_c_high, probeindex) = "0"
    End Sub
    Public Shared Sub PRT_to_temperature(ByVal ohms_reading As Double, ByVal prt_index As Integer)
        Dim ratio As Double = ohms_reading / Probe_Lin_Data(ProbeDataType.IEC_R0, prt_index) * 10
    End Sub
End Class

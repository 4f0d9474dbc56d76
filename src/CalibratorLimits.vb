''' <summary>
''' Maps integer range codes for a calibrator and a DMM to display labels, full-scale limits, ohms
''' test currents, unit symbols, display prefixes and digit counts. It also sorts codes into
''' families by numeric span. Most family tests compare against the first and last constant of a
''' group, so renumbering one constant can quietly move it into or out of a family. isInRange ties
''' the limit logic together: it calls isOverrange (built on rangeMax), isUnderrange (built on
''' rangeMin) and isNegativePermitted (built on the family tests), and it also reads the shared
''' calibrator mode in Settings. Standalone helpers check power frequency and phase, signal
''' generator power and frequency, and thermocouple type letters.
''' </summary>
Public Class CalibratorLimits


    ''' <summary>
    ''' DC voltage codes 1–5 form one consecutive span, which isVoltageRange, isHighVoltageRange and
    ''' maxDigitsForRange test by their first and last members, so they must stay consecutive.
    ''' </summary>
    Public Const R_100mV_DC As Integer = 1
    Public Const R_1V_DC As Integer = 2
    Public Const R_10V_DC As Integer = 3
    Public Const R_100V_DC As Integer = 4
    Public Const R_1000V_DC As Integer = 5

    ''' <summary>
    ''' Codes 6–9 carry nA and uA DC names, but rangeName labels them as electrometer ranges.
    ''' isElectro_I_Range tests this 6–9 span, and isCurrentRange includes it too.
    ''' </summary>
    Public Const R_10nA_DC As Integer = 6
    Public Const R_100nA_DC As Integer = 7
    Public Const R_1uA_DC As Integer = 8
    Public Const R_10uA_DC As Integer = 9

    ''' <summary>
    ''' Codes 10–16 run from 100uA to 30A DC and are treated as one span by isCurrentRange,
    ''' prefixForDisplay and maxDigitsForRange.
    ''' </summary>
    Public Const R_100uA_DC As Integer = 10
    Public Const R_1mA_DC As Integer = 11
    Public Const R_10mA_DC As Integer = 12
    Public Const R_100mA_DC As Integer = 13
    Public Const R_1A_DC As Integer = 14
    Public Const R_10A_DC As Integer = 15
    Public Const R_30A_DC As Integer = 16

    ''' <summary>
    ''' AC voltages are 17–22. isVoltageRange and isACRange start their AC span at R_100mV_AC (18),
    ''' so they return False for 17, while maxDigitsForRange's span starting at R_10mV_AC does
    ''' include it.
    ''' </summary>
    Public Const R_10mV_AC As Integer = 17
    Public Const R_100mV_AC As Integer = 18
    Public Const R_1V_AC As Integer = 19
    Public Const R_10V_AC As Integer = 20
    Public Const R_100V_AC As Integer = 21
    Public Const R_1000V_AC As Integer = 22

    ''' <summary>
    ''' AC currents occupy 23–29, directly after the AC voltages, and isCurrentRange and isACRange
    ''' each test them as one span.
    ''' </summary>
    Public Const R_100uA_AC As Integer = 23

    Public Const R_1mA_AC As Integer = 24
    Public Const R_10mA_AC As Integer = 25
    Public Const R_100mA_AC As Integer = 26
    Public Const R_1A_AC As Integer = 27
    Public Const R_10A_AC As Integer = 28
    Public Const R_30A_AC As Integer = 29
    ''' <summary>
    ''' 999 lies outside every numeric span tested here, so this code matches only where it is named
    ''' explicitly, as in rangeMax and maxDigitsForRange.
    ''' </summary>
    Public Const R_Frequency As Integer = 999

    ''' <summary>
    ''' Codes 33–43 are the 4-wire span, including the LowI codes 38–40, and 44–54 mirror them as
    ''' 2-wire. A LowI code shares its nominal full scale with its normal counterpart, but
    ''' ohmsTestCurrent gives it a tenth of the current.
    ''' </summary>
    Public Const R_1R_4W As Integer = 33
    Public Const R_10R_4W As Integer = 34
    Public Const R_100R_4W As Integer = 35
    Public Const R_1kR_4W As Integer = 36
    Public Const R_10kR_4W As Integer = 37
    Public Const R_100R_4W_LowI As Integer = 38
    Public Const R_1kR_4W_LowI As Integer = 39
    Public Const R_10kR_4W_LowI As Integer = 40
    Public Const R_100kR_4W As Integer = 41
    Public Const R_1MR_4W As Integer = 42
    Public Const R_10MR_4W As Integer = 43
    Public Const R_1R_2W As Integer = 44
    Public Const R_10R_2W As Integer = 45
    Public Const R_100R_2W As Integer = 46
    Public Const R_1kR_2W As Integer = 47
    Public Const R_10kR_2W As Integer = 48
    Public Const R_100R_2W_LowI As Integer = 49
    Public Const R_1kR_2W_LowI As Integer = 50
    Public Const R_10kR_2W_LowI As Integer = 51
    Public Const R_100kR_2W As Integer = 52
    Public Const R_1MR_2W As Integer = 53
    Public Const R_10MR_2W As Integer = 54
    ''' <summary>
    ''' Codes 70, 71 and 73 fall outside 44–54, so is2WireResistanceRange tests them separately, and
    ''' isParallelResRange picks out 70–71 alone.
    ''' </summary>
    Public Const R_100MR_2W As Integer = 70
    Public Const R_1GR_2W As Integer = 71
    Public Const R_10MR_INT_2W As Integer = 73


    ''' <summary>
    ''' These codes count down as the current shrinks: 56 is 10uA and 59 is 10nA. That is why the
    ''' ascending span R_10uA_Elec To R_10nA_Elec covers all four.
    ''' </summary>
    Public Const R_10uA_Elec As Integer = 56
    Public Const R_1uA_Elec As Integer = 57
    Public Const R_100nA_Elec As Integer = 58
    Public Const R_10nA_Elec As Integer = 59

    ''' <summary>
    ''' isPRTRange tests a different numeric span (86–93 and 95), so it does not match these three
    ''' codes.
    ''' </summary>
    Public Const R_100R_PRT As Integer = 60
    Public Const R_1kR_PRT As Integer = 61
    Public Const R_10kR_PRT As Integer = 62

    Public Const R_Pressure As Integer = 63

    Public Const R_Thermocouple As Integer = 64
    ''' <summary>
    ''' These are shared and mutable, so a caller that edits a list changes it for every other
    ''' caller. Both lists are in ascending order.
    ''' </summary>
    Public Shared CalibrationFrequencyPoints As List(Of Integer) = New List(Of Integer)(New Integer() { 10, 30, 56, 106, 206, 596, 1000, 2000, 3500, 5000, 7500, 10000, 15000, 20000, 30000, 40000, _
                                                                                          50000, 60000, 80000, 100000, 200000, 400000, 500000, 750000, 1000000})

    Public Shared DMMFrequencyPoints As List(Of Integer) = New List(Of Integer)(New Integer() {1, 5, 10, 23, 40, 56, 106, 206, 1000, 2000, 10000, 20000, 35000, _
                                                                                               50000, 75000, 100000, 200000, 400000, 700000, 1000000})
    ''' <summary>
    ''' 206 appears in both lists above, so this principal point is common to calibrator and DMM
    ''' points.
    ''' </summary>
    Public Shared PrincipalCalibrationFrequency As Integer = 206

    Enum DMMFunctions
        DCV = 0
        ACV = 1
        RES2 = 2
        RES2_HI = 3
        RES4 = 4
        RES4_HI = 5
        DCI = 6
        ACI = 7
        FREQUENCY = 8
        PRT = 9
        TC = 10
        PRESSURE = 11
        ELECTRO_V = 12
        ELECTRO_R = 13
    End Enum

    Public Shared Function rangeForNumber(ByVal value As Decimal, ByVal unit As unit, ByVal frequency As Decimal) As Integer


    End Function

    ''' <summary>
    ''' Builds the label with a Select over the code and then appends " RANGE", so 3 gives "10V DC
    ''' RANGE". Each LowI code shares the label of its normal counterpart, so the label alone cannot
    ''' tell them apart.
    ''' </summary>
    Public Shared Function rangeName(ByVal range As Integer, Optional IsSim As Boolean = False) As String

        ' This stays empty for a code with no case, so the result is then " RANGE" with a leading
        ' space.
        Dim string_value As String = ""

        Select Case range

            Case R_100mV_DC
                string_value = "100mV DC"
            Case R_1V_DC
                string_value = "1V DC"
            Case R_10V_DC
                string_value = "10V DC"
            Case R_100V_DC
                string_value = "100V DC"
            Case R_1000V_DC
                string_value = "1kV DC"


            Case R_10nA_DC
                string_value = "10nA ELECTROMETER"
            Case R_100nA_DC
                string_value = "100nA ELECTROMETER"
            Case R_1uA_DC
                string_value = "1uA ELECTROMETER"
            Case R_10uA_DC
                string_value = "10uA ELECTROMETER"




            Case R_100uA_DC
                string_value = "100uA DC"
            Case R_1mA_DC
                string_value = "1mA DC"
            Case R_10mA_DC
                string_value = "10mA DC"
            Case R_100mA_DC
                string_value = "100mA DC"
            Case R_1A_DC
                string_value = "1A DC"
            Case R_10A_DC
                string_value = "10A DC"
            Case R_30A_DC
                string_value = "30A DC"

            Case R_10mV_AC
                string_value = "10mV AC"
            Case R_100mV_AC
                string_value = "100mV AC"
            Case R_1V_AC
                string_value = "1V AC"
            Case R_10V_AC
                string_value = "10V AC"
            Case R_100V_AC
                string_value = "100V AC"
            Case R_1000V_AC
                string_value = "1kV AC"
            Case R_100uA_AC
                string_value = "100uA AC"
            Case R_1mA_AC
                string_value = "1mA AC"
            Case R_10mA_AC
                string_value = "10mA AC"
            Case R_100mA_AC
                string_value = "100mA AC"
            Case R_1A_AC
                string_value = "1A AC"
            Case R_10A_AC
                string_value = "10A AC"
            Case R_30A_AC
                string_value = "30A AC"


            Case R_1R_4W
                string_value = "1Ω 4-WIRE"
            Case R_10R_4W
                string_value = "10Ω 4-WIRE"
            Case R_100R_4W
                string_value = "100Ω 4-WIRE"
            Case R_1kR_4W
                string_value = "1kΩ 4-WIRE"
            Case R_10kR_4W
                string_value = "10kΩ 4-WIRE"

            Case R_100R_4W_LowI
                string_value = "100Ω 4-WIRE"
            Case R_1kR_4W_LowI
                string_value = "1kΩ 4-WIRE"
            Case R_10kR_4W_LowI
                string_value = "10kΩ 4-WIRE"

            Case R_100kR_4W
                string_value = "100kΩ 4-WIRE"
            Case R_1MR_4W
                string_value = "1MΩ 4-WIRE"
            Case R_10MR_4W
                string_value = "10MΩ 4-WIRE"


            Case R_1R_2W
                string_value = "1Ω 2-WIRE"
            Case R_10R_2W
                string_value = "10Ω 2-WIRE"
            Case R_100R_2W
                string_value = "100Ω 2-WIRE"
            Case R_1kR_2W
                string_value = "1kΩ 2-WIRE"
            Case R_10kR_2W
                string_value = "10kΩ 2-WIRE"

            Case R_100R_2W_LowI
                string_value = "100Ω 2-WIRE"
            Case R_1kR_2W_LowI
                string_value = "1kΩ 2-WIRE"
            Case R_10kR_2W_LowI
                string_value = "10kΩ 2-WIRE"

            Case R_100kR_2W
                string_value = "100kΩ 2-WIRE"
            Case R_1MR_2W
                string_value = "1MΩ 2-WIRE"
            Case R_10MR_2W
                string_value = "10MΩ 2-WIRE"
            Case R_100MR_2W
                string_value = "100MΩ 2-WIRE"
            Case R_1GR_2W
                string_value = "1GΩ 2-WIRE"
            Case R_10MR_INT_2W
                string_value = "HI 2 OHMS SELF CAL"

            ' All four electrometer resistance codes share one label, whatever their current.
            Case R_10uA_Elec, R_1uA_Elec, R_100nA_Elec, R_10nA_Elec
                string_value = "HIGH Ω"


            Case R_100R_PRT
            Case R_1kR_PRT
            Case R_10kR_PRT

            Case R_Pressure
                string_value = "PRESSURE MEASUREMENT"
            Case R_Thermocouple
                string_value = "THERMOCOUPLE MEASUREMENT"


        End Select

        Return string_value & " RANGE"

    End Function

    ''' <summary>
    ''' Maps index 0–28 to a timebase step in a 5-2-1 sequence, from 5s down to 2ns. For example, 12
    ''' gives "500μs" and 28 gives "2ns".
    ''' </summary>
    Public Shared Function timebaseSubrangeName(ByVal subrange As Integer) As String

        Select Case subrange

            Case 0
                Return "5s"
            Case 1
                Return "2s"
            Case 2
                Return "1s"
            Case 3
                Return "500ms"
            Case 4
                Return "200ms"
            Case 5
                Return "100ms"
            Case 6
                Return "50ms"
            Case 7
                Return "20ms"
            Case 8
                Return "10ms"
            Case 9
                Return "5ms"
            Case 10
                Return "2ms"
            Case 11
                Return "1ms"
            Case 12
                Return "500μs"
            Case 13
                Return "200μs"
            Case 14
                Return "100μs"
            Case 15
                Return "50μs"
            Case 16
                Return "20μs"
            Case 17
                Return "10μs"
            Case 18
                Return "5μs"
            Case 19
                Return "2μs"
            Case 20
                Return "1μs"
            Case 21
                Return "500ns"
            Case 22
                Return "200ns"
            Case 23
                Return "100ns"
            Case 24
                Return "50ns"
            Case 25
                Return "20ns"
            Case 26
                Return "10ns"
            Case 27
                Return "5ns"
            Case 28
                Return "2ns"


        End Select

        ' Any index outside 0–28, including a negative one, gives an empty string.
        Return ""

    End Function

    ''' <summary>
    ''' Returns the test current in amps for an ohms code. For example, 1kΩ 2-wire gives 0.01, so
    ''' full scale 1000 × 0.01 is 10 volts across the resistor. Its LowI counterpart gives 0.001,
    ''' which is 1 volt.
    ''' </summary>
    Public Shared Function ohmsTestCurrent(ByVal range As Integer) As Double

        Select Case range

            Case R_1R_4W
                Return 0.1
            Case R_10R_4W, R_10R_2W
                Return 0.01
            Case R_100R_4W, R_100R_2W
                Return 0.01
            Case R_100R_4W_LowI, R_100R_2W_LowI
                Return 0.001
            Case R_1kR_4W, R_1kR_2W
                Return 0.01
            Case R_1kR_4W_LowI, R_1kR_2W_LowI
                Return 0.001
            Case R_10kR_4W, R_10kR_2W
                Return 0.001
            Case R_10kR_4W_LowI, R_10kR_2W_LowI
                Return 0.0001
            Case R_100kR_4W, R_100kR_2W
                Return 0.0001
            Case R_1MR_2W
                Return 0.00001
            Case R_10MR_2W
                Return 0.000001


        End Select

        ' Codes with no case, such as 1Ω 2-wire, 1MΩ 4-wire and 100MΩ 2-wire, reach this line and
        ' get 0 instead of an error.
        Return 0

    End Function


    ''' <summary>
    ''' Rejects the value if its magnitude exceeds rangeMax, if it falls below rangeMin, or if it is
    ''' negative on a code that isNegativePermitted refuses. Example: 10V DC with -12 fails on
    ''' overrange first, since |-12| is above 10. With -5 it passes the first two checks and, for a
    ''' DC voltage code, the negative check.
    ''' </summary>
    Public Shared Function isInRange(ByVal range As Integer, ByVal value As Decimal, Optional IsSim As Boolean = False) As Boolean

        If isOverrange(range, value, IsSim) Then Return False
        If isUnderrange(range, value) Then Return False
        ' VB's And evaluates both sides, so isNegativePermitted runs even when the value is
        ' positive.
        If value < 0 And Not isNegativePermitted(range) Then Return False


        ' This check ignores the range: any negative value is refused while the shared
        ' Settings.Calibrator_Mode is Power. The same call can therefore give different results as
        ' that mode changes.
        If value < 0 And Settings.Calibrator_Mode = Settings.CalibratorMode.Power Then Return False


        Return True

    End Function

    Public Shared Function Cal_rangeFullScale(ByVal range As Integer, Optional IsSim As Boolean = False) As Decimal


    End Function

    ''' <summary>
    ''' Gives the full-scale magnitude for each code. DC and AC codes of the same nominal value
    ''' share one case, and for ohms the 2-wire, 4-wire and LowI variants share one. A code with no
    ''' case reaches End Function and returns Decimal 0.
    ''' </summary>
    Public Shared Function rangeMax(ByVal range As Integer) As Decimal

        Select Case range

            Case CalibratorLimits.R_100mV_DC, CalibratorLimits.R_100mV_AC
                Return 0.1
            Case CalibratorLimits.R_1V_DC, CalibratorLimits.R_1V_AC
                Return 1
            Case CalibratorLimits.R_10V_DC, CalibratorLimits.R_10V_AC
                Return 10
            Case CalibratorLimits.R_100V_DC, CalibratorLimits.R_100V_AC
                Return 100
            Case CalibratorLimits.R_1000V_DC, CalibratorLimits.R_1000V_AC
                Return 1000

            Case CalibratorLimits.R_100uA_DC, CalibratorLimits.R_100uA_AC
                Return 0.0001
            Case CalibratorLimits.R_1mA_DC, CalibratorLimits.R_1mA_AC
                Return 0.001
            Case CalibratorLimits.R_10mA_DC, CalibratorLimits.R_10mA_AC
                Return 0.01
            Case CalibratorLimits.R_100mA_DC, CalibratorLimits.R_100mA_AC
                Return 0.1
            Case CalibratorLimits.R_1A_DC, CalibratorLimits.R_1A_AC
                Return 1
            Case CalibratorLimits.R_10A_DC, CalibratorLimits.R_10A_AC
                Return 10
            Case CalibratorLimits.R_30A_DC, CalibratorLimits.R_30A_AC
                Return 30


            Case CalibratorLimits.R_1R_2W, CalibratorLimits.R_1R_4W
                Return 1
            Case CalibratorLimits.R_10R_2W, CalibratorLimits.R_10R_4W
                Return 10
            Case CalibratorLimits.R_100R_2W, CalibratorLimits.R_100R_2W_LowI, CalibratorLimits.R_100R_4W_LowI, CalibratorLimits.R_100R_4W
                Return 100
            Case CalibratorLimits.R_1kR_2W, CalibratorLimits.R_1kR_2W_LowI, CalibratorLimits.R_1kR_4W_LowI, CalibratorLimits.R_1kR_4W
                Return 1000
            Case CalibratorLimits.R_10kR_2W, CalibratorLimits.R_10kR_2W_LowI, CalibratorLimits.R_10kR_4W_LowI, CalibratorLimits.R_10kR_4W
                Return 10000
            Case CalibratorLimits.R_100kR_2W, CalibratorLimits.R_100kR_4W
                Return 100000
            Case CalibratorLimits.R_1MR_2W, CalibratorLimits.R_1MR_4W
                Return 1000000
            Case CalibratorLimits.R_10MR_2W, CalibratorLimits.R_10MR_4W
                Return 10000000

            Case CalibratorLimits.R_Frequency
                Return 1000000
            Case CalibratorLimits.R_Thermocouple
                Return 5000
            ' R_10uA_Elec is 56 and R_10nA_Elec is 59, so this To span is ascending and gives all
            ' four electrometer resistance codes the same 1,000,000,000 limit.
            Case CalibratorLimits.R_10uA_Elec To CalibratorLimits.R_10nA_Elec
                Return 1000000000


        End Select

    End Function

    ''' <summary>
    ''' Compares the magnitude, not the signed value, so sign is left to isNegativePermitted. On 10V
    ''' DC, -10 and 10 pass but 10.0001 fails.
    ''' </summary>
    Public Shared Function isOverrange(ByVal range As Integer, ByVal value As Decimal, Optional IsSim As Boolean = False) As Boolean

        Dim max As Decimal = rangeMax(range)




        ' This is a single exact-value exception for code 96, the code isFrequencyRange
        ' recognises: 10000000 is reported as not overrange without consulting max.
        If range = 96 And value = 10000000 Then Return False



        Return Math.Abs(value) > max

    End Function

    Public Shared Function rangeMin(ByVal range As Integer) As Decimal


    End Function

    ''' <summary>
    ''' For codes isPRTRange recognises, the signed value is compared, so a negative reading below
    ''' the minimum counts as underrange. Every other code compares magnitude, so -5 and 5 are
    ''' judged alike.
    ''' </summary>
    Public Shared Function isUnderrange(ByVal range As Integer, ByVal value As Decimal) As Boolean

        Dim min As Decimal = rangeMin(range)

        If isPRTRange(range) Then Return value < min


        Return Math.Abs(value) < min
    End Function

    ''' <summary>
    ''' The checks run in order and the first match decides. A scope timebase code is allowed
    ''' negatives even though isScopeRange would also match it and refuse. A code that no test
    ''' matches, such as a DC voltage code, falls through to True.
    ''' </summary>
    Public Shared Function isNegativePermitted(ByVal range As Integer) As Boolean


        If isScopeTimebase(range) Then Return True
        If isScopeRange(range) Then Return False
        If isActiveResistanceRange(range) Then Return False
        If isActiveCapacitanceRange(range) Then Return False
        If isACRange(range) Then Return False
        If isRPMRange(range) Then Return False
        If isFrequencyRange(range) Then Return False
        If isPWMRange(range) Then Return False

        Return True
    End Function


    Public Enum AdapterModes
        none = 0
        picoamp_measure = 1
        electrometer = 2
        low_current_psu = 3
        high_current_psu = 4
        enviro_temp = 5
        enviro_humidity = 6
    End Enum

    ''' <summary>
    ''' Both bounds are inclusive: 40 and 400 pass, while 39.9 and 400.1 fail.
    ''' </summary>
    Public Shared Function isPowerFrequencyOK(ByVal value As Decimal) As Boolean

        If value < 40 OrElse value > 400 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Accepts 0 through 359.9 inclusive, so 360 is rejected rather than wrapped round to 0.
    ''' </summary>
    Public Shared Function isPowerPhaseOK(ByVal value As Decimal) As Boolean

        If value < 0 OrElse value > 359.9 Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Calls FrequencyMaxMin twice for the same range and op_value, once with "min" and once with
    ''' "max". A frequency equal to either limit passes.
    ''' </summary>
    Public Shared Function isFrequencyOK(ByVal range As Integer, ByVal f_value As Decimal, ByVal op_value As Decimal) As Boolean
        If f_value < FrequencyMaxMin(range, op_value, "min") OrElse f_value > FrequencyMaxMin(range, op_value, "max") Then Return False

        Return True
    End Function

    Public Shared Function FrequencyMaxMin(ByVal range As Integer, ByVal op_value As Decimal, ByRef ReturnType As String) As Decimal


    End Function

    ''' <summary>
    ''' The milli spans run from 1mA to 100mA, in DC and then in AC. The kilo spans 36–41 and 47–52
    ''' also take in the LowI ranges and the 100kΩ ranges. Unlisted ranges get no prefix.
    ''' </summary>
    Public Shared Function prefixForDisplay(ByVal range As Integer) As Formatting.prefix

        Select Case range

            Case R_100mV_DC, R_100mV_AC
                Return Formatting.prefix.Milli
            Case R_100uA_DC, R_100uA_AC
                Return Formatting.prefix.Micro
            Case R_1mA_DC To R_100mA_DC, R_1mA_AC To R_100mA_AC
                Return Formatting.prefix.Milli
            ' Only 10nA and 100nA DC get the nano prefix. The 1uA and 10uA DC codes (8 and 9) have
            ' no case and so get no prefix.
            Case R_10nA_DC, R_100nA_DC
                Return Formatting.prefix.Nano
            Case R_1kR_4W To R_100kR_4W, R_1kR_2W To R_100kR_2W
                Return Formatting.prefix.Kilo
            ' The internal 10MΩ self-cal code is grouped with the mega ranges even though it lies
            ' outside the 2-wire span.
            Case R_1MR_4W, R_10MR_4W, R_1MR_2W, R_10MR_2W, R_100MR_2W, R_10MR_INT_2W
                Return Formatting.prefix.Mega
            Case R_1GR_2W
                Return Formatting.prefix.Giga



        End Select

        Return Formatting.prefix.None


    End Function

    ''' <summary>
    ''' Delegates entirely to prefixForDisplay, so any change made there also changes the prefix
    ''' used for commands.
    ''' </summary>
    Public Shared Function prefixForCommand(ByVal range As Integer) As Formatting.prefix

        Return prefixForDisplay(range)
    End Function

    Public Shared Function dpForRange(ByVal range As Integer) As Integer


    End Function

    ''' <summary>
    ''' Gives the digit count for each code. DC voltage and the 1Ω–10MΩ ohms spans get 8, most DC
    ''' current, electrometer and PRT codes get 7, and AC codes get 6. A code with no case reaches
    ''' End Function and returns 0.
    ''' </summary>
    Public Shared Function maxDigitsForRange(ByVal range As Integer) As Integer

        Select Case range

            Case R_100mV_DC To R_1000V_DC
                Return 8
            Case R_10nA_DC
                Return 7
            Case R_100nA_DC
                Return 7
            Case R_1uA_DC
                Return 7
            Case R_10uA_DC
                Return 7

            ' This To span covers codes 10–16, which works only because the DC current constants
            ' are consecutive.
            Case R_100uA_DC To R_30A_DC

                Return 7
            Case R_10mV_AC To R_1000V_AC

                Return 6

            Case R_100uA_AC To R_30A_AC

                Return 6
            ' The 33–43 span includes the LowI 4-wire codes 38–40, so they get 8 digits like the
            ' normal ones.
            Case R_1R_4W To R_10MR_4W
                Return 8
            Case R_1R_2W To R_10MR_2W
                Return 8
            Case R_100MR_2W
                Return 7
            Case R_1GR_2W
                Return 6
            Case R_10MR_INT_2W
                Return 8
            Case R_10uA_Elec
                Return 7
            Case R_1uA_Elec
                Return 7
            Case R_100nA_Elec
                Return 7
            Case R_10nA_Elec
                Return 6
            Case R_100R_PRT
                Return 7
            Case R_1kR_PRT
                Return 7
            Case R_10kR_PRT
                Return 7
            Case R_Pressure
                Return 7
            Case R_Thermocouple
                Return 6
            Case R_Frequency
                Return 6

        End Select


    End Function

    Friend Shared Function defaultValue(ByVal range As Integer) As Decimal


    End Function

    ''' <summary>
    ''' Only code 97, the one isPWMRange recognises, has a default, which is 1000. Every other code
    ''' returns Nothing, which becomes 0 as a Decimal.
    ''' </summary>
    Friend Shared Function defaultFrequency(ByVal range As Integer) As Decimal

        Select Case range

            Case 97
                Return 1000

        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Tests the DC span 1–5 and the AC span 18–22 in turn. A code in neither returns False.
    ''' </summary>
    Public Shared Function isVoltageRange(ByVal range As Integer) As Boolean

        If range >= R_100mV_DC AndAlso range <= R_1000V_DC Then Return True

        If range >= R_100mV_AC AndAlso range <= R_1000V_AC Then Return True

        Return False

    End Function

    ''' <summary>
    ''' "High" here means the 100V and 1kV codes, 4–5 in DC and 21–22 in AC.
    ''' </summary>
    Public Shared Function isHighVoltageRange(ByVal range As Integer) As Boolean


        If range >= R_100V_DC AndAlso range <= R_1000V_DC Then Return True


        If range >= R_100V_AC AndAlso range <= R_1000V_AC Then Return True

        Return False

    End Function

    Public Shared Function isLowVoltageRange(ByVal range As Integer) As Boolean


    End Function

    ''' <summary>
    ''' Also accepts the electrometer current codes 6–9, so 10nA DC counts as a current range
    ''' alongside 10–16 and 23–29.
    ''' </summary>
    Public Shared Function isCurrentRange(ByVal range As Integer) As Boolean

        If range >= R_100uA_DC AndAlso range <= R_30A_DC Then Return True
        If range >= R_10nA_DC AndAlso range <= R_10uA_DC Then Return True

        If range >= R_100uA_AC AndAlso range <= R_30A_AC Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Codes 120–131 are tested by number, and no constant in this class names them.
    ''' </summary>
    Public Shared Function isPowerCurrentRange(ByVal range As Integer) As Boolean

        If range >= 120 AndAlso range <= 131 Then Return True

        Return False

    End Function

    ''' <summary>
    ''' The AC voltage span 18–22 and the AC current span 23–29 are checked one after the other,
    ''' which together cover 18–29.
    ''' </summary>
    Public Shared Function isACRange(ByVal range As Integer) As Boolean

        If range >= R_100mV_AC AndAlso range <= R_1000V_AC Then Return True

        If range >= R_100uA_AC AndAlso range <= R_30A_AC Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Matches codes 6–9. Any other code reaches End Function and returns the default False.
    ''' </summary>
    Public Shared Function isElectro_I_Range(ByVal range As Integer) As Boolean
        If range >= CalibratorLimits.R_10nA_DC AndAlso range <= CalibratorLimits.R_10uA_DC Then Return True

    End Function
    ''' <summary>
    ''' Covers both the DC electrometer currents 6–9 and the electrometer resistance codes 56–59. A
    ''' code in neither returns the default False.
    ''' </summary>
    Public Shared Function IsElectrometerRange(ByVal range As Integer) As Boolean

        If isElectro_I_Range(range) Then Return True



        If range >= R_10uA_Elec And range <= R_10nA_Elec Then Return True


    End Function

    Public Shared Function isElectrometerResistanceRange(ByVal range As Integer) As Boolean

        If range >= R_10uA_Elec And range <= R_10nA_Elec Then Return True

        Return False

    End Function

    ''' <summary>
    ''' VB's Or is not short-circuiting, so isPWMRange runs even when isACRange already matched.
    ''' </summary>
    Public Shared Function isHertzRange(ByVal range As Integer) As Boolean

        Return isACRange(range) Or isPWMRange(range)

    End Function

    Public Shared Function isScopeBandwidth(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isScopeBandwidthReference(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isScopeTimebase(ByVal range As Integer) As Boolean


    End Function

    ''' <summary>
    ''' 28 is the last index timebaseSubrangeName names (2ns).
    ''' </summary>
    Public Shared Function isScopeTimebaseSubRange(ByVal range As Integer) As Boolean

        If range >= 0 AndAlso range <= 28 Then Return True

        Return False

    End Function

    Public Shared Function isScopeFastrise(ByVal range As Integer) As Boolean


    End Function

    ''' <summary>
    ''' Codes 104–117 inclusive count as scope amplitude purely by number.
    ''' </summary>
    Public Shared Function isScopeAmplitude(ByVal range As Integer) As Boolean

        If range >= 104 AndAlso range <= 117 Then Return True

        Return False
    End Function

    Public Shared Function isHVScopeAmplitude(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isLVScopeAmplitude(ByVal range As Integer) As Boolean

    End Function

    Public Shared Function isTCMeasureRange(ByVal range As Integer) As Boolean

    End Function

    Public Shared Function ispAMeasureRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function ispAMeasureVoltageRange(ByVal range As Integer) As Boolean


    End Function

    ''' <summary>
    ''' Returns True when any one of the five scope tests matches.
    ''' </summary>
    Public Shared Function isScopeRange(ByVal range As Integer) As Boolean

        If Not isScopeBandwidth(range) AndAlso Not isScopeAmplitude(range) AndAlso Not isScopeTimebase(range) AndAlso Not isScopeFastrise(range) AndAlso Not isScopeBandwidthReference(range) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Or evaluates both tests. A code in neither reaches End Function and returns False.
    ''' </summary>
    Public Shared Function isResistanceRange(ByVal range As Integer) As Boolean

        If is2WireResistanceRange(range) Or is4WireResistanceRange(range) Then Return True

    End Function

    ''' <summary>
    ''' The inclusive 33–43 span means the LowI 4-wire codes count as 4-wire.
    ''' </summary>
    Public Shared Function is4WireResistanceRange(ByVal range As Integer) As Boolean


        If range < R_1R_4W OrElse range > R_10MR_4W Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Accepts three pieces: 44–54, 70–71 and 73. Code 72 belongs to none of them and is rejected.
    ''' </summary>
    Public Shared Function is2WireResistanceRange(ByVal range As Integer) As Boolean


        If range >= R_1R_2W AndAlso range <= R_10MR_2W Then Return True

        If range >= R_100MR_2W AndAlso range <= R_1GR_2W Then Return True
        If range = R_10MR_INT_2W Then Return True

        Return False
    End Function

    Public Shared Function isParallelResRange(ByVal range As Integer) As Boolean

        If range >= R_100MR_2W AndAlso range <= R_1GR_2W Then Return True
        Return False
    End Function

    Public Shared Function isActiveResistanceRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isActivePRTRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isCapacitanceRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isActiveCapacitanceRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isInductanceRange(ByVal range As Integer) As Boolean


    End Function

    Public Shared Function isPWMRange(ByVal range As Integer) As Boolean

        ' Only code 97 matches. Every other code reaches End Function and returns the default
        ' False.
        If range = 97 Then Return True

    End Function

    Public Shared Function isThermocoupleRange(ByVal range As Integer) As Boolean

        If range = R_Thermocouple Then Return True

        Return False


    End Function

    Public Shared Function isPRTRange(ByVal range As Integer) As Boolean


        ' Accepts 86–93 and 95 by number, so 94 is excluded.
        Return (range >= 86 AndAlso range <= 93) Or range = 95
    End Function

    Public Shared Function isRPMRange(ByVal range As Integer) As Boolean

        If range = 99 Then Return True

        Return False

    End Function

    Public Shared Function isFrequencyRange(ByVal range As Integer) As Boolean

        If range = 96 Then Return True

        Return False

    End Function


    ''' <summary>
    ''' Families are tested in order and the first match decides the symbol. Families with no text
    ''' symbol return Nothing, and a code matching none reaches End Function, which also gives
    ''' Nothing for a String.
    ''' </summary>
    Public Shared Function unitForRange(ByVal range As Integer) As String


        If isVoltageRange(range) Then Return "V"

        If isCurrentRange(range) Then Return "A"

        If isResistanceRange(range) Then Return "Ω"

        If isCapacitanceRange(range) Then Return "F"

        If isInductanceRange(range) Then Return "H"

        If isPowerCurrentRange(range) Then Return Nothing

        If isScopeAmplitude(range) Then Return Nothing
        If isScopeBandwidth(range) Then Return Nothing
        If isScopeTimebase(range) Then Return Nothing
        If isThermocoupleRange(range) Then Return Nothing


        If isPRTRange(range) Then Return "°C"
        If isRPMRange(range) Then Return Nothing
        If isPWMRange(range) Then Return Nothing
        If isFrequencyRange(range) Then Return "Hz"


    End Function

    ''' <summary>
    ''' The implicit values 0–18 index the units array below, so enum members and array entries must
    ''' stay in the same order and the same count.
    ''' </summary>
    Public Enum unit
        None
        Volt
        Amp
        AmpPower
        Ohm
        Ohm4W
        OhmAct
        Farad
        Henry
        TempC
        TempF
        Hertz
        Phase
        dBm
        Percent
        RPM
        CapAct
        PRT
        PRTAct
    End Enum

    ''' <summary>
    ''' Each entry sits at the position of its unit member. For example, Hertz is 11 and maps to
    ''' "Hz", and AmpPower shares "A" with Amp.
    ''' </summary>
    Public Shared units() As String =
        {"", "V", "A", "A", "Ω", "Ω4w", "Ωa", "F", "H",
         "°C", "°F", "Hz", "°", "dBm", "%",
         "RPM", "Fa", "PRT", "PRTa"}


    ''' <summary>
    ''' A value at or beyond units.Length returns an empty string instead of indexing past the
    ''' array.
    ''' </summary>
    Public Shared Function unitString(ByVal u As unit) As String

        If u < units.Length Then Return units(u)

        Return ""

    End Function

    ''' <summary>
    ''' Matches the six normal 100Ω, 1kΩ and 10kΩ codes in 2-wire and 4-wire. Their LowI
    ''' counterparts, which ohmsTestCurrent gives a tenth of the current, are excluded.
    ''' </summary>
    Friend Shared Function isHighCurrentOhms(range As Integer) As Boolean
        If range = CalibratorLimits.R_100R_4W Or
            range = CalibratorLimits.R_1kR_4W Or
            range = CalibratorLimits.R_10kR_4W Or
            range = CalibratorLimits.R_100R_2W Or
            range = CalibratorLimits.R_1kR_2W Or
            range = CalibratorLimits.R_10kR_2W Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Each family test returns True as soon as it matches. Codes outside these families, such as
    ''' scope amplitude or PWM codes, return False.
    ''' </summary>
    Friend Shared Function isAutorange(range As Integer) As Boolean
        If CalibratorLimits.isVoltageRange(range) Then Return True
        If CalibratorLimits.isCurrentRange(range) Then Return True
        If CalibratorLimits.isResistanceRange(range) Then Return True
        If CalibratorLimits.isCapacitanceRange(range) Then Return True
        If CalibratorLimits.isPRTRange(range) Then Return True
        If CalibratorLimits.isInductanceRange(range) Then Return True
        If CalibratorLimits.isThermocoupleRange(range) Then Return True
        If CalibratorLimits.isFrequencyRange(range) Then Return True

        Return False


    End Function


    ''' <summary>
    ''' The signal generator checks below use these limits with both bounds inclusive: power from
    ''' -75 to 15, and frequency from 250,000 to 6,400,000,000.
    ''' </summary>
    Const SSG_MAX_POWER As Decimal = 15
    Const SSG_MIN_POWER As Decimal = -75

    Const SSG_MAX_FREQUENCY As Decimal = 6400000000
    Const SSG_MIN_FREQUENCY As Decimal = 250000

    Public Shared Function SSG_isPowerInRange(value As Decimal) As Boolean

        ' VB's And evaluates both comparisons. -75 and 15 pass, while -75.1 and 15.1 fail.
        If value >= SSG_MIN_POWER And value <= SSG_MAX_POWER Then Return True

        Return False


    End Function

    Public Shared Function SSG_isFreqInRange(value As Decimal) As Boolean

        If value >= SSG_MIN_FREQUENCY And value <= SSG_MAX_FREQUENCY Then Return True

        Return False

    End Function

    Public Shared Function isTypeValid(thermocouple_type As String) As Boolean
        ' The argument must be exactly one character found in the letter list. Contains is ordinal
        ' and case-sensitive, so "K" passes and "k" fails, and an empty string fails the length
        ' test.
        Return thermocouple_type.Length = 1 AndAlso "JKTRSBNELUC".Contains(thermocouple_type)
    End Function
End Class

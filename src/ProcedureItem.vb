''' <summary>
''' Holds one step of a calibration procedure: its setpoint (nominal, unit, frequency), its
''' tolerance, the measured result, and many settings kept as public fields. The reading is judged
''' against the tolerance by Percent_Tolerance, which feeds the percentage text, the
''' PASS/MARGINAL/FAIL verdict, ToString and the printed row. The result-dependent display
''' properties check testCompleted first. A step that was never measured, or was cleared by
''' resetToNominal, shows placeholder text instead of a computed value. GetDataLine flattens all
''' fields into one semicolon-separated line in a fixed order for export.
''' </summary>
Class ProcedureItem


#Region "Constants"

    ''' <summary>
    ''' Implicit numbering gives NONE 0 through PRINT 6. testType is declared as Integer and
    ''' GetDataLine writes it as a number, so these values are what an exported line would carry.
    ''' </summary>
    Friend Enum TestTypes
        NONE = 0
        'Test Point Types
        SCOPE
        METER
        MEASURE
        GENERAL
        PASSFAIL
        'Test Commands
        PRINT
    End Enum


    'Test Functions from ut32x.h
    Friend Enum TestFuncs
        ''' <summary>
        ''' Members are numbered by position from NONE 0 (DCV 1, DCI 2, ACV 3 and so on).
        ''' GetDataLine writes CInt(testFunc), so inserting or reordering members changes the
        ''' numbers in exported lines.
        ''' </summary>
        NONE = 0
        DCV
        DCI
        ACV
        ACI
        OHM
        CAP
        IND
        MARK
        FREQ
        F10
        F11
        F12
        TK
        TJ
        TB
        TE
        TN
        TR
        TS
        TT
        PRT
        F22
        F23
        F24
        F25
        F26
        F27
        F28
        F29
        F30
        TC
        TL
        TU
    End Enum

#End Region

    'Properties
    Public testNumber As Integer

#Region "Properties"
    ''' <summary>
    ''' Wraps the public testNumber field, so reading or writing either one gives the same value.
    ''' </summary>
    Property Test() As Integer
        Get
            Return testNumber
        End Get
        Set(ByVal Value As Integer)
            testNumber = Value
        End Set
    End Property
    Public testType As Integer
    ''' <summary>
    ''' Typed as the enum, unlike testType, but still exported as its integer value.
    ''' </summary>
    Public testFunc As TestFuncs
    Public testIPType As Integer
    Public testTitle As String
    Public testNominal As Decimal
    Public testUnit As CalibratorLimits.unit
    Public testFrequency As Decimal
    Public testTolerance As Decimal
    ''' <summary>
    ''' Measured reading in testUnit. It only counts as a result once testCompleted is True, and
    ''' resetToNominal sets it back to testNominal.
    ''' </summary>
    Public testResult As Decimal

    'true nominal value from the test command menu
    ReadOnly Property NominalFormatted() As String
        Get
            ' The nominal is formatted with 4 passed to the prefix formatter, followed by the unit
            ' text. The frequency suffix is added only when testFrequency is above zero; otherwise
            ' the string ends in a trailing space.
            Return Formatting.FormatNumberWithPrefix(testNominal, 4) & CalibratorLimits.unitString(testUnit) & " " & If(testFrequency > 0, CStr(testFrequency) & "Hz", "")
        End Get
    End Property
    ReadOnly Property ToleranceFormatted() As String
        Get
            Return Formatting.FormatNumberWithPrefix(testTolerance, 2) & CalibratorLimits.unitString(testUnit)
        End Get
    End Property
    ''' <summary>
    ''' The low and high limits show the same magnitude with opposite signs, so the band is
    ''' symmetric around the nominal. This matches Percent_Tolerance, which divides by the single
    ''' testTolerance.
    ''' </summary>
    ReadOnly Property ToleranceLowFormatted() As String
        Get
            Return "-" & Formatting.FormatNumberWithPrefix(testTolerance, 2) & CalibratorLimits.unitString(testUnit)
        End Get
    End Property
    ReadOnly Property ToleranceHighFormatted() As String
        Get
            Return "+" & Formatting.FormatNumberWithPrefix(testTolerance, 2) & CalibratorLimits.unitString(testUnit)
        End Get
    End Property
    ReadOnly Property Result() As String
        Get
            If testCompleted Then
                ' Uses the same layout as NominalFormatted but with the measured value, so the two
                ' line up as columns of the printed row.
                Return Formatting.FormatNumberWithPrefix(testResult, 4) & CalibratorLimits.unitString(testUnit) & " " & If(testFrequency > 0, CStr(testFrequency) & "Hz", "")
            Else
                Return "Not Completed"
            End If
        End Get
    End Property
    ReadOnly Property PercentToleranceFormatted() As String
        Get
            If testCompleted Then
                ' Any value beyond ±999% collapses to one fixed text, which keeps the column width
                ' bounded.
                If Math.Abs(Percent_Tolerance()) > 999 Then
                    Return ">999%"
                Else
                    ' Convert.ToInt32 on a Decimal rounds to the nearest integer with ties to
                    ' even, so 92.5 shows as 92% and 93.5 as 94%.
                    Return Convert.ToInt32(Percent_Tolerance()).ToString() & "%"
                End If
            Else
                Return "--"
            End If
        End Get
    End Property

#End Region

#Region "Calculations"

    ''' <summary>
    ''' Gives the deviation as a percentage of the nominal itself; for example, nominal 10 and
    ''' result 10.2 give 2. A zero nominal returns 0 instead of dividing by zero.
    ''' </summary>
    Function Percent_Nominal() As Decimal

        If testNominal = 0 Then
            Return 0
        Else
            Return (((testResult - testNominal) / testNominal) * 100)
        End If
    End Function

    ''' <summary>
    ''' Gives the signed deviation as a percentage of the allowed tolerance; nominal 10, tolerance
    ''' 0.5 and result 10.46 give 0.46 / 0.5 * 100 = 92. A zero tolerance returns 0, which ResultPFM
    ''' then reads as PASS.
    ''' </summary>
    Function Percent_Tolerance() As Decimal
        If testTolerance = 0 Then
            Return 0
        Else
            Return (((testResult - testNominal) / testTolerance) * 100)
        End If
    End Function

#End Region

#Region "PFM Results"
    ReadOnly Property ResultPFM() As String
        Get

            If testCompleted Then
                ' The verdict uses the absolute tolerance percentage: 100 or more is FAIL, 90 up
                ' to below 100 is MARGINAL, and anything less is PASS. The 92 from the
                ' Percent_Tolerance example is MARGINAL, and a reading exactly at the limit (100)
                ' fails.
                If Math.Abs(Percent_Tolerance()) >= 100 Then
                    Return "FAIL"
                ElseIf Math.Abs(Percent_Tolerance()) >= 90 Then
                    Return "MARGINAL"
                Else
                    Return "PASS"
                End If
            Else
                Return "--"
            End If
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Marks the step as not measured and puts the result back at nominal, so Percent_Tolerance
    ''' reads 0. The display properties then show their not-completed texts until a new result is
    ''' stored.
    ''' </summary>
    Friend Sub resetToNominal()
        testCompleted = False
        testResult = testNominal
    End Sub

  
    ''' <summary>
    ''' Does not check testCompleted, so it formats the current result even for an unmeasured step.
    ''' Percent_Tolerance / 100 with the P2 format turns 92 into text such as 92.00%, with the exact
    ''' form depending on culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return (Formatting.FormatNumberWithPrefix(testNominal, 4) & CalibratorLimits.unitString(testUnit) & " " & _
                    Formatting.FormatNumberWithPrefix(testResult, 4)) & CalibratorLimits.unitString(testUnit) & " (" & (Me.Percent_Tolerance() / 100).ToString("P2") & ") "

    End Function
    ''' <summary>
    ''' columnWidths must hold at least six entries, in this order: number, nominal, result, limits,
    ''' percent and verdict.
    ''' </summary>
    Public Function ToPrinterString(ByVal columnWidths As Int32()) As String
        Dim number As String
        Dim nominal As String
        Dim limits As String
        Dim result As String
        Dim percentTolerance As String
        Dim pfm As String


        number = testNumber.ToString()
        nominal = Me.NominalFormatted
        result = Me.Result
        limits = Me.ToleranceFormatted
        percentTolerance = Me.PercentToleranceFormatted
        pfm = Me.ResultPFM
        ' PadLeft right-aligns each field in its column but never shortens it, so a value longer
        ' than its width pushes every following column to the right.
        Return number.PadLeft(columnWidths(0), " "c) & nominal.PadLeft(columnWidths(1), " "c) & _
            result.PadLeft(columnWidths(2), " "c) & limits.PadLeft(columnWidths(3), " "c) & _
            percentTolerance.PadLeft(columnWidths(4)) & pfm.PadLeft(columnWidths(5), " "c)

    End Function

    ''' <summary>
    ''' Writes the fields in a fixed order, each followed by ';', so position alone identifies a
    ''' field and any reader must follow the same order. Adding a field anywhere but the end shifts
    ''' every later one.
    ''' </summary>
    Function GetDataLine() As String
        Dim sLine As String
        sLine = ""
        Try
            sLine = testNumber & ";"                'number
            sLine = sLine & testType & ";"          'type
            ' Enum fields are written as their integer values, not their names.
            sLine = sLine & CInt(testFunc) & ";"    'func
            sLine = sLine & testIPType & ";"        'ipType
            sLine = sLine & testTitle & ";"         'title
            sLine = sLine & testNominal & ";"       'nominal
            sLine = sLine & CInt(testUnit) & ";"    'unit
            sLine = sLine & testFrequency & ";"     'frequency
            sLine = sLine & testTolerance & ";"     'tolerance
            sLine = sLine & testResult & ";"        'result
            sLine = sLine & testPrompt & ";"        'prompt
            ' Each Boolean is written as "1" when True and as an empty field when False.
            If testShowPrompt Then                  'showPrompt
                sLine = sLine & "1" & ";"
            Else
                sLine = sLine & ";"
            End If
            sLine = sLine & testCalPrompt & ";"     'calprompt
            sLine = sLine & testCalImage & ";"     'calimage
            sLine = sLine & testMeterRange & ";"    'meterrange
            sLine = sLine & testAccPerRead & ";"    'accper%
            sLine = sLine & testAccPerRange & ";"   'accrange
            sLine = sLine & testAccZero & ";"       'acczero
            sLine = sLine & testValueDP & ";"       'valueDP
            sLine = sLine & testReadDP & ";"        'readDP
            sLine = sLine & testCoilTurns & ";"     'coilTurns
            If testDualUnits Then                  'dualRange
                sLine = sLine & "1" & ";"
            Else
                sLine = sLine & ";"
            End If
            If testPeakHold Then                  'peakHold
                sLine = sLine & "1" & ";"
            Else
                sLine = sLine & ";"
            End If
            If testAdjust Then                  'adjust
                sLine = sLine & "1" & ";"
            Else
                sLine = sLine & ";"
            End If

            sLine = sLine & testSamples & ";"               'samples
            sLine = sLine & testAutoStep & ";"              'autoStep
            sLine = sLine & testStability & ";"             'stability
            sLine = sLine & testFormula & ";"     'formula
            sLine = sLine & testAdjustPercent & ";"     'digitalTrim
            sLine = sLine & testPrintType & ";"         'printType
            sLine = sLine & testUncert & ";"               'uncertainty
            If testCompleted Then                  'completed
                sLine = sLine & "1" & ";"
            Else
                sLine = sLine & ";"
            End If
            sLine = sLine & testPreCommands & ";"      'preCommands
            sLine = sLine & testPostCommands & ";"      'postCommands
            sLine = sLine & testUncertImported & ";"      'uncertImported
            sLine = sLine & testUncertStability & ";"      'uncertStability
            sLine = sLine & testUncertNoise & ";"      'uncertNoise
            sLine = sLine & testUncertResolution & ";"      'uncertResolution
            sLine = sLine & testUncert1 & ";"      'uncert1
            sLine = sLine & testUncertTitle1 & ";"      'uncertTitle1
            sLine = sLine & testUncert2 & ";"      'uncert2
            sLine = sLine & testUncertTitle2 & ";"      'uncertTitle2
            sLine = sLine & testUncert3 & ";"      'uncert3
            sLine = sLine & testUncertTitle3 & ";"      'uncertTitle3
            sLine = sLine & testUncert4 & ";"      'uncert4
            sLine = sLine & testUncertTitle4 & ";"      'uncertTitle4
            sLine = sLine & testUncert5 & ";"      'uncert5
            sLine = sLine & testUncertTitle5 & ";"      'uncertTitle5
            sLine = sLine & testUncert6 & ";"      'uncert6
            sLine = sLine & testUncertTitle6 & ";"      'uncertTitle6
            sLine = sLine & testUncert7 & ";"      'uncert7
            sLine = sLine & testUncertTitle7 & ";"      'uncertTitle7
            sLine = sLine & testUncert8 & ";"      'uncert8
            sLine = sLine & testUncertTitle8 & ";"      'uncertTitle8
            sLine = sLine & testUncert9 & ";"      'uncert9
            sLine = sLine & testUncertTitle9 & ";"      'uncertTitle9
            sLine = sLine & testUncert10 & ";"      'uncert10
            sLine = sLine & testUncertTitle10 & ";"      'uncertTitle10


            sLine = sLine & testCustom1 & ";"      'custom1
            sLine = sLine & testCustom2 & ";"      'custom2
            sLine = sLine & testCustom3 & ";"      'custom3
            sLine = sLine & testCustom4 & ";"      'custom4
            sLine = sLine & testCustom5 & ";"      'custom5
            sLine = sLine & testCustom6 & ";"      'custom6
            sLine = sLine & testCustom7 & ";"      'custom7
            sLine = sLine & testCustom8 & ";"      'custom8
            sLine = sLine & testCustom9 & ";"      'custom9
            sLine = sLine & testCustom10 & ";"      'custom10
            Return sLine
        Catch ex As Exception
            ' On any exception, the message shows the partial line built so far, and the caller
            ' gets "Line Error" instead of data.
            FormMessage.ShowMessage("Error exporting formatted line " & testNumber.ToString() & ControlChars.Cr & ControlChars.Cr & sLine, 80)
            Return "Line Error"
        End Try
    End Function

    Public testPrompt As String
    Public testShowPrompt As Boolean
    Public testCalPrompt As String
    Public testCalImage As String
    Public testMeterRange As String
    Public testAccPerRead As Decimal
    Public testAccPerRange As Decimal
    Public testAccZero As String
    Public testValueDP As Integer
    Public testReadDP As Integer
    Public testCoilTurns As Integer
    Public testDualUnits As Boolean
    Public testPeakHold As Boolean
    Public testAdjust As Boolean
    Public testSamples As Integer
    Public testAutoStep As String
    Public testStability As String
    Public testFormula As String
    Public testAdjustPercent As Integer
    Public testPrintType As Integer
    Public testUncert As String
    ''' <summary>
    ''' resetToNominal sets this to False. Result, PercentToleranceFormatted and ResultPFM check it
    ''' before computing anything, and GetDataLine exports it as "1" or empty.
    ''' </summary>
    Public testCompleted As Boolean

    Public testPreCommands As String
    Public testPostCommands As String

    Public testUncertImported As String
    Public testUncertStability As String
    Public testUncertNoise As String
    Public testUncertResolution As String

    'Uncertainties
    Public testUncert1 As String
    ''' <summary>
    ''' Ten value/title pairs, exported in pair order right after testUncertResolution.
    ''' </summary>
    Public testUncertTitle1 As String
    Public testUncert2 As String
    Public testUncertTitle2 As String
    Public testUncert3 As String
    Public testUncertTitle3 As String
    Public testUncert4 As String
    Public testUncertTitle4 As String
    Public testUncert5 As String
    Public testUncertTitle5 As String
    Public testUncert6 As String
    Public testUncertTitle6 As String
    Public testUncert7 As String
    Public testUncertTitle7 As String
    Public testUncert8 As String
    Public testUncertTitle8 As String
    Public testUncert9 As String
    Public testUncertTitle9 As String
    Public testUncert10 As String
    Public testUncertTitle10 As String

    'Custom Data
    Public testCustom1 As String
    ''' <summary>
    ''' Ten free-text slots, exported as the last fields of the data line.
    ''' </summary>
    Public testCustom2 As String
    Public testCustom3 As String
    Public testCustom4 As String
    Public testCustom5 As String
    Public testCustom6 As String
    Public testCustom7 As String
    Public testCustom8 As String
    Public testCustom9 As String
    Public testCustom10 As String

End Class

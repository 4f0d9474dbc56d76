' Loads a per-model specification table from a comma-separated file and turns its entries into a ±
' tolerance text for a given range and reading. LoadSpecifications fills the Shared
' specificationarray with one row per file line, and CalculateSpecification only reads that table,
' so loading has to come first. For each range, columns are picked by frequency band, electrometer
' voltage or thermocouple type; a ppm-of-reading term and a ppm-of-range term are added and scaled
' to a metric prefix. Exceptions are caught in both methods: loading shows a message, and
' calculation returns an empty string.
Imports System.IO
Friend Class Specifications
    ''' <summary>
    ''' 101 rows by 21 columns, all text; the row is the range number and the columns are the
    ''' comma-separated fields of one file line.
    ''' </summary>
    Public Shared specificationarray(100, 20) As String

    Public Shared Sub LoadSpecifications()
        ' The first file is the default. Any other ModelNumber switches to the second file, and
        ' the three exact model strings checked next override that choice, so a suffixed model
        ' passes through the second name before landing on its own.
        Dim my_specification_file As String = Settings.SpecUncertPath & "\8104_Specifications.spec"
        If Settings.ModelNumber <> "8104" Then my_specification_file = Settings.SpecUncertPath & "\8109_Specifications.spec"
        If Settings.ModelNumber = "8104R" Then my_specification_file = Settings.SpecUncertPath & "\8104R_Specifications.spec"
        If Settings.ModelNumber = "8109R" Then my_specification_file = Settings.SpecUncertPath & "\8109R_Specifications.spec"
        If Settings.ModelNumber = "8071R" Then my_specification_file = Settings.SpecUncertPath & "\8071R_Specifications.spec"


        Dim my_specification As String
        Dim my_array() As String
        Dim counter As Integer
        Dim range_count As Integer = 0
        counter = 0
        Dim mystream As StreamReader = Nothing

        Try

            ' A missing file leaves the table as it was and shows a message that names only the
            ' folder, not the file.
            If File.Exists(my_specification_file) Then

                mystream = File.OpenText(my_specification_file)

                Do While Not (mystream.EndOfStream)

                    my_specification = mystream.ReadLine

                    ' Lines without a comma store nothing, but range_count still advances below,
                    ' so every line takes up a row and later rows stay aligned with their line
                    ' positions.
                    If InStr(my_specification, ",") > 0 Then

                        my_array = Split(my_specification, ",")

                        For counter = 0 To my_array.Length - 1
                            ' Blank fields are stored as "0" so the later Convert.ToDecimal calls
                            ' read zero instead of failing on empty text.
                            If Trim(my_array(counter)) = "" Then my_array(counter) = "0"
                            specificationarray(range_count, counter) = Trim(my_array(counter))
                        Next
                    End If
                    range_count = range_count + 1
                Loop
                mystream.Close()
            Else
                FormMessage.ShowAutoCloseMessage("Specifications file not found" & vbCr & "[Path=" & Settings.SpecUncertPath & "]", 2, True, 600, 80)
            End If

        Catch ex As Exception
            ' The reader is closed only if it was opened. Rows stored before the exception stay in
            ' the table, for example when a line with more than 21 fields or a file with more than
            ' 101 lines raises an index error.
            If mystream IsNot Nothing Then mystream.Close()
            FormMessage.ShowAutoCloseMessage("Error Loading Specifications", 1, False, 600, 80)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the tolerance text for a range and a reading. Readings that are too large, or AC
    ''' readings that are too small, give an N/A note; thermocouples give ± degrees; ppm-based
    ''' ranges give ± a value followed by a prefix and a unit.
    ''' </summary>
    Public Shared Function CalculateSpecification(ByVal range As Integer, ByVal reading As Decimal, ByVal frequency As Decimal, Optional ByVal thermocouple_type As String = "K", Optional ByVal tcAutoCJ As Boolean = True, Optional ByVal tcUnits As TempUnits = TempUnits.DEG_C, Optional ByVal elec_volts As Decimal = 0, Optional ByVal showcalc As Boolean = False) As String

        Dim low_spec_index As Integer
        Dim spec_ppm_reading As Decimal
        Dim high_spec_index As Integer
        Dim spec_ppm_range As Decimal
        Dim prefix_index As Formatting.prefix
        Dim elec_column As Integer
        Dim this_spec As String
        Dim spec_value As Decimal
        Dim ppmOfReading As Decimal
        Dim ppmOfRange As Decimal

        spec_value = 0
        this_spec = ""
        elec_column = 0
        Try

            If reading >= 1.0E+15 Then
                Return "N/A (Over-range)"
            End If
            ' AC ranges need a reading of at least 10% of the range maximum: a maximum of 1 with a
            ' reading of 0.05 returns "N/A (<10%)". Non-AC ranges always pass this test.
            If (Not ((CalibratorLimits.isACRange(range)) And (reading < (CalibratorLimits.rangeMax(range) * 0.1)))) Then

                ' Each Case A To B matches any range value between the two constants inclusive, so
                ' the grouping relies on the numeric order of the range constants.
                Select Case range

                    Case R_100mV_DC To R_1000V_DC
                        low_spec_index = 1
                        high_spec_index = 2
                        ' Column 1 holds the ppm-of-reading figure. Column 2 holds the
                        ' ppm-of-range figure, which goes through NumConv.Convert_To_Base instead
                        ' of a plain conversion.
                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, low_spec_index))
                        spec_ppm_range = NumConv.Convert_To_Base(specificationarray(range, high_spec_index))
                        prefix_index = Formatting.prefix.Micro


                    Case R_10nA_DC To R_30A_DC
                        low_spec_index = 1
                        high_spec_index = 2
                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, low_spec_index))
                        spec_ppm_range = NumConv.Convert_To_Base(specificationarray(range, high_spec_index))
                        prefix_index = Formatting.prefix.Micro

                    Case R_100mV_AC To R_1000V_AC
                        ' Frequency bands map to column pairs: below 41 uses columns 1 and 2,
                        ' below 201 uses 3 and 4, and so on up to below 1000001 with 13 and 14; 50
                        ' therefore uses columns 3 and 4.
                        Select Case frequency
                            Case Is < 41
                                low_spec_index = 1
                                high_spec_index = 2
                            Case Is < 201
                                low_spec_index = 3
                                high_spec_index = 4
                            Case Is < 1001
                                low_spec_index = 5
                                high_spec_index = 6
                            Case Is < 2001
                                low_spec_index = 7
                                high_spec_index = 8
                            Case Is < 20001
                                low_spec_index = 9
                                high_spec_index = 10
                            Case Is < 100001
                                low_spec_index = 11
                                high_spec_index = 12
                            Case Is < 1000001
                                low_spec_index = 13
                                high_spec_index = 14
                        End Select

                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, low_spec_index))
                        spec_ppm_range = NumConv.Convert_To_Base(specificationarray(range, high_spec_index))
                        prefix_index = Formatting.prefix.Micro
                    Case R_100uA_AC To R_30A_AC
                        ' Current ranges have three bands, below 41, below 1001 and below 10001,
                        ' which use column pairs 1-2, 3-4 and 5-6; 5000 uses columns 5 and 6.
                        Select Case frequency
                            Case Is < 41
                                low_spec_index = 1
                                high_spec_index = 2
                            Case Is < 1001
                                low_spec_index = 3
                                high_spec_index = 4
                            Case Is < 10001
                                low_spec_index = 5
                                high_spec_index = 6
                        End Select

                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, low_spec_index))
                        spec_ppm_range = NumConv.Convert_To_Base(specificationarray(range, high_spec_index))
                        prefix_index = Formatting.prefix.Micro
                    Case R_1R_4W To R_10MR_2W
                        low_spec_index = 1
                        high_spec_index = 2
                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, low_spec_index))
                        spec_ppm_range = NumConv.Convert_To_Base(specificationarray(range, high_spec_index))
                        prefix_index = Formatting.prefix.Micro
                    Case R_10uA_Elec To R_10nA_Elec
                        ' Voltages up to 10 select column 1; above that, only the exact values 50,
                        ' 100 ... 300 select columns 2 to 7. The range term is 0 for these ranges.
                        Select Case elec_volts
                            Case Is <= 10
                                elec_column = 1
                            Case 50
                                elec_column = 2
                            Case 100
                                elec_column = 3
                            Case 150
                                elec_column = 4
                            Case 200
                                elec_column = 5
                            Case 250
                                elec_column = 6
                            Case 300
                                elec_column = 7
                        End Select
                        spec_ppm_reading = Convert.ToDecimal(specificationarray(range, elec_column))
                        spec_ppm_range = 0
                        prefix_index = Formatting.prefix.Micro
                    Case R_100R_PRT To R_10kR_PRT
                        'Do nothing yet
                    Case R_Thermocouple
                        this_spec = "±"
                        ' Each type letter reads its own column from 1 to 10. B and R split at
                        ' readings of 500 and 600, and readings at or below the split use the
                        ' lower column.
                        Select Case thermocouple_type
                            Case "K"
                                spec_value = Convert.ToDecimal(specificationarray(range, 1))
                            Case "J"
                                spec_value = Convert.ToDecimal(specificationarray(range, 2))
                            Case "B"
                                If reading <= 500 Then
                                    spec_value = Convert.ToDecimal(specificationarray(range, 3))
                                Else
                                    spec_value = Convert.ToDecimal(specificationarray(range, 4))
                                End If
                            Case "E"
                                spec_value = Convert.ToDecimal(specificationarray(range, 5))
                            Case "R"
                                If reading <= 600 Then
                                    spec_value = Convert.ToDecimal(specificationarray(range, 6))
                                Else
                                    spec_value = Convert.ToDecimal(specificationarray(range, 7))
                                End If
                            Case "S"
                                spec_value = Convert.ToDecimal(specificationarray(range, 8))
                            Case "N"
                                spec_value = Convert.ToDecimal(specificationarray(range, 9))
                            Case "T"
                                spec_value = Convert.ToDecimal(specificationarray(range, 10))
                        End Select

                        ' A tolerance is a difference, so °F scales it by 1.8 without the 32 offset.
                        If tcUnits = TempUnits.DEG_F Then
                            spec_value = spec_value * 9 / 5
                        End If
                        ' The value is rounded to two places after any conversion, so a table
                        ' entry of 0.5 shown in °F becomes "±0.9°F".
                        this_spec = this_spec & Math.Round(spec_value, 2)
                        If tcUnits = TempUnits.DEG_F Then
                            this_spec = this_spec & "°F"
                        Else
                            this_spec = this_spec & "°C"
                        End If

                End Select
            Else
                Return "N/A (<10%)"
            End If

            ' Electrometer and thermocouple ranges return the text built above and skip the ppm
            ' arithmetic.
            Select Case range
                Case R_10uA_Elec To R_10nA_Elec, R_Thermocouple
                    Return this_spec
                Case Else

                    '---- Spec Calculation in Volts

                    ppmOfReading = Math.Abs(reading) * spec_ppm_reading
                    ' ppmOfRange stays 0 when the range figure is not positive. A range maximum of
                    ' 10 at 5 ppm adds 50, which brings the example to 150 before scaling.
                    If spec_ppm_range > 0 Then ppmOfRange = CalibratorLimits.rangeMax(range) * spec_ppm_range

                    spec_value = ppmOfReading + ppmOfRange

                    '---- Adjust the prefix so the answer is < 999
                    If spec_value < 1 Then
                        spec_value = spec_value * 1000
                        prefix_index = prefix_index - 1
                    ElseIf spec_value >= 1000000 Then
                        ' A million or more moves two prefix steps up, so 25000000 becomes 25.
                        spec_value = spec_value / 1000000
                        prefix_index = prefix_index + 2
                    ElseIf spec_value >= 1000 Then
                        spec_value = spec_value / 1000
                        prefix_index = prefix_index + 1
                    End If
                    ' Shows the intermediate figures in an auto-closing message before rounding;
                    ' it does not change the result.
                    If showcalc Then
                        FormMessage.ShowAutoCloseMessage("ppm_reading_spec = " & spec_ppm_reading.ToString & vbCr & _
                                                         "ppm_range_spec = " & spec_ppm_range.ToString & vbCr & _
                                                         "range_prefix_index = " & prefix_index.ToString & vbCr & _
                                                         "ppm of Reading = " & ppmOfReading.ToString & vbCr & _
                                                         "ppm of Range = " & ppmOfRange.ToString & vbCr & _
                                                         "specification (raw/scaled) = " & ppmOfReading + ppmOfRange & " / " & spec_value & vbCr & _
                                                         "reading (raw) = " & reading, 10, False, 600, 250)
                    End If
                    ' Milli and smaller prefixes show whole numbers. The rest show two decimals.
                    If prefix_index < Formatting.prefix.None Then
                        spec_value = Math.Round(spec_value, 0)
                    Else
                        spec_value = Math.Round(spec_value, 2)
                    End If
                    ' Joins the sign, the rounded number, the prefix text from
                    ' Formatting.prefixString and the unit from CalibratorLimits.unitForRange; 150
                    ' with Micro gives "±150" followed by those two texts.
                    this_spec = "±" & spec_value.ToString & Formatting.prefixString(prefix_index) & CalibratorLimits.unitForRange(range)
                    ' The European format shows the decimal point as a comma.
                    If Settings.display_format = Settings.display_format_types.EUR_dp_no_thou_sep Then
                        this_spec = this_spec.Replace(".", ",")
                    End If
                    Return this_spec
            End Select

        Catch

            Return ""

        End Try
        Return ""
    End Function

End Class

''' <summary>
''' Corrects an AC measurement with one row of Settings.Shunt_Data: divides it by the shunt value in
''' column 4 and applies a ppm correction, linearly interpolated between the two frequency points
''' that bracket the given frequency.
''' </summary>
Friend Class ShuntCorrections
    Public Shared Function correctedACValue(ByVal frequency As Double, ByVal measurement As Double, ByVal selectedShunt As Integer) As Double
        Dim shuntCorrection As Double = 0.0
        Dim freq_low As Integer = 0
        Dim freq_high As Integer = 0
        Dim low_correction As Double = 0
        Dim high_correction As Double = 0


        ' Bands are tested in ascending order, so the first upper bound at or above the frequency
        ' wins; 5500 falls in the 1001 to 10000 band and uses columns 6 and 7.
        Select Case frequency
            Case Is <= 1000
                freq_low = 10
                freq_high = 1000
                low_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 5))
                high_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 6))
            Case Is <= 10000
                freq_low = 1001
                freq_high = 10000
                low_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 6))
                high_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 7))
            Case Is <= 30000
                freq_low = 10001
                freq_high = 30000
                low_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 7))
                high_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 8))
            Case Is <= 50000
                freq_low = 30001
                freq_high = 50000
                low_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 8))
                high_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 9))
            Case Is <= 100000
                freq_low = 50001
                freq_high = 100000
                low_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 9))
                high_correction = Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 10))
        End Select

        ' Weights each end's correction by the distance to the other end: with 10 and 20 ppm at
        ' 1001 and 10000, a frequency of 5500 gives (10 * 4500 + 20 * 4499) / 8999, about 15 ppm.
        shuntCorrection = (((low_correction * (freq_high - frequency)) + (high_correction * (frequency - freq_low))) / (freq_high - freq_low))
        ' With a column 4 value of 0.1 and that 15 ppm correction, a measurement of 0.5 becomes 5
        ' * (1 + 15 / 1000000) = 5.000075.
        Return ((measurement / Convert.ToDouble(Settings.Shunt_Data(selectedShunt, 4))) * (1.0 + (shuntCorrection / 1000000.0)))

    End Function
End Class

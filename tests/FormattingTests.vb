''' <summary>The prefix rules of Formatting as the accuracy panel uses them.</summary>
<TestFixture>
Public Class FormattingTests

    <Test>
    Public Sub AccuracyStepsThePrefixPerFactorOfAThousand()
        Dim row3 As String() = {Specifications.specificationarray(3, 1), Specifications.specificationarray(3, 2)}
        Specifications.specificationarray(3, 1) = "10"
        Specifications.specificationarray(3, 2) = "0"
        Assert.AreEqual("±50μV", Specifications.CalculateSpecification(3, 5D, 0D))
        Assert.AreEqual("±5mV", Specifications.CalculateSpecification(3, 500D, 0D))
        Assert.AreEqual("2.50m", Formatting.FormatNumberWithPrefix(0.0025D, 2))
        Assert.AreEqual("", Formatting.prefixString(CType(9, Formatting.prefix)))
        Specifications.specificationarray(3, 1) = row3(0)
        Specifications.specificationarray(3, 2) = row3(1)
    End Sub

    <Test>
    Public Sub AccuracyOfAMillionOrMoreStepsTwoPrefixesAndATemperatureToleranceScalesWithoutOffset()
        ' 1 MΩ 2-wire range of the spec file: 25 ppm of 1 MΩ and 5 ppm of the range are 30 Ω.
        Assert.AreEqual("±30Ω", Specifications.CalculateSpecification(53, 1000000D, 0D))
        ' Thermocouple K: 0.5 °C is 0.9 °F, no 32 added.
        Assert.AreEqual("±0.5°C", Specifications.CalculateSpecification(64, 100D, 0D, "K"))
        Assert.AreEqual("±0.9°F", Specifications.CalculateSpecification(64, 100D, 0D, "K", True, 1))
    End Sub

    <Test>
    Public Sub TestPointShowsItsDeviationAsAPercentOfTolerance()
        ' 10.6 V against 10 V ± 1 V is 60 % of the tolerance.
        Dim item As New ProcedureItem With {.testNominal = 10D, .testTolerance = 1D, .testResult = 10.6D, .testCompleted = True}
        Assert.That(item.ToString(), Does.Contain("(60.00"))
    End Sub

End Class

''' <summary>The prefix rules of Formatting as the accuracy panel uses them.</summary>
<TestFixture>
Public Class FormattingTests

    <Test>
    Public Sub AccuracyStepsThePrefixPerFactorOfAThousand()
        Specifications.specificationarray(3, 1) = "10"
        Specifications.specificationarray(3, 2) = "0"
        Assert.AreEqual("±50μV", Specifications.CalculateSpecification(3, 5D, 0D))
        Assert.AreEqual("±5mV", Specifications.CalculateSpecification(3, 500D, 0D))
        Assert.AreEqual("2.50m", Formatting.FormatNumberWithPrefix(0.0025D, 2))
        Assert.AreEqual("", Formatting.prefixString(CType(9, Formatting.prefix)))
    End Sub

End Class

''' <summary>
''' Only a container for the two-member FillDirection enum; it has no other members.
''' </summary>
Public NotInheritable Class GradientFill

    Public Enum FillDirection
        LeftToRight
        TopToBottom
    End Enum

End Class

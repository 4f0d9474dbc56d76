''' <summary>
''' Declares two error codes and an insertError method taking an integer type.
''' </summary>
Class ErrorHandling
    Enum ErrorCodes
        InvalidRange
        InvalidFunction
    End Enum

    Sub insertError(ByVal errorType As Integer)

    End Sub


End Class

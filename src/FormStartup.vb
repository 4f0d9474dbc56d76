''' <summary>
''' The splash screen shown while Program.Main starts the unit: a step text and a row of progress
''' squares, one lit per step reached.
''' </summary>
Public Class FormStartup
    Inherits Form

    Private labelText As New Label
    Private squares(4) As Label

    Public Sub New()
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(600, 200)
        BackColor = Color.FromArgb(192, 224, 255)
        labelText.SetBounds(10, 40, 580, 50)
        labelText.Font = New Font("Tahoma", 14, FontStyle.Bold)
        labelText.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(labelText)
        For n As Integer = 0 To squares.Length - 1
            squares(n) = New Label
            squares(n).SetBounds(200 + n * 42, 120, 30, 30)
            squares(n).BackColor = Color.LightGray
            Controls.Add(squares(n))
        Next
        CycleSquare(1)
    End Sub

    Public Sub DisplayStartText(ByVal text As String)
        labelText.Text = text
        Refresh()
    End Sub

    ''' <summary>
    ''' Lights squares 1 to step (1 to 5) and leaves the rest grey.
    ''' </summary>
    Public Sub CycleSquare(ByVal stepNumber As Integer)
        For n As Integer = 0 To squares.Length - 1
            If n < stepNumber Then
                squares(n).BackColor = Color.FromArgb(19, 101, 159)
            Else
                squares(n).BackColor = Color.LightGray
            End If
        Next
        Refresh()
    End Sub

End Class

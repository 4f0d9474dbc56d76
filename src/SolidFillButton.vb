Imports System.Drawing.Drawing2D

''' <summary>
''' A soft key: its fill runs from StartColor to EndColor with its Text centred in ForeColor.
''' Click and DoubleClick are the Control's own.
''' </summary>
Public Class SolidFillButton
    Inherits Control

    Private _startColor As Color = Color.Blue
    Private _endColor As Color = Color.Blue
    Protected direction As GradientFill.FillDirection = GradientFill.FillDirection.TopToBottom

    Public Property StartColor() As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            Invalidate()
        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return _endColor
        End Get
        Set(ByVal value As Color)
            _endColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Width > 0 And Height > 0 Then
            Dim mode As LinearGradientMode = LinearGradientMode.Vertical
            If direction = GradientFill.FillDirection.LeftToRight Then mode = LinearGradientMode.Horizontal
            Using b As New LinearGradientBrush(ClientRectangle, _startColor, _endColor, mode)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End If
        TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, _
            TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
    End Sub

End Class

''' <summary>
''' The message box's button: a SolidFillButton whose fill runs from StartColor to EndColor.
''' </summary>
Public Class GradientFillButton
    Inherits SolidFillButton

    Public Sub New(ByVal fontSize As Integer)
        Font = New Font("Tahoma", fontSize, FontStyle.Bold)
    End Sub

End Class

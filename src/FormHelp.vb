''' <summary>
''' A help window: a heading over a connection diagram. The diagrams are not shipped, so the
''' picture is a blank placeholder named after the diagram.
''' </summary>
Public Class FormHelp
    Inherits Form

    Private labelHeading As New Label
    Private picture As New PictureBox

    Public Sub New()
        Size = New Size(800, 480)
        labelHeading.SetBounds(0, 0, 800, 40)
        picture.SetBounds(0, 40, 800, 440)
        Controls.Add(labelHeading)
        Controls.Add(picture)
    End Sub

    Public Sub SetHeading(ByVal heading As String)
        labelHeading.Text = heading
    End Sub

    Public Sub set_picture(ByVal name As String)
        picture.Name = name
        picture.Image = New Bitmap(picture.Width, picture.Height)
    End Sub

End Class

Partial Public Class MainForm
    ''' <summary>
    ''' Carries a soft key's slot number, so its clicks reach MenuButton with that index.
    ''' </summary>
    Public Class ButtonIndex
        Public root As MainForm
        Public index As Integer

        Public Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            root.MenuButton(index)
        End Sub

        Public Sub DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            root.MenuButton(index)
        End Sub
    End Class
End Class

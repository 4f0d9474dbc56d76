Partial Public Class FormMenu
    ''' <summary>
    ''' Carries a menu key's slot number, so its clicks reach MenuButton with that index.
    ''' </summary>
    Public Class MenuButtonHandler
        Public i As Integer
        Public instance As FormMenu

        Public Sub ClickMenuButtons(ByVal sender As Object, ByVal e As EventArgs)
            instance.MenuButton(i)
        End Sub

        Public Sub DoubleClickMenuButtons(ByVal sender As Object, ByVal e As EventArgs)
            instance.MenuButton(i)
        End Sub
    End Class
End Class

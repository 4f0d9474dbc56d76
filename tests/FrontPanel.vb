''' <summary>Front-panel steps for the menu pages of J6-J10: keys from the instrument stand-in, read back from the screens.</summary>
Friend Module FrontPanel

    ''' <summary>The open settings menu, or Nothing.</summary>
    Function Menu() As FormMenu
        Return Harness.OnUi(Function() Application.OpenForms.OfType(Of FormMenu)().FirstOrDefault())
    End Function

    Function MenuPage() As String
        Return Menu().menuPage.ToString()
    End Function

    ''' <summary>The text of a control of a form, read on the screen's thread.</summary>
    Function TextOf(ByVal owner As Form, ByVal control As String) As String
        Return Harness.OnUi(Function() DirectCast(Harness.Field(owner, control), Control).Text)
    End Function

    Function MainPage() As String
        Return Harness.Field(Harness.Main, "menuPage").ToString()
    End Function

    ''' <summary>Presses a front-panel key and waits until the condition holds.</summary>
    Sub Key(ByVal code As Integer, ByVal until As Func(Of Boolean), ByVal what As String)
        Harness.Instrument("key " & code)
        Harness.WaitFor(until, 10, what)
    End Sub

    ''' <summary>Turns the dial until entry n of the open menu page is highlighted.</summary>
    Sub Choose(ByVal n As Integer)
        Dim at As Integer = CInt(Harness.Field(Menu(), "Selected_Menu_Index"))
        Do While at <> n
            Dim before As Integer = at
            Key(If(before < n, 30, 31), Function() CInt(Harness.Field(Menu(), "Selected_Menu_Index")) <> before, "entry " & n)
            at = CInt(Harness.Field(Menu(), "Selected_Menu_Index"))
        Loop
    End Sub

    ''' <summary>Types a number on the keypad into the entry field of the given form.</summary>
    Sub Type(ByVal owner As Form, ByVal number As String)
        Dim codes As String() = {"11", "15", "16", "17", "20", "21", "22", "25", "26", "27"}
        For Each c As Char In number
            Harness.Instrument("key " & If(c = "."c, "18", codes(AscW(c) - AscW("0"c))))
        Next
        Harness.WaitFor(Function() TextOf(owner, "LabelInput").Trim() = number, 10, "the entry " & number)
    End Sub

End Module

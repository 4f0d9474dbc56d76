''' <summary>
''' Shows message, question and timed notices using one form class. Each shared helper builds a
''' private instance, keeps PanelButton 7 pixels smaller than the form, positions it, shows it, then
''' disposes timer1 and the form. SetupForm adds one gradient button per caption, and clicking one
''' stores it in SelectedButton through CloseForm before closing. The yes/no and save/cancel helpers
''' read that field after ShowDialog returns. ShowAutoCloseMessage instead shows the form modelessly
''' and blocks the caller in a sleep loop that pumps events.
''' </summary>
Public Class FormMessage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by CloseForm when a GradientFillButton raised the event. If the dialog closes any
    ''' other way it stays Nothing, which the question helpers treat as a negative answer.
    ''' </summary>
    Private SelectedButton As GradientFillButton = Nothing

    Public Shared Sub ShowMessage(ByVal message As String, Optional ByVal FHeight As Integer = 80)
        Dim F As New FormMessage(message)
        F.Height = FHeight
        F.Left = 240
        F.Top = 18
        ' Done after Height is set so the panel follows FHeight.
        F.PanelButton.Height = F.Height - 7
        F.PanelButton.Width = F.Width - 7
        F.labelInfo.Visible = True
        F.ShowDialog()
        F.timer1.Dispose()
        F.Dispose()

    End Sub
    Public Shared Sub ShowDisplayMessage(ByVal message As String)
        ' This constructor only sets the text and skips SetupForm, so no buttons are created for
        ' this dialog.
        Dim F As New FormMessage(message, -1)

        F.Left = 240
        F.PanelButton.Height = F.Height - 7
        F.PanelButton.Width = F.Width - 7
        F.ShowDialog()
        F.timer1.Dispose()
        F.Dispose()

    End Sub

    Public Shared Function ShowYesNo(ByVal message As String) As Boolean
        Dim F As New FormMessage(message, New String() {translate("Yes"), translate("No")})
        F.PanelButton.Height = F.Height - 7
        F.PanelButton.Width = F.Width - 7

        F.Left = 240
        F.labelInfo.Visible = True
        F.ShowDialog()
        ' The answer is decided by comparing captions, so it relies on translate returning the
        ' same text here as when the buttons were built.
        If Not (F.SelectedButton Is Nothing) AndAlso F.SelectedButton.Text = translate("Yes") Then
            ShowYesNo = True
        Else
            ShowYesNo = False
        End If
        F.timer1.Dispose()
        F.Dispose()


    End Function
    Public Shared Function ShowSaveCancel(ByVal message As String) As Boolean
        Dim F As New FormMessage(message, New String() {translate("Save"), translate("Cancel")})
        F.PanelButton.Height = F.Height - 7
        F.PanelButton.Width = F.Width - 7

        F.Left = 240
        F.labelInfo.Visible = True
        F.ShowDialog()
        ' Same caption comparison as ShowYesNo, against the translated "Save".
        If Not (F.SelectedButton Is Nothing) AndAlso F.SelectedButton.Text = translate("Save") Then
            ShowSaveCancel = True
        Else
            ShowSaveCancel = False
        End If
        F.timer1.Dispose()
        F.Dispose()


    End Function

    Public Shared Sub ShowAutoCloseMessage(ByVal message As String, ByVal timeout_s As Double, Optional ByVal ShowSeconds As Boolean = True, Optional ByVal FWidth As Integer = 600, Optional ByVal FHeight As Integer = 80)
        Dim F As New FormMessage(message)
        'message = [message textstring] [optional: [#.#] seconds ramainging] 
        'timeout_s = wachttijd in [#.#] seconds

        Try
            ' Disabling the timer stops its Tick handler from running inside the DoEvents calls
            ' below.
            F.timer1.Enabled = False
            F.Width = FWidth
            F.Height = FHeight
            F.PanelButton.Height = F.Height - 7
            F.PanelButton.Width = F.Width - 7
            F.labelMessage.Width = FWidth - 120
            F.labelMessage.Height = FHeight - 10
            F.LabelSQ1.Left = 550
            F.LabelSQ2.Left = 569
            F.LabelSQ3.Left = 550
            F.LabelSQ4.Left = 569
            F.LabelSQBG1.Left = 550
            F.LabelSQBG2.Left = 569
            F.LabelSQBG3.Left = 550
            F.LabelSQBG4.Left = 569
            ' Only a multi-line message at the default height is moved up to fit.
            If InStr(message, Microsoft.VisualBasic.vbCr) > 0 And FHeight = 80 Then
                F.labelMessage.Top = 10
            End If
            F.labelInfo.Visible = True
            ' Centres on a 1280 by 384 area; with the defaults (600 by 80) this gives Left 340 and
            ' Top 152.
            F.Left = CInt((1280 - F.Width) / 2)
            F.Top = CInt((384 - F.Height) / 2)
            ' Show rather than ShowDialog keeps control in this method. Refresh and DoEvents paint
            ' the form before the blocking wait.
            F.Show()
            F.Refresh()
            System.Windows.Forms.Application.DoEvents()
            ' Timeouts of 2 seconds or less get one plain sleep with no countdown or animation.
            If timeout_s > 2 Then
                If Not ShowSeconds Then
                    ' Setup Wacht-sequence
                    F.LabelSQBG1.Visible = True
                    F.LabelSQBG2.Visible = True
                    F.LabelSQBG3.Visible = True
                    F.LabelSQBG4.Visible = True
                End If
                Dim t As Double
                ' Each pass sleeps 250 ms. For example, a timeout of 3 runs t = 3, 2.75 … 1 (9
                ' passes, about 2.25 s). CInt rounds to even, so t = 2.5 shows "[2s]".
                For t = timeout_s To 1 Step -0.25
                    If ShowSeconds Then
                        F.labelMessage.Text = message & " [" & CInt(t).ToString & "s]"
                        F.labelMessage.Refresh()
                    Else
                        ' laat wacht-sequence draaien
                        If F.LabelSQ1.Visible Then
                            F.LabelSQ1.Visible = False
                            F.LabelSQ2.Visible = True
                        ElseIf F.LabelSQ2.Visible Then
                            F.LabelSQ2.Visible = False
                            F.LabelSQ4.Visible = True
                        ElseIf F.LabelSQ4.Visible Then
                            F.LabelSQ4.Visible = False
                            F.LabelSQ3.Visible = True
                        Else
                            F.LabelSQ3.Visible = False
                            F.LabelSQ1.Visible = True
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(250)
                Next
                ' Only matches when ShowSeconds is False, because the countdown appends " [Ns]" to
                ' the text.
                If F.labelMessage.Text = "ACTIVATING..." Then
                    F.labelMessage.Text = F.labelMessage.Text & "SUCCESS"
                    F.Refresh()
                    System.Threading.Thread.Sleep(1000)
                End If
            Else
                ' For example, 1.5 seconds becomes a 1500 ms sleep.
                System.Threading.Thread.Sleep(CInt(timeout_s * 1000))
            End If
        Catch ex As Exception
        End Try
        ' The empty Catch swallows any exception above, so the form is still closed here.
        F.Close()
    End Sub

    ''' <summary>
    ''' The default caption list is a single translated OK button.
    ''' </summary>
    Private Sub New(ByVal message As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SetupForm(message, New String() {translate("OK")})
    End Sub
    Private Sub New(ByVal message As String, ByVal ButtonTexts() As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SetupForm(message, ButtonTexts)
    End Sub
    ''' <summary>
    ''' Sets only the text, without SetupForm, so the form has no buttons and keeps its designer
    ''' font.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal Size As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        labelMessage.Text = message
    End Sub
    ''' <summary>
    ''' Refreshes at once so the change shows even while the caller is blocking.
    ''' </summary>
    Public Sub Setmessage(ByVal message As String)
        labelMessage.Text = message
        labelMessage.Refresh()
    End Sub

    Private Sub SetupForm(ByVal message As String, ByVal ButtonTexts() As String)
        ' Version 2 -> using several GradientFillButtons
        If Not (selected_language = "") And Not (LCase(selected_language) = "english") Then
            labelMessage.Font = New Font("Meiryo", 12, FontStyle.Bold) 'Briefly, 32 character string can be displayed.
        End If
        labelMessage.Text = message
        Dim ButtonLeft As Integer
        Dim ButtonSpacing As Integer = 20
        ' For example, a 600-wide form with two captions gives ButtonWidth 280 and ButtonLeft 10.
        ' The buttons then sit at Left 15 and 315, each 260 wide.
        Dim ButtonWidth As Integer = CInt(Me.Width / ButtonTexts.Length) - ButtonSpacing

        ButtonLeft = CInt(((Me.Width - ((ButtonWidth + ButtonSpacing) * ButtonTexts.Length)) + ButtonSpacing) / 2)
        Dim B As GradientFillButton
        For Each B_name As String In ButtonTexts
            B = New GradientFillButton(10)
            B.StartColor = Settings.buttonColour
            B.EndColor = Settings.buttonHighlightColour
            B.ForeColor = Color.White
            B.Left = ButtonLeft + 5
            B.Top = 210
            B.Width = ButtonWidth - 20
            B.Height = 60
            ButtonLeft += ButtonWidth + ButtonSpacing
            B.Text = B_name
            ' Both Click and DoubleClick close the form, so either records the choice.
            AddHandler B.Click, AddressOf CloseForm
            AddHandler B.DoubleClick, AddressOf CloseForm
            Me.PanelButton.Controls.Add(B)
        Next B_name
    End Sub
    ''' <summary>
    ''' Records which button was clicked before closing, for the shared helpers to read.
    ''' </summary>
    Public Sub CloseForm(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is GradientFillButton Then
            SelectedButton = DirectCast(sender, GradientFillButton)
        End If
        Me.Close()
    End Sub
    Public Sub CloseForm()
        Me.Close()
    End Sub
    ''' <summary>
    ''' While the timer runs, each tick raises and repaints the form.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        Me.BringToFront()
        Me.Refresh()
    End Sub
End Class

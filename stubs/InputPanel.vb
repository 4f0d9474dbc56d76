' Stand-in for Windows CE's Microsoft.WindowsCE.Forms.InputPanel (the soft keyboard), which is
' not to be had off the device: it holds only the constructor the main screen calls.
Namespace Global.Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub
    End Class
End Namespace

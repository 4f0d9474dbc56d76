'used for messages passed with event [SerialInputEventArgs]
Public Class SerialInputEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' The type tells the receiver which kind of event occurred and so how to read value.
    ''' </summary>
    Public type As EventType
    ''' <summary>
    ''' value is typed Object, so receivers must cast it according to type.
    ''' </summary>
    Public value As Object
    Public Sub New(ByVal type As EventType, ByVal value As Object)
        Me.type = type
        Me.value = value
    End Sub
    ''' <summary>
    ''' The members cover data events and individual front-panel key events alike.
    ''' </summary>
    Public Enum EventType
        Update
        Read_Data
        Keypad
        Value
        Ramp
        Increment
        Highlight
        Menu
        Rangekey
        Digitadjust

        Key_Function
        Key_Function_Select
        Key_Null
        Key_Digits
        Key_Filter
        Key_Trig
        Key_Term
        Key_Local
        Key_Menu
        Key_Exit
        Key_Enter
        Key_Config
        Key_Shift
        Key_Clear
        Key_Backspace
        Error_Code
        Remote_Data

    End Enum
End Class

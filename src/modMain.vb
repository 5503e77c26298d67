''' <summary>
''' Declares callback signatures for converter output text and slider movement, plus message
''' severity levels.
''' </summary>
Public Delegate Sub StdOutReceivedHandler(ByVal Text As String)
Public Delegate Sub StdErrReceivedHandler(ByVal Text As String)
Public Delegate Sub SliderMovedEventHandler(ByVal sender As Object, ByVal Value As Single)
Module modMain
    Enum MessageType
        AsUsual = 1
        Success = 2
        Failure = 3
    End Enum
End Module

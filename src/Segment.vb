''' <summary>
''' A part of the media, in seconds from its start.
''' </summary>
Public Class Segment
    Public Start As Double
    Public Finish As Double
End Class

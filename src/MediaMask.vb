''' <summary>
''' A clip list (.MoviClip): the media file, its selected parts and whether they play in a loop.
''' SaveMask and LoadMask write and read it with XmlSerializer.
''' </summary>
Public Class MediaMask
    Public FileName As String
    Public RepeatPlay As Boolean
    Public Segments As New List(Of Segment)
End Class

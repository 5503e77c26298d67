''' <summary>
''' The kinds of media that the program knows by their extensions. Files of one kind can be
''' joined: .mpg and .mpeg are one kind, .wmv and .asf another.
''' </summary>
Public Class MediaTypes
    Enum Format
        Unknown
        MPEG
        WindowsMedia
        WindowsAudio
        MP3
        AVI
        RealMedia
        FlashVideo
    End Enum

    Public Function FindFormat(ByVal Extension As String) As Format
        Select Case LCase(Extension)
            Case ".mpg", ".mpeg"
                Return Format.MPEG
            Case ".wmv", ".asf"
                Return Format.WindowsMedia
            Case ".wma"
                Return Format.WindowsAudio
            Case ".mp3"
                Return Format.MP3
            Case ".avi"
                Return Format.AVI
            Case ".rm"
                Return Format.RealMedia
            Case ".flv"
                Return Format.FlashVideo
        End Select
        Return Format.Unknown
    End Function

    ''' <summary>
    ''' True when the extension names a known kind and that kind is MediaFormat.
    ''' </summary>
    Public Function ExtSupported(ByVal MediaFormat As Format, ByVal Extension As String) As Boolean
        Return MediaFormat <> Format.Unknown AndAlso FindFormat(Extension) = MediaFormat
    End Function
End Class

' Stand-in for the Windows Media Player type library (Interop.WMPLib): the states, the loaded
' media and its error, the play controls and the settings that the player stand-in
' (AxWindowsMediaPlayer.vb) hands to the program.

Namespace WMPLib

    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
    End Enum

    Public Enum WMPOpenState
        wmposUndefined = 0
        wmposMediaChanging = 8
        wmposMediaOpen = 13
    End Enum

    Public Class IWMPErrorItem
        Public errorCode As Integer
        Public errorDescription As String
    End Class

    ''' <summary>
    ''' The media in the player. Error is set when the file could not be read.
    ''' </summary>
    Public Class IWMPMedia2
        Public sourceURL As String
        Public duration As Double
        Public [Error] As IWMPErrorItem
    End Class

    Public Class IWMPControls
        Private mPlayer As AxWMPLib.AxWindowsMediaPlayer

        Friend Sub New(ByVal Player As AxWMPLib.AxWindowsMediaPlayer)
            mPlayer = Player
        End Sub

        Public Sub play()
            mPlayer.Play()
        End Sub

        Public Sub pause()
            mPlayer.Pause()
        End Sub

        Public Sub [stop]()
            mPlayer.StopPlay()
        End Sub

        Public Property currentPosition() As Double
            Get
                Return mPlayer.Position
            End Get
            Set(ByVal value As Double)
                mPlayer.Seek(value)
            End Set
        End Property
    End Class

    Public Class IWMPSettings
        Private mPlayer As AxWMPLib.AxWindowsMediaPlayer
        Private mVolume As Integer = 50
        Private mRate As Double = 1

        Public mute As Boolean

        Friend Sub New(ByVal Player As AxWMPLib.AxWindowsMediaPlayer)
            mPlayer = Player
        End Sub

        ''' <summary>
        ''' Kept between 0 and 100, as the player keeps it.
        ''' </summary>
        Public Property volume() As Integer
            Get
                Return mVolume
            End Get
            Set(ByVal value As Integer)
                mVolume = Math.Max(0, Math.Min(100, value))
            End Set
        End Property

        ''' <summary>
        ''' The clock's speed: 2 runs twice as fast, -2 runs backwards.
        ''' </summary>
        Public Property rate() As Double
            Get
                Return mRate
            End Get
            Set(ByVal value As Double)
                mPlayer.Seek(mPlayer.Position, False)
                mRate = value
            End Set
        End Property

        Public Function isAvailable(ByVal Item As String) As Boolean
            Return Item = "rate" AndAlso mPlayer.openState = WMPOpenState.wmposMediaOpen
        End Function
    End Class

End Namespace

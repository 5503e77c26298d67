' Stand-in for the Windows Media Player ActiveX control (AxInterop.WMPLib), which does not exist
' here. Setting URL finds the file's duration with ffprobe; play, pause and stop run a clock at
' settings.rate; the control paints the file's name and the play position. It decodes no video
' and plays no sound.
Imports System.ComponentModel
Imports System.Globalization
Imports WMPLib

Namespace AxWMPLib

    Public Class _WMPOCXEvents_OpenStateChangeEvent
        Public newState As Integer
        Public Sub New(ByVal newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer
        Public Sub New(ByVal newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Class _WMPOCXEvents_PositionChangeEvent
        Public oldPosition As Double
        Public newPosition As Double
        Public Sub New(ByVal oldPosition As Double, ByVal newPosition As Double)
            Me.oldPosition = oldPosition
            Me.newPosition = newPosition
        End Sub
    End Class

    Public Class _WMPOCXEvents_MediaErrorEvent
        Public pMediaObject As Object
        Public Sub New(ByVal pMediaObject As Object)
            Me.pMediaObject = pMediaObject
        End Sub
    End Class

    ''' <summary>
    ''' nShiftState: 1 Shift, 2 Ctrl, 4 Alt.
    ''' </summary>
    Public Class _WMPOCXEvents_KeyUpEvent
        Public nKeyCode As Short
        Public nShiftState As Short
        Public Sub New(ByVal nKeyCode As Short, ByVal nShiftState As Short)
            Me.nKeyCode = nKeyCode
            Me.nShiftState = nShiftState
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize

        Public Event OpenStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_OpenStateChangeEvent)
        Public Event PlayStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent)
        Public Event PositionChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PositionChangeEvent)
        Public Event MediaError(ByVal sender As Object, ByVal e As _WMPOCXEvents_MediaErrorEvent)
        Public Event KeyUpEvent(ByVal sender As Object, ByVal e As _WMPOCXEvents_KeyUpEvent)

        ''' <summary>
        ''' A plain field that nothing here reads, so the state that the designer assigns has no
        ''' effect; in AxHost, OcxState is a property whose state is applied to the ActiveX control
        ''' when the control is created.
        ''' </summary>
        Public OcxState As AxHost.State
        Public ReadOnly Ctlcontrols As IWMPControls
        Public ReadOnly settings As IWMPSettings

        Private mURL As String = ""
        Private mMedia As IWMPMedia2
        Private mOpenState As WMPOpenState
        Private mPlayState As WMPPlayState
        Private mOpening As Boolean
        Private mStart As Double                ' position when the clock was last set
        Private mClock As New Stopwatch         ' runs while playing
        Private WithEvents mTicker As New Timer With {.Interval = 100}
        Private mFullScreen As Form
        Private mHomeIndex As Integer

        Public Sub New()
            Ctlcontrols = New IWMPControls(Me)
            settings = New IWMPSettings(Me)
            BackColor = Color.Black
            ForeColor = Color.White
            DoubleBuffered = True
        End Sub

        ''' <summary>
        ''' The body is empty, as is EndInit's below, so finishing designer initialisation does
        ''' nothing here, whereas AxHost uses EndInit to create the ActiveX control once the host
        ''' has a parent.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property openState() As WMPOpenState
            Get
                Return mOpenState
            End Get
        End Property

        Public ReadOnly Property playState() As WMPPlayState
            Get
                Return mPlayState
            End Get
        End Property

        Public ReadOnly Property currentMedia() As IWMPMedia2
            Get
                Return mMedia
            End Get
        End Property

        ''' <summary>
        ''' Opening raises MediaChanging at once, then MediaOpen (and play) or MediaError from the
        ''' message loop, as the player does. "" closes the media.
        ''' </summary>
        Public Property URL() As String
            Get
                Return mURL
            End Get
            Set(ByVal value As String)
                If mPlayState <> WMPPlayState.wmppsUndefined Then StopPlay()
                mURL = value
                mMedia = Nothing
                mStart = 0
                SetOpenState(WMPOpenState.wmposMediaChanging)
                If value = "" Then
                    SetOpenState(WMPOpenState.wmposUndefined)
                    SetPlayState(WMPPlayState.wmppsUndefined)
                Else
                    mMedia = Probe(value)
                    mOpening = True
                    mTicker.Start()
                End If
                Invalidate()
            End Set
        End Property

        Public Property fullScreen() As Boolean
            Get
                Return mFullScreen IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value = fullScreen OrElse (value AndAlso mMedia Is Nothing) Then Exit Property
                If value Then
                    Dim Home As Control = Parent
                    mHomeIndex = Home.Controls.GetChildIndex(Me)
                    mFullScreen = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .Bounds = Screen.FromControl(Home).Bounds, .Tag = Home, .ShowInTaskbar = False}
                    mFullScreen.Controls.Add(Me)
                    mFullScreen.Show()
                Else
                    Dim Home As Control = CType(mFullScreen.Tag, Control)
                    Home.Controls.Add(Me)
                    Home.Controls.SetChildIndex(Me, mHomeIndex)
                    mFullScreen.Close()
                    mFullScreen = Nothing
                End If
                Focus()
            End Set
        End Property

        Friend ReadOnly Property Position() As Double
            Get
                Dim Pos As Double = mStart + mClock.Elapsed.TotalSeconds * settings.rate
                If mMedia Is Nothing Then Return 0
                Return Math.Max(0, Math.Min(mMedia.duration, Pos))
            End Get
        End Property

        Friend Sub Seek(ByVal value As Double, Optional ByVal Announce As Boolean = True)
            Dim Old As Double = Position
            mStart = Math.Max(0, Math.Min(If(mMedia Is Nothing, 0, mMedia.duration), value))
            If mClock.IsRunning Then mClock.Restart()
            If Announce Then RaiseEvent PositionChange(Me, New _WMPOCXEvents_PositionChangeEvent(Old, mStart))
            Invalidate()
        End Sub

        Friend Sub Play()
            If mOpenState <> WMPOpenState.wmposMediaOpen Then Exit Sub
            If Position >= mMedia.duration Then mStart = 0
            mClock.Restart()
            mTicker.Start()
            SetPlayState(WMPPlayState.wmppsPlaying)
        End Sub

        ''' <summary>
        ''' Pauses play; a stopped player stays stopped.
        ''' </summary>
        Friend Sub Pause()
            If mPlayState <> WMPPlayState.wmppsPlaying AndAlso mPlayState <> WMPPlayState.wmppsPaused Then Exit Sub
            mStart = Position
            mClock.Reset()
            SetPlayState(WMPPlayState.wmppsPaused)
        End Sub

        Friend Sub StopPlay()
            mStart = 0
            mClock.Reset()
            SetPlayState(WMPPlayState.wmppsStopped)
            Invalidate()
        End Sub

        Private Sub SetOpenState(ByVal State As WMPOpenState)
            mOpenState = State
            RaiseEvent OpenStateChange(Me, New _WMPOCXEvents_OpenStateChangeEvent(State))
        End Sub

        Private Sub SetPlayState(ByVal State As WMPPlayState)
            If State = mPlayState Then Exit Sub
            mPlayState = State
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(State))
        End Sub

        ''' <summary>
        ''' Finishes an opening and moves the clock: play stops at either end of the media.
        ''' </summary>
        Private Sub mTicker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTicker.Tick
            If mOpening Then
                mOpening = False
                If mMedia.Error Is Nothing Then
                    SetOpenState(WMPOpenState.wmposMediaOpen)
                    Play()
                Else
                    RaiseEvent MediaError(Me, New _WMPOCXEvents_MediaErrorEvent(mMedia))
                End If
            End If
            ' Reaching either end of the media goes straight to wmppsStopped through StopPlay,
            ' with the position set back to 0 and no wmppsMediaEnded state first; Windows Media
            ' Player reports wmppsMediaEnded before it stops.
            If mPlayState = WMPPlayState.wmppsPlaying Then
                Dim Pos As Double = mStart + mClock.Elapsed.TotalSeconds * settings.rate
                If Pos >= mMedia.duration OrElse Pos < 0 Then StopPlay()
            Else
                mTicker.Stop()
            End If
            Invalidate()
        End Sub

        ''' <summary>
        ''' The duration that ffprobe reads, or an error with what ffprobe said.
        ''' </summary>
        Private Shared Function Probe(ByVal File As String) As IWMPMedia2
            Dim Media As New IWMPMedia2 With {.sourceURL = File}
            Dim Said As String
            Try
                Dim Info As New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & File & """")
                Info.UseShellExecute = False
                Info.RedirectStandardOutput = True
                Info.RedirectStandardError = True
                Using P As Process = Process.Start(Info)
                    Dim Output As String = P.StandardOutput.ReadToEnd()
                    Said = P.StandardError.ReadToEnd().Trim()
                    P.WaitForExit()
                    If Double.TryParse(Output.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, Media.duration) AndAlso Media.duration > 0 Then Return Media
                End Using
            Catch ex As Exception
                Said = ex.Message
            End Try
            Media.duration = 0
            Media.Error = New IWMPErrorItem With {.errorCode = &HC00D1197, .errorDescription = "Cannot play the file. " & Said}
            Return Media
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            If mURL = "" Then Exit Sub
            Dim Shown As String = IO.Path.GetFileName(mURL) & vbLf & TimeSpan.FromSeconds(Math.Round(Position, 1)).ToString("hh\:mm\:ss\.f")
            If mMedia IsNot Nothing Then Shown &= " / " & TimeSpan.FromSeconds(Math.Round(mMedia.duration, 1)).ToString("hh\:mm\:ss\.f")
            Using Brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Shown, Font, Brush, 10, 10)
            End Using
        End Sub

        ''' <summary>
        ''' The player keeps the keys pressed on it: the form's key preview does not see them, and
        ''' they come back as KeyUpEvent. Escape leaves full screen.
        ''' </summary>
        Protected Overrides Function ProcessKeyMessage(ByRef m As Message) As Boolean
            Return ProcessKeyEventArgs(m)
        End Function

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If e.KeyCode = Keys.Escape Then fullScreen = False
            Dim Shift As Integer = If(e.Shift, 1, 0) Or If(e.Control, 2, 0) Or If(e.Alt, 4, 0)
            RaiseEvent KeyUpEvent(Me, New _WMPOCXEvents_KeyUpEvent(CShort(e.KeyCode), CShort(Shift)))
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
        End Sub
    End Class

End Namespace

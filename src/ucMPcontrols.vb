' A user control that drives a Windows Media Player control through a toolbar, a volume bar and a
' position strip (lplayPos), where it paints key-frame marks and a draggable slider box. The host
' assigns the player through Player and then calls SetToolbarMode(True). Button clicks and seeks
' are not carried out here; they are reported through ButtonPress and SliderMoved, and volume
' changes through VolumeChanged. Draw caches the key-frame lines in a bitmap, and DrawSlider
' redraws that bitmap plus the slider from the player position on each timer tick and position
' change.
#Region " Imports "

Imports WMPLib
Imports System.Math
Imports Editor.My.Resources
#End Region

Public Class ucMPcontrols

#Region " Variables & Constants "
    Private mPenWide As Integer = 2
    Private mPenColor As Color = Color.Black
    Private mPen As Pen
    Private mBitMap As Bitmap
    ''' <summary>
    ''' Width in pixels of the slider box; DrawSlider offsets the box by 3 so it sits centred on the
    ''' playing position.
    ''' </summary>
    Private mSliderW As Integer = 6
    Private mGraphOn, mDragOn As Boolean
    ''' <summary>
    ''' mMousePos and mSliderSrt hold the mouse X and the slider X at the start of a drag, so
    ''' MouseMove can offset the slider by the mouse delta.
    ''' </summary>
    Private mMousePos, mSliderSrt, mSliderPos As Integer
    Private mSuspend As Boolean
    Private mFrames() As Double
    ''' <summary>
    ''' Key-frame lines are painted only while this is True; it is set when playback starts and
    ''' cleared whenever new frames are assigned.
    ''' </summary>
    Private mFrames2Paint As Boolean
    Private mSegments() As Segment
    Friend WithEvents mPlayer As AxWMPLib.AxWindowsMediaPlayer


#End Region

#Region " Enum "
    Private Enum mMode
        Stopped
        Playing
        Paused
        Selection
    End Enum

    Public Enum MPCDisplayMode
        Normal
        Full
        Compact
    End Enum

#End Region

#Region " Properties "
    Public WriteOnly Property Player() As AxWMPLib.AxWindowsMediaPlayer
        Set(ByVal value As AxWMPLib.AxWindowsMediaPlayer)
            mPlayer = value
        End Set
    End Property

    Dim mDisplayMode As MPCDisplayMode


    Public Property Mute() As Boolean
        Get
            Return cMute.Pushed
        End Get
        Set(ByVal value As Boolean)
            ' Without a player nothing changes, so the getter keeps reporting the button's current
            ' pushed state.
            If mPlayer Is Nothing Then Exit Property
            If value Then
                cMute.ImageIndex = 10
            Else
                cMute.ImageIndex = 0
            End If
            cMute.Pushed = value
            mPlayer.settings.mute = value
        End Set
    End Property


    Public Property DisplayMode() As MPCDisplayMode
        Get
            Return mDisplayMode
        End Get
        Set(ByVal value As MPCDisplayMode)
            mDisplayMode = value
            Select Case mDisplayMode

                Case MPCDisplayMode.Normal
                    cBegin.Visible = True
                    cEnd.Visible = True
                    VolBar.Left = 233

                ' Compact hides the begin and end buttons and moves the volume bar left into their
                ' space; Normal and Full lay out the same way.
                Case MPCDisplayMode.Compact
                    cBegin.Visible = False
                    cEnd.Visible = False
                    VolBar.Left = 182

                Case MPCDisplayMode.Full
                    cBegin.Visible = True
                    cEnd.Visible = True
                    VolBar.Left = 233

            End Select


        End Set
    End Property

    ''' <summary>
    ''' Times are in seconds, since Draw scales them by the media duration; new frames stay hidden
    ''' until the player next enters the Playing state.
    ''' </summary>
    Public WriteOnly Property KeyFrames() As Double()
        Set(ByVal value() As Double)
            mFrames = value
            mFrames2Paint = False
        End Set
    End Property

    Public Property Volume() As Integer
        Get
            Return VolBar.Value
        End Get
        Set(ByVal value As Integer)
            ' Setting the bar raises its ValueChanged, so the host receives VolumeChanged; the
            ' player's volume is not touched here.
            VolBar.Value = value
        End Set
    End Property

    Public Sub IncreaseVolume()
        ' Steps by 5, and the bar is then set from the player's own value rather than by adding 5
        ' to the bar.
        mPlayer.settings.volume += 5
        VolBar.Value = mPlayer.settings.volume
    End Sub

    Public Sub DecreaseVolume()
        mPlayer.settings.volume -= 5
        VolBar.Value = mPlayer.settings.volume
    End Sub


#End Region

#Region " Events "

    Public Event SliderMoved(ByVal Start As Double)
    Public Event ButtonPress(ByVal Name As String)
    Public Event VolumeChanged(ByVal Value As Integer)
#End Region

#Region " Constructor "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me_Load()

    End Sub

#End Region

#Region " Init & Quit "

    ''' <summary>
    ''' Runs from the constructor before any player is assigned, which works because
    ''' SetToolbarMode(False) and a Draw with no frames to paint never read mPlayer.
    ''' </summary>
    Private Sub Me_Load()

        SetToolbarMode(False)

        mPen = New Drawing.Pen(mPenColor, mPenWide)
        Draw()

    End Sub

#End Region

#Region " Playlist Controls "

    Private Sub tbButtons_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbButtons.ButtonClick
        Dim strName = DirectCast(e.Button.Tag, String)
        Select Case strName

            Case "cStop"
                cPlay.ImageIndex = 1

            ' These buttons need no local handling; every button's tag is still passed on through
            ' ButtonPress below.
            Case "cPlay", "cBegin", "cFRev", "cFFwd", "cEnd", "cSelStrt", "cSelEnd"
            Case "cMute"
                ' Pushes the button's new pushed state through Mute so the button image and the
                ' player's mute setting stay in step.
                Mute = cMute.Pushed

        End Select

        RaiseEvent ButtonPress(strName)

    End Sub

#End Region

#Region " Draw Methods "

    Public Sub RefreshPositions()

        ' Play followed by pause runs with mSuspend set, so the play-state handler ignores both
        ' changes and leaves the timer and play image alone.
        mSuspend = True
        mPlayer.Ctlcontrols.play()
        mPlayer.Ctlcontrols.pause()
        mSuspend = False

    End Sub

    Dim mDrawing As Boolean

    Public Sub Draw()

        ' A zero-sized bitmap cannot be created, so nothing is drawn until the strip has a size;
        ' Resize calls Draw again later.
        If lplayPos.Height = 0 Then Exit Sub
        If lplayPos.Width = 0 Then Exit Sub

        ' While set, DrawSlider returns at once so the timer cannot draw over a half-built strip.
        mDrawing = True

        If mBitMap IsNot Nothing Then mBitMap.Dispose()
        mBitMap = New Bitmap(lplayPos.Width, lplayPos.Height)
        Dim loMapGr As Graphics = Graphics.FromImage(mBitMap)
        Dim lnPenW As Integer = lplayPos.Width - mPenWide, lnH As Integer = lplayPos.Height

        If mFrames2Paint Then
            ' Maps seconds to pixels over the width less the pen width: width 302 and a 60-second
            ' duration give 300 / 60 = 5 px per second, so a frame at 12 s is drawn at x = 60.
            Dim lnScale As Double = lnPenW / mPlayer.currentMedia.duration, lnX As Single
            Dim loPen As Pen = New Pen(Color.DarkKhaki)
            For I As Integer = 0 To mFrames.Length - 1
                lnX = lnScale * mFrames(I)
                loMapGr.DrawLine(loPen, lnX, 0, lnX, lnH)
            Next
            loPen.Dispose()
        End If

        loMapGr.Dispose()


        Dim loGraph As Graphics = lplayPos.CreateGraphics
        ' The bitmap holds only the frame lines; the slider box is added later by Paint or
        ' DrawSlider.
        loGraph.Clear(Drawing.Color.Beige)
        loGraph.DrawImageUnscaled(mBitMap, 0, 0)
        loGraph.Dispose()
        mDrawing = False

    End Sub

    Private Sub lplaypos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lplayPos.Paint
        Dim loGr As Graphics = e.Graphics

        loGr.DrawImageUnscaled(mBitMap, 0, 0)
        loGr.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)

    End Sub

    Private Sub lplayPos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lplayPos.Resize
        Draw()
    End Sub

#End Region

#Region " Player Sync Methods "

    Private Sub mPlayer_PlayStateChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles mPlayer.PlayStateChange

        If mSuspend Then Exit Sub

        Select Case mPlayer.playState

            Case WMPLib.WMPPlayState.wmppsPlaying
                If Not mFrames Is Nothing Then
                    mFrames2Paint = True
                    Draw()
                End If
                Timer.Enabled = True
                cPlay.ImageIndex = 6

            Case WMPLib.WMPPlayState.wmppsPaused
                Timer.Enabled = False
                cPlay.ImageIndex = 1

        End Select

    End Sub

    Private Sub mPlayer_PositionChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PositionChangeEvent) Handles mPlayer.PositionChange

        DrawSlider()

    End Sub
#End Region

#Region " Slider Events & Methods "

    Private Sub lplaypos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseDown

        ' The comparisons are strict, so a press exactly on either edge of the box counts as a
        ' seek rather than a drag.
        If e.X > mSliderPos And e.X < mSliderPos + mSliderW Then

            mDragOn = True
            mMousePos = e.X
            mSliderSrt = mSliderPos

            ' Stops the timer so DrawSlider does not pull the slider back to the playing position
            ' while it is dragged.
            Timer.Enabled = False

        Else
            ' Converts the click X to seconds: on a 300-pixel strip with a 60-second duration, X =
            ' 150 gives 30 s.
            Dim lnSec As Double = e.X * mPlayer.currentMedia.duration / lplayPos.Width
            RaiseEvent SliderMoved(lnSec)
        End If

    End Sub

    Private Sub lplaypos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseUp

        ' A press outside the slider has already sought on MouseDown.
        If Not mDragOn Then Exit Sub
        mDragOn = False
        If mSliderSrt <> mSliderPos Then
            mSliderSrt = mSliderPos
            ' The 3 reverses the offset DrawSlider subtracts, so the box centre is converted:
            ' mSliderPos 147 on 300 pixels over 60 s gives 150 * 60 / 300 = 30 s.
            Dim lnSec As Double = (mSliderSrt + 3) * mPlayer.currentMedia.duration / lplayPos.Width

            ' The timer resumes only when the player is playing, whether or not the slider moved.
            If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
                Timer.Enabled = True
            End If
            RaiseEvent SliderMoved(lnSec)

        ElseIf mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
            Timer.Enabled = True
        End If

    End Sub

    Private Sub lplaypos_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseMove

        If mDragOn Then
            ' Follows the mouse delta from the drag start, clamped to 0 on the left and to width
            ' minus 3 on the right.
            mSliderPos = mSliderSrt + e.X - mMousePos
            If mSliderPos <= 0 Then mSliderPos = 0
            If mSliderPos >= lplayPos.Width Then mSliderPos = lplayPos.Width - 3


            ' Draws straight onto the control rather than invalidating, so the box tracks the
            ' mouse without waiting for Paint.
            Dim loGraph As Graphics = lplayPos.CreateGraphics
            loGraph.Clear(Drawing.Color.Beige)
            loGraph.DrawImageUnscaled(mBitMap, 0, 0)
            loGraph.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)
            loGraph.Dispose()

        ElseIf mGraphOn Then

            Dim loGraph As Graphics = lplayPos.CreateGraphics
            loGraph.Clear(Drawing.Color.Beige)
            loGraph.DrawImageUnscaled(mBitMap, 0, 0)
            loGraph.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)

            ' In this mode a vertical line in blue is also drawn at the cursor, using the same pen
            ' as the slider.
            mPen.Color = Color.Blue
            loGraph.DrawLine(mPen, e.X, 0, e.X, lplayPos.Height)
            loGraph.Dispose()

        End If

    End Sub

    Private Sub DrawSlider()

        If mDrawing Then Exit Sub

        Dim loGraph As Graphics = lplayPos.CreateGraphics
        loGraph.Clear(Drawing.Color.Beige)
        loGraph.DrawImageUnscaled(mBitMap, 0, 0)

        Try
            ' Seconds to pixels, less 3 to centre the 6-pixel box: width 300, position 30 s and
            ' duration 60 s give 150 - 3 = 147.
            mSliderPos = CInt(lplayPos.Width * mPlayer.Ctlcontrols.currentPosition / mPlayer.currentMedia.duration) - 3
            loGraph.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)
            lPos.Text = SecToMin(mPlayer.Ctlcontrols.currentPosition)

        Catch ex As Exception
        End Try
        loGraph.Dispose()

    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        DrawSlider()
    End Sub

    Private Sub VolBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VolBar.ValueChanged
        RaiseEvent VolumeChanged(VolBar.Value)
    End Sub

    Private Sub VolBar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VolBar.GotFocus

        ' Hands focus to the player so the volume bar does not keep keyboard focus after being
        ' clicked.
        mPlayer.Focus()

    End Sub


#End Region

#Region " Support Methods "

    Public Sub SetToolbarMode(ByVal Status As Boolean)

        cPlay.Enabled = Status
        cStop.Enabled = Status
        ' The begin and end buttons stay disabled in both modes.
        cBegin.Enabled = False
        cEnd.Enabled = False
        cSelStrt.Enabled = Status
        cSelEnd.Enabled = Status
        cMute.Enabled = Status
        lplayPos.Enabled = Status

        If Status Then
            Try
                ' Fast forward and rewind are enabled only when the player reports that the rate
                ' setting is available; a failure is shown in a message box.
                cFFwd.Enabled = mPlayer.settings.isAvailable("rate")
                cFRev.Enabled = mPlayer.settings.isAvailable("rate")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            ' With Status False the player is never read, so this branch is safe to run before a
            ' player is assigned.
            cFFwd.Enabled = False
            cFRev.Enabled = False
        End If

    End Sub

    Private Function SecToMin(ByVal Sec As Double) As String

        ' Seconds divided by 86400 give the fraction of a day an OLE Automation date uses; 75.5 s
        ' formats as "01:15.50" and 3725 s as "1:02:05.0".
        Dim lodate As Date = Date.FromOADate(Sec / 86400)
        If Sec >= 3600 Then
            Return lodate.ToString("H:mm:ss.f")
        Else
            Return lodate.ToString("mm:ss.ff")
        End If

    End Function

#End Region

End Class

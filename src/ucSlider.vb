' Horizontal slider control. Dragging the thumb picture computes a value between Minimum and
' Maximum from the thumb's centre, shows it in a tooltip with a seconds unit and raises
' SliderMoved. Setting Value, refreshing or resizing moves the thumb back to match the value.
Imports System.ComponentModel

<DefaultEvent("SliderMoved")> _
Public Class ucSlider

    Public Event SliderMoved As SliderMovedEventHandler
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private mValue As Single
    Private mMin As Single = 0
    Private mMax As Single = 100
    Private mUnit As String = " sec"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property Value() As Single
        Get
            Return mValue
        End Get
        Set(ByVal Value As Single)
            mValue = Value

            PositionSliders()
        End Set
    End Property

    ''' <summary>
    ''' Changing the range does not move the thumb until Value is set, Refresh runs or the control
    ''' resizes.
    ''' </summary>
    Public Property Minimum() As Single
        Get
            Return mMin
        End Get
        Set(ByVal Value As Single)
            mMin = Value
        End Set
    End Property

    Public Property Maximum() As Single
        Get
            Return mMax
        End Get
        Set(ByVal Value As Single)
            mMax = Value
        End Set
    End Property

    Public Overloads Overrides Sub Refresh()

        MyBase.Refresh()

        PositionSliders()

    End Sub

    Private Sub picSlider_MouseMove(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSlider.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' e.X is relative to the thumb, so adding its Left gives the new position, clamped
            ' between 0 and the control width less the thumb width.
            Dim intSliderPos As Integer = picSlider.Left + e.X
            If intSliderPos > 0 Then
                If intSliderPos > Me.Width - picSlider.Width Then
                    intSliderPos = Me.Width - picSlider.Width
                End If
                picSlider.Left = intSliderPos
            Else
                picSlider.Left = 0
            End If


            CalculateValues()

            ToolTip.SetToolTip(Me.picSlider, CStr(mValue) & mUnit)

            RaiseEvent SliderMoved(Me, mValue)
        End If
    End Sub


    ''' <summary>
    ''' Maps the thumb centre onto the bar: with bar Left 3 and Width 194, a 10-wide thumb at Left
    ''' 95 has centre 97, giving 50 on a 0 to 100 range; Left 0 snaps to Minimum and results clamp
    ''' at Maximum.
    ''' </summary>
    Private Sub CalculateValues()
        Dim dblCentre As Double
        dblCentre = picSlider.Left + picSlider.Width / 2 - grpBar.Left
        mValue = (dblCentre / grpBar.Width) * (mMax - mMin) + mMin
        If picSlider.Left = 0 Then mValue = mMin
        If mValue > mMax Then mValue = mMax
    End Sub

    ''' <summary>
    ''' Inverse of CalculateValues: with the same sizes, value 50 puts the thumb back at Left 95.
    ''' </summary>
    Private Sub PositionSliders()
        grpBar.Width = Me.Width - 6

        Dim dblUnitWidth As Double = grpBar.Width / (mMax - mMin)


        picSlider.Left = ((mValue - mMin) * dblUnitWidth) + grpBar.Left - (picSlider.Width / 2)

    End Sub

    Private Sub ucSlider_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        PositionSliders()
    End Sub

    Private Sub picSlider_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSlider.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub
End Class

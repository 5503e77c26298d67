<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMPcontrols
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lplayPos As System.Windows.Forms.Label
    Friend WithEvents tbButtons As System.Windows.Forms.ToolBar
    Friend WithEvents cPlay As System.Windows.Forms.ToolBarButton
    Friend WithEvents cStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents cEnd As System.Windows.Forms.ToolBarButton
    Friend WithEvents cBegin As System.Windows.Forms.ToolBarButton
    Friend WithEvents cSelStrt As System.Windows.Forms.ToolBarButton
    Friend WithEvents cSelEnd As System.Windows.Forms.ToolBarButton
    Friend WithEvents cFFwd As System.Windows.Forms.ToolBarButton
    Friend WithEvents cFRev As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cMute As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents iList As System.Windows.Forms.ImageList
    Friend WithEvents VolBar As System.Windows.Forms.TrackBar
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents lPos As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMPcontrols))
        Me.lplayPos = New System.Windows.Forms.Label()
        Me.tbButtons = New System.Windows.Forms.ToolBar()
        Me.cStop = New System.Windows.Forms.ToolBarButton()
        Me.cPlay = New System.Windows.Forms.ToolBarButton()
        Me.sep1 = New System.Windows.Forms.ToolBarButton()
        Me.cBegin = New System.Windows.Forms.ToolBarButton()
        Me.cFRev = New System.Windows.Forms.ToolBarButton()
        Me.cFFwd = New System.Windows.Forms.ToolBarButton()
        Me.cEnd = New System.Windows.Forms.ToolBarButton()
        Me.sep2 = New System.Windows.Forms.ToolBarButton()
        Me.cSelStrt = New System.Windows.Forms.ToolBarButton()
        Me.cSelEnd = New System.Windows.Forms.ToolBarButton()
        Me.sep3 = New System.Windows.Forms.ToolBarButton()
        Me.cMute = New System.Windows.Forms.ToolBarButton()
        Me.iList = New System.Windows.Forms.ImageList(Me.components)
        Me.VolBar = New System.Windows.Forms.TrackBar()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.lPos = New System.Windows.Forms.Label()
        CType(Me.VolBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lplayPos
        '
        Me.lplayPos.BackColor = System.Drawing.Color.Beige
        Me.lplayPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lplayPos.Dock = System.Windows.Forms.DockStyle.Top
        Me.lplayPos.Enabled = False
        Me.lplayPos.Location = New System.Drawing.Point(3, 3)
        Me.lplayPos.Name = "lplayPos"
        Me.lplayPos.Size = New System.Drawing.Size(362, 16)
        Me.lplayPos.TabIndex = 0
        '
        'tbButtons
        '
        Me.tbButtons.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbButtons.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.cStop, Me.cPlay, Me.sep1, Me.cBegin, Me.cFRev, Me.cFFwd, Me.cEnd, Me.sep2, Me.cSelStrt, Me.cSelEnd, Me.sep3, Me.cMute})
        Me.tbButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbButtons.DropDownArrows = True
        Me.tbButtons.ImageList = Me.iList
        Me.tbButtons.Location = New System.Drawing.Point(3, 28)
        Me.tbButtons.Name = "tbButtons"
        Me.tbButtons.ShowToolTips = True
        Me.tbButtons.Size = New System.Drawing.Size(362, 28)
        Me.tbButtons.TabIndex = 1
        '
        'cStop
        '
        Me.cStop.ImageIndex = 9
        Me.cStop.Name = "cStop"
        Me.cStop.Tag = "cStop"
        Me.cStop.ToolTipText = "Stop"
        '
        'cPlay
        '
        Me.cPlay.ImageIndex = 1
        Me.cPlay.Name = "cPlay"
        Me.cPlay.Tag = "cPlay"
        Me.cPlay.ToolTipText = "Play / Pause [Space]"
        '
        'sep1
        '
        Me.sep1.Name = "sep1"
        Me.sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'cBegin
        '
        Me.cBegin.ImageIndex = 5
        Me.cBegin.Name = "cBegin"
        Me.cBegin.Tag = "cBegin"
        Me.cBegin.ToolTipText = "Jump to start [Ctrl+S]"
        '
        'cFRev
        '
        Me.cFRev.ImageIndex = 3
        Me.cFRev.Name = "cFRev"
        Me.cFRev.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.cFRev.Tag = "cFRev"
        Me.cFRev.ToolTipText = "Fast Reverse [Ctrl+Dn Arrow]"
        '
        'cFFwd
        '
        Me.cFFwd.ImageIndex = 2
        Me.cFFwd.Name = "cFFwd"
        Me.cFFwd.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.cFFwd.Tag = "cFFwd"
        Me.cFFwd.ToolTipText = "Fast Forward [Ctrl+Up Arrow]"
        '
        'cEnd
        '
        Me.cEnd.ImageIndex = 4
        Me.cEnd.Name = "cEnd"
        Me.cEnd.Tag = "cEnd"
        Me.cEnd.ToolTipText = "Jump to End [Ctrl+End]"
        '
        'sep2
        '
        Me.sep2.Name = "sep2"
        Me.sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'cSelStrt
        '
        Me.cSelStrt.ImageIndex = 7
        Me.cSelStrt.Name = "cSelStrt"
        Me.cSelStrt.Tag = "cSelStrt"
        Me.cSelStrt.ToolTipText = "Mark Selection Start [Home]"
        '
        'cSelEnd
        '
        Me.cSelEnd.ImageIndex = 8
        Me.cSelEnd.Name = "cSelEnd"
        Me.cSelEnd.Tag = "cSelEnd"
        Me.cSelEnd.ToolTipText = "Mark Selection End [End]"
        '
        'sep3
        '
        Me.sep3.Name = "sep3"
        Me.sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'cMute
        '
        Me.cMute.ImageIndex = 0
        Me.cMute.Name = "cMute"
        Me.cMute.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.cMute.Tag = "cMute"
        Me.cMute.ToolTipText = "Mute"
        '
        'iList
        '
        Me.iList.ImageStream = CType(resources.GetObject("iList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iList.TransparentColor = System.Drawing.Color.Transparent
        Me.iList.Images.SetKeyName(0, "")
        Me.iList.Images.SetKeyName(1, "")
        Me.iList.Images.SetKeyName(2, "")
        Me.iList.Images.SetKeyName(3, "")
        Me.iList.Images.SetKeyName(4, "")
        Me.iList.Images.SetKeyName(5, "")
        Me.iList.Images.SetKeyName(6, "")
        Me.iList.Images.SetKeyName(7, "")
        Me.iList.Images.SetKeyName(8, "")
        Me.iList.Images.SetKeyName(9, "")
        Me.iList.Images.SetKeyName(10, "")
        '
        'VolBar
        '
        Me.VolBar.Location = New System.Drawing.Point(233, 31)
        Me.VolBar.Maximum = 100
        Me.VolBar.Name = "VolBar"
        Me.VolBar.Size = New System.Drawing.Size(80, 45)
        Me.VolBar.SmallChange = 5
        Me.VolBar.TabIndex = 2
        Me.VolBar.TabStop = False
        Me.VolBar.TickFrequency = 5
        Me.VolBar.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'Timer
        '
        '
        'lPos
        '
        Me.lPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lPos.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lPos.Location = New System.Drawing.Point(313, 32)
        Me.lPos.Name = "lPos"
        Me.lPos.Size = New System.Drawing.Size(52, 16)
        Me.lPos.TabIndex = 3
        Me.lPos.Text = "0:0"
        Me.lPos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ucMPcontrols
        '
        Me.Controls.Add(Me.lPos)
        Me.Controls.Add(Me.lplayPos)
        Me.Controls.Add(Me.VolBar)
        Me.Controls.Add(Me.tbButtons)
        Me.Name = "ucMPcontrols"
        Me.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Size = New System.Drawing.Size(368, 56)
        CType(Me.VolBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

Partial Class ucSlider
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents picSlider As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Private grpBar As System.Windows.Forms.GroupBox

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucSlider))
        Me.picSlider = New System.Windows.Forms.PictureBox
        Me.grpBar = New System.Windows.Forms.GroupBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'picSlider
        '
        Me.picSlider.Image = CType(resources.GetObject("picSlider.Image"), System.Drawing.Image)
        Me.picSlider.Location = New System.Drawing.Point(0, 2)
        Me.picSlider.Name = "picSlider"
        Me.picSlider.Size = New System.Drawing.Size(6, 6)
        Me.picSlider.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSlider.TabIndex = 0
        Me.picSlider.TabStop = False
        '
        'grpBar
        '
        Me.grpBar.Location = New System.Drawing.Point(3, 5)
        Me.grpBar.Name = "grpBar"
        Me.grpBar.Size = New System.Drawing.Size(131, 8)
        Me.grpBar.TabIndex = 2
        Me.grpBar.TabStop = False
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 5000
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.ReshowDelay = 100
        '
        'ucSlider
        '
        Me.Controls.Add(Me.picSlider)
        Me.Controls.Add(Me.grpBar)
        Me.DockPadding.All = 2
        Me.Name = "ucSlider"
        Me.Size = New System.Drawing.Size(144, 16)
        Me.ResumeLayout(False)

    End Sub

End Class

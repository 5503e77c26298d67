Partial Class ucRTF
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

    Friend WithEvents rtf As System.Windows.Forms.RichTextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rtf = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtf
        '
        Me.rtf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtf.Location = New System.Drawing.Point(0, 0)
        Me.rtf.Name = "rtf"
        Me.rtf.Size = New System.Drawing.Size(320, 208)
        Me.rtf.TabIndex = 0
        Me.rtf.Text = ""
        '
        'ucRTF
        '
        Me.Controls.Add(Me.rtf)
        Me.Name = "ucRTF"
        Me.Size = New System.Drawing.Size(320, 208)
        Me.ResumeLayout(False)

    End Sub

End Class

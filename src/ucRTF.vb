''' <summary>
''' User control holding one RichTextBox docked to fill it.
''' </summary>
Public Class ucRTF

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Function Write(ByVal Text As String, Optional ByVal Color As String = "Black", Optional ByVal bold As Boolean = False) As Boolean

    End Function

End Class

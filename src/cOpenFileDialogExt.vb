''' <summary>
''' While Enabled, turns the next file dialog that opens to its thumbnail view through user32.
''' Where there is no user32 the dialog stays as it is.
''' </summary>
Public Class cOpenFileDialogExt
    Private Declare Auto Function GetForegroundWindow Lib "user32.dll" () As IntPtr
    Private Declare Auto Function FindWindowEx Lib "user32.dll" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Private Const WM_COMMAND As Integer = &H111
    Private Const ThumbnailView As Integer = &H702D

    ' Ticks inside the dialog's own message loop until the dialog's file view is found.
    Private WithEvents mWatch As New Timer With {.Interval = 100}

    Public Property Enabled() As Boolean
        Get
            Return mWatch.Enabled
        End Get
        Set(ByVal value As Boolean)
            mWatch.Enabled = value
        End Set
    End Property

    Private Sub mWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mWatch.Tick
        Try
            Dim View As IntPtr = FindWindowEx(GetForegroundWindow(), IntPtr.Zero, "SHELLDLL_DefView", Nothing)
            If View <> IntPtr.Zero Then
                SendMessage(View, WM_COMMAND, New IntPtr(ThumbnailView), IntPtr.Zero)
                mWatch.Enabled = False
            End If
        Catch ex As TypeLoadException
            mWatch.Enabled = False
        End Try
    End Sub
End Class

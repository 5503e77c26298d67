''' <summary>
''' Handler for .avi files. IsSupported is always False and both ShowInfo overloads do nothing.
''' </summary>
Public Class AVIhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "AVI files"
            Else : Return ".avi"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            Return False
        End Get
    End Property

#Region " Shows info about the given media "

    Friend Overrides Sub ShowInfo()
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
    End Sub

#End Region

End Class

''' <summary>
''' Handler for AVI files. It has no converter and supports no features.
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
            Else
                Return ".avi"
            End If
        End Get
    End Property


    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Shows nothing for AVI files.
    ''' </summary>
    Friend Overrides Sub ShowInfo()
    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
    End Sub
End Class

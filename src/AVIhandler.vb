' Gives AVI files the shared media handler behaviour with fixed extension text, no supported
' features and info actions that do nothing.
Option Strict On
Option Explicit On 

Imports System, Editor

Public Class AVIhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        ' The base always receives False for the audio flag, so this handler is built as video.
        MyBase.New(Parent, InputFile, False)

    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm = True Then
                Return "AVI files"
            Else
                Return ".avi"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            Return False 'currently
        End Get
    End Property

    '-- Show info about this file
    Friend Overrides Sub ShowInfo()

    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)

    End Sub

End Class

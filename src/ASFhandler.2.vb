Imports System.IO

''' <summary>
''' Handles .wmv files by passing argument strings to the converter. Splits are described in a time
''' file of "start,length" lines.
''' </summary>
Public Class ASFhandler
    Inherits AbstractMediaHandler

#Region " Shared variables "

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        Me.mConverter = "asfbin "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "Windows Media Files"
            Else : Return ".wmv"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            If InStr("Editing|", Feature) > 0 Then
                Return True
            Else : Return False
            End If
        End Get
    End Property
#End Region

#Region " Save Media "
    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = Editor.AbstractMediaHandler.Mode.SaveSelected) As Boolean
        ' Unlike the other handlers, this passes the caller's Mode through unchanged.
        MyBase.Save(Filename, Segments, Mode)
        Me.RunConverter(Me.GetSaveCommand)
        If File.Exists(mOutFile) Then
            Dim Info As New FileInfo(mOutFile)
            If Info.Length > 0 Then
                Return True
            Else : Return False
            End If
        Else : Return False
        End If
    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)
        Me.RunConverter(Me.GetFileJoinCommand)
        If File.Exists(mOutFile) Then
            Dim Info As New FileInfo(mOutFile)
            If Info.Length > 0 Then
                Return True
            Else : Return False
            End If
        Else : Return False
        End If
    End Function
#End Region

#Region " Shows info about the given media "
    Friend Overrides Sub ShowInfo()
        Dim Command As String = " -i """ & mInFile & """ -infokf"
        Me.RunConverter(Command)
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Try
            ' The list file is written to the current working directory, one path per line, and
            ' removed after the run. Any failure here is ignored without a message.
            Dim X As StreamWriter = New StreamWriter("TempMovica.@@@")
            For count As Integer = 0 To UBound(Filenames)
                X.WriteLine(Filenames(count))
            Next
            X.Close()

            Dim Command As String = " -l TempMovica.@@@ -infokf"
            Me.RunConverter(Command)
            Kill("TempMovica.@@@")
        Catch e1 As Exception
        End Try
    End Sub
#End Region

#Region " GetCommand Functions "

#Region " GetSaveCommand "

    Private Function GetSaveCommand() As String
        Dim Command As String = "-i """ & mInFile & """ -o """ & mOutFile & """"
        Dim Segment As Segment
        For Each Segment In mSegments
            Command = Command & " -start " & Segment.Start & " -stop " & Segment.Finish
        Next
        Command = Command & " -details -y"
        ' The -rkf argument is added only when the FrameAccurate setting is the string "True".
        If Me("FrameAccurate") = "True" Then Command = Command & " -rkf"
        Return Command
    End Function
#End Region

#Region " GetJoinCommand "
    Private Function GetFileJoinCommand() As String
        Dim Command As String
        For Count As Integer = 0 To UBound(Me.mJoinFiles)
            ' Command starts as Nothing, which concatenates as an empty string, so the result
            ' begins with " -i".
            Command = Command & " -i """ & Me.mJoinFiles(Count) & """"
        Next
        Command = Command & " -o """ & Me.mOutFile & """ -cvb -y -details"
        If Me("ForceJoin") = "True" Then Command = Command & " -breakvideo"
        Return Command
    End Function
#End Region

#End Region

#Region " Split Media "
    Public Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        If MediaDuration = 0.0 Then Exit Function
        If Duration = 0.0 Then Exit Function

        Dim TimeFile As StreamWriter
        Dim Pieces As Integer
        Dim MovicaDir As System.IO.DirectoryInfo
        Try
            TimeFile = New StreamWriter("MovicaTemp.@@@", False)
            Pieces = CType(Fix(MediaDuration / Duration), Integer)
            ' Pieces is rounded up, so 125 s in 60 s pieces gives 3.
            If (MediaDuration Mod Duration) > 0 Then Pieces += 1

            For Count As Integer = 0 To Pieces - 1
                ' Every line uses the full Duration as the length, even for the last piece.
                ' Example: "0,60", "60,60", "120,60".
                TimeFile.WriteLine(CStr((Duration * Count)) & "," & CStr(Duration))
            Next
            TimeFile.Close()

            Dim Command As String = "-i """ & mInFile & """"
            Command = Command & " -s MovicaTemp.@@@ -sep -o """ & Me.AddDefaultPathIfNeeded(Me.StripExtension(Filename)) & "{000}.wmv"" -unique -y"
            Me.RunConverter(Command)
            MovicaDir = New System.IO.DirectoryInfo(Me.GetDefaultDir)
            ' Success means at least Pieces matching files in the default folder. On an error the
            ' message is shown and the result is False.
            If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
        Catch ee As Exception
            MsgBox(ee.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0.0) As Boolean
        MyBase.Split(Filename, Pieces, 0)
        If Pieces < 2 Then Exit Function
        If MediaDuration = 0.0 Then Exit Function

        Dim TimeFile As StreamWriter
        Dim MovicaDir As System.IO.DirectoryInfo
        Dim Duration As Double

        Try
            TimeFile = New StreamWriter("MovicaTemp.@@@", False)
            ' Equal lengths. Example: 90 s in 3 pieces gives "0,30", "30,30" and "60,30".
            Duration = MediaDuration / Pieces
            For Count As Integer = 0 To Pieces - 1
                TimeFile.WriteLine(CStr((Duration * Count)) & "," & CStr(Duration))
            Next
            TimeFile.Close()

            Dim Command As String = "-i """ & mInFile & """"
            Command = Command & " -s MovicaTemp.@@@ -sep -o """ & Me.AddDefaultPathIfNeeded(Me.StripExtension(Filename)) & "{000}.wmv"" -unique -y"
            Me.RunConverter(Command)
            MovicaDir = New System.IO.DirectoryInfo(Me.GetDefaultDir)
            If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
        Catch ee As Exception
            MsgBox(ee.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function

#End Region

End Class

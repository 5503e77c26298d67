''' <summary>
''' Handler for Windows Media files that builds command lines for the asfbin converter and
''' judges success by the files it leaves behind.
''' </summary>
Public Class ASFhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        mConverter = "asfbin "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "Windows Media Files"
            Else
                Return ".wmv"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' Matches when Feature is any part of "Editing|", so "Editing" returns True.
            ' Anything else falls through and returns False.
            If InStr("Editing|", Feature) > 0 Then
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Succeeds only if the output file exists and is not empty after the converter runs.
    ''' </summary>
    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = 0) As Boolean
        MyBase.Save(Filename, Segments, Mode)
        Dim bOK As Boolean
        RunConverter(GetSaveCommand(), True)

        If IO.File.Exists(mOutFile) Then
            Dim fi As New IO.FileInfo(mOutFile)
            If fi.Length > 0 Then bOK = True
        End If
        Return bOK
    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)
        Dim bOK As Boolean
        RunConverter(GetFileJoinCommand(), True)

        If IO.File.Exists(mOutFile) Then
            Dim fi As New IO.FileInfo(mOutFile)
            If fi.Length > 0 Then bOK = True
        End If
        Return bOK
    End Function

    Friend Overrides Sub ShowInfo()
        ' Passes one input file and asks for its details.
        Dim sCommand As String = " -i """ & mInFile & """ -infokf"
        RunConverter(sCommand, True)
    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Try
            ' The converter reads the file list from this file with -l, one path per line. The
            ' file is deleted after the run, and errors are ignored.
            Dim sw As New IO.StreamWriter("TempMovica.@@@")
            Dim nFile As Integer
            For nFile = 0 To UBound(Filenames)
                sw.WriteLine(Filenames(nFile))
            Next
            sw.Close()
            Dim sCommand As String = " -l TempMovica.@@@ -infokf"
            RunConverter(sCommand, True)
            Kill("TempMovica.@@@")
        Catch Ex As Exception
        End Try
    End Sub


    Private Function GetSaveCommand() As String
        Dim sCommand As String = "-i """ & mInFile & """ -o """ & mOutFile & """"
        Dim seg As Segment
        ' Adds one -start/-stop pair per segment, in the order the segments are stored.
        For Each seg In mSegments
            sCommand &= " -start " & seg.Start & " -stop " & seg.Finish
        Next seg
        sCommand &= " -details -y"
        If Me.Extension("FrameAccurate") = "True" Then sCommand &= " -rkf"
        Return sCommand
    End Function

    Private Function GetFileJoinCommand() As String
        Dim nFile As Integer
        Dim sCommand As String
        ' Each file gets its own -i, in array order.
        For nFile = 0 To UBound(mJoinFiles)
            sCommand &= " -i """ & mJoinFiles(nFile) & """"
        Next
        sCommand &= " -o """ & mOutFile & """ -cvb -y -details"

        If Me.Extension("ForceJoin") = "True" Then
            sCommand &= " -breakvideo"
        End If
        Return sCommand
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        Dim bOK As Boolean
        ' A zero length or zero duration would make the piece count undefined. Both return
        ' False.
        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function
        Try
            Dim sw As New IO.StreamWriter("MovicaTemp.@@@", False) 'False=>Overwrite
            ' Rounds the count up. For example, 125 s split into 60 s pieces gives Fix(2.08) =
            ' 2, and the 5 s remainder adds a third piece.
            Dim nSplit As Integer = Fix(MediaDuration / Duration)
            If (MediaDuration Mod Duration) > 0 Then nSplit += 1
            Dim splitcounter As Integer
            For splitcounter = 0 To nSplit - 1
                ' Each line holds a start and a length in seconds, such as 0,60 then 60,60
                ' then 120,60.
                sw.WriteLine((Duration * splitcounter) & "," & Duration)
            Next
            sw.Close()
            Dim sCommand As String = "-i """ & mInFile & """"
            sCommand &= " -s MovicaTemp.@@@ -sep -o """ & AddDefaultPathIfNeeded(StripExtension(Filename)) & "{000}.wmv"" -unique -y"
            RunConverter(sCommand, True)
            Dim di As New IO.DirectoryInfo(GetDefaultDir)
            ' Counts every file in the default folder whose name starts with the base name.
            ' Success needs at least one per piece.
            If di.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= nSplit Then
                bOK = True
            Else
                bOK = False
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
        Return bOK
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        MyBase.Split(Filename, Pieces, 0)
        Dim bOK As Boolean
        Dim nPiece As Integer
        Dim nDuration As Double
        ' Fewer than two pieces, or an unknown duration, returns False.
        If Pieces < 2 Then Exit Function
        If MediaDuration = 0 Then Exit Function
        Try
            Dim sw As New IO.StreamWriter("MovicaTemp.@@@", False) 'False=>Overwrite
            ' Gives equal lengths. For example, 300 s in 4 pieces writes 0,75 / 75,75 / 150,75
            ' / 225,75.
            nDuration = MediaDuration / Pieces
            For nPiece = 0 To Pieces - 1
                sw.WriteLine((nDuration * nPiece) & "," & nDuration)
            Next
            sw.Close()
            Dim sCommand As String = "-i """ & mInFile & """"
            sCommand &= " -s MovicaTemp.@@@ -sep -o """ & AddDefaultPathIfNeeded(StripExtension(Filename)) & "{000}.wmv"" -unique -y"
            RunConverter(sCommand, True)
            Dim di As New IO.DirectoryInfo(GetDefaultDir)
            If di.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= Pieces Then
                bOK = True
            Else
                bOK = False
            End If
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
        Return bOK
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function
End Class

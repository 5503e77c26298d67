''' <summary>
''' Handler for MPEG files that builds command lines for the mpgtx converter.
''' </summary>
Public Class MPGhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        mConverter = "mpgtx "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "MPEG Files"
            Else
                Return ".mpg"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' Matches when Feature is any part of "SizeSplit|Editing".
            If InStr("SizeSplit|Editing", Feature) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = 0) As Boolean
        MyBase.Save(Filename, Segments, Mode)
        Dim bOK As Boolean
        RunConverter(GetSaveCommand(), False)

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
        RunConverter("-i """ & mInFile & """", True)
    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Dim nFile As Integer
        For nFile = 0 To UBound(Filenames)
            RunConverter("-i """ & Filenames(nFile) & """", True)
        Next
    End Sub

    Private Function GetSaveCommand() As String
        Dim sCommand As String = "-j """ & mInFile & """"
        Dim seg As Segment
        For Each seg In mSegments
            ' Each segment becomes a bracketed time range, such as [01:15.50-02:00.00].
            sCommand &= " [" & CFmt(seg.Start) & "-" & CFmt(seg.Finish) & "]"
        Next seg
        sCommand &= " -o """ & mOutFile & """ -f"
        Return sCommand
    End Function

    ''' <summary>
    ''' Turns seconds into a clock string. For example, 75.5 gives "01:15.50" and 3725 gives
    ''' "01:02:05.00". Hours appear only from 3600 s up.
    ''' </summary>
    Private Function CFmt(ByVal DblTime As Double) As String
        ' Zero is written as 0.01 s, so a time is never exactly 00:00.00.
        If DblTime = 0 Then DblTime = 0.01
        Dim dt As Date
        dt = Date.FromOADate(DblTime / 86400)
        If DblTime >= 3600 Then
            Return dt.ToString("HH:mm:ss.ff")
        Else : Return dt.ToString("mm:ss.ff")
        End If
    End Function

    Private Function GetFileJoinCommand() As String
        Dim nFile As Integer
        Dim sCommand As String = "-j "

        For nFile = 0 To UBound(mJoinFiles)
            sCommand &= """" & mJoinFiles(nFile) & """ "
        Next

        sCommand &= " -o """ & mOutFile & """ -f"
        If Me.Extension("ForceJoin") = "True" Then sCommand &= " --force"
        Return sCommand
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        Dim bOK As Boolean
        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function
        'if the file is variable rate, the GetDuration may be unreliable.
        'Therefore, if getduration is > MediaDuration, use MediaDuration.
        Dim fd As Double = GetDuration()
        ' Takes the smaller of the two values. When the trace has no estimate, GetDuration
        ' returns a very large number, so the passed value is kept.
        If fd < MediaDuration Then MediaDuration = fd
        Dim nSplit As Integer = Fix(MediaDuration / Duration)
        If (MediaDuration Mod Duration) > 0 Then nSplit += 1
        Dim sCommand As String = "-s -f -b """ & AddDefaultPathIfNeeded(StripExtension(Filename)) & """"
        ' The first range has no start and the last has no end. For example, 125 s in 60 s
        ' pieces gives [-01:00.00] [01:00.00-02:00.00] [02:00.00-].
        sCommand &= " """ & mInFile & """ [-" & CFmt(Duration) & "]"
        Dim splitcounter As Integer
        For splitcounter = 1 To nSplit - 2
            sCommand &= " [" & CFmt(Duration * splitcounter) & "-" & CFmt(Duration * (splitcounter + 1)) & "]"
        Next
        sCommand &= " [" & CFmt(Duration * (nSplit - 1)) & "-]"
        RunConverter(sCommand, True)
        Dim di As New IO.DirectoryInfo(GetDefaultDir)
        If di.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= nSplit Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        MyBase.Split(Filename, Pieces, 0)
        Dim d As New IO.DirectoryInfo(GetDefaultDir)
        ' Passes the piece count as an option, such as -4 for four pieces.
        RunConverter("-" & Trim(CStr(Pieces)) & " """ & mInFile & """ -f -b """ & AddDefaultPathIfNeeded(StripExtension(mOutFile)) & """", True)

        If d.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= Pieces Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        MyBase.Split(Filename, Size)
        Dim nSplit As Integer
        Try
            Dim fi As New IO.FileInfo(mInFile)
            Dim lBytes As Int64 = fi.Length
            Dim sCommand As String
            ' Converts bytes to kilobytes. Assigning to Int64 rounds the result.
            lBytes = lBytes / 1024

            sCommand = "-s -f -b """ & AddDefaultPathIfNeeded(StripExtension(mOutFile)) & """ """ & mInFile & """ {"
            'the line below is the same thing as CInt(Fix(lBytes / Size))
            nSplit = Fix(lBytes / Size)
            Dim nPass As Integer
            For nPass = 1 To nSplit - 1
                sCommand = sCommand & Trim(nPass * Size) & "k-"
            Next
            sCommand &= Trim(nSplit * Size) & "k}"
            RunConverter(sCommand, True)
        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try
        Dim d As New IO.DirectoryInfo(GetDefaultDir)
        ' Success needs more than one output file.
        If d.GetFiles(StripPath(StripExtension(Filename)) & "*").Length > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Gets duration from the trace.  
    ' Warning: this duration may be unreliable with Variable rate MP3 files!
    ' Therefore, the Split function above that uses this procedure should always
    ' ensure that the MediaDuration that it passes to this proc is MAXIMUM
    ' the duration that this proc returns...
    '************************************************************
    Private Function GetDuration() As Double
        ' Uses the last estimate in the trace, which belongs to the most recent converter run.
        Dim nPos As Integer = InStrRev(mParent.rtfTrace.Text, "Estimated Duration:")
        If nPos > 0 Then
            ' The label is 19 characters long and InStrRev is 1-based, so this index skips one
            ' character after the colon. Val then reads the number from the next 9 characters.
            Return Val(mParent.rtfTrace.Text.Substring(nPos + 19, 9))
        Else : Return 999999999999
        End If
    End Function


End Class

Option Explicit On
Option Strict On

Imports System.IO
Imports modMain
Imports System.Threading

''' <summary>
''' Drives rmeditor, which takes one segment per call, so multi-segment saves go through a
''' generated batch file.
''' </summary>
Public Class RMhandler
    Inherits AbstractMediaHandler

    'Sets RMtools, included in the solution
    Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile, False)

        ' rmeditor's folder, from its path in the tools list (Add Tools tab).
        Dim Tool As String = mParent.ToolPath("rmeditor")
        mCutterPath = Tool.Substring(0, Tool.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        mConverter = "rmeditor"
    End Sub

    'Returns the Extension for the current Media Type
    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "Real Media movies"
            Else
                Return ".rm"
            End If
        End Get
    End Property

    'Returns the features supported by RMtools
    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' InStr matches any substring of "Editing|", so only editing-related names return
            ' True; size splitting is not listed.
            If InStr("Editing|", Feature) > 0 Then
                Return True
            End If
        End Get
    End Property

    'Saves the merged set of segments, do not partition the segments into two parts, instead put everything in one part
    'Otherwise if we have N selected segments, we end up with (2**N) - 2 frame areas. (2**2048 is a VERY big number..)
    Public Overloads Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As Mode = Mode.SaveSelected) As Boolean
        MyBase.Save(Filename, Segments)

        'Use a different Savecommand aggregator for RealTools
        'Since it handles only one segment per command
        If Mode = Mode.SaveSeparate Then
            CreatePieces(False)
            Return (FileCount(Filename) >= mSegments.Length)
        Else
            CreatePieces(True)
            Return OutFileCheck()
        End If

    End Function

    Public Overloads Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)
        'Run it
        RunConverter(GetFileJoinCommand)

        'Verify
        Return OutFileCheck()
    End Function

    Friend Overrides Sub ShowInfo()
        Dim Cmd As String = " -i """ & mInFile & """"

        RunConverter(Cmd)

    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Dim I As Integer

        Try
            For I = 0 To UBound(Filenames)
                RunConverter(" -i """ & Filenames(I) & """")
            Next I
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one rmeditor line per segment into a batch file in mCutterPath, adds a joining
    ''' line when JoinAtEnd, then runs the batch.
    ''' </summary>
    Private Sub CreatePieces(ByVal JoinAtEnd As Boolean)
        Dim BatchFile As StreamWriter
        Dim I As Integer
        Dim PieceFiles() As String

        'Will name the segments Film000.rm, Film001.rm and so on
        ReDim PieceFiles(mSegments.Length - 1)
        Dim seg As Segment 'Used to traverse mSegments
        Dim Filename As String
        Dim JoinCmd As String
        If JoinAtEnd Then
            ' When joining, the pieces go to the temp folder under a fixed prefix and are
            ' merged into mOutFile.
            Filename = System.IO.Path.GetTempPath() & "Movicarm-"
        Else
            Filename = StripExtension(mOutFile)
        End If
        'All extracted segments are put to an individual files
        'The commands are spooled as MovicaCmd@@@ to avoid deleting a similarly named
        'cmd file
        Try
            ' False overwrites any batch file left by an earlier run.
            BatchFile = New StreamWriter(mCutterPath & "MovicaCmd@@@.cmd", False)

            For Each seg In mSegments
                PieceFiles(I) = Filename & CStr(I).PadLeft(3, "0"c) & ".rm"
                BatchFile.WriteLine("""" & mCutterPath & mConverter & """ " &
                        "-i """ & mInFile & """ " &
                        "-o """ & PieceFiles(I) & """ " &
                        "-s " & CFmt(seg.Start, True) & " " &
                        "-e " & CFmt(seg.Finish, True)
                    )
                I += 1
            Next

            If JoinAtEnd Then
                JoinCmd = """" & mCutterPath & mConverter & """"
                For I = 0 To UBound(PieceFiles)
                    JoinCmd &= " -i """ & PieceFiles(I) & """ "
                Next
                JoinCmd &= " -o """ & mOutFile & """"
                BatchFile.WriteLine(JoinCmd)
            End If
            BatchFile.Close()
        Catch exc As Exception
            MsgBox("Error in creating the job file" & vbCrLf & exc.Message)
            Exit Sub
        Finally
            ' StreamWriter allows Close to be called again, so this also closes the file when
            ' writing failed.
            If BatchFile IsNot Nothing Then BatchFile.Close()
        End Try

        'Run it as a batch process 
        mConverter = "MovicaCmd@@@.cmd"
        RunConverter("")
        mConverter = "rmeditor"

    End Sub

    Private Function GetFileJoinCommand() As String
        Dim Cmd As String = String.Empty

        For I As Integer = 0 To UBound(mJoinFiles)
            Cmd &= " -i """ & mJoinFiles(I) & """"
        Next
        Cmd &= " -o """ & mOutFile & """"

        Return Cmd
    End Function
    '<duration>     Splits the file to pieces of duration = <duration>
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)

        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function

        Dim Pieces As Integer
        Dim OutFile As String
        Dim Cmd As String

        'Determine the pieces
        Pieces = CInt(Fix(MediaDuration / Duration))
        Cmd = String.Empty
        OutFile = String.Empty

        'Check for Remainder and correct if necessary
        If (MediaDuration Mod Duration) > 0 Then
            Pieces += 1
        End If

        Filename = AddDefaultPathIfNeeded(StripExtension(Filename))
        For I As Integer = 0 To ((Pieces - 1))
            ' Suffixes are four digits and 1-based, so the first piece is name0001.rm.
            OutFile = Filename & (I + 1).ToString.PadLeft(4, "0"c) & ".rm"
            Cmd = " -i """ & mInFile & """ -o """ & OutFile & """"
            ' The end is capped at MediaDuration, so the last piece of the example runs from
            ' 120 to 125.
            Cmd &= " -s " & CFmt(Duration * I, True) & " -e " & CFmt(System.Math.Min(Duration * (I + 1), MediaDuration), True)
            RunConverter(Cmd)
            Thread.Sleep(500)
        Next
        ' Any exception while counting falls through and returns False.
        Try
            Thread.Sleep(1000)
            ' Every file in the pieces' folder whose name starts with the base name counts, if
            ' the split wrote it.
            If FileCount(Filename) >= Pieces Then
                Return True
            Else
                Return False
            End If
        Catch exc As Exception

        End Try
    End Function

    '<pieces>         Creates <pieces> resulting files
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        MyBase.Split(Filename, Pieces)
        Dim Duration As Double
        Dim OutFile As String
        Dim Cmd As String

        ' Fewer than two pieces, or an unknown MediaDuration, returns False without running
        ' anything.
        If Pieces >= 2 Then
            If MediaDuration = 0 Then Exit Function
            Cmd = String.Empty
            OutFile = String.Empty
            ' Equal shares of the whole duration; 125 s in 4 pieces gives 31.25 s each.
            Duration = MediaDuration / Pieces

            Filename = AddDefaultPathIfNeeded(StripExtension(Filename))
            For I As Integer = 0 To Pieces - 1
                OutFile = Filename & (I + 1).ToString.PadLeft(4, "0"c) & ".rm"
                Cmd = " -i """ & mInFile & """ -o """ & OutFile & """"
                Cmd &= " -s " & CFmt(Duration * I, True) & " -e " & CFmt(System.Math.Min(Duration * (I + 1), MediaDuration), True)
                RunConverter(Cmd)
                Thread.Sleep(500)
            Next
            Try
                Thread.Sleep(1000)
                If FileCount(Filename) >= Pieces Then
                    Return True
                Else
                    Return False
                End If
            Catch exc As Exception

            End Try
        End If
    End Function

    '<size>           Creates n files of size <size>
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        ' Always throws, so callers must check IsSupported("SizeSplit") first.
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function
End Class 'RMhandler

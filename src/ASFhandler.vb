' Drives an external ASF tool for Windows Media audio and video. Each public operation first lets
' the base class record its inputs. It then builds an argument string from the handler's fields
' and options, runs it through RunConverter, and judges success by the output files that appear.
' Save, Join and the Split overloads read mInFile, mOutFile, mSegments and mJoinFiles, so each
' calls the base method before building its command. Info display passes either a single file or a
' temporary list file. The Split overloads hand the tool a temporary segment file instead of
' inline start and stop pairs.
Imports System.IO, Editor

Public Class ASFhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String, Optional ByVal IsAudio As Boolean = False)
        MyBase.New(Parent, InputFile, IsAudio)

        '-- Set the converter
        mConverter = "asfbin "
    End Sub

    ''' <summary>
    ''' LongForm picks a description over a dotted extension, and mIsAudio picks the audio form, so
    ''' an audio handler gives ".wma" or "Windows Audio files".
    ''' </summary>
    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm = True Then
                If mIsAudio = True Then
                    Return "Windows Audio files"
                Else
                    Return "Windows Media Files"
                End If
            Else
                If mIsAudio = True Then
                    Return ".wma"
                Else
                    Return ".wmv"
                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' True only when Feature occurs inside "Editing|", such as "Editing"; any other name falls
    ''' through to the default False.
    ''' </summary>
    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            '-- The stream does not support advanced editing modes
            If InStr("Editing|", Feature) > 0 Then Return True

        End Get
    End Property

    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As Mode = Mode.SaveSelected) As Boolean
        Dim strCommand As String

        ' GetSaveCommand reads mSegments and mOutFile, so the base call runs first.
        MyBase.Save(Filename, Segments, Mode)

        '-- Start the asfbin process
        strCommand = GetSaveCommand(Mode)
        RunConverter(strCommand)

        '-- Check files were created
        If Mode = Mode.SaveSeparate Then
            ' Separate saving needs at least one file matching Filename per segment; with three
            ' segments, three or more matches count as success.
            Return (Me.FileCount(Filename, "*") >= mSegments.Length)
        Else
            Return OutFileCheck()
        End If

    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        ' GetFileJoinCommand reads mJoinFiles and mOutFile, so the base call runs before it.
        MyBase.Join(InFiles, OutFile)

        '-- Run the joiner
        RunConverter(GetFileJoinCommand())

        '-- Check the output file was created
        Return OutFileCheck()
    End Function
    Friend Overrides Sub ShowInfo()
        Dim Args As String
        Args = " -i """ & mInFile & """ -infokf"

        RunConverter(Args)
    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Dim Args As String, writer As StreamWriter
        Try
            ' The list is written one name per line under a relative name, so it lands in the
            ' current directory; it is deleted only after the tool returns.
            writer = New StreamWriter("TempMovica.@@@")
            For i As Integer = 0 To UBound(Filenames)
                writer.WriteLine(Filenames(i))
            Next
            writer.Close()

            '-- Setup the arguements
            ' The converter runs in its own folder, so it is given the list's full path.
            Args = " -l """ & Path.GetFullPath("TempMovica.@@@") & """ -infokf"

            '--- Run asfbin
            RunConverter(Args)

            Kill("TempMovica.@@@")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' With segments 10 to 20 and 30 to 40 this gives -i "in" -o "out" -start 10 -stop 20 -start 30
    ''' -stop 40 -details -y, then -rkf if FrameAccurate is "True" and -sep for separate saving.
    ''' </summary>
    Private Function GetSaveCommand(ByVal Mode As Mode) As String
        Dim strCommand As String, Segment As Segment

        '-- Args for input file
        strCommand = "-i """ & mInFile & """ -o """ & mOutFile & """"

        '-- Now do each of the segments
        For Each Segment In mSegments
            strCommand &= " -start " & Segment.Start & " -stop " & Segment.Finish
        Next

        strCommand &= " -details -y"

        '-- Handle advanced properties
        If Me.Options("FrameAccurate") = "True" Then
            strCommand &= " -rkf"
        End If

        '-- For save separate
        If Mode = Mode.SaveSeparate Then strCommand &= " -sep"

        Return strCommand
    End Function

    Private Function GetFileJoinCommand() As String
        Dim strCommand As String
        '-- Setup input files
        For I As Integer = 0 To UBound(mJoinFiles)
            ' strCommand starts as Nothing, which & treats as empty, so inputs a and b give -i "a"
            ' -i "b" ahead of the output flags.
            strCommand &= " -i """ & mJoinFiles(I) & """"
        Next

        '-- Setup output file and flags
        strCommand &= " -o """ & mOutFile & """ -cvb -y -details"

        '-- Handle advanced properties
        If Me.Options("ForceJoin") = "True" Then
            strCommand &= " -breakvideo"
        End If

        Return strCommand
    End Function

    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)

        ' A zero length or zero step returns the default False without writing the segment file or
        ' running the tool.
        If MediaDuration = 0 Then
            Exit Function
        ElseIf Duration = 0 Then
            Exit Function
        End If

        Dim NumSegments As Integer
        Dim StreamWriter As IO.StreamWriter
        Try
            '-- Setup segments file
            StreamWriter = New IO.StreamWriter("MovicaTemp.@@@", False)

            '-- Get number of parts
            NumSegments = CInt(Fix(MediaDuration / Duration))
            ' Rounds up: 125 s in 60 s parts gives Fix 2 plus 1 for the 5 s remainder, so 3 parts.
            If (MediaDuration Mod Duration) > 0 Then NumSegments += 1

            For i As Integer = 0 To NumSegments - 1
                ' Each line is start,length; the last piece keeps the full length even past the
                ' end, as in 120,60 for a 125 s file.
                StreamWriter.WriteLine((Duration * i) & "," & Duration)
            Next
            StreamWriter.Close()

            '-- Build the command
            Dim strCommand As String
            strCommand = "-i """ & mInFile & """"
            ' The segment file goes by full path, and the output pattern is the stripped name with
            ' {000} before the extension.
            strCommand &= " -s """ & Path.GetFullPath("MovicaTemp.@@@") & """ -sep -o """ & AddDefaultPathIfNeeded(StripExtension(Filename))
            If mIsAudio = True Then
                strCommand &= "{000}.wma"" -unique -y"
            Else
                strCommand &= "{000}.wmv"" -unique -y"
            End If
            RunConverter(strCommand)

            '-- Check the files were created
            Return (Me.FileCount(Filename, "*") >= NumSegments)

        Catch ex As Exception
            ' Any failure is shown in a box and the function returns the default False.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
    End Function


    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        MyBase.Split(Filename, Pieces, 0)

        ' Fewer than two pieces or an unknown length returns False with no work done.
        If Pieces < 2 Then
            Exit Function
        ElseIf MediaDuration = 0 Then
            Exit Function
        End If

        Dim Duration As Double
        Dim StreamWriter As IO.StreamWriter
        Try
            '-- Setup segments file
            StreamWriter = New IO.StreamWriter("MovicaTemp.@@@", False)
            Duration = MediaDuration / Pieces
            For i As Integer = 0 To Pieces - 1
                StreamWriter.WriteLine((Duration * i) & "," & Duration)
            Next
            StreamWriter.Close()

            '-- Build the command
            Dim strCommand As String
            strCommand = "-i """ & mInFile & """"
            strCommand &= " -s """ & Path.GetFullPath("MovicaTemp.@@@") & """ -sep -o """ & AddDefaultPathIfNeeded(StripExtension(Filename))
            If mIsAudio = True Then
                strCommand &= "{000}.wma"" -unique -y"
            Else
                strCommand &= "{000}.wmv"" -unique -y"
            End If
            RunConverter(strCommand)

            '-- Check the files were created
            Return (Me.FileCount(Filename, "*") >= Pieces)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Failed")
        End Try
    End Function


    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function

End Class

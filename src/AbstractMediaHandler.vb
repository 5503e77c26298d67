' Provides the shared groundwork for media handlers that cut, join and split files by running an
' external converter program. Save, Join and the Split overloads record the output name, and Save
' and Split also record a start time; Save and Join then remove any old output, while Split shows
' input info, leaving the format-specific work to derived classes through the abstract members.
' Segment lists for splitting come from GetDurationSegments or GetPieceSegments. RunConverter
' launches the converter from mCutterPath, or from the application folder when that is empty.
' FileCount and OutFileCheck then judge the result by what landed on disk.
Option Explicit On

Imports System.IO
Imports AsyncOps

Public MustInherit Class AbstractMediaHandler
    ''' <summary>
    ''' Passed to Save to choose how the segments are used; the base Save accepts it but does not
    ''' read it.
    ''' </summary>
    Enum Mode
        SaveSelected = 1
        DeleteSelected = 2
        SaveSeparate = 3
    End Enum

    Friend mParent As frmMain
    Friend mInFile As String
    Friend mOutFile As String
    Friend mJoinFiles() As String
    Friend mCutter As String
    ''' <summary>
    ''' Folder of the converter, joined directly in front of mConverter, so it must end with a
    ''' separator; RunConverter falls back to the application folder when it is empty.
    ''' </summary>
    Friend mCutterPath As String
    Friend mConverter As String
    Friend mSegments() As Segment
    Friend mMediaDuration As Double
    ''' <summary>
    ''' Backing store for the default Options property.
    ''' </summary>
    Friend mOptions As Collections.Specialized.NameValueCollection
    Friend mIsAudio As Boolean
    ' When the last Save or Split began; FileCount counts only files written since.
    Friend mStarted As Date

    WithEvents ProcessCaller As ProcessCaller

    ''' <summary>
    ''' The converter's output and error lines go to the parent form's trace.
    ''' </summary>
    Protected Sub New(ByVal Parent As frmMain, ByVal InputFile As String, Optional ByVal IsAudio As Boolean = False)
        mParent = Parent
        mInFile = InputFile
        mIsAudio = IsAudio
        mOptions = New Collections.Specialized.NameValueCollection
        ProcessCaller = New ProcessCaller(Parent)
        AddHandler ProcessCaller.DataReceived, AddressOf Parent.MessageRecd
    End Sub

    Public Property InputFile() As String
        Get
            Return mInFile
        End Get
        Set(ByVal Value As String)
            mInFile = Value
        End Set
    End Property
    Public Property IsAudio() As Boolean
        Get
            Return mIsAudio
        End Get
        Set(ByVal Value As Boolean)
            mIsAudio = Value
        End Set
    End Property


    Public MustOverride ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
    Public MustOverride ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
    Friend MustOverride Sub ShowInfo()
    Friend MustOverride Sub ShowInfo(ByVal Filenames As String())

    ''' <summary>
    ''' A key that was never set reads as an empty string rather than Nothing, so callers can
    ''' compare the result to "" without a null check.
    ''' </summary>
    Default Public Property Options(ByVal Key As String) As String
        Get
            If mOptions.Item(Key) Is Nothing Then
                Return ""
            Else
                Return mOptions.Item(Key)
            End If
        End Get
        Set(ByVal value As String)
            ' A missing key and a key holding an empty string both take the Add branch; any other
            ' key has its value replaced.
            If Len(mOptions.Item(Key)) = 0 Then
                mOptions.Add(Key, value)
            Else
                mOptions.Item(Key) = value
            End If
        End Set
    End Property


    Public Overridable Function Save(ByVal Filename As String, _
                                        ByVal Segments() As Segment, _
                                        Optional ByVal Mode As Mode = Mode.SaveSelected) As Boolean
        ' Save records the target and the start time, removes any earlier output so that a stale
        ' file cannot pass OutFileCheck, and keeps the segments in mSegments.
        mOutFile = Filename
        mStarted = Now
        DeleteFile(mOutFile)
        mSegments = Segments
    End Function


    Public Overridable Function Join(ByVal InFiles() As String, _
                                       ByVal OutFile As String) As Boolean
        ' Join does not reset mStarted, so FileCount after a Join still measures from the last
        ' Save or Split.
        mOutFile = OutFile
        DeleteFile(mOutFile)
        mJoinFiles = InFiles
    End Function


    Public Overridable Function Split(ByVal Filename As String, _
                                        ByVal Duration As Double, _
                                        ByVal MediaDuration As Double) As Boolean
        ' Each Split overload only records the output name and start time and shows input info;
        ' nothing is cut at this level.
        mOutFile = Filename
        mStarted = Now
        ShowInfo()
    End Function

    Public Overridable Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        mOutFile = Filename
        mStarted = Now
        ShowInfo()
    End Function

    Public Overridable Function Split(ByVal Filename As String, ByVal Pieces As Short, _
                                        Optional ByVal MediaDuration As Double = 0) As Boolean
        mOutFile = Filename
        mStarted = Now
        ShowInfo()
    End Function

    Protected Function GetDurationSegments(ByVal MediaDuration As Double, ByVal PieceDur As Double) As Segment()
        ' Zero for either argument gives Nothing rather than an array, so callers must test the
        ' result.
        If MediaDuration = 0 Then Return Nothing
        If PieceDur = 0 Then Return Nothing

        Dim PieceCount As Integer
        ' Whole pieces come first, plus one for any remainder: 250 s in 100 s pieces gives
        ' Fix(2.5) = 2 and 250 Mod 100 = 50, so 3 segments 0-100, 100-200 and 200-250.
        PieceCount = Fix(MediaDuration / PieceDur)
        If MediaDuration Mod PieceDur > 0 Then PieceCount += 1
        Dim Segments(PieceCount - 1) As Segment
        Dim i As Integer
        For i = 0 To PieceCount - 1
            Segments(i) = New Segment
            Segments(i).Start = i * PieceDur
            Segments(i).Finish = (i + 1) * PieceDur
        Next
        ' The last piece is cut back to the real end, so it is shorter when there was a remainder
        ' and unchanged when the division was exact.
        Segments(PieceCount - 1).Finish = MediaDuration
        GetDurationSegments = Segments
    End Function

    Protected Function GetPieceSegments( _
        ByVal MediaDuration As Double, ByVal Pieces As Integer) As Segment()
        If MediaDuration = 0 Then Return Nothing
        If Pieces = 0 Then Return Nothing

        Dim PieceDur As Double
        ' Each piece gets an equal share, e.g. 100 s in 3 pieces gives 33.333 s each.
        PieceDur = MediaDuration / Pieces

        Dim Segments(Pieces - 1) As Segment
        Dim i As Integer
        For i = 0 To Pieces - 1
            Segments(i) = New Segment
            Segments(i).Start = i * PieceDur
            Segments(i).Finish = (i + 1) * PieceDur
        Next
        ' Forcing the last Finish to the full duration absorbs floating-point drift, so the final
        ' segment ends exactly at MediaDuration.
        Segments(Pieces - 1).Finish = MediaDuration

        GetPieceSegments = Segments
    End Function

    ''' <summary>
    ''' Builds a sibling name by inserting a marker before the last dot: "C:\v\clip.wmv" with Number
    ''' 3 gives "C:\v\clip0003.wmv", and with Number 0 gives "C:\v\clip_part.wmv".
    ''' </summary>
    Public Function GetSplitName(ByVal Filename As String, _
                                    Optional ByVal Number As Integer = 0) As String
        Filename = Trim(Filename)
        If Len(Filename) = 0 Then Return Nothing

        Dim DotPos As Integer
        DotPos = InStrRev(Filename, ".")
        ' InStrRev is 1-based, so DotPos - 1 is the zero-based index of the dot; the first
        ' Substring stops before the dot and the last one starts at it.
        GetSplitName = Filename.Substring(0, DotPos - 1)
        If Number > 0 Then
            ' Numbers are padded to four digits; larger numbers keep all their digits.
            GetSplitName &= Trim(CStr(Number).PadLeft(4, "0"))
        Else
            GetSplitName &= "_part"
        End If
        GetSplitName &= Filename.Substring(DotPos - 1)
    End Function

    ''' <summary>
    ''' Runs the converter through ProcessCaller after announcing the command on the parent form,
    ''' and tries up to five times when starting or waiting throws.
    ''' </summary>
    Friend Sub RunConverter(ByVal Args As String)
        Dim CutterPath As String

        If String.IsNullOrEmpty(mCutterPath) Then
            CutterPath = AppDomain.CurrentDomain.BaseDirectory
        Else
            CutterPath = mCutterPath
        End If
        ProcessCaller.FileName = CutterPath & mConverter
        ProcessCaller.WorkingDirectory = CutterPath
        ProcessCaller.Arguments = Args

        Dim sMessage As String
        sMessage = vbCrLf & "Using converter : " & CutterPath & mConverter
        sMessage &= vbCrLf & "With arguments : " & Args & vbCrLf
        sMessage &= vbCrLf & "Please wait..." & vbCrLf
        mParent.UpdateRTF(sMessage, modMain.MessageType.AsUsual)
        mParent.UpdateRTF("Detailed results will follow:" & vbCrLf, modMain.MessageType.AsUsual)

        Dim i As Integer
        For i = 1 To 5
            Try
                ProcessCaller.Start()
                ProcessCaller.WaitUntilDone()
                ' Polls once a second, pumping window messages with DoEvents so the form keeps
                ' handling events until the process reports done.
                While Not ProcessCaller.IsDone
                    System.Threading.Thread.Sleep(1000)
                    System.Windows.Forms.Application.DoEvents()
                End While
                Exit For

            Catch ex As System.Exception
                ' A failed attempt waits half a second before the next try.
                System.Threading.Thread.Sleep(500)
            End Try
        Next
        ' The counter reaches 6 only when the loop ran out without Exit For, that is, when all
        ' five attempts threw.
        If i = 6 Then
            MsgBox("Could not complete operation. Please try again later.")
        End If
    End Sub

    ''' <summary>
    ''' Runs the converter hidden and returns everything it wrote to standard output; on an
    ''' exception the message is shown and the result is Nothing.
    ''' </summary>
    Protected Function ReturnOutput(ByVal Args As String) As String
        Dim PSI As New System.Diagnostics.ProcessStartInfo
        PSI.FileName = mCutterPath & mConverter
        PSI.WorkingDirectory = mCutterPath
        PSI.Arguments = Args

        PSI.UseShellExecute = False
        PSI.CreateNoWindow = True
        PSI.WindowStyle = ProcessWindowStyle.Hidden
        PSI.RedirectStandardOutput = True

        Try
            Dim ConverterProcess As New System.Diagnostics.Process
            ConverterProcess.StartInfo = PSI
            ConverterProcess.Start()
            ' Reading to the end before WaitForExit keeps the child from blocking on a full output
            ' pipe while this side waits for it to exit.
            ReturnOutput = ConverterProcess.StandardOutput.ReadToEnd
            ConverterProcess.WaitForExit()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub DeleteFile(ByVal Filename As String)
        Dim F As New FileInfo(Filename)
        ' FileInfo.Delete does nothing when the file is absent, so Save and Join can call this
        ' without checking first.
        F.Delete()
    End Sub

    ''' <summary>
    ''' Removes the extension only when the text after the last dot is found in the list below, e.g.
    ''' "movie.wmv" gives "movie" but "notes.txt" stays whole.
    ''' </summary>
    Function StripExtension(ByVal Filename As String) As String
        Dim intPos As Integer
        intPos = InStrRev(Filename, ".")

        'The next line prevents us from stripping extensions if they are not video/audio
        If InStr("wmv|asf|mpg|mpeg|wma|rm|flv|mp3|moviclip", Filename.Substring(intPos), CompareMethod.Text) > 0 Then
            Return Filename.Substring(0, intPos - 1)
        Else
            Return Filename
        End If
    End Function

    Public Function StripPath(ByVal Filename As String) As String
        Dim intPos As Integer
        ' Math.Max picks whichever separator comes last, so "a/b\c.wmv" gives "c.wmv"; a name with
        ' no separator is returned unchanged.
        intPos = Math.Max(InStrRev(Filename, "\"), InStrRev(Filename, "/"))
        If intPos > 0 Then
            Return Filename.Substring(intPos)
        Else
            Return Filename
        End If
    End Function

    Protected Function AddDefaultPathIfNeeded(ByVal Filename As String) As String
        Dim strDefault As String

        ' A bare name is placed in the input file's folder; a name containing either separator is
        ' taken as already having a path.
        If InStr(Filename, "\") = 0 AndAlso InStr(Filename, "/") = 0 Then
            strDefault = GetDefaultDir()
            If Not (strDefault Is Nothing) Then
                Return strDefault & Filename
            End If
        Else
            Return Filename
        End If
    End Function


    ''' <summary>
    ''' Returns the input file's folder with a trailing backslash, or Nothing when mInFile cannot be
    ''' turned into a FileInfo.
    ''' </summary>
    Protected Function GetDefaultDir() As String
        Try
            Dim F As New FileInfo(mInFile)
            Return F.DirectoryName & "\"
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Formats seconds as a clock string by treating them as a fraction of a day: 90 gives
    ''' "01:30.00" and 3725.5 gives "01:02:05.50".
    ''' </summary>
    Public Function CFmt(ByVal DblTime As Double, _
                               Optional ByVal CollapseZero As Boolean = False) As String
        If DblTime = 0 Then
            If CollapseZero Then
                Return "0"
            Else
                ' Zero shows as "00:00.01" unless CollapseZero asks for a bare "0".
                DblTime = 1 / 100
            End If
        End If
        Dim d As DateTime
        d = DateTime.FromOADate(DblTime / (60 * 60 * 24))

        If DblTime >= 60 * 60 Then
            Return d.ToString("HH:mm:ss.ff")
        Else
            Return d.ToString("mm:ss.ff")
        End If
    End Function

    ''' <summary>
    ''' Counts the files in the output's folder that match Pattern and were written at or after
    ''' mStarted, or returns -1 if the folder cannot be read.
    ''' </summary>
    Protected Function FileCount(ByVal Outfile As String, Optional ByVal Pattern As String = "*") As Integer
        Try
            Dim F As New FileInfo(AddDefaultPathIfNeeded(Outfile))
            If Pattern = "*" Then
                ' The default pattern is the output's base name plus a wildcard, so for
                ' "movie.wmv" the files movie.wmv, movie_part.wmv and movie0001.wmv all match.
                Pattern = StripPath(StripExtension(Outfile)) & "*"
            End If
            ' Older files of that name, and the input itself, are not counted.
            Return Array.FindAll(F.Directory.GetFiles(Pattern), Function(Found) Found.LastWriteTime >= mStarted).Length
        Catch ex As System.Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' True only when the output file exists and holds at least one byte.
    ''' </summary>
    Protected Function OutFileCheck() As Boolean
        Dim F As FileInfo
        If File.Exists(mOutFile) Then
            F = New FileInfo(mOutFile)
            If F.Length > 0 Then
                Return True
            Else
                'No feedback is given to the user here...
                Return False
            End If
        Else
            'No feedback is given to the user here.
            Return False
        End If
    End Function
End Class

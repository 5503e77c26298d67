Option Explicit On 
Option Strict On

Imports System.IO
Imports modMain

''' <summary>
''' Drives mpgtx for MPEG video and MP3 audio; feature names accepted by IsSupported are
''' "SizeSplit" and "Editing".
''' </summary>
Public Class MPGhandler
    Inherits AbstractMediaHandler

    Private Const cNumDelimiter As Char = "-"c

    'Sets MPGTools, already included in the solution
    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String, Optional ByVal IsAudio As Boolean = False)
        MyBase.New(Parent, InputFile, IsAudio)

        mConverter = "mpgtx "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                If mIsAudio Then
                    Return "MP3 Files"
                Else
                    Return "MPEG Files"
                End If
            Else
                If mIsAudio Then
                    Return ".mp3"
                Else
                    Return ".mpg"
                End If
            End If
        End Get
    End Property

    'Returns the features supported by MPGtools
    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' InStr matches any substring of the list, so a name contained in it also returns
            ' True; anything else falls through to the default False.
            If InStr("SizeSplit|Editing", Feature) > 0 Then
                Return True
            End If
        End Get
    End Property

    'Saves the merged set of segments, do not partition the segments into two parts, instead put everything in one part
    'Otherwise if we have N selected segments, we end up with (2**N) - 2 frame areas. (2**2048 is a VERY big number..)
    Public Overloads Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As Mode = Mode.SaveSelected) As Boolean
        'Check bounds and get rid of silly stuff
        MyBase.Save(Filename, Segments)

        RunConverter(GetSaveCommand(Mode))

        If Mode = Mode.SaveSeparate Then
            ' Separate saves only require at least as many counted files as segments.
            Return (FileCount(Filename) >= mSegments.Length)
        Else
            Return OutFileCheck()
        End If
    End Function

    Public Overloads Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)

        'Run it
        If mIsAudio Then
            SafeHarborMsg()
        End If
        RunConverter(GetFileJoinCommand)

        'Verify
        Return OutFileCheck()
    End Function

    Friend Overrides Sub ShowInfo()
        If mIsAudio Then
            SafeHarborMsg()
        End If
        RunConverter("-i """ & mInFile & """")
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        If mIsAudio Then
            SafeHarborMsg()
        End If
        Dim I As Integer
        For I = 0 To UBound(Filenames)
            RunConverter("-i """ & Filenames(I) & """")
        Next
    End Sub

    '<segments>          Is of the form [MMmm.FF-MMmm.FF] [MMmm.FF-MMmm.FF]
    '<splitting info>    Is of the form [-n|{MMmm.FF-MMmm.FF-...-MMmm.FF}]
    '<more segments>     Is of the form [MMmm.FF-] which takes from MM.mm.ff to the end
    Private Function GetSaveCommand(ByVal Mode As Mode) As String
        Dim Segs As String = String.Empty
        Dim seg As Segment
        Dim cmdline As String

        For Each seg In mSegments
            ' Each segment becomes one bracketed start-finish pair, in the order of mSegments.
            Segs &= " [" & CFmt(seg.Start) & cNumDelimiter & CFmt(seg.Finish) & "]"
        Next

        If Mode = Mode.SaveSeparate Then
            ' -b takes the output name without its extension as the base for one file per
            ' segment.
            cmdline = "-s -f -b """ & StripExtension(mOutFile) & """ """ & mInFile & """" & Segs
        Else
            ' -j -f <in file> [MMmm.FF-MMmm.FF] [MMmm.FF-MMmm.FF] -o <outfile>
            cmdline = "-j -f """ & mInFile & """" & Segs & " -o """ & mOutFile & """"
        End If

        Return cmdline
    End Function

    Private Function GetFileJoinCommand() As String
        Dim cmdline As String = "-j "
        Dim I As Integer
        For I = 0 To UBound(mJoinFiles)
            cmdline &= """" & mJoinFiles(I) & """ "
        Next
        cmdline &= " -o """ & mOutFile & """ -f"

        'Is it safe to force join, leave it in the command line since we don't know
        If Me("ForceJoin") = "True" Then
            cmdline &= " --force"
        End If

        Return cmdline
    End Function

    'Can slice the file into N parts, each with the given duration
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)

        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function

        Dim N As Integer
        Dim CalcDur As Double
        Dim SplitCmd As String
        Dim I As Integer

        ' The duration found in the trace caps the caller's value; when none is found the huge
        ' sentinel leaves MediaDuration unchanged.
        CalcDur = GetDuration()
        If (CalcDur < MediaDuration) Then MediaDuration = CalcDur

        ' N counts whole pieces and one more for any remainder; with MediaDuration 125 and
        ' Duration 60, Fix gives 2 and the 5 s left over makes N = 3.
        N = CInt(Fix(MediaDuration / Duration))

        'Make sure N pieces of duration Duration can fit in Dur
        'If they don't align nicely, the final piece will be whatever remains
        If (MediaDuration Mod Duration) > 0 Then
            N += 1
        End If

        SplitCmd = "-s -f -b """ & AddDefaultPathIfNeeded(StripExtension(Filename)) & """"
        ' The first piece is open at the start, the loop adds pieces 2 to N-1, and the last is
        ' open to the end; for N = 3 and 60 s this gives [-60] [60-120] [120-].
        SplitCmd &= " """ & mInFile & """ [-" & CFmt(Duration) & "]"
        For I = 1 To (N - 2)
            SplitCmd &= " [" & CFmt(Duration * I) & cNumDelimiter & CFmt(Duration * (I + 1)) & "]"
        Next
        ' A single piece is the first range alone.
        If N > 1 Then
            SplitCmd &= " [" & CFmt(Duration * (N - 1)) & cNumDelimiter & "]"
        End If

        If mIsAudio Then
            SafeHarborMsg()
        End If
        RunConverter(SplitCmd)

        'N Files are created from the split
        Return (FileCount(Filename) >= N)
    End Function

    '<pieces>         Creates <pieces> resulting files
    '<filename>       The filename for the cut pieces currently 8.3 in size (!!!)
    'Example          mpgtx -j -f -b output.mpg xxxx.mpg -|3 (Must produce 3 files..)
    ' 
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        MyBase.Split(Filename, Pieces)

        If mIsAudio Then
            SafeHarborMsg()
        End If
        'Not overwriting sets autmatically an incrementing file numbering scheme in windows PRACTICALLY detroying your file
        RunConverter("-" & Trim(CStr(Pieces)) & " """ & mInFile &
                     """ -f -b """ & AddDefaultPathIfNeeded(StripExtension(mOutFile)) & """")

        ' Success needs at least Pieces counted files; no duration is checked.
        Return FileCount(Filename) >= Pieces
    End Function

    '<size>           Creates n files of size <size>
    '<filename>      The filename for the cut pieces
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        MyBase.Split(Filename, Size)

        Dim Pieces As Integer
        Dim FI As FileInfo
        Dim fileSize As Long
        Dim Cmd As String
        Dim I As Integer
        'Get the size of the file by utilizing the FileInfo class
        Try

            FI = New FileInfo(mInFile)
            fileSize = FI.Length

            'Convert Bytes to KB
            fileSize = CLng(fileSize / 1024)

            Cmd = "-s -f -b """ & AddDefaultPathIfNeeded(StripExtension(mOutFile)) & """ """ & mInFile & """ {"

            'Pieces = the number of pieces that mpgtx should yield
            Pieces = CInt(Fix(fileSize / Size))
            For I = 1 To (Pieces - 1)
                Cmd = Cmd & Trim(CStr(I * Size)) & "k" & cNumDelimiter
            Next
            Cmd = Cmd & Trim(CStr(Pieces * Size)) & "k}"

            If mIsAudio Then
                SafeHarborMsg()
            End If
            RunConverter(Cmd)

        Catch exc As Exception

            MsgBox(exc.Message)

        End Try

        Return FileCount(Filename) >= Pieces

    End Function

    'Get the Estimated Duration from the RTF output and return it
    Private Function GetDuration() As Double
        Dim index As Integer

        index = InStrRev(mParent.rtfTrace.Text, "Estimated Duration:")
        ' InStrRev gives a 1-based position, so index + 19 starts one character past the end
        ' of the 19-character label; the next 9 characters hold the time as mpgtx prints it,
        ' "mm:ss.ffs" or "ss.ffs", and each part is read with Val: "01:00.19s" gives 60.19.
        If index > 0 Then Return mParent.rtfTrace.Text.Substring(index + 19, 9).Split(":"c).Aggregate(0.0, Function(Total, Part) Total * 60 + Val(Part))

        ' Sentinel larger than any real duration, so the minimum taken in Split keeps the
        ' caller's value.
        Return 999999999999.0#
    End Function

    ''' <summary>
    ''' Written as a Success message before each audio run.
    ''' </summary>
    Private Sub SafeHarborMsg()
        mParent.UpdateRTF("You might get some alarming messages. Actual result might turn out better.." & vbCrLf &
                          "Please confirm by looking at the output file(s)." & vbCrLf, MessageType.Success)

    End Sub

End Class 'MPGhandler

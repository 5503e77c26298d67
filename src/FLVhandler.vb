Imports System.Text.RegularExpressions
Imports System.IO

''' <summary>
''' Flash video handler. Segment starts snap to keyframe times read from flvtool2 metadata, and
''' cutting runs through a generated batch file.
''' </summary>
Public Class FLVhandler
    Inherits AbstractMediaHandler

    Private mKeyFrames() As Double  ' keyframe times in seconds, from flvtool2's metadata
    Private mInfo As String         ' the metadata that flvtool2 printed

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile, False)

        mConverter = "MovicaCmd@@@.cmd"
        ' Construction throws when no keyframe list can be built, so every handler created
        ' has mKeyFrames set and passed to the player controls.
        If Not ShowInfo(mInFile, True) Then
            Throw New Exception("Keyframe list is empty. Editing will not be possible")
        Else
            mParent.MPcontrols.KeyFrames = mKeyFrames
        End If

    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "Flash movies"
            Else
                Return ".flv"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            '-- The stream does not support advanced editing modes
            If InStr("Editing|", Feature) > 0 Then Return True
        End Get
    End Property

    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As Mode = Mode.SaveSelected) As Boolean
        ' The base always gets SaveSelected; Mode here only chooses between separate pieces
        ' and one joined file.
        MyBase.Save(Filename, Segments, Mode.SaveSelected)

        '-- Start flvtool2 to extract selected sections
        If Mode = Mode.SaveSeparate Then
            CreatePieces(False)
            Return (Me.FileCount(Filename, "*") >= mSegments.Length)
        Else
            ' Pieces go to the temp folder, then flvjoin writes them into mOutFile.
            CreatePieces(True)
            Return OutFileCheck()
        End If
    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)

        '-- Place the output file first
        Dim jobfile As New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaJoin.@@@", False)
        ' Job file layout: output path first, then each input in join order.
        jobfile.WriteLine(mOutFile)
        For I As Integer = 0 To InFiles.Length - 1
            jobfile.WriteLine(InFiles(I))
        Next
        jobfile.Close()

        '-- Run the joiner
        mConverter = "flvjoin "
        RunConverter("MovicaJoin.@@@")

        '-- Update the metadata
        mConverter = "flvtool2 "
        RunConverter(" -U """ & mOutFile & """")

        mConverter = "MovicaCmd@@@.cmd"
        Return OutFileCheck()
    End Function
    Friend Overrides Sub ShowInfo()

        ' Prints mInfo captured when the handler was built; the file is not queried again.
        mParent.UpdateRTF(ControlChars.NewLine & "Information for file : " & mInFile, MessageType.AsUsual)
        mParent.UpdateRTF(mInfo, MessageType.AsUsual)
    End Sub
    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)

        mParent.UpdateRTF("No information is available for this file type in this version of Movica", MessageType.Failure)
    End Sub


    ''' <summary>
    ''' Returns False only when BuildKeysList is set and no keyframe list results; otherwise
    ''' True.
    ''' </summary>
    Private Overloads Function ShowInfo(ByVal Filename As String, ByVal BuildKeysList As Boolean) As Boolean
        '-- Fills the list with keyframe values

        mConverter = "flvtool2"

        '-- Query the file for metadata
        mInfo = ReturnOutput(" -P """ & Filename & """")

        If BuildKeysList Then '-- Parse keyframe times
            If Not BuildKeyFrameList() Then
                ' On Yes, flvtool2 -U updates the file's metadata before it is printed and
                ' parsed again.
                If MsgBox(Main.mTranslator.LangText(111), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    '-- Rebuild metadata, then reprint it
                    ReturnOutput(" -U """ & Filename & """")
                    mInfo = ReturnOutput(" -P """ & Filename & """")
                    '-- Try to build the list again
                    Return BuildKeyFrameList()
                Else
                    Return False
                End If
            End If
        End If

        '-- Always set back to CMD alias
        mConverter = "MovicaCmd@@@.cmd"

        '-- Exit
        Return True
    End Function

    Private Function BuildKeyFrameList() As Boolean

        Dim idxStart, idxEnd As Integer
        ' InStr is 1-based and Substring 0-based, so the slice starts past the 11-character
        ' marker; text before the first "-" is dropped below anyway.
        idxStart = InStr(mInfo, "    times: ") + 11
        idxEnd = InStr(mInfo, "    filepositions: ")

        '-- If both indeces are found then the list is populated
        If idxEnd >= idxStart Then
            Dim KeyFrameStr As String = mInfo.Substring(idxStart, idxEnd - idxStart)
            Dim values() As String = KeyFrameStr.Split("-"c)

            '-- Build frame list
            ReDim mKeyFrames(values.Length - 2)
            For I As Integer = 0 To values.Length - 2
                mKeyFrames(I) = Val(values(I + 1))
            Next

            If mKeyFrames.Length = 0 Then Return False
            Return Not (mKeyFrames Is Nothing)
        End If
    End Function

    ''' <summary>
    ''' Returns a start time in milliseconds, rounded by CInt.
    ''' </summary>
    Private Function GetKeyframe(ByVal Value As Double) As String
        Dim Index As Integer

        '-- Binary search for the time
        Index = Array.BinarySearch(mKeyFrames, Value)

        '-- If an exact match is found, then return that value
        If Index > 0 Then Return CStr(CInt(Value * 1000))
        ' Xor -1 turns the negative result into the insertion point, the index of the first
        ' larger keyframe. With keyframes 0, 2.5, 5, 7.5 and Value 3.1 the point is 2, so 2.5
        ' gives "2500".
        Index = Index Xor -1

        If Index >= mKeyFrames.Length Then
            Return CStr(CInt(mKeyFrames(mKeyFrames.Length - 1) * 1000))
        Else
            Return CStr(CInt(mKeyFrames(Math.Max(Index - 1, 0)) * 1000))
        End If
    End Function

    Private Sub CreatePieces(ByVal JoinAtEnd As Boolean)
        ' Sorted here because GetKeyframe's BinarySearch needs ascending order.
        Array.Sort(mKeyFrames)

        '-- Create the command file that creates the pieces
        Dim cmdfile As StreamWriter
        Dim jobfile As StreamWriter
        Dim I As Integer

        '-- Holds prefix for temporary output file.
        Dim TempOutFile As String

        If JoinAtEnd Then
            ' Joined saves put pieces in the temp folder as Movicaflv-001.flv and so on;
            ' separate saves name them after the output file, as clip001.flv.
            TempOutFile = System.IO.Path.GetTempPath & "Movicaflv-"
        Else
            TempOutFile = StripExtension(mOutFile)
        End If

        Try
            '-- Set up the command file to process the segments
            cmdfile = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaCmd@@@.cmd", False)
            '-- Turn off screen output
            cmdfile.WriteLine("@echo off")
            cmdfile.WriteLine("echo Creating pieces using flvtool...")

            '-- Set up the file names that the segments will be written out to   
            For I = 0 To mSegments.Length - 1
                cmdfile.WriteLine("echo Processing segment " & I)
                ' Percent signs are doubled because cmd reads % in a batch file as a variable
                ' marker. Starts snap to keyframes, finishes do not: 3.1 to 10 s gives -Cioa
                ' 2500 10000 with the keyframes above.
                cmdfile.WriteLine("flvtool2 -Cioa " & GetKeyframe(mSegments(I).Start) & " " & CInt(mSegments(I).Finish * 1000) & " """ & mInFile.Replace("%", "%%") & """ """ & TempOutFile.Replace("%", "%%") & CStr(I + 1).PadLeft(3, "0"c) & ".flv""")

                '-- Update metadata in each file
                cmdfile.WriteLine("echo      Updating metadata ")
                ' Piece numbers are 1-based and padded to three digits: segment 0 writes 001.
                cmdfile.WriteLine("flvtool2 -U """ & TempOutFile.Replace("%", "%%") & CStr(I + 1).PadLeft(3, "0"c) & ".flv""")
            Next
            '-- Now join them together, if required
            If JoinAtEnd Then
                cmdfile.WriteLine("echo.")
                cmdfile.WriteLine("echo Joining segments together ...")

                '-- Need to create the join job file also
                jobfile = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaJoin.@@@", False)
                '-- Set up the command file
                cmdfile.WriteLine("flvjoin MovicaJoin.@@@")

                '-- Setup jobfile
                jobfile.WriteLine(mOutFile)
                '-- Set up the input and output file names
                For I = 0 To mSegments.Length - 1
                    ' Names must match those the batch file writes; no % doubling, since
                    ' flvjoin reads this file, not cmd.
                    jobfile.WriteLine(TempOutFile & CStr(I + 1).PadLeft(3, "0"c) & ".flv")
                Next

                '-- Now cleanup the command file
                cmdfile.WriteLine("echo Job exiting....")

                '-- Close the job file
                jobfile.Close()
            End If
            '-- Close the command file
            cmdfile.Close()

            '-- Run the command file to process the file
            mConverter = "MovicaCmd@@@.cmd"
            RunConverter("")
        Catch ex As Exception
            MsgBox("Error in creating the job file" & ControlChars.NewLine & ex.Message)
        End Try
        ' jobfile is Nothing when JoinAtEnd is False and both writers may already be closed;
        ' the empty Catch absorbs either case.
        Try
            ' Clean up
            cmdfile.Close()
            jobfile.Close()
        Catch ex As Exception
        End Try

    End Sub
    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        Dim NumParts As Integer
        MyBase.Split(Filename, Duration, MediaDuration)

        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function

        NumParts = CInt(Fix(MediaDuration / Duration))

        '-- Setup variables
        ' Rounds up: 125 s in 60 s parts gives 3 parts.
        If (MediaDuration Mod Duration) > 0 Then NumParts += 1
        Filename = AddDefaultPathIfNeeded(StripExtension(Filename))

        ReDim mSegments(NumParts - 1)
        For i As Integer = 0 To NumParts - 1
            Dim newSegment As New Segment
            newSegment.Start = i * Duration
            ' The last part is cut at MediaDuration: 125 s gives 0 to 60, 60 to 120, 120 to
            ' 125.
            newSegment.Finish = Math.Min((i + 1) * Duration, MediaDuration)
            mSegments(i) = newSegment
        Next
        ' CreatePieces(False) names pieces from mOutFile, so it holds the extensionless path.
        Me.mOutFile = Filename

        CreatePieces(False)

        Try
            System.Threading.Thread.Sleep(1000)
            ' Counts the files that the split wrote whose names start with the stripped name;
            ' any exception returns False.
            If FileCount(Filename) >= NumParts Then
                Return True
            Else
                Return False
            End If
        Catch
        End Try
    End Function

    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        Dim Duration As Double
        MyBase.Split(Filename, Pieces, 0)

        If Pieces < 2 Then Exit Function
        If MediaDuration = 0 Then Exit Function

        ' 90 s in 3 pieces gives 0 to 30, 30 to 60, 60 to 90.
        Duration = MediaDuration / Pieces

        '-- Setup variables
        Filename = AddDefaultPathIfNeeded(StripExtension(Filename))

        ReDim mSegments(Pieces - 1)
        For i As Integer = 0 To Pieces - 1
            Dim newSegment As New Segment
            newSegment.Start = i * Duration
            newSegment.Finish = Math.Min((i + 1) * Duration, MediaDuration)
            mSegments(i) = newSegment
        Next
        Me.mOutFile = Filename

        CreatePieces(False)

        Try
            System.Threading.Thread.Sleep(1000)
            If FileCount(Filename) >= Pieces Then
                Return True
            Else
                Return False
            End If
        Catch
        End Try
    End Function

    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean

        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function

    Private Sub ReBuildKeyFrames() 'This function is now redundant

    End Sub


End Class

Imports System.IO

''' <summary>
''' Handles .flv files by writing a batch job script that cuts each segment into a temp file,
''' rewrites its metadata, joins the pieces through a list file, and then deletes the temp files.
''' </summary>
Public Class FLVhandler
    Inherits AbstractMediaHandler

    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        ' CreatePieces runs the converter with no arguments, so it relies on this job-script name.
        ' Methods that switch to another tool set it back to this name afterwards.
        Me.mConverter = "MovicaCmd@@@.cmd"
        Try
            ' Fills mKeyFrames while the object is built, because every cut start is later snapped
            ' to one of these keyframes.
            Me.ShowInfo(mInFile, True)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "Flash movies"
            Else : Return ".flv"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' This is a substring test against "Editing|", so "Editing" matches and "SizeSplit"
            ' does not.
            If InStr("Editing|", Feature) > 0 Then
                Return True
            Else : Return False
            End If
        End Get
    End Property

    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = AbstractMediaHandler.Mode.SaveSelected) As Boolean
        ' The base class always receives SaveSelected, whatever Mode the caller passed.
        MyBase.Save(Filename, Segments, AbstractMediaHandler.Mode.SaveSelected)
        Me.CreatePieces(True)
        ' Success means only that mOutFile exists and is not empty.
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
        ' List file layout: the output path on the first line, then one input path per line. It
        ' sits in the application folder and is overwritten on each call.
        Dim ListFile As StreamWriter = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaJoin.@@@", False)
        ListFile.WriteLine(mOutFile)
        For x As Integer = 0 To InFiles.Length - 1
            ListFile.WriteLine(InFiles(x))
        Next
        ListFile.Close()
        ' The join tool is used only for this one run. The job-script name is restored right after
        ' so that later calls to CreatePieces run the script.
        Me.mConverter = "flvjoin "
        Me.RunConverter("MovicaJoin.@@@")
        Me.mConverter = "MovicaCmd@@@.cmd"
        If File.Exists(mOutFile) Then
            Dim Info As New FileInfo(mOutFile)
            If Info.Length > 0 Then
                Return True
            Else : Return False
            End If
        Else : Return False
        End If
    End Function

#Region " Shows info about the given media "

    Friend Overrides Sub ShowInfo()
        Me.mParent.UpdateRTF(vbNewLine & "Information for file : " & mInFile, MessageType.AsUsual)
        Me.mParent.UpdateRTF(mInfo, MessageType.AsUsual)
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Me.mParent.UpdateRTF("No information is available for this file type in this version of Movica", MessageType.Failure)
    End Sub

    Private Overloads Function ShowInfo(ByVal Filename As String, ByVal BuildKeyFrameList As Boolean) As Boolean
        Me.mConverter = "flvtool2"
        Me.mInfo = Me.ReturnOutput(" -P """ & Filename & """")
        If BuildKeyFrameList Then
            ' The keyframe times sit between the "times:" and "filepositions:" labels of the
            ' captured output, and 11 is the length of the first label with its indent.
            Dim kFstart As Integer = InStr(mInfo, "    times: ") + 11
            Dim kFstop As Integer = InStr(mInfo, "    filepositions: ")
            ' If the end label is missing or comes before the start label, this returns False.
            ' mKeyFrames then keeps its earlier contents.
            If kFstop < kFstart Then Exit Function
            ' Entries are separated by "-", and the text before the first "-" is dropped. For
            ' example, "x - 0 - 2.5 - 5" gives the keyframes 0, 2.5 and 5.
            Dim KeyFrames() As String = mInfo.Substring(kFstart, kFstop - kFstart).Split(New Char() {"-"})
            ' When no "-" is found, this gives a zero-length array.
            ReDim Me.mKeyFrames(KeyFrames.Length - 2)
            For count As Integer = 0 To KeyFrames.Length - 2
                mKeyFrames(count) = Val(KeyFrames(count + 1))
            Next
        End If
        Me.mConverter = "MovicaCmd@@@.cmd"
    End Function

#End Region

    ''' <summary>
    ''' Returns, in milliseconds, a keyframe time to start a cut from. mKeyFrames must be sorted
    ''' ascending for BinarySearch. Example with keyframes 0, 2.5, 5 and 7.5 and Value 3.1: the
    ''' search gives the complement of 2, so keyframe 1 is used and "2500" is returned.
    ''' </summary>
    Private Function GetKeyframe(ByVal Value As Double) As String
        Dim Position As Integer = Array.BinarySearch(mKeyFrames, Value)
        If Position > 0 Then
            Return CInt(Value * 1000)
        Else
            ' An exact hit at index 0 also arrives here: it becomes -1 and is clamped back to
            ' index 0 below.
            Position = Position Xor -1 ' Position of the first value greater than Value

            If Position >= mKeyFrames.Length - 1 Then
                Return CInt(Me.mKeyFrames(Me.mKeyFrames.Length - 1) * 1000)
            Else
                Return CInt(Me.mKeyFrames(Math.Max(Position - 1, 0)) * 1000)
            End If
        End If
    End Function

    ''' <summary>
    ''' JoinAtEnd True joins all pieces into mOutFile. False makes one numbered output per piece,
    ''' listed as groups of output path, temp path and a blank line.
    ''' </summary>
    Private Sub CreatePieces(ByVal JoinAtEnd As Boolean)
        ' Sorted order is required by the BinarySearch in GetKeyframe.
        Array.Sort(mKeyFrames)
        Dim Count As Integer
        Dim TempBase As String = IO.Path.GetTempPath & "Movicaflv-"
        Try
            ' Create job script
            Dim Job As StreamWriter = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaCmd@@@.cmd", False)
            Job.WriteLine("@echo off")
            Job.WriteLine("echo Creating pieces using flvtool...")
            For Count = 0 To Me.mSegments.Length - 1
                Job.WriteLine("echo Processing segment " & Count)
                ' Only the start is snapped to a keyframe; the finish is the exact time in
                ' milliseconds.
                Job.WriteLine("flvtool2 -Cioa " & Me.GetKeyframe(Me.mSegments(Count).Start) & " " & CInt(Me.mSegments(Count).Finish * 1000) & " """ & mInFile & """ """ & TempBase & Count & """")
                Job.WriteLine("echo      Updating metadata ")
                Job.WriteLine("flvtool2 -U """ & TempBase & Count & """")
            Next
            Job.WriteLine("echo.")
            Job.WriteLine("echo Joining segments together ...")
            Dim ListFile As StreamWriter = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "MovicaJoin.@@@", False)
            If JoinAtEnd Then
                Job.WriteLine("flvjoin MovicaJoin.@@@")
                ListFile.WriteLine(mOutFile)
                For Count = 0 To Me.mSegments.Length - 1
                    ListFile.WriteLine(TempBase & Count)
                Next
            Else
                Job.WriteLine("flvjoin MovicaJoin.@@@")
                For Count = 0 To Me.mSegments.Length - 1
                    ' Numbers start at 1 and are padded to three digits, so the base "clip" gives
                    ' "clip-001.flv".
                    ListFile.WriteLine(StripExtension(Me.mOutFile) & "-" & (Count + 1).ToString.PadLeft(3, "0") & ".flv")
                    ListFile.WriteLine(TempBase & Count)
                    ListFile.WriteLine()
                Next
            End If

            Job.WriteLine("echo.")
            Job.WriteLine("echo Deleting temp files...")
            For Count = 0 To Me.mSegments.Length - 1
                Job.WriteLine("del """ & TempBase & Count & """")
            Next
            Job.WriteLine("echo Job exiting....")
            ' Both files are closed before the script runs so that it reads their full contents.
            ListFile.Close()
            Job.Close()
            Me.RunConverter("")
        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown. Callers judge success by the
            ' output files.
            MsgBox("Error in creating the job file" + vbCrLf + ex.Message)
        End Try
    End Sub

    Public Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        If MediaDuration = 0.0 Then Exit Function
        If Duration = 0.0 Then Exit Function

        ' Pieces is rounded up. Example: 125 s with a 60 s Duration gives 2 pieces plus 1 for the
        ' remainder, which are 0-60, 60-120 and 120-125.
        Dim Pieces As Integer = CType(Fix(MediaDuration / Duration), Integer)
        Dim Command As String = String.Empty
        If (MediaDuration Mod Duration) > 0 Then Pieces += 1
        ' Filename becomes an extension-less path in the default folder. It is the base for the
        ' numbered outputs and for the count below.
        Filename = Me.AddDefaultPathIfNeeded(Me.StripExtension(Filename))
        ReDim Me.mSegments(Pieces - 1)
        Dim Item As Segment
        For Count As Integer = 0 To Pieces - 1
            Item = New Segment
            Item.Start = Count * Duration
            Item.Finish = Math.Min((Count + 1) * Duration, MediaDuration)
            Me.mSegments(Count) = Item
        Next
        mOutFile = Filename
        Me.CreatePieces(False)
        Try
            System.Threading.Thread.Sleep(1000)
            Dim MovicaDir As New System.IO.DirectoryInfo(Me.GetDefaultDir)
            ' Success means at least Pieces files in the default folder start with the base name.
            ' Any exception makes this return False.
            If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
        Catch
        End Try
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0.0) As Boolean
        MyBase.Split(Filename, Pieces, 0)
        ' Fewer than two pieces, or an unknown media length, returns False without running
        ' anything.
        If Pieces < 2 Then Exit Function
        If MediaDuration = 0.0 Then Exit Function
        ' Equal shares of the media length. Example: 90 s in 3 pieces gives 30 s each.
        Dim Duration As Double = MediaDuration / Pieces
        Filename = Me.AddDefaultPathIfNeeded(Me.StripExtension(Filename))
        ReDim Me.mSegments(Pieces - 1)
        Dim Item As Segment
        For Count As Integer = 0 To Pieces - 1
            Item = New Segment
            Item.Start = Count * Duration
            Item.Finish = Math.Min((Count + 1) * Duration, MediaDuration)
            Me.mSegments(Count) = Item
        Next
        mOutFile = Filename
        Me.CreatePieces(False)
        Try
            System.Threading.Thread.Sleep(1000)
            Dim MovicaDir As New System.IO.DirectoryInfo(Me.GetDefaultDir)
            If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
        Catch
        End Try
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function

End Class

Imports Editor

''' <summary>
''' The editing jobs, which run the converters: saving parts, information, the Split, Join and
''' Trace tabs.
''' </summary>
Public Class EditingTests

    ''' <summary>
    ''' The main window with a copy of the clip loaded from a folder of its own, and the parts
    ''' given (start, end, ... in seconds) marked. rmeditor's path is the program's folder.
    ''' </summary>
    Private Function Prepared(ByVal Extension As String, ByVal Name As String, ParamArray Parts() As Double) As frmMain
        ' Clip makes the 60-second source once for each extension and then reuses it. NewFolder
        ' empties a folder named after the test, so File.Copy never meets an earlier clip.txt, and
        ' each test's outputs land beside its own copy.
        Dim Movie As String = Path.Combine(NewFolder(Name), "clip" & Extension)
        File.Copy(Clip(Extension), Movie)
        ' Start deletes Settings.xml and builds a new main window, so the tool list read next is
        ' the one a new run gets.
        Dim Form As frmMain = Start()
        ' Field reads the private mStdToolMgr by reflection. Any tool whose path is named rmeditor
        ' is pointed at the copy in the program's folder, whatever path the settings gave it.
        For Each Spec As ToolSpec In Field(Of StdToolMgr)(Form, "mStdToolMgr").ToolList
            If Spec.Path.Name = "rmeditor" Then Spec.Path.Value = Path.Combine(Folder, "rmeditor")
        Next
        ' Each number becomes "mm:ss.fff" text: 10, 20, 30, 35 give the rows 00:10.000-00:20.000
        ' and 00:30.000-00:35.000. LoadMarked takes them in pairs, so Parts needs an even count;
        ' none leaves the list empty.
        LoadMarked(Form, Movie, (From Part In Parts Select TimeSpan.FromSeconds(Part).ToString("mm\:ss\.fff")).ToArray())
        Return Form
    End Function

    ''' <summary>
    ''' Outputs go in the loaded movie's folder, which Prepared made for this test alone, so out.wmv
    ''' ends up beside savewmv/clip.wmv.
    ''' </summary>
    Private Function Output(ByVal Form As frmMain, ByVal Name As String) As String
        Return Path.Combine(Path.GetDirectoryName(Form.mPlayer.URL), Name)
    End Function

    ''' <summary>
    ''' While the Using lasts, Dialogs answers the save dialog with Target; leaving it stops the
    ''' timer before the check.
    ''' </summary>
    Private Sub Save(ByVal Form As frmMain, ByVal Item As MenuItem, ByVal Target As String)
        Using New Dialogs(Target)
            Item.PerformClick()
        End Using
        ' A save that reached its converter leaves the window on the Trace tab.
        Assert.Same(Form.tabTrace, Form.mainTabs.SelectedTab)
    End Sub

    <Fact>
    Sub SavesTheSelectedPartsIntoOneFile()
        Run(Sub()
                Dim Form As frmMain = Prepared(".wmv", "savewmv", 10, 20, 30, 35)
                Save(Form, Form.mnuSave, Output(Form, "out.wmv"))
                ' The marked rows 10-20 and 30-35 make 10 + 5 = 15 seconds. Length counts frames
                ' at 25 a second, and the result is compared after rounding to whole seconds.
                Assert.Equal(15, Length(Output(Form, "out.wmv")), 0)
                ' The trace holds the converter's command line, with the marked rows given as
                ' -start/-stop seconds in their marked order.
                Assert.Contains("-start 10 -stop 20 -start 30 -stop 35", Form.rtfTrace.Text)
                ' The success line must be the last thing written to the trace.
                Assert.EndsWith("Success !" & vbCrLf, Form.rtfTrace.Text)
                Assert.Equal("The last operation succeeded", Form.lMsgStat.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SavesTheMovieWithoutTheSelectedParts()
        Run(Sub()
                Dim Form As frmMain = Prepared(".mpg", "savexmpg", 10, 20, 35, 40)
                Save(Form, Form.mnuSaveX, Output(Form, "out.mpg"))
                ' The inverse of 10-20 and 35-40 in 60 seconds is 0-10, 20-35 and 40-60, which is
                ' 10 + 15 + 20 = 45 seconds. The range allows for where MPEG cuts can fall.
                Assert.InRange(Length(Output(Form, "out.mpg")), 44, 48)
                ' The kept pieces reach mpgtx as ranges: the first begins at 00:00.01, and only
                ' the leading digits of the last piece's end are checked.
                Assert.Contains("[00:00.01-00:10.00] [00:20.00-00:35.00] [00:40.00-00:59.9", Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SavesTheSelectionsAsSeparateFiles()
        Run(Sub()
                Dim Form As frmMain = Prepared(".flv", "sepflv", 5, 10, 20, 30, 59.3, 60)
                Save(Form, Form.mnuSaveSepFiles, Output(Form, "out.flv"))
                ' The pieces are numbered 001, 002, 003 after the given name. 5-10 gives 5 seconds
                ' and 20-30 gives 10.
                Assert.Equal(5, Length(Output(Form, "out001.flv")), 0)
                Assert.Equal(10, Length(Output(Form, "out002.flv")), 0)
                ' The last part starts at the keyframe before it, 59.065 s, not at the one after.
                Assert.InRange(Length(Output(Form, "out003.flv")), 0.9, 1)
                Assert.EndsWith("Success !" & vbCrLf, Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SavesTheSelectedPartsOfARealMediaMovie()
        Run(Sub()
                ' 10-15 and 40-50 make 5 + 10 = 15 seconds, cut by the rmeditor that Prepared
                ' pointed at the program's folder.
                Dim Form As frmMain = Prepared(".rm", "saverm", 10, 15, 40, 50)
                Save(Form, Form.mnuSave, Output(Form, "out.rm"))
                Assert.Equal(15, Length(Output(Form, "out.rm")), 0)
                ' Information runs on the same window afterwards. The trace must show the loaded
                ' file followed at once by codec_name, where rv10 is the codec Clip chose for .rm.
                Form.mnuInfo.PerformClick()
                Assert.Contains("File: " & Form.mPlayer.URL & vbCrLf & "codec_name=rv10", Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SavesTheSelectedPartOfASoundFile()
        Run(Sub()
                ' An mp3 has no picture, so Length falls back on the format duration: 5-15 gives
                ' 10 seconds.
                Dim Form As frmMain = Prepared(".mp3", "savemp3", 5, 15)
                Save(Form, Form.mnuSave, Output(Form, "out.mp3"))
                Assert.Equal(10, Length(Output(Form, "out.mp3")), 0)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SavesNothingWhenNoPartIsSelected()
        Run(Sub()
                Dim Form As frmMain = Prepared(".wmv", "savenothing")
                ' The single message box is answered OK, and Told must hold its text as the only
                ' dialog, so no save dialog may have appeared.
                Using Answers As New Dialogs("OK")
                    Form.mnuSave.PerformClick()
                    Assert.Equal({"No parts are selected. Mark them on the Player tab first."}, Answers.Told)
                End Using
                ' Nothing named out* may appear beside the movie.
                Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(Form.mPlayer.URL), "out*"))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ShowsInformationOnTheMovie()
        Run(Sub()
                Dim Form As frmMain = Prepared(".wmv", "info")
                Form.mnuInfo.PerformClick()
                ' Information switches to the Trace tab just as a save does.
                Assert.Same(Form.tabTrace, Form.mainTabs.SelectedTab)
                Assert.Contains("codec_name=wmv2", Form.rtfTrace.Text)
                Assert.Contains("Keyframes: 0", Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SplitsAMovieIntoPiecesOfAPlayDuration()
        Run(Sub()
                Dim Form As frmMain = Prepared(".wmv", "splittime")
                Form.mainTabs.SelectedTab = Form.tabSplit
                ' Split by time into 25-second pieces: 60 seconds gives 25, 25 and the remaining
                ' 10.
                Form.numSec.Value = 25
                Form.radTime.Checked = True
                ' Started from another folder, with no segments file of an earlier split in its own.
                Environment.CurrentDirectory = Path.GetDirectoryName(Form.mPlayer.URL)
                ' Folder ends with "/", so plain concatenation names a file inside the program's
                ' folder.
                File.Delete(Folder & "MovicaTemp.@@@")
                Form.cSplit.PerformClick()
                ' Pieces take the movie's name with _part and a three-digit count.
                Assert.Equal(25, Length(Output(Form, "clip_part001.wmv")), 0)
                Assert.Equal(25, Length(Output(Form, "clip_part002.wmv")), 0)
                Assert.Equal(10, Length(Output(Form, "clip_part003.wmv")), 0)
                Assert.EndsWith("Success !" & vbCrLf, Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SplitsAnMpegOfOverAMinuteByTheDurationThatMpgtxEstimates()
        Run(Sub()
                Dim Form As frmMain = Prepared(".mpg", "splitmpg")
                Form.mainTabs.SelectedTab = Form.tabSplit
                ' Only the duration is set here. The trace shows the ranges mpgtx gets, open at
                ' the start and at the end, which makes three pieces.
                Form.numSec.Value = 25
                Form.cSplit.PerformClick()
                Assert.Contains("[-00:25.00] [00:25.00-00:50.00] [00:50.00-]", Form.rtfTrace.Text)
                Assert.Equal(3, Directory.GetFiles(Path.GetDirectoryName(Form.mPlayer.URL), "clip_part*").Length)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SplitsAMovieIntoANumberOfPieces()
        Run(Sub()
                Dim Form As frmMain = Prepared(".rm", "splitpieces")
                Form.mainTabs.SelectedTab = Form.tabSplit
                Form.numPcs.Value = 3
                Form.radPieces.Checked = True
                ' The label shows a third of the file size in kilobytes, rounded by CInt:
                ' 3,000,000 bytes gives 1,000,000 / 1024 = 976.5625, shown as "977 kb".
                Assert.Equal(CInt(New FileInfo(Form.mPlayer.URL).Length / 3 / 1024) & " kb", Form.lSize.Text)
                Form.cSplit.PerformClick()
                For Piece As Integer = 1 To 3
                    ' Each of the three RealMedia pieces must hold a third of the 60 seconds.
                    Assert.Equal(20, Length(Output(Form, "clip_part000" & Piece & ".rm")), 0)
                Next
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SplitsAnMpegBySize()
        Run(Sub()
                Dim Form As frmMain = Prepared(".mpg", "splitsize")
                Form.mainTabs.SelectedTab = Form.tabSplit
                Assert.True(Form.radSize.Enabled)
                Form.radSize.Checked = True
                Form.cbSize.Text = "1200"
                ' Typing a size updates the label before any split runs.
                Assert.Equal("1200 kb", Form.lSize.Text)
                Form.cSplit.PerformClick()
                ' Size pieces are named clip_part-1, clip_part-2, and each must be within 5% of
                ' 1200 kb (1140 to 1260).
                Assert.InRange(New FileInfo(Output(Form, "clip_part-1.mpg")).Length / 1024, 1140, 1260)
                Assert.InRange(New FileInfo(Output(Form, "clip_part-2.mpg")).Length / 1024, 1140, 1260)
                ' After the split, the size that was typed is kept among the combo's items.
                Assert.Contains(1200, Form.cbSize.Items.Cast(Of Integer))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub JoinsFilesOfOneKind()
        Run(Sub()
                Dim Parts As String = NewFolder("join")
                ' Clip named "part" makes one 10-second wmv, and it is copied twice.
                File.Copy(Clip(".wmv", 10, "part"), Path.Combine(Parts, "part1.wmv"))
                File.Copy(Clip(".wmv", 10, "part"), Path.Combine(Parts, "part2.wmv"))
                Dim Form As frmMain = Start()
                Form.mainTabs.SelectedTab = Form.tabJoin
                Using New Dialogs(Path.Combine(Parts, "part1.wmv"))
                    ' Only part1.wmv is given to the open dialog, yet both files are expected in
                    ' the list.
                    ClickButton(Form.tbJoin, Form.cOpen)
                End Using
                ' Listed reads the rows afresh on each call, as file names only.
                Dim Listed As Func(Of String) = Function() String.Join(" ", From Item As ListViewItem In Form.lvFiles.Items Select Path.GetFileName(Item.Text))
                Assert.Equal("part1.wmv part2.wmv", Listed())
                Form.lvFiles.Items(0).Selected = True
                ' The first row is selected, so moving it down swaps the two.
                ClickButton(Form.tbJoin, Form.cDn)
                Assert.Equal("part2.wmv part1.wmv", Listed())
                ClickButton(Form.tbJoin, Form.cSort)
                Assert.Equal("part1.wmv part2.wmv", Listed())
                ' Started from another folder.
                Environment.CurrentDirectory = Work
                ClickButton(Form.tbJoin, Form.cInfo)
                ' The trace must name the file by its full path even though the working folder has
                ' changed.
                Assert.Contains("File: " & Path.Combine(Parts, "part2.wmv"), Form.rtfTrace.Text)
                Form.chkDel.Checked = True
                ' The answers are, in turn, the target name and two OKs, and exactly three dialogs
                ' must appear.
                Using Answers As New Dialogs(Path.Combine(Parts, "joined.wmv"), "OK", "OK")
                    ClickButton(Form.tbJoin, Form.cJoin)
                    Assert.Equal(3, Answers.Told.Count)
                End Using
                ' The two 10-second parts make 20 seconds.
                Assert.Equal(20, Length(Path.Combine(Parts, "joined.wmv")), 0)
                Assert.True(File.Exists(Path.Combine(Parts, "part1.wmv")))
                Form.lvFiles.Items(1).Selected = True
                ClickButton(Form.tbJoin, Form.cRemove)
                Assert.Equal("part1.wmv", Listed())
                ClickButton(Form.tbJoin, Form.cClear)
                Assert.Equal("", Listed())
                ' joined.txt sits beside joined.wmv, but only joined.wmv may be listed after the
                ' open.
                File.WriteAllText(Path.Combine(Parts, "joined.txt"), "")
                Using New Dialogs(Path.Combine(Parts, "joined.wmv"))
                    ClickButton(Form.tbJoin, Form.cOpen)
                End Using
                Assert.Equal("joined.wmv", Listed())
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ClearsTheTraceAndSavesItAsRtf()
        Run(Sub()
                Dim Saved As String = Path.Combine(NewFolder("trace"), "trace.rtf")
                Dim Form As frmMain = Start()
                ' The text goes into the trace as an ordinary converter message.
                Form.UpdateRTF("converter said this" & vbCrLf, modMain.MessageType.AsUsual)
                Using New Dialogs(Saved)
                    ClickButton(Form.tbTrace, Form.tcSaveTrace)
                End Using
                ' The file starts with the RTF header, so the trace is written as RTF rather than
                ' plain text.
                Assert.StartsWith("{\rtf", File.ReadAllText(Saved))
                Assert.Contains("converter said this", File.ReadAllText(Saved))
                ClickButton(Form.tbTrace, Form.tcClearTrace)
                Assert.Equal("", Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub HandlersBuildTheCommandLinesOfTheirConverters()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' Both handlers share these two segments, 10-20 and 35-40.
                Dim Parts() As Segment = {New Segment With {.Start = 10, .Finish = 20}, New Segment With {.Start = 35, .Finish = 40}}

                Dim Asf As New ASFhandler(Form, "in.wmv")
                Asf.mOutFile = "out.wmv"
                Asf.mSegments = Parts
                Asf("FrameAccurate") = "True"
                ' Segments become -start/-stop pairs in seconds, and the in and out names are
                ' quoted.
                Assert.Equal("-i ""in.wmv"" -o ""out.wmv"" -start 10 -stop 20 -start 35 -stop 40 -details -y -rkf -sep", Invoke(Asf, "GetSaveCommand", AbstractMediaHandler.Mode.SaveSeparate))
                Asf.mJoinFiles = {"a.wmv", "b.wmv"}
                Asf("ForceJoin") = "True"
                Assert.Equal(" -i ""a.wmv"" -i ""b.wmv"" -o ""out.wmv"" -cvb -y -details -breakvideo", Invoke(Asf, "GetFileJoinCommand"))

                Dim Mpg As New MPGhandler(Form, "in.mpg")
                Mpg.mOutFile = "out.mpg"
                Mpg.mSegments = Parts
                ' For mpgtx, segments become [mm:ss.ff-mm:ss.ff] ranges, so 10 seconds is written
                ' 00:10.00.
                Assert.Equal("-j -f ""in.mpg"" [00:10.00-00:20.00] [00:35.00-00:40.00] -o ""out.mpg""", Invoke(Mpg, "GetSaveCommand", AbstractMediaHandler.Mode.SaveSelected))
                ' Separate files use -s with -b and the output name without its extension:
                ' "out.mpg" gives "out".
                Assert.Equal("-s -f -b ""out"" ""in.mpg"" [00:10.00-00:20.00] [00:35.00-00:40.00]", Invoke(Mpg, "GetSaveCommand", AbstractMediaHandler.Mode.SaveSeparate))
                Mpg.mJoinFiles = {"a.mpg", "b.mpg"}
                ' The match is exact, so the double space before -o is part of the expected
                ' string.
                Assert.Equal("-j ""a.mpg"" ""b.mpg""  -o ""out.mpg"" -f", Invoke(Mpg, "GetFileJoinCommand"))

                Dim Rm As New RMhandler(Form, "in.rm")
                Rm.mOutFile = "out.rm"
                Rm.mJoinFiles = {"a.rm", "b.rm"}
                Assert.Equal(" -i ""a.rm"" -i ""b.rm"" -o ""out.rm""", Invoke(Rm, "GetFileJoinCommand"))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub SplitsArePiecedAndNamedInOrder()
        Run(Sub()
                Dim Form As frmMain = Start()
                Dim Handler As New ASFhandler(Form, "in.wmv")
                ' 125 seconds in 60-second pieces gives 0-60, 60-120 and a short 120-125.
                Dim Pieces() As Segment = CType(Invoke(Handler, "GetDurationSegments", 125.0, 60.0), Segment())
                Assert.Equal("0-60 60-120 120-125", String.Join(" ", From Piece In Pieces Select Piece.Start & "-" & Piece.Finish))
                ' A zero duration gives Nothing, not an empty array.
                Assert.Null(Invoke(Handler, "GetDurationSegments", 0.0, 60.0))
                ' The count is padded to at least four digits: 7 becomes 0007, while 12345 is kept
                ' whole.
                Assert.Equal("C:\a\clip0007.wmv", Handler.GetSplitName("C:\a\clip.wmv", 7))
                Assert.Equal("C:\a\clip12345.wmv", Handler.GetSplitName("C:\a\clip.wmv", 12345))
                ' A count of 0 gives _part instead of a number, and the spaces around the path are
                ' trimmed.
                Assert.Equal("/a/clip_part.wmv", Handler.GetSplitName(" /a/clip.wmv ", 0))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ReportsAConverterThatFailsOrIsMissing()
        Run(Sub()
                Dim Form As frmMain = Prepared(".wmv", "failing", 10, 20)
                ' Saving to .xyz must end the trace with "Failure !" and set the failure status.
                Save(Form, Form.mnuSave, Output(Form, "out.xyz"))
                Assert.EndsWith("Failure !" & vbCrLf, Form.rtfTrace.Text)
                Assert.Equal("The last operation failed", Form.lMsgStat.Text)

                Dim Handler As New ASFhandler(Form, Form.mPlayer.URL)
                ' An empty folder with a trailing "/" holds no converter, so Save must return
                ' False after one message.
                Handler.mCutterPath = NewFolder("noconverter") & "/"
                Using Answers As New Dialogs("OK")
                    Assert.False(Handler.Save(Output(Form, "out.wmv"), {New Segment With {.Start = 1, .Finish = 2}}))
                    Assert.Equal({"Could not complete operation. Please try again later."}, Answers.Told)
                End Using
                ' Neither the movie itself nor a piece of an earlier split is a sign of success.
                Dim Damaged As String = Output(Form, "damaged.wmv")
                File.WriteAllText(Damaged, "not a movie")
                ' damaged001.wmv is a real movie with the name of a split piece.
                File.Copy(Form.mPlayer.URL, Output(Form, "damaged001.wmv"))
                Assert.False(New ASFhandler(Form, Damaged).Split(Damaged, 30.0, 60.0))
                ' Here the RealMedia converter is present in Folder, but the input is not a movie.
                Dim Real As New RMhandler(Form, Damaged) With {.mCutterPath = Folder}
                Assert.False(Real.Split(Damaged, 30.0, 60.0))
                ' Passing a Short 2 in place of the Double 30.0 must fail too.
                Assert.False(Real.Split(Damaged, CShort(2), 60.0))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ProcessCallerHandsOnOutputAndErrorLines()
        Run(Sub()
                Dim Form As frmMain = Start()
                Dim Lines As New List(Of String)
                Dim Caller As New AsyncOps.ProcessCaller(Form)
                ' Each line is recorded as type:text, and a Nothing text is recorded as (end), the
                ' marker that closes each stream.
                AddHandler Caller.DataReceived, Sub(sender, e) Lines.Add(e.Type & ":" & If(e.Text, "(end)"))
                Caller.FileName = "/bin/sh "
                ' "two" goes to the error stream and the other lines to standard output.
                Caller.Arguments = "-c ""echo one; echo two 1>&2; echo three"""
                Caller.Start()
                Caller.WaitUntilDone()
                ' WaitFor keeps pumping window messages until IsDone, so lines still queued for
                ' the handler arrive before the checks.
                WaitFor(Function() Caller.IsDone, "the lines")
                ' Each stream is filtered on its own, because the two streams may interleave in
                ' any order.
                Assert.Equal({"S:one", "S:three", "S:(end)"}, Lines.Where(Function(Line) Line.StartsWith("S")))
                Assert.Equal({"E:two", "E:(end)"}, Lines.Where(Function(Line) Line.StartsWith("E")))

                Dim Batch As String = Path.Combine(NewFolder("batch"), "job.cmd")
                ' In a batch file "%%" stands for one "%", so the line read back is "100% done".
                File.WriteAllText(Batch, "@echo off" & vbCrLf & "echo 100%% done" & vbCrLf)
                Lines.Clear()
                ' The same Caller is reused for a second process after Lines is cleared.
                Caller.FileName = Batch
                Caller.Arguments = ""
                Caller.Start()
                Caller.WaitUntilDone()
                WaitFor(Function() Caller.IsDone, "the batch file's lines")
                Assert.Contains("S:100% done", Lines)
                Quit(Form)
            End Sub)
    End Sub

End Class

Imports Editor

''' <summary>
''' The program's start, and the jobs of the Player tab.
''' </summary>
Public Class PlayerTests

    <Fact>
    Sub StartsWithItsSixTabsAndMenus()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' The six tab captions must appear in exactly this order, because Assert.Equal
                ' compares the two sequences item by item; renaming, adding or reordering a tab
                ' fails the check here, and the same holds for the menu captions.
                Assert.Equal({"Player", "Join", "Split", "Trace", "Advanced", "Add Tools"}, From Page As TabPage In Form.mainTabs.TabPages Select Page.Text)
                Assert.Equal({"&File", "&Tools", "&Play", "&View", "&Help"}, From Item As MenuItem In Form.MainMenu1.MenuItems Select Item.Text)
                Quit(Form)
                ' Quit must dispose the form, not just hide it.
                Assert.True(Form.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Sub OpensAMovieFromTheFileMenu()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".mpg"))
                Assert.True(Form.mPlayer.Visible)
                ' Assert.Equal with a precision of 0 rounds both values to whole seconds, so the
                ' clip's duration only has to round to 60.
                Assert.Equal(60, Form.mPlayer.currentMedia.duration, 0)
                Assert.Equal(Clip(".mpg"), Form.tFile2Split.Text)
                Assert.EndsWith(" - clip.mpg", Form.Text)
                Assert.True(Form.mnuSave.Enabled)
                ' A newly opened file gives the parts list a single open row from the start, which
                ' Rows shows as "0-".
                Assert.Equal("0-", Rows(Form))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub RefusesADroppedFileOfAKindThatNoHandlerTakes()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".wmv"))
                Dim Text As String = Path.Combine(Work, "notes.txt")
                File.WriteAllText(Text, "not a movie")
                Using Answers As New Dialogs("OK")
                    ' The drop goes straight to the form's protected OnDragDrop, with a data
                    ' object that holds one file path in the FileDrop format.
                    Invoke(Form, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {Text}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
                    ' Dialogs answers each message box with the next queued answer and records the
                    ' box's text in Told. Exactly one box is expected here: the refusal that names
                    ' the extension.
                    Assert.Equal({"Filetype not supported: .txt"}, Answers.Told)
                End Using
                ' After the refusal no movie is loaded: the .wmv opened before the drop is gone
                ' from the player and from the title.
                Assert.False(Form.mPlayer.Visible)
                Assert.Equal("", Form.mPlayer.URL)
                Assert.DoesNotContain(" - ", Form.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ThePlayerControlsDriveThePlayer()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".wmv"))
                Dim Player As AxWMPLib.AxWindowsMediaPlayer = Form.mPlayer
                Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, Player.playState)
                ' The press lands three pixels to the right of the position held in the control's
                ' private mSliderPos field.
                Dim OnSlider As New MouseEventArgs(MouseButtons.Left, 1, Field(Of Integer)(Form.MPcontrols, "mSliderPos") + 3, 5, 0)
                Invoke(Form.MPcontrols.lplayPos, "OnMouseDown", OnSlider)
                Invoke(Form.MPcontrols.lplayPos, "OnMouseUp", OnSlider)
                ' After a press and a release at that spot, the control's timer must still be
                ' running.
                Assert.True(Form.MPcontrols.Timer.Enabled)
                ' While the clip is playing, the play button acts as pause.
                ClickButton(Form.MPcontrols.tbButtons, Form.MPcontrols.cPlay)
                Assert.Equal(WMPLib.WMPPlayState.wmppsPaused, Player.playState)
                ' A press at half the bar's width seeks to half of the 60-second clip, 30 seconds,
                ' with no release needed.
                Invoke(Form.MPcontrols.lplayPos, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Form.MPcontrols.lplayPos.Width \ 2, 5, 0))
                Assert.Equal(30, Player.Ctlcontrols.currentPosition, 0)
                ' Releasing Ctrl+Right on the player steps two seconds forward, from 30 to 32.
                Invoke(Player, "OnKeyUp", New KeyEventArgs(Keys.Right Or Keys.Control))
                Assert.Equal(32, Player.Ctlcontrols.currentPosition, 0)
                ClickButton(Form.MPcontrols.tbButtons, Form.MPcontrols.cFFwd)
                Assert.Equal(2, Player.settings.rate)
                Form.MPcontrols.VolBar.Value = 35
                Assert.Equal(35, Player.settings.volume)
                ' Stop must stop playback, set the rate back to 1 after the fast forward, and
                ' return to the start; precision 1 compares the position to one decimal place.
                ClickButton(Form.MPcontrols.tbButtons, Form.MPcontrols.cStop)
                Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, Player.playState)
                Assert.Equal(1, Player.settings.rate)
                Assert.Equal(0, Player.Ctlcontrols.currentPosition, 1)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub MarksPartsWithHomeAndEnd()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".mpg"))
                ' Pausing first keeps the position where it is set, so each mark is taken at a
                ' known time.
                Form.mPlayer.Ctlcontrols.pause()
                Form.mPlayer.Ctlcontrols.currentPosition = 10
                ' Home marks a start and End marks an end. Each mark lands 0.15 s before the
                ' position that was set, so 10 and 20 become 00:09.850 and 00:19.850.
                Press(Form, Keys.Home)
                Form.mPlayer.Ctlcontrols.currentPosition = 20
                Press(Form, Keys.End)
                Assert.Equal("00:09.850-00:19.850", Rows(Form))
                ' The status bar sums the closed parts: 19.85 minus 9.85 gives 10 seconds.
                Assert.Equal("Selected:00:10.00", Form.statSel.Text)
                Form.mPlayer.Ctlcontrols.currentPosition = 35
                ' The start button opens a new row at 35 s, shown as 00:34.850 with no end yet.
                ClickButton(Form.MPcontrols.tbButtons, Form.MPcontrols.cSelStrt)
                Assert.Equal("00:09.850-00:19.850 00:34.850-", Rows(Form))
                ' An end before the start is ignored.
                Form.mPlayer.Ctlcontrols.currentPosition = 30
                ClickButton(Form.MPcontrols.tbButtons, Form.MPcontrols.cSelEnd)
                Assert.Equal("00:09.850-00:19.850 00:34.850-", Rows(Form))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub EditsTheSelectedParts()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' LoadMarked opens the clip and fills the list from the given start and end pairs,
                ' here the rows 10–20 and 30–40.
                LoadMarked(Form, Clip(".mpg"), "00:10.000", "00:20.000", "00:30.000", "00:40.000")
                Dim List As ListView = Form.lvPositions
                List.Items(0).Selected = True
                ' Ctrl+C copies the selected row. The popup is raised by hand so the context menu
                ' refreshes its items, and the copied row must then enable MenuItem11.
                Invoke(List, "OnKeyDown", New KeyEventArgs(Keys.C Or Keys.Control))
                Invoke(Form.SegMenu, "OnPopup", EventArgs.Empty)
                Assert.True(Form.MenuItem11.Enabled)
                ' Ctrl+V adds the copy, giving two 10–20 rows ahead of the 30–40 row.
                Invoke(List, "OnKeyDown", New KeyEventArgs(Keys.V Or Keys.Control))
                Assert.Equal("00:10.000-00:20.000 00:10.000-00:20.000 00:30.000-00:40.000", Rows(Form))
                List.SelectedItems.Clear()
                List.Items(0).Selected = True
                ' F12 on the first row must leave the listed text unchanged.
                Invoke(List, "OnKeyDown", New KeyEventArgs(Keys.F12))
                Assert.Equal("00:10.000-00:20.000 00:10.000-00:20.000 00:30.000-00:40.000", Rows(Form))
                List.SelectedItems.Clear()
                List.Items(2).Selected = True
                ' F11 on the last row moves it up one place, ahead of the second 10–20 row.
                Invoke(List, "OnKeyDown", New KeyEventArgs(Keys.F11))
                Assert.Equal("00:10.000-00:20.000 00:30.000-00:40.000 00:10.000-00:20.000", Rows(Form))
                ' MenuItem10 then drops the 30–40 row, the one just moved.
                Form.MenuItem10.PerformClick()
                Assert.Equal("00:10.000-00:20.000 00:10.000-00:20.000", Rows(Form))
                List.SelectedItems.Clear()
                List.Items(0).Selected = True
                ' With a fine step of 0.5 s, one step moves the first row's end out to 20.5 and
                ' one step moves its start back to 9.5.
                Form.FineResolution.Value = 0.5
                Form.cEndFrFwd.PerformClick()
                Form.cStrtFrRev.PerformClick()
                Assert.Equal("00:09.500-00:20.500 00:10.000-00:20.000", Rows(Form))
                ' The selection total adds both rows: 11 s for 9.5–20.5 plus 10 s for 10–20 gives
                ' 21 s.
                Assert.Equal("Selected:00:21.00", Form.statSel.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub PlaysTheSelectedPartsInTurnThenStopsOrStartsAgainInALoop()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' Two parts are marked, 1–2 s and 5–6 s, with a gap between them.
                LoadMarked(Form, Clip(".mpg"), "00:01.000", "00:02.000", "00:05.000", "00:06.000")
                Dim Player As AxWMPLib.AxWindowsMediaPlayer = Form.mPlayer
                Form.mnuPlaySel.PerformClick()
                ' Play Selected jumps straight to the first part's start, compared to one decimal
                ' place.
                Assert.Equal(1, Player.Ctlcontrols.currentPosition, 1)
                WaitFor(Function() Player.Ctlcontrols.currentPosition >= 5, "the second part")
                ' Once the last part ends, the form's private mPlaySelected flag must clear and
                ' playback must not go on.
                WaitFor(Function() Not Field(Of Boolean)(Form, "mPlaySelected"), "the end of the last part")
                Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, Player.playState)

                ' With looping on, the toolbar's loop button must show as pushed.
                Form.mnuLoop.PerformClick()
                Assert.True(Form.cLoop.Pushed)
                Form.lvPositions.SelectedItems.Clear()
                Form.lvPositions.Items(1).Selected = True
                ' Test Segment works on the selected second row only, so the position goes to that
                ' row's start, 5 s.
                Form.mnuTestSeg.PerformClick()
                Assert.Equal(5, Player.Ctlcontrols.currentPosition, 1)
                Form.mnuPlaySel.PerformClick()
                WaitFor(Function() Player.Ctlcontrols.currentPosition >= 5, "the second part")
                ' Dropping back under 2 s after reaching 5 s shows that playback went back to the
                ' first part instead of stopping, and it must still be playing.
                WaitFor(Function() Player.Ctlcontrols.currentPosition < 2, "the first part again")
                Assert.Equal(WMPLib.WMPPlayState.wmppsPlaying, Player.playState)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub KeepsTheSelectedPartsInAClipList()
        Run(Sub()
                ' The clip list gets a folder of its own, because that folder is deleted later to
                ' make the save on unload fail.
                Dim Clips As String = Path.Combine(NewFolder("cliplist"), "parts.MoviClip")
                Dim Form As frmMain = Start()
                LoadMarked(Form, Clip(".mpg"), "00:01.000", "00:02.000", "00:35.000", "00:40.000")
                ' The save dialog is answered with this path, so the clip list is written there.
                Using New Dialogs(Clips)
                    Form.mnuSaveMask.PerformClick()
                End Using
                ' The file stores times in seconds, so the row at 00:35.000 is saved as 35.
                Assert.Contains("<Start>35</Start>", File.ReadAllText(Clips))
                Quit(Form)

                Form = Start()
                ' Loading the clip list opens the movie it names, restores its rows and adds the
                ' list's name in brackets to the title.
                Load(Form, Clips)
                Assert.Equal(Clip(".mpg"), Form.mPlayer.URL)
                Assert.Equal("00:01.000-00:02.000 00:35.000-00:40.000", Rows(Form))
                Assert.EndsWith(" - clip.mpg [parts]", Form.Text)
                ' Playback runs through the parts, so it must reach the second part at 35 s.
                WaitFor(Function() Form.mPlayer.Ctlcontrols.currentPosition >= 35, "the second part", 5)
                Directory.Delete(Path.GetDirectoryName(Clips), True)
                Form.lvPositions.Items(0).Selected = True
                ' Changing a row marks the list as changed, so unloading asks whether to keep the
                ' change.
                Form.cEndFrFwd.PerformClick()
                ' "Yes" answers the question about saving and "OK" answers the error that follows;
                ' Told(1) is that second message.
                Using Answers As New Dialogs("Yes", "OK")
                    Form.mnuUnload.PerformClick()
                    Assert.StartsWith("Error in saving the MoviClip", Answers.Told(1))
                End Using
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ShowsCompactAndFullScreenViews()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".wmv"))
                ' Compact view hides controls such as the start button, and only cBegin is checked
                ' here.
                Form.mnuCompact.PerformClick()
                Assert.True(Form.mnuCompact.Checked)
                Assert.Equal(ucMPcontrols.MPCDisplayMode.Compact, Form.MPcontrols.DisplayMode)
                Assert.False(Form.MPcontrols.cBegin.Visible)
                Form.mnuFullscreen.PerformClick()
                ' Full screen moves the player onto a form that covers the primary screen, and
                ' Escape must put it back on the Player tab.
                Assert.True(Form.mPlayer.fullScreen)
                Assert.Equal(Screen.PrimaryScreen.Bounds, Form.mPlayer.FindForm().Bounds)
                Press(Form.mPlayer, Keys.Escape)
                Assert.False(Form.mPlayer.fullScreen)
                Assert.Same(Form.tabPlayer, Form.mPlayer.Parent)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ShowsTheWaveformOfASoundFile()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' A sound file shows the audio panel and its drawn waveform in place of the video
                ' player.
                Load(Form, Clip(".mp3"))
                Assert.True(Form.panAudio.Visible)
                Assert.False(Form.mPlayer.Visible)
                Dim Wave As Bitmap = CType(Form.picAudioSumm.BackgroundImage, Bitmap)
                ' The wave is dark blue just above the middle height, and the background is white
                ' near the top edge; the form's timer must also be running.
                Assert.Equal(Color.DarkBlue.ToArgb(), Wave.GetPixel(Wave.Width \ 2, Wave.Height \ 2 - 2).ToArgb())
                Assert.Equal(Color.White.ToArgb(), Wave.GetPixel(Wave.Width \ 2, 2).ToArgb())
                Assert.True(Form.Timer.Enabled)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub UnloadKeepsChangedPartsInTheirClipListAndEmptiesThePlayer()
        Run(Sub()
                Dim Clips As String = Path.Combine(NewFolder("unload"), "kept.MoviClip")
                Dim Form As frmMain = Start()
                Load(Form, Clip(".mpg"))
                ' Unloading a file whose parts have not changed asks nothing.
                Using Answers As New Dialogs()
                    Form.mnuUnload.PerformClick()
                    Assert.Empty(Answers.Told)
                End Using
                ' LoadMarked replaces the loaded file and leaves one row, 10–20.
                LoadMarked(Form, Clip(".mpg"), "00:10.000", "00:20.000")
                Using New Dialogs(Clips)
                    Form.mnuSaveMask.PerformClick()
                End Using
                ' Reopening the saved list ties the rows to it, so a later change can be saved
                ' back to that file.
                Load(Form, Clips)
                Form.lvPositions.Items(0).Selected = True
                ' One forward step on the row's end, from 20 to 20.15, marks the list as changed.
                Form.cEndFrFwd.PerformClick()
                Using Answers As New Dialogs("Cancel")
                    ' Exit asks once whether to keep the change, and Cancel stops the exit, so the
                    ' form stays open.
                    Form.mnuExit.PerformClick()
                    Assert.Single(Answers.Told)
                End Using
                Assert.False(Form.IsDisposed)
                Using New Dialogs("Yes")
                    ' Answering Yes saves before unloading. The file then holds the new end, and
                    ' the player, the list, the Save item, the file box and the title are all
                    ' cleared.
                    Form.mnuUnload.PerformClick()
                End Using
                Assert.Contains("<Finish>20.15</Finish>", File.ReadAllText(Clips))
                Assert.Equal("", Form.mPlayer.URL)
                Assert.Equal(0, Form.lvPositions.Items.Count)
                Assert.False(Form.mPlayer.Visible)
                Assert.False(Form.mnuSave.Enabled)
                Assert.Equal("", Form.tFile2Split.Text)
                Assert.DoesNotContain(" - ", Form.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub GivesThePartsForEachMode()
        Run(Sub()
                Dim Form As frmMain = Start()
                LoadMarked(Form, Clip(".mpg"), "00:35.000", "00:40.000", "00:10.000", "00:20.000")
                ' Parts calls the private GetSegmentArray for a mode and shows each segment as its
                ' start and finish, rounded to whole seconds.
                Dim Parts As Func(Of AbstractMediaHandler.Mode, String) = Function(Mode) String.Join(" ", From Part As Segment In CType(Invoke(Form, "GetSegmentArray", Mode), Segment()) Select Math.Round(Part.Start) & "-" & Math.Round(Part.Finish))
                ' Both save modes give the rows in list order, not sorted by time.
                Assert.Equal("35-40 10-20", Parts(AbstractMediaHandler.Mode.SaveSelected))
                Assert.Equal("35-40 10-20", Parts(AbstractMediaHandler.Mode.SaveSeparate))
                ' Delete mode gives what lies outside the rows across the 60-second clip, sorted
                ' by time: 0–10, 20–35 and 40–60.
                Assert.Equal("0-10 20-35 40-60", Parts(AbstractMediaHandler.Mode.DeleteSelected))
                ' A row with only a start is added at 50 s. The save mode closes it at the clip's
                ' end, 60, and the delete mode cuts the clip off at 50.
                Form.lvPositions.Items.Add("00:50.000")
                Assert.Equal("35-40 10-20 50-60", Parts(AbstractMediaHandler.Mode.SaveSelected))
                Assert.Equal("0-10 20-35 40-50", Parts(AbstractMediaHandler.Mode.DeleteSelected))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub FinishTheListClosesAnOpenLastRowAtTheEnd()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".mpg"))
                Form.lvPositions.Items.Clear()
                Form.lvPositions.Items.Add("00:50.000")
                ' A single open row at 50 s gets closed: FinishTheList returns True, and the row's
                ' end, read back through MinToSec, equals the clip's duration to two decimal
                ' places.
                Assert.True(CBool(Invoke(Form, "FinishTheList")))
                Assert.Equal(Form.mPlayer.currentMedia.duration, CDbl(Invoke(Form, "MinToSec", Form.lvPositions.Items(0).SubItems(1).Text)), 2)
                Form.lvPositions.Items.Add("01:05.000")
                ' With a second open row at 65 s, past the end of the 60-second clip,
                ' FinishTheList returns False.
                Assert.False(CBool(Invoke(Form, "FinishTheList")))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub TellsOfAFileThatThePlayerCannotRead()
        Run(Sub()
                Dim Broken As String = Path.Combine(NewFolder("broken"), "broken.mpg")
                File.WriteAllText(Broken, "not an mpeg")
                Dim Form As frmMain = Start()
                ' The open-file dialog is answered with the path first, then OK answers the error,
                ' so Told counts both.
                Using Answers As New Dialogs(Broken, "OK")
                    Form.mnuOpen.PerformClick()
                    ' The error arrives only some time after the file opens, so the test waits for
                    ' the second message.
                    WaitFor(Function() Answers.Told.Count = 2, "the error")
                    Assert.StartsWith("Error C00D1197 in " & Broken, Answers.Told(1))
                End Using
                ' After the error, the parts list and the duration on the status bar stay empty.
                Assert.Equal(0, Form.lvPositions.Items.Count)
                Assert.Equal("", Form.statDur.Text)
                Dim Flash As String = Path.ChangeExtension(Broken, ".flv")
                File.WriteAllText(Flash, "not a flash video")
                ' For the .flv file, a question is answered No before the message about the empty
                ' keyframe list, which must be the last message.
                Using Answers As New Dialogs(Flash, "No", "OK")
                    Form.mnuOpen.PerformClick()
                    Assert.Equal("Keyframe list is empty. Editing will not be possible", Answers.Told.Last())
                End Using
                ' The form's private handler field stays Nothing, and no file is left in the
                ' player.
                Assert.Null(Field(Of AbstractMediaHandler)(Form, "mHandler"))
                Assert.Equal("", Form.mPlayer.URL)
                Quit(Form)
            End Sub)
    End Sub

End Class

' Handles the form's keyboard shortcuts and the media player's events, and edits the lvPositions
' segment list and the lvFiles join list. mFileLoaded is set once the player reports open media,
' and every player key handler waits for it. Selecting a single segment row loads its bounds into
' mSelStrt and mSelStop through lvSelectionInit; DoFrameAdjustment then nudges those bounds by the
' FineResolution step and writes them back to the row. Any edit to the segment list sets
' mSelsDirty. Joining builds a handler from the first listed file's extension and passes it every
' listed path in list order.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.File

Imports Un4seen.Bass
Imports WMPLib
Imports AxWMPLib

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

	' Cheater keyboard shortcuts for now

    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        ' mFileLoaded becomes True only in the wmposMediaOpen branch of mPlayer_OpenStateChange,
        ' so no shortcut acts before a file is open.
        If Not mFileLoaded Then Exit Sub

        Select Case e.KeyCode
            Case Keys.Home

                StartSelection()

            Case Keys.End

                EndSelection()

            Case Keys.Delete

                ' Ctrl+Delete always removes the last row of lvPositions, whatever is selected.
                If e.Control Then

                    If lvPositions.Items.Count = 0 Then Exit Sub

                    lvPositions.Items.RemoveAt(lvPositions.Items.Count - 1)

                End If

            Case Keys.Space

                ' Any state other than paused counts as playing, so Space on a stopped player
                ' calls pause rather than play.
                If mPlayer.playState <> WMPLib.WMPPlayState.wmppsPaused Then

                    mPlayer.Ctlcontrols.pause()

                Else

                    mPlayer.Ctlcontrols.play()

                End If

                mDisplayControl.Focus()

            Case Keys.Left

                If e.Control Then

                    ' currentPosition is in seconds, so Ctrl+Left and Ctrl+Right seek two seconds
                    ' back or forward.
                    mPlayer.Ctlcontrols.currentPosition -= 2

                End If

            Case Keys.Right

                If e.Control Then

                    mPlayer.Ctlcontrols.currentPosition += 2

                End If

            Case Keys.Up

                If e.Control Then

                    ToggleFastForward()

                ElseIf e.Alt Then

                    ' Alt+Up and Alt+Down change the fine-tuning step only while exactly one
                    ' segment is selected, which is also when the tuning controls can be shown.
                    If lvPositions.SelectedItems.Count <> 1 Then Exit Sub

                    With FineResolution

						' The step moves in units of 0.01 and is left unchanged when the result
						' would pass Maximum. For example, at 0.99 with a Maximum of 1 it becomes
						' 1.00, and at 1.00 it stays put.
						Dim v As Single = .Value

                        v += 0.01F

                        If v <= .Maximum Then
                            .Value = v
                        End If

                    End With

                Else

                    ' Plain Up changes the volume only while the player is playing.
                    If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then MPcontrols.IncreaseVolume()

                End If

            Case Keys.Down

                If e.Control Then

                    ToggleFastReverse()

                ElseIf e.Alt Then

                    If lvPositions.SelectedItems.Count <> 1 Then Exit Sub

                    With FineResolution

						Dim v As Single = .Value

                        v -= 0.01F

                        If v >= .Minimum Then
                            .Value = v
                        End If

                    End With

                Else

                    If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then MPcontrols.DecreaseVolume()

                End If

            Case Keys.Enter

                If e.Alt Then
                    ' Alt+Enter switches the player to full screen. Nothing here switches it back.
                    mPlayer.fullScreen = True
                End If

        End Select

    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        'preventing the screen from being updated

        If Not mFileLoaded Then Exit Sub

        Select Case e.KeyCode
            ' The flag stays set from a Left or Right key-down until some other key goes down.
            Case Keys.Left, keys.right

                mSuspendPlayerRefresh = True

            Case Else

                mSuspendPlayerRefresh = False

        End Select

    End Sub

    Private Sub mPlayer_OpenStateChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_OpenStateChangeEvent) Handles mPlayer.OpenStateChange

        Select Case mPlayer.openState

            Case WMPOpenState.wmposMediaOpen ' Media ready to play

                ResetFastButtons()

                ' Everything in this branch runs once per opened file, before any shortcut can
                ' act.
                statMain.Text = Main.mTranslator.LangText(44)
                ' The duration comes from the opened media and is shown through SecToMin.
                statDur.Text = Main.mTranslator.LangText(121) & ":" & SecToMin(mPlayer.currentMedia.duration)

                mDisplayControl.Focus()

                ' This must be set before the simulated Home press below, because
                ' mPlayer_KeyUpEvent exits while mFileLoaded is False.
                mFileLoaded = True

                mPlayer.settings.mute = mPlayMuted

                Waiting(False)

                ' Empties the copy buffer on each new file. A Nothing in mCopiedRows(0) is what
                ' SegMenu_Popup and PasteSelected read as "nothing copied".
                ReDim mCopiedRows(0)

                ' Player toolbar buttons are enabled only in the media-open state. Every other
                ' open state disables them.
                MPcontrols.SetToolbarMode(True)

                ' A normal file starts with an empty segment list. With mMaskFile set, the
                ' existing list is kept and played through PlayAllSelected.
                If Not mMaskFile Then

                    lvPositions.Items.Clear()

                    ' Stupid fricken place to be doing this sort of data format!
                    Dim HomePress As New _WMPOCXEvents_KeyUpEvent(Keys.Home, 0)

                    ' Sends the Home branch of mPlayer_KeyUpEvent, which calls StartSelection, so
                    ' a new file begins with a start mark.
                    mPlayer_KeyUpEvent(mPlayer, HomePress)

                    ' The start mark set for a new file is no change of the user's.
                    mSelsDirty = False

                Else

                    PlayAllSelected()

                End If

                ' UpdateSelDur runs in both branches, so the duration shown matches the list just
                ' cleared or kept.
                UpdateSelDur()

                ' A file opened while another tab is showing is stopped. On the player tab the
                ' timer runs for audio, and while a clip list plays its parts.
                If mainTabs.SelectedTab IsNot tabPlayer Then
                    mPlayer.Ctlcontrols.stop()
                Else
                    Timer.Enabled = mIsAudio OrElse mPlaySelected
                End If

            Case WMPOpenState.wmposMediaChanging ' opening a file

                statMain.Text = Main.mTranslator.LangText(18)

                ' An empty URL means the player is being emptied rather than given a new file, so
                ' the segment list is cleared too.
                If mPlayer.URL = "" Then
                    lvPositions.Items.Clear()
                End If
                MPcontrols.SetToolbarMode(False)

            Case Else
                MPcontrols.SetToolbarMode(False)

        End Select

    End Sub

	Private Sub mPlayer_KeyUpEvent(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_KeyUpEvent) Handles mPlayer.KeyUpEvent

        If Not mFileLoaded Then Exit Sub


        ' Handles keys that reach the embedded player control, mirroring frmMain_KeyUp. The
        ' control reports modifiers in nShiftState instead of KeyEventArgs flags.
        Select Case e.nKeyCode

            Case Keys.Home

                StartSelection()

            Case Keys.End

                EndSelection()

            Case Keys.Delete

                ' nShiftState must equal exactly 2, the Ctrl flag alone, so Ctrl combined with
                ' Shift or Alt does not match.
                If e.nShiftState = 2 Then

                    If lvPositions.Items.Count = 0 Then Exit Sub

                    lvPositions.Items.RemoveAt(lvPositions.Items.Count - 1)

                End If

            Case Keys.Space

                If mPlayer.playState <> WMPPlayState.wmppsPaused Then

                    mPlayer.Ctlcontrols.pause()

                Else

                    mPlayer.Ctlcontrols.play()

                End If

            Case Keys.Left

                If e.nShiftState = 2 Then

                    mPlayer.Ctlcontrols.currentPosition -= 2

                End If

            Case Keys.Right

                If e.nShiftState = 2 Then

                    mPlayer.Ctlcontrols.currentPosition += 2

                End If

            ' Unlike frmMain_KeyUp, there is no Alt branch here, so the fine-tuning step cannot be
            ' changed from the player control.
            Case Keys.Up

                If e.nShiftState = 2 Then

                    ToggleFastForward()

                Else

                    If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then MPcontrols.IncreaseVolume()

                End If

            Case Keys.Down

                If e.nShiftState = 2 Then

                    ToggleFastReverse()

                Else

                    If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then MPcontrols.DecreaseVolume()

                End If

        End Select

    End Sub

    Private Sub mPlayer_PlayStateChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles mPlayer.PlayStateChange

        With mPlayer

            Select Case .playState

                Case WMPPlayState.wmppsStopped

					' Stopping ends any fast forward or reverse: the flags are cleared and the
					' rate goes back to normal speed, so the next play starts at 1x.
					mFFwd = False
					mFRev = False
                    .settings.rate = 1.0

                    ' The timer is disabled and mPlaySelected is cleared after FinishTheList, so
                    ' playback of a clip list ends when the player stops.
                    FinishTheList()

                    lvPositions.Select()

                    mPlaySelected = False
                    Timer.Enabled = False
                    Me.TopMost = False

                Case WMPPlayState.wmppsPlaying

                    ' The window stays on top only while playing with chkOnTop checked. Every
                    ' other state releases it.
                    If chkOnTop.Checked Then Me.TopMost = True Else Me.TopMost = False

                Case Else

                    Me.TopMost = False

            End Select

        End With

    End Sub

    Private Sub Player_MediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_MediaErrorEvent) Handles mPlayer.MediaError

        ' The error item is read from the media object that failed, not from the player, so the
        ' message names the source URL that failed.
        Dim FailedMedia As WMPLib.IWMPMedia2 = CType(e.pMediaObject, WMPLib.IWMPMedia2)

        Dim Err As IWMPErrorItem = FailedMedia.Error

        ' The error code is shown in hexadecimal.
        Dim fullError As String = "Error " & Err.errorCode.ToString("X") & " in " & FailedMedia.sourceURL & ControlChars.CrLf & Err.errorDescription

		MessageBox.Show(fullError, "Player Error")

        ' After an error the segment list and the selection and duration status are cleared,
        ' leaving no marks tied to the failed file.
        lvPositions.Items.Clear()

        statSel.Text = ""
        statDur.Text = ""

        Waiting(False)

    End Sub

    Private Sub mPlayer_PositionChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_PositionChangeEvent) Handles mPlayer.PositionChange

        DrawWavePosition()

    End Sub

#Region " More Menu stuff "

    Private Sub mainTabs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainTabs.SelectedIndexChanged

        With mainTabs

            ' Only tab 0 shows the segment panel, at 140 pixels. The other tabs collapse it to
            ' zero width and hide the tuning controls.
            Select Case .SelectedIndex

                Case 0  ' <- at start

                    panSegments.Width = 140
                    ' The tuning controls return on tab 0 only when Safe2ShowTuner allows it:
                    ' exactly one row, with both start and end.
                    If Safe2ShowTuner() Then
                        DisplayFineControls(True)
                    End If

                Case 1  ' History

                    panSegments.Width = 0
                    DisplayFineControls(False)

                Case 2  ' Player

                    ' Switching to the player tab pauses playback.
                    mPlayer.Ctlcontrols.pause()
                    panSegments.Width = 0
                    DisplayFineControls(False)

                Case 3  ' files

                    panSegments.Width = 0
                    ' Stretches the single column to the list's width so full paths are visible.
                    lvFiles.Columns(0).Width = lvFiles.Width
                    DisplayFineControls(False)

                Case 4  ' trace

                    panSegments.Width = 0
                    DisplayFineControls(False)

                Case 5  ' Std Tools

                    panSegments.Width = 0
                    DisplayFineControls(False)

                    RenderStdToolList()

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Dispatches the join toolbar's buttons by their Tag string. A tag matching none of the
    ''' branches does nothing.
    ''' </summary>
    Private Sub tbJoin_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

        Dim btnTag As String = CType(e.Button.Tag, String)

        If btnTag = "Open" Then

            OpenFilesForJoining()

        ElseIf btnTag = "Join" Then

            If lvFiles.Items.Count = 0 Then Exit Sub

            ' The handler is chosen from the extension of the first listed file only, and every
            ' file in the list is passed to that same handler.
            Dim finfo As FileInfo = New FileInfo(lvFiles.Items(0).Text)

            mInFile = finfo.FullName

            If Not CreateHandler(finfo.Extension) Then Exit Sub

            ' The player's URL is cleared before the join, so the media-changing branch of
            ' mPlayer_OpenStateChange also empties the segment list.
            mPlayer.URL = ""
            UpdateHandlerOptions()

            With dlgSaveFile
                .InitialDirectory = dlgOpenFile.InitialDirectory
                .DefaultExt = mHandler.Extension(False)
                .FileName = ""
                ' Builds a one-entry filter from the handler's description and its extension.
                ' Extension(False) also gives the default extension.
                .Filter = mHandler.Extension(True) & " |" & "*" & mHandler.Extension(False)
            End With

            If dlgSaveFile.ShowDialog = DialogResult.OK Then

                Me.Refresh()

                Dim outFile As String = dlgSaveFile.FileName

                Dim inFiles() As String

                With lvFiles

                    ' Paths are collected in list order, so Sort, Up and Dn decide the order of
                    ' the array passed to Join.
                    ReDim inFiles(.Items.Count - 1)

                    Dim i As Integer

                    For i = 0 To .Items.Count - 1

                        inFiles(i) = .Items(i).Text

                    Next

                    ' Puts the file count in place of the {%1} placeholder in the translated
                    ' status text.
                    statMain.Text = Microsoft.VisualBasic.Replace(Main.mTranslator.LangText(38), "{%1}", lvFiles.Items.Count)

                    mainTabs.SelectedTab = tabTrace

                    rtfTrace.SelectedText = ControlChars.CrLf

                    ' The trace is cleared when chkKeepMRU is checked, so earlier output is kept
                    ' only when it is unchecked.
                    If chkKeepMRU.Checked Then rtfTrace.Clear()

                    If mHandler.Join(inFiles, outFile) Then

                        Me.UpdateRTF(ControlChars.CrLf & "Success!!" & ControlChars.CrLf, MessageType.Success)
                        ShowProcessStat(MessageType.Success)

                        ' Input files are trashed only after a join that succeeded, and only when
                        ' chkDel is checked.
                        If chkDel.Checked Then

                            For i = 0 To lvFiles.Items.Count - 1

                                TrashFile(inFiles(i))

                            Next

                        End If

                    Else

                        Me.UpdateRTF(ControlChars.CrLf & "Joining Failed !!" & ControlChars.CrLf, MessageType.Failure)
                        ShowProcessStat(MessageType.Failure)

                    End If

                End With

                statMain.Text = Main.mTranslator.LangText(23)

                If chkBeep.Checked Then Beep()

            End If

        ElseIf btnTag = "Remove" Then

            If lvFiles.Items.Count = 0 Then Exit Sub

            For Each item As ListViewItem In lvFiles.SelectedItems
                lvFiles.Items.Remove(item)
            Next

        ElseIf btnTag = "Sort" Then

            With lvFiles

                ' Sorts the path strings and rebuilds the list from them, so each row keeps only
                ' its text. The prior selection is lost.
                Dim sort(.Items.Count - 1) As String
                Dim i As Integer

                For i = 0 To .Items.Count - 1
                    sort(i) = .Items(i).Text
                Next

                Array.Sort(sort)

                .Items.Clear()

                For i = 0 To UBound(sort)

                    .Items.Add(sort(i))

                Next

            End With


        ElseIf btnTag = "Clear" Then

            lvFiles.Items.Clear()

        ElseIf btnTag = "Up" Then

            ' MoveItemsUp and MoveItemsDn read SelectedIndices at once, so both guards are needed
            ' before calling them.
            If lvFiles.Items.Count = 0 Then Exit Sub
            If lvFiles.SelectedItems.Count = 0 Then Exit Sub

            MoveItemsUp(lvFiles)

        ElseIf btnTag = "Dn" Then

            If lvFiles.Items.Count = 0 Then Exit Sub
            If lvFiles.SelectedItems.Count = 0 Then Exit Sub

            MoveItemsDn(lvFiles)

        ElseIf btnTag = "Info" Then

            With lvFiles

                If .Items.Count = 0 Then Exit Sub

                ' As with Join, the handler comes from the first listed file. The names passed to
                ' ShowInfo are the selected rows, or all rows when none is selected.
                Dim finfo As FileInfo = New FileInfo(lvFiles.Items(0).Text)

                If Not CreateHandler(finfo.Extension) Then Exit Sub

                mainTabs.SelectedTab = tabTrace

                mHandler.ShowInfo(GetSelectedFilenames())

            End With

        End If

    End Sub

    ''' <summary>
    ''' Enables or disables the seven join-list toolbar buttons together.
    ''' </summary>
    Private Sub UpdateToolbar(ByVal Enable As Boolean)

        If Enable Then

            cSort.Enabled = True
            cRemove.Enabled = True
            cClear.Enabled = True
            cJoin.Enabled = True
            cUp.Enabled = True
            cDn.Enabled = True
            cInfo.Enabled = True


        Else

            cSort.Enabled = False
            cRemove.Enabled = False
            cClear.Enabled = False
            cJoin.Enabled = False
            cUp.Enabled = False
            cDn.Enabled = False
            cInfo.Enabled = False

        End If

    End Sub

#Region " Join Files routines "

    Private Sub OpenFilesForJoining()

        Dim Patterns As String

        With dlgOpenFile

            ' The extension list is turned into a single filter pattern. For a list such as
            ' .mp3|.wav, the two replacements give *.mp3;*.wav.
            Patterns = mStdToolMgr.ValidExtenstions(True)

            Patterns = Microsoft.VisualBasic.Replace(Patterns, ".", "*.")
            Patterns = Microsoft.VisualBasic.Replace(Patterns, "|", ";")

            .Filter = "Supported Media Files" & "|" & Patterns

            .Multiselect = True

            ' The dialog extender is turned on only when chkDialogView is checked, and it is
            ' turned off again after the dialog closes, whatever the result.
            If chkDialogView.Checked Then mOpenFileExtender.Enabled = True

            If .ShowDialog = DialogResult.OK Then

                If Len(.FileName) > 0 Then

                    ' With several files chosen, only paths that exist are added and no similar
                    ' files are searched for.
                    If .FileNames.Length > 1 Then

                        Dim i As Integer
                        For i = 0 To .FileNames.GetUpperBound(0)
                            If System.IO.File.Exists(.FileNames(i)) Then
                                lvFiles.Items.Add(.FileNames(i))
                            End If
                        Next

                    Else

                        If System.IO.File.Exists(.FileName) Then

                            lvFiles.Items.Add(.FileName)

                            ' With chkAuto checked, a single chosen file also pulls in its
                            ' numbered siblings found by FindLikeFiles. The chosen file itself is
                            ' added first.
                            If chkAuto.Checked Then

                                Dim SimFiles() As String = FindLikeFiles(.FileName)

                                If Not SimFiles Is Nothing Then

                                    Dim i As Integer

                                    For i = 0 To UBound(SimFiles)
                                        lvFiles.Items.Add(SimFiles(i))
                                    Next

                                End If

                            End If

                        End If

                    End If

                End If

            End If

            mOpenFileExtender.Enabled = False

        End With

    End Sub

    ''' <summary>
    ''' Returns the selected paths, or every path when nothing is selected. An empty list gives a
    ''' zero-length array through ReDim to -1.
    ''' </summary>
    Private Function GetSelectedFilenames() As String()

        Dim names() As String

        With lvFiles

            Dim i As Integer

            If .SelectedItems.Count = 0 Then

                ReDim names(.Items.Count - 1)

                For i = 0 To names.Length - 1

                    names(i) = .Items(i).Text

                Next

            Else

                ReDim names(.SelectedItems.Count - 1)

                For i = 0 To names.Length - 1

                    names(i) = .SelectedItems(i).Text

                Next

            End If

        End With

        Return names

    End Function

    ''' <summary>
    ''' Finds files in the same folder that share a name prefix and a supported format. It returns
    ''' Nothing when none are found, and the caller checks for that.
    ''' </summary>
    Private Function FindLikeFiles(ByVal Filename As String) As String()

        Dim fi As New System.IO.FileInfo(Filename)

        Dim dir As System.IO.DirectoryInfo = fi.Directory

        Dim CharCode As Integer

        Dim baseName As String = fi.Name

        ' Strips the extension, so "track07.mp3" becomes "track07".
        baseName = baseName.Remove(baseName.Length - fi.Extension.Length, fi.Extension.Length)

        Dim c As Integer
        Dim IsDigit As Boolean

        ' Scans from the end for the first non-digit that comes after a digit and cuts the name
        ' there, that character included. For "track07", 'k' at index 4 is cut, leaving "trac". A
        ' name with no digits is kept whole.
        For c = baseName.Length - 1 To 0 Step -1

            CharCode = Asc(baseName.Chars(c))

            If CharCode < 58 AndAlso CharCode > 47 Then IsDigit = True

            If IsDigit AndAlso (CharCode > 57 Or CharCode < 48) Then

                baseName = baseName.Remove(c, baseName.Length - c)
                Exit For

            End If

        Next

        Dim sims() As String

        ' The search pattern is the trimmed prefix plus "*", which can also match the chosen file
        ' itself.
        Dim findFiles() As IO.FileInfo = dir.GetFiles(baseName & "*")

        Dim FileFormat As MediaTypes.Format = mTypes.FindFormat(fi.Extension)

        Dim SimCtr As Integer

        If findFiles.Length > 1 Then

            ' Sized one below the match count, leaving room for every match except the chosen
            ' file, which the FullName check skips.
            ReDim sims(findFiles.Length - 2)

            For Each file As IO.FileInfo In findFiles

                If file.FullName <> Filename Then

                    ' Only files whose extension belongs to the chosen file's format are kept.
                    If mTypes.ExtSupported(FileFormat, file.Extension) Then

                        sims(SimCtr) = file.FullName

                        SimCtr += 1

                    End If

                End If

            Next

        End If

        ' Trims the array to the matches actually stored. When none were stored, the caller gets
        ' Nothing.
        If SimCtr > 0 Then
            ReDim Preserve sims(SimCtr - 1)
        Else
            sims = Nothing
        End If

        Return sims

    End Function

#End Region

#End Region

    Private Sub lvPositions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim lvControl As ListView = CType(sender, ListView)

        With lvControl

            If .Items.Count = 0 Then Exit Sub
            If .SelectedItems.Count = 0 Then Exit Sub

            ' The flag lets lvPositions_SelectedIndexChanged react to selection changes. Left and
            ' Right clear it below, so the player stays where DoFrameAdjustment put it.
            Me.mAllowListIndexChange = True

            Select Case e.KeyCode

                Case Keys.Delete

                    DeleteSelected()

                Case Keys.F11

                    MoveItemsUp(lvControl)

                Case Keys.F12

                    MoveItemsDn(lvControl)

                ' Ctrl+C and Ctrl+V copy and paste rows. Without Ctrl, C and V do nothing here.
                Case Keys.C

                    If e.Control Then CopySelected()

                Case Keys.V

                    If e.Control Then PasteSelected()

                ' Left and Right nudge the selected segment. Plain arrows move the start,
                ' Shift+arrow moves the end, and Ctrl+arrow does nothing here.
                Case Keys.Left

                    If e.Control Then Exit Sub

                    Me.mAllowListIndexChange = False

                    Select Case e.Shift

                        Case True

                            DoFrameAdjustment(False, False)

                        Case Else

                            DoFrameAdjustment(True, False)

                    End Select

                Case Keys.Right

                    If e.Control Then Exit Sub

                    Me.mAllowListIndexChange = False

                    Select Case e.Shift

                        Case True

                            DoFrameAdjustment(False, True)

                        Case Else

                            DoFrameAdjustment(True, True)

                    End Select

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Moves one bound of the single selected segment by FineResolution.Value seconds, backward or
    ''' forward. For example, start 10.0 with a step of 0.05 forward gives 10.05, rounded to three
    ''' decimals.
    ''' </summary>
    Private Sub DoFrameAdjustment(ByVal ChangeStart As Boolean, _
                                        ByVal Forward As Boolean)

        If lvPositions.SelectedItems.Count <> 1 Then Exit Sub

        Dim NewPos As Double

        Dim Mult As Integer

		If Forward Then Mult = 1 Else Mult = -1

        ' lvSelectionInit reloads mSelStrt and mSelStop from the row, so the limits below use its
        ' current text.
        lvSelectionInit()

        Dim TestPos As Double

        If ChangeStart Then

            TestPos = mSelStrt

        Else

            ' A row holding only a start time has no end to adjust.
            If mOneSidedSelection Then Exit Sub
            TestPos = mSelStop

        End If

        ' Seeks to the old bound first, then to the new one at the end, so the player ends on the
        ' edited point.
        mPlayer.Ctlcontrols.currentPosition = TestPos

        NewPos = TestPos + Mult * Me.FineResolution.Value

        With lvPositions.SelectedItems(0)

            If ChangeStart Then

                ' The start must stay below the end. A move reaching or passing the end is ignored
                ' and the row is left unchanged.
                If NewPos >= mSelStop Then Exit Sub

                .SubItems(0).Text = SecToMin(Math.Round(NewPos, 3))

            Else

                ' The end must stay above the row's start and below the media duration.
                If NewPos <= MinToSec(.SubItems(0).Text) Then Exit Sub ' we're not allowing this...

                If NewPos >= mPlayer.currentMedia.duration Then Exit Sub

                .SubItems(1).Text = SecToMin(Math.Round(NewPos, 3))

            End If

        End With

        mPlayer.Ctlcontrols.currentPosition = NewPos

        mSelsDirty = True

        UpdateSelDur()

    End Sub

    ''' <summary>
    ''' Space plays the single selected segment through TestSegment. Any other key refreshes the
    ''' player positions.
    ''' </summary>
    Private Sub lvPositions_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If lvPositions.SelectedItems.Count <> 1 Then Exit Sub

        If e.KeyCode = Keys.Space Then

            TestSegment()

        Else

            MPcontrols.RefreshPositions()

        End If
    End Sub

#Region " ListView ordering routines and Right Click menu "

    ''' <summary>
    ''' Moves each contiguous block of selected rows up one place. Blocks are handled from the
    ''' bottom, and for each block the row above it is jumped to just below it. With rows A B C D E
    ''' and C, D selected, B is jumped to index 4, giving A C D B E.
    ''' </summary>
    Private Sub MoveItemsUp(ByVal lvControl As ListView)
        With lvControl

            Dim LastOne As Integer, CurSel As Integer
            Dim SelCount As Integer = .SelectedIndices.Count

            ' Exits when the first row is selected, since nothing is above it.
            If .SelectedIndices.Contains(0) Then Exit Sub

            LastOne = .SelectedIndices(SelCount - 1) + 1

            Dim i As Integer

            For i = .SelectedIndices.Count - 1 To 0 Step -1

                If i > 0 Then

                    CurSel = .SelectedIndices(i - 1)

                    If CurSel <> .SelectedIndices(i) - 1 Then

                        JumpItem(lvControl, .Items(.SelectedIndices(i) - 1), LastOne)

                        ' Reading the next block's position after the jump is still valid. The
                        ' moved row lay between the blocks, so rows above it keep their indexes.
                        LastOne = .SelectedIndices(i - 1) + 1

                    End If

                Else

                    JumpItem(lvControl, .Items(.SelectedIndices(i) - 1), LastOne)

                End If

            Next

        End With

        mSelsDirty = True

    End Sub

    ''' <summary>
    ''' Mirror of MoveItemsUp, handled from the top: the row just below each block is jumped to the
    ''' block's first index. With rows A B C D E and B, C selected, D is jumped to index 1, giving A
    ''' D B C E.
    ''' </summary>
    Private Sub MoveItemsDn(ByVal lvControl As ListView)
        With lvControl

            Dim LastOne As Integer, CurSel As Integer
            Dim SelCount As Integer = .SelectedIndices.Count

            ' Exits when the last row is selected, since nothing is below it.
            If .SelectedIndices.Contains(.Items.Count - 1) Then Exit Sub

            LastOne = .SelectedIndices(0)

            Dim i As Integer

            For i = 0 To .SelectedIndices.Count - 1

                If i < SelCount - 1 Then

                    CurSel = .SelectedIndices(i + 1)

                    If CurSel <> .SelectedIndices(i) + 1 Then

                        JumpItem(lvControl, .Items(.SelectedIndices(i) + 1), LastOne)

                        LastOne = .SelectedIndices(i + 1)

                    End If

                Else

                    JumpItem(lvControl, .Items(.SelectedIndices(i) + 1), LastOne)

                End If

            Next

        End With

        mSelsDirty = True

    End Sub

    Private Sub lvPositions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Selection changes made while the flag is False are ignored, for example during Left and
        ' Right nudging.
        If mAllowListIndexChange = False Then Exit Sub

        ' just ensure that nothing else is present...

        If lvPositions.SelectedItems.Count = 1 Then
            ' One selected row loads its bounds, seeks to its start and pauses there. Any other
            ' count hides the tuning controls. Either way the timer is stopped.
            lvSelectionInit()
            mPlayer.Ctlcontrols.currentPosition = mSelStrt
            mPlayer.Ctlcontrols.pause()
            MPcontrols.RefreshPositions()
        Else
            DisplayFineControls(False)
        End If

        Timer.Enabled = False
    End Sub

    ''' <summary>
    ''' Requires at least one selected row. A row holding only its start text runs to the end of the
    ''' media and is marked one-sided, which blocks end adjustments.
    ''' </summary>
    Private Sub lvSelectionInit()
        With lvPositions.SelectedItems(0)

            mSelStrt = MinToSec(.Text)

            If .SubItems.Count = 1 Then

                mSelStop = mPlayer.currentMedia.duration
                mOneSidedSelection = True

            Else

                mSelStop = MinToSec(.SubItems(1).Text)
                mOneSidedSelection = False

            End If

        End With

        DisplayFineControls(True)

    End Sub

    Private Sub lvPositions_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lvControl As ListView = CType(sender, ListView)

        With lvControl
            If .Items.Count = 0 Then Exit Sub
            ' Selects the first row when the list gains focus with nothing selected, so the key
            ' handlers, which exit on no selection, have a row to act on.
            If .SelectedIndices.Count = 0 Then .Items(0).Selected = True
        End With
    End Sub

#Region " Context Menu code "

    Private Sub SegMenu_Popup(ByVal sender As Object, _
                                         ByVal e As System.EventArgs)

        ' Paste is enabled only while the copy buffer holds rows. Copy and delete need a
        ' selection.
        If Me.mCopiedRows(0) Is Nothing Then
            MenuItem11.Enabled = False
        Else
            MenuItem11.Enabled = True
        End If

        If lvPositions.SelectedItems.Count = 0 Then
            MenuItem9.Enabled = False
            MenuItem10.Enabled = False
        Else
            MenuItem9.Enabled = True
            MenuItem10.Enabled = True
        End If

    End Sub

    Private Sub MenuItem9_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)
        If lvPositions.SelectedItems.Count = 0 Then Exit Sub
        CopySelected()
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As Object, _
                                       ByVal e As System.EventArgs)
        If lvPositions.SelectedItems.Count = 0 Then Exit Sub
        DeleteSelected()
    End Sub

    Private Sub MenuItem11_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs)
        PasteSelected()
    End Sub

    Private Sub DeleteSelected()
        With lvPositions

            For Each item As ListViewItem In .SelectedItems
                .Items.Remove(item)
            Next

        End With

        UpdateSelDur()

        mSelsDirty = True

    End Sub

    ''' <summary>
    ''' Stores references to the selected rows, not copies. Edits made to a copied row before
    ''' pasting show up in the paste. Callers must ensure at least one row is selected, or mCopiedRows
    ''' becomes empty and mCopiedRows(0) fails.
    ''' </summary>
    Private Sub CopySelected()

        With lvPositions

            ReDim mCopiedRows(.SelectedItems.Count - 1)

            Dim i As Integer

            For i = 0 To .SelectedItems.Count - 1
                mCopiedRows(i) = .SelectedItems(i)
            Next

        End With

    End Sub

#End Region

    Private Sub PasteSelected()
        ' A Nothing in the first slot means nothing has been copied since the last file opened.
        If mCopiedRows(0) Is Nothing Then Exit Sub

        With lvPositions

            Dim ThisOne As Integer

            If .SelectedItems.Count = 0 Then

                ' With nothing selected, pasted rows go after the last row. In an empty list this
                ' gives -1, so they start at index 0.
                ThisOne = .Items.Count - 1

            Else

                ThisOne = .SelectedItems(0).Index

            End If

            Dim item As ListViewItem

            ' Inserts clones at ThisOne+1, ThisOne+2 and so on, keeping the copied order right
            ' after the target. For example, with row 3 selected, two copied rows land at 4 and 5.
            ' Cloning lets the same buffer be pasted again.
            For i As Integer = 1 To mCopiedRows.Length

                item = mCopiedRows(i - 1)

                .Items.Insert((ThisOne + i), CType(item.Clone, ListViewItem))

            Next

        End With

        UpdateSelDur()

        mSelsDirty = True

    End Sub

#Region " Fine tuning "

    ''' <summary>
    ''' The four tuning buttons call DoFrameAdjustment with the same start/end and direction choices
    ''' as the arrow keys in lvPositions_KeyDown.
    ''' </summary>
    Private Sub cStrtFrRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoFrameAdjustment(True, False)
    End Sub

    Private Sub cStrtFrFwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoFrameAdjustment(True, True)
    End Sub

    Private Sub cEndFrRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoFrameAdjustment(False, False)
    End Sub

    Private Sub cEndFrFwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoFrameAdjustment(False, True)
    End Sub

    ''' <summary>
    ''' Shows or hides the label, the step control and the four nudge buttons together.
    ''' </summary>
    Private Sub DisplayFineControls(ByVal Show As Boolean)
        Label9.Visible = Show
        FineResolution.Visible = Show
        cStrtFrFwd.Visible = Show
        cStrtFrRev.Visible = Show
        cEndFrFwd.Visible = Show
        cEndFrRev.Visible = Show
    End Sub

    Private Function Safe2ShowTuner() As Boolean
        Dim cnt As Integer = lvPositions.SelectedItems.Count
        ' Allows the tuner only for exactly one row that has an end time. A row with only its
        ' start text has a SubItems count of 1.
        If cnt = 0 OrElse cnt > 1 Then Return False
        If cnt = 1 AndAlso lvPositions.SelectedItems(0).SubItems.Count = 1 Then Return False
        Return True
    End Function

#End Region

    Private Sub JumpItem(ByVal lvControl As ListView, _
                        ByVal Item As ListViewItem, _
                        ByVal Jump2Pos As Integer)

        With lvControl

            ' Inserts the clone before removing the original. Removal is by reference, so it finds
            ' the original even after the insert has shifted its index.
            .Items.Insert(Jump2Pos, CType(Item.Clone, ListViewItem))

            .Items.Remove(Item)

        End With

    End Sub

#End Region

End Class

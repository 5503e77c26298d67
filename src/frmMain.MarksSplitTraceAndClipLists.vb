' Part of the main form that binds a loaded media file to a format handler, records clip start and
' end times against the player's position, runs splits through that handler and manages the
' colored trace log and clip-list files. CreateHandler sets mHandler from the file extension, and
' the option, estimate and split routines read it afterwards, exiting early or staying disabled
' while it is Nothing. Marking rows in lvPositions sets mSelsDirty; saving or loading a clip list
' clears it. Process output is buffered per stream in StrStd and StrErr until a Nothing text
' flushes it to the trace box.
Option Strict On
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports System.Xml.Serialization
Imports AsyncOps

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Seconds subtracted from every captured player position before it is stored. At 10.4 s the
	''' stored time is 10.25 s, which is "00:10.250".
	''' </summary>
	Private Const mReactTime As Double = 0.15

	''' <summary>
	''' Returns True only when a handler was built; the extension match ignores case. On an unknown
	''' extension or a constructor exception it clears the player URL and mHandler and calls
	''' SwitchVisual(True). Timer is switched off first and is not switched back on here.
	''' </summary>
	Private Function CreateHandler(ByVal Extension As String) As Boolean
		Timer.Enabled = False

		Try
			Select Case LCase(Extension)
				Case ".mpg", ".mpeg"
                    mHandler = New MPGhandler(Me, mInFile, False)
					mIsAudio = False
				Case ".wmv", ".asf"
                    mHandler = New ASFhandler(Me, mInFile, False)
					mIsAudio = False
				Case ".avi"
                    mHandler = New AVIhandler(Me, mInFile)
					mIsAudio = False
				Case ".rm"
					mHandler = New RMhandler(Me, mInFile)
					mIsAudio = False
				Case ".flv"
					mHandler = New FLVhandler(Me, mInFile)
					mIsAudio = False
				Case ".mp3"
                    ' Audio files reuse the video handlers; the last argument and mIsAudio mark
                    ' audio-only input.
                    mHandler = New MPGhandler(Me, mInFile, True)
					mIsAudio = True
				Case ".wma"
                    mHandler = New ASFhandler(Me, mInFile, True)
					mIsAudio = True
				Case Else
					MsgBox("Filetype not supported: " & Extension)
					mPlayer.URL = ""
					mHandler = Nothing
					SwitchVisual(True)
					Return False
			End Select

		Catch ex As Exception
			MsgBox(ex.Message)
			mPlayer.URL = ""
			mHandler = Nothing
			SwitchVisual(True)
			Return False
		End Try

		SwitchVisual(False)
		Return True
	End Function

	''' <summary>
	''' A day fraction is turned into an OLE date, so the time of day carries the value. 75.5 s
	''' gives "01:15.500"; 3725 s reaches the hour branch and gives "01:02:05.000".
	''' </summary>
	Private Function SecToMin(ByVal Sec As Double) As String
        Dim curDate As DateTime = DateTime.FromOADate(Sec / (24 * 3600))
        If Sec >= 3600 Then
            Return curDate.ToString("HH:mm:ss.fff")
        Else
            Return curDate.ToString("mm:ss.fff")
        End If
	End Function

	''' <summary>
	''' Reverses SecToMin using Val on each colon-separated part. "01:15.500" gives 60 + 15.5 =
	''' 75.5, and the plain "0" used for early marks gives 0. Input with three or more colons
	''' matches no case and returns 0.
	''' </summary>
	Private Function MinToSec(ByVal Min As String) As Double
		Dim Parts() As String
		Parts = Split(Min, ":")
		Select Case UBound(Parts)
			Case 0
				Return Val(Parts(0))
			Case 1
				Return (Val(Parts(0)) * 60) + Val(Parts(1))
			Case 2
				Return (Val(Parts(0)) * 3600) + (Val(Parts(1)) * 60) + Val(Parts(2))
		End Select
	End Function

	''' <summary>
	''' A missing path shows a message and returns True without calling the shell.
	''' </summary>
	Private Function TrashFile(ByRef sPath As String) As Boolean
		If System.IO.File.Exists(sPath) = False Then
			MsgBox("Could not find " & sPath & "." & vbCrLf & "Please verify the path.")
			Return True
		End If

		Dim SHFileOp As New SHFILEOPSTRUCT
		With SHFileOp
			.wFunc = FO_DELETE
			' SHFileOperation reads pFrom as a double-null-terminated list. The added vbNullChar,
			' together with the marshalled terminator, ends the single-entry list.
			.pFrom = sPath & vbNullChar
			.pTo = vbNullChar
			' FOF_ALLOWUNDO moves the file to the Recycle Bin instead of deleting it outright, and
			' FOF_NOCONFIRMATION skips the shell prompt.
			.fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
			.lpszProgressTitle = "Sending " & sPath & " to the Recycle Bin"
		End With

		Try
			SHFileOperation(SHFileOp)
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try

	End Function

	''' <summary>
	''' Pauses, cancels reverse mode, then switches between rate 2 and normal rate before resuming,
	''' so a second press returns to normal speed. The button state is synced after the flag
	''' changes.
	''' </summary>
	Private Sub ToggleFastForward()
		mPlayer.Ctlcontrols.pause()
		mFRev = False
		MPcontrols.cFRev.Pushed = False
		If mFFwd Then
			mFFwd = False
			mPlayer.settings.rate = 1
		Else
			mFFwd = True
			mPlayer.settings.rate = 2
		End If
		mPlayer.Ctlcontrols.play()
		MPcontrols.cFFwd.Pushed = mFFwd
	End Sub

	Private Sub ToggleFastReverse()
		mPlayer.Ctlcontrols.pause()
		mFFwd = False
		MPcontrols.cFFwd.Pushed = False
		mPlayer.Ctlcontrols.pause()
		If mFRev Then
			mFRev = False
			mPlayer.settings.rate = 1
		Else
			mFRev = True
			' A negative rate plays backwards at double speed.
			mPlayer.settings.rate = -2
		End If
		mPlayer.Ctlcontrols.play()
		MPcontrols.cFRev.Pushed = mFRev
	End Sub

	Private Sub ResetFastButtons()
		mFFwd = False
		mFRev = False
		MPcontrols.cFFwd.Pushed = False
		MPcontrols.cFRev.Pushed = False
	End Sub

	''' <summary>
	''' Each lvPositions row has its start as Text and its end as the first subitem. A new row is
	''' added when the list is empty or the last row already has an end. Otherwise the open row's
	''' start is overwritten, so pressing start twice moves the mark and does not create a second
	''' row.
	''' </summary>
	Private Sub StartSelection()
		Dim CurrentTime As Double
		Dim LastItem As Integer
		Dim NewItem As ListViewItem

		CurrentTime = Math.Round(mPlayer.Ctlcontrols.currentPosition, 3)
		LastItem = lvPositions.Items.Count - 1
		With lvPositions
			If LastItem < 0 Then
				NewItem = New ListViewItem
				' Positions under the reaction offset are stored as "0" so that no negative time
				' is written.
				If CurrentTime < mReactTime Then
					NewItem.Text = "0"
				Else
					NewItem.Text = SecToMin(CurrentTime - mReactTime)
				End If
				lvPositions.Items.Add(NewItem)
			Else
				If .Items(LastItem).SubItems.Count > 1 Then
					NewItem = New ListViewItem
					If CurrentTime < mReactTime Then
						NewItem.Text = "0"
					Else
						NewItem.Text = SecToMin(CurrentTime - mReactTime)
					End If
					lvPositions.Items.Add(NewItem)
				Else
					If CurrentTime < mReactTime Then
						.Items(LastItem).Text = "0"
					Else
						.Items(LastItem).Text = SecToMin(CurrentTime - mReactTime)
					End If
				End If
			End If
		End With

		mSelsDirty = True
	End Sub

	''' <summary>
	''' Writes the end of the last row, offset like the start. A repeated call replaces that end.
	''' </summary>
	Private Sub EndSelection()
		Dim CurrentTime As Double
		Dim LastItem As Integer

		CurrentTime = Math.Round(mPlayer.Ctlcontrols.currentPosition, 3)
		LastItem = lvPositions.Items.Count - 1

		If LastItem < 0 Then Exit Sub

		Dim TheItem As ListViewItem
		TheItem = lvPositions.Items(LastItem)
		' The end must lie after the start. With start "00:10.250", a position of 10.3 s gives
		' 10.15 s, so the call does nothing.
		If CurrentTime - mReactTime <= MinToSec(TheItem.Text) Then Exit Sub

		If TheItem.SubItems.Count = 1 Then
			TheItem.SubItems.Add(SecToMin(CurrentTime - mReactTime))
		Else
			TheItem.SubItems(1).Text = SecToMin(CurrentTime - mReactTime)
		End If

		UpdateSelDur()

		mSelsDirty = True
	End Sub


	''' <summary>
	''' Adds end minus start for each finished row and stops at the first row with no end. Rows
	''' "00:10.000"–"00:25.500" and "01:00.000"–"01:30.000" sum to 45.5 s, which is formatted by the
	''' handler's CFmt.
	''' </summary>
	Private Sub UpdateSelDur()
		If lvPositions.Items.Count = 0 Then Exit Sub

		Dim Index As Integer
		Dim SelDur As Double

        With lvPositions
			For Index = 0 To .Items.Count - 1
				If .Items(Index).SubItems.Count = 1 Then
					Exit For
				Else
					SelDur = SelDur + (MinToSec(.Items(Index).SubItems(1).Text) - MinToSec(.Items(Index).Text))
				End If
			Next
		End With
		statSel.Text = Main.mTranslator.LangText(120) & ":" & Me.mHandler.CFmt(SelDur, True)
	End Sub

	Private Sub UpdateHandlerOptions()
		If mHandler Is Nothing Then Exit Sub
		' The check box states are passed on as the strings "True" or "False".
		mHandler.Options("FrameAccurate") = CStr(chkFrameAccurate.Checked)
		mHandler.Options("ForceJoin") = CStr(chkForceJoin.Checked)
	End Sub

	''' <summary>
	''' InStrRev returns a 1-based position, so DotPos - 1 is the count of characters before the
	''' last dot. For "C:\a\clip.mpg" the dot is at 10, which gives "C:\a\clip".
	''' </summary>
	Private Function StripExtention(ByVal Filename As String) As String
		Dim DotPos As Integer
		DotPos = InStrRev(Filename, ".")

		Return Filename.Substring(0, DotPos - 1)
	End Function

	Private Sub Waiting(ByVal State As Boolean)
		picStatus.Visible = State
		Refresh()
	End Sub

	''' <summary>
	''' Menus and split controls follow the handler's reported capabilities. Skip-import entries are
	''' enabled only when the matching companion file exists, and ASF types check only for the
	''' SmartSkip file.
	''' </summary>
	Private Sub UpdateEditorOptions(ByVal Extension As String)
		Dim IsEditor As Boolean

		If mHandler Is Nothing Then
			IsEditor = False
			radSize.Enabled = False
			tSplitName.Text = ""
			cSplitBrw.Enabled = False
		Else
			IsEditor = mHandler.IsSupported("Editing")
			radSize.Enabled = mHandler.IsSupported("SizeSplit")
			tSplitName.Text = mHandler.GetSplitName(tFile2Split.Text, 0)
			cSplitBrw.Enabled = True
		End If

		mnuSave.Enabled = IsEditor
		mnuSaveX.Enabled = IsEditor
		mnuSaveSepFiles.Enabled = IsEditor
		mnuInfo.Enabled = IsEditor
		cbSize.Enabled = radSize.Enabled
		cSplit.Enabled = IsEditor

		Select Case LCase(Extension)
			Case ".wmv", ".asf"
                mnuImpSkip.Enabled = CheckForSkipFile("SmartSkip")
                mnuImpComskip.Enabled = False
            Case ".mpg", ".mpeg"
                mnuImpSkip.Enabled = CheckForSkipFile("SmartSkip")
                mnuImpComskip.Enabled = CheckForSkipFile("Comskip")
            Case Else
				mnuImpSkip.Enabled = False
				mnuImpComskip.Enabled = False
		End Select
	End Sub

	''' <summary>
	''' A Comskip file shares the media's base name with ".txt"; a SmartSkip file appends
	''' ".chapters.xml" to the full name. When FileInfo throws, for example for an unrecognised Type
	''' that leaves Filename Nothing, the result is the default False.
	''' </summary>
	Private Function CheckForSkipFile(ByVal Type As String) As Boolean
		Dim Filename As String
		Select Case Type
			Case "Comskip"
				Filename = StripExtention(mInFile) & ".txt"
			Case "SmartSkip"
				Filename = mInFile & ".chapters.xml"
		End Select

		Try
			Dim SkipFile As New FileInfo(Filename)
			Return SkipFile.Exists
		Catch ex As Exception
		End Try
	End Function

	Private Sub cSplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim Success As Boolean
        If mFileLoaded = False Then Exit Sub
        If 0 = Len(Trim(tSplitName.Text)) Then
            MsgBox("Please specify name for split parts")
            Return
        End If

		Dim SplitName As String
		SplitName = Trim(tSplitName.Text)

        ' In time mode the interval must fit within the media duration and be above zero before
        ' any work starts.
        If radTime.Checked Then     'split after every "t"
            If (numHr.Value * 3600 + numMin.Value * 60 + numSec.Value) > mPlayer.currentMedia.duration Then
                MsgBox("Duration cannot be greater than media play time")
                Return
            ElseIf numHr.Value * 3600 + numMin.Value * 60 + numSec.Value <= 0 Then
                MsgBox("Duration should be at least 1 second !!")
                Return
            End If
        End If

        If radPieces.Checked Then       'split file into x parts
            If numPcs.Value <= 1 Then
                MsgBox("Number of parts required should be more than 1")
                Return
            End If
        End If

		If radSize.Checked Then
			Dim Size As Integer
			Size = CInt(Val(cbSize.Text))
			If Size <= 0 Then
				MsgBox("Please use non-zero numeric values")
				Return
			End If
			' A valid size is remembered in the combo list before splitting.
			AddToList(Size)
		End If

		mainTabs.SelectedTab = tabTrace
		rtfTrace.SelectedText = vbCrLf
		statMain.Text = Main.mTranslator.LangText(72)
		If chkKeepMRU.Checked Then
			rtfTrace.Clear()
		End If

        If radTime.Checked Then     'split after every "t"
			Dim t As Double
			t = CDbl(numHr.Value * 3600 + numMin.Value * 60 + numSec.Value)
			' Each mode calls a different Split overload, chosen by argument type: Double seconds,
			' Int16 piece count, or Integer size. Success stays False if no mode is checked.
			Success = mHandler.Split(SplitName, t, mPlayer.currentMedia.duration)
        End If
        If radPieces.Checked Then       'split file into x parts
            Success = mHandler.Split(SplitName, CType(numPcs.Value, Int16), mPlayer.currentMedia.duration)
        End If
        If radSize.Checked Then         'split file on size
            Success = mHandler.Split(SplitName, CType(Val(cbSize.Text), Integer))
        End If

        If Success Then
            UpdateRTF(vbCrLf & "Success !" & vbCrLf, MessageType.Success)
            ShowProcessStat(MessageType.Success)
        Else
            UpdateRTF(vbCrLf & "Failure !" & vbCrLf, MessageType.Failure)
            ShowProcessStat(MessageType.Failure)
		End If

		statMain.Text = Main.mTranslator.LangText(23)
		If chkBeep.Checked Then Beep()
	End Sub

	''' <summary>
	''' Skips values already present, comparing each item numerically. A new entry also refreshes
	''' the size estimate.
	''' </summary>
	Private Sub AddToList(ByVal Value As Integer)
		For Each Item In cbSize.Items
			If CInt(Item) = Value Then
				Exit Sub
			End If
		Next

		cbSize.Items.Add(Value)
		UpdateEstSize()
	End Sub

	Private Sub cSplitBrw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		dlgSaveFile.InitialDirectory = dlgOpenFile.InitialDirectory
		dlgSaveFile.DefaultExt = mHandler.Extension(False)
        dlgSaveFile.FileName = mHandler.GetSplitName(Me.tFile2Split.Text, 0)
		dlgSaveFile.Filter = mHandler.Extension(True) & " |*" & mHandler.Extension(False)
		If dlgSaveFile.ShowDialog = DialogResult.OK Then
			tSplitName.Text = dlgSaveFile.FileName
		End If
	End Sub

	Private Sub numPick_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
		If sender Is numPcs Then
			radPieces.Checked = True
		Else
			radTime.Checked = True
		End If
	End Sub

	Private Sub cbSize_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
		radSize.Checked = True
	End Sub

	Private Sub radTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		UpdateEstSize()
	End Sub

	''' <summary>
	''' Shows the expected size of each part in kilobytes, and only while media is open. For a
	''' 10,240,000-byte source (10,000 KB) lasting 600 s, a 60 s interval gives 1000 kb and 4 pieces
	''' gives 2500 kb. Size mode shows the typed value, capped at the source size.
	''' </summary>
	Private Sub UpdateEstSize()
		If mHandler Is Nothing Then Exit Sub
		If mPlayer.openState <> WMPLib.WMPOpenState.wmposMediaOpen Then Exit Sub

		Dim EstSize As Double
		Dim srcInfo As New FileInfo(mHandler.InputFile)
		Dim srcSize As Long
		srcSize = srcInfo.Length

		If radTime.Checked Then
			Dim EstTime As Double
			EstTime = CDbl(numHr.Value * 3600 + numMin.Value * 60 + numSec.Value)

			' An interval longer than the media yields one part the size of the whole source.
			If EstTime > mPlayer.currentMedia.duration Then
				EstSize = (srcSize / 1024)
			Else
				EstSize = (EstTime / mPlayer.currentMedia.duration) * (srcSize / 1024)
			End If
		End If

		If radPieces.Checked Then
			' A piece count of zero would divide by zero, so the label keeps its previous text.
			If numPcs.Value = 0 Then Exit Sub
			EstSize = CDbl(srcSize / numPcs.Value / 1024)
		End If

		If radSize.Checked Then
			If Len(cbSize.Text) = 0 Then
				EstSize = 0
			Else
				EstSize = CDbl(Val(cbSize.Text))
			End If
			If EstSize > (srcSize / 1024) Then EstSize = (srcSize / 1024)
		End If

		lSize.Text = CInt(EstSize) & " kb"
	End Sub

	Private Sub numHr_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		UpdateEstSize()
	End Sub

	Private Sub cbSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		UpdateEstSize()
	End Sub

    ''' <summary>
    ''' Type "S" marks standard output; any other type goes to the error buffer. A Nothing text
    ''' marks the end of a batch: the buffer is written to the trace, in red for errors, and
    ''' emptied.
    ''' </summary>
    Public Sub MessageRecd(ByVal sender As Object, ByVal ea As AsyncOps.DataReceivedEventArgs)
        If ea.Type = "S" Then
            If ea.Text Is Nothing Then
                Me.UpdateRTF(Me.StrStd.ToString, MessageType.AsUsual)
                Me.StrStd.Length = 0
            Else
                BufferOutput(ea.Text, False)
            End If
        Else
            If ea.Text Is Nothing Then
                Me.UpdateRTF(Me.StrErr.ToString, MessageType.Failure)
                Me.StrErr.Length = 0
            Else
                BufferOutput(ea.Text, True)
            End If
        End If
    End Sub

    Private Sub BufferOutput(ByVal Text As String, ByVal Err As Boolean)
        If Err Then
            StrErr.Append(Text & vbCrLf)
        Else
            StrStd.Append(Text & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to the end, sets the color, then inserts, so each call appends text in its
    ''' own color. SyncLock on the form serializes appends made from different callers.
    ''' </summary>
    Friend Sub UpdateRTF(ByVal Text As String, ByVal Err As MessageType)
        SyncLock Me
            With rtfTrace
                .SelectionStart = .TextLength
                Select Case Err
                    Case MessageType.AsUsual
                        .SelectionColor = Color.Black
                    Case MessageType.Failure
                        .SelectionColor = Color.Red
                    Case MessageType.Success
                        .SelectionColor = Color.Blue
                End Select
                .SelectedText = Text
                .SelectionLength = 0
                .Refresh()
            End With
        End SyncLock
    End Sub

	''' <summary>
	''' Only Failure and Success update the label and icon; other values leave them unchanged.
	''' </summary>
	Private Sub ShowProcessStat(ByVal Stat As MessageType)
		Select Case Stat
			Case MessageType.Failure
				lMsgStat.Text = Main.mTranslator.LangText(30)
				lMsgStat.ForeColor = Color.Red
				picStat.Image = ImageList1.Images(13)

			Case MessageType.Success
				lMsgStat.Text = Main.mTranslator.LangText(87)
				lMsgStat.ForeColor = Color.Blue
				picStat.Image = ImageList1.Images(12)
		End Select

	End Sub

	Private Sub tbTrace_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
		Select Case CStr(e.Button.Tag)
			Case "Clear"
				rtfTrace.Clear()
				' After Clear the color is reset to black so that later inserts do not inherit a
				' previous color.
				rtfTrace.SelectionColor = Color.Black
			Case "Save"
				dlgSaveFile.InitialDirectory = dlgOpenFile.InitialDirectory
				dlgSaveFile.DefaultExt = ".rtf"
				dlgSaveFile.FileName = "TraceOut.rtf"
				dlgSaveFile.Filter = "Trace Output |*.rtf"
				If dlgSaveFile.ShowDialog = DialogResult.OK Then
					Me.Refresh()
					Try
						rtfTrace.SaveFile(dlgSaveFile.FileName)
					Catch ex As Exception
						MsgBox(ex.Message, , "Error in saving")
					End Try
				End If
		End Select
	End Sub

	Private Sub mnuSaveMask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveMask.Click
		SaveMask()
	End Sub

	''' <summary>
	''' With Current True the mask is written back to mMaskFilename without a dialog. Otherwise the
	''' user picks a target, and cancelling ends the save. Nothing happens when the list is empty or
	''' FinishTheList returns False.
	''' </summary>
	Private Sub SaveMask(Optional ByVal Current As Boolean = False)
        Dim MaskWriter As XmlTextWriter

		If lvPositions.Items.Count = 0 Then Exit Sub
		If FinishTheList() = False Then Exit Sub

		Dim TheMask As New MediaMask
		Dim InFileObj As New FileInfo(mInFile)
		Dim OutFile As String

		If Current = True Then
			OutFile = mMaskFilename
		Else
			dlgSaveFile.Filter = "Movica MoviClips|*.MoviClip"
			dlgSaveFile.InitialDirectory = InFileObj.DirectoryName
			dlgSaveFile.DefaultExt = ".MoviClip"
			dlgSaveFile.FileName = ""
			If dlgSaveFile.ShowDialog = DialogResult.OK Then
				OutFile = dlgSaveFile.FileName
				Me.Refresh()
			Else
				Exit Sub
			End If
		End If

		TheMask.FileName = mInFile
		TheMask.RepeatPlay = mRepeatPlay
        ' Segments come from the handler-facing selection builder in SaveSelected mode, not
        ' straight from the list rows.
        Dim aSegs() As Segment = GetSegmentArray(AbstractMediaHandler.Mode.SaveSelected)
        Dim Seg As Integer
        For Seg = 0 To UBound(aSegs)
			TheMask.Segments.Add(aSegs(Seg))
		Next

        Dim MaskStream As FileStream
        Dim Serializer As XmlSerializer
        Try
            ' FileMode.Create overwrites an existing file. Closing the XmlTextWriter in Finally
            ' also closes this stream.
            MaskStream = New FileStream(OutFile, FileMode.Create)
            Serializer = New XmlSerializer(GetType(MediaMask))
            MaskWriter = New XmlTextWriter(MaskStream, Encoding.UTF8)
            MaskWriter.Formatting = Formatting.Indented
            Serializer.Serialize(MaskWriter, TheMask)

            ' The title and the dirty flag change only after serialization succeeds.
            UpdateTitle(InFileObj.Name, mHandler.StripPath(mHandler.StripExtension(OutFile)))
            mSelsDirty = False

		Catch ex As Exception
			MsgBox("Error in saving the MoviClip" & vbCrLf & ex.Message)
		Finally
			If MaskWriter IsNot Nothing Then MaskWriter.Close()
		End Try
	End Sub

	''' <summary>
	''' Reads a clip list, restores its repeat setting and segment rows, then opens the referenced
	''' media. Any read or parse error shows one message and changes nothing.
	''' </summary>
	Public Sub LoadMask(ByVal File2Open As String)
        Dim Serializer As New XmlSerializer(GetType(MediaMask))
        Dim MaskStream As FileStream = Nothing
        Dim TheMask As MediaMask
        Try
            Dim InFileObj As New FileInfo(File2Open)
            MaskStream = New FileStream(File2Open, FileMode.Open)
            Dim ReaderSettings As New XmlReaderSettings
            ' DTDs are refused and no resolver is set, so the reader fetches no external entities
            ' while parsing.
            ReaderSettings.DtdProcessing = DtdProcessing.Prohibit
            ReaderSettings.XmlResolver = Nothing
            TheMask = CType(Serializer.Deserialize(XmlReader.Create(MaskStream, ReaderSettings)), MediaMask)
        Catch ex As Exception
            MsgBox("Error in reading the MoviClip")
            Exit Sub
        Finally
            If MaskStream IsNot Nothing Then MaskStream.Close()
        End Try

		statMain.Text = Main.mTranslator.LangText(52)

		mMaskFile = True

		' The repeat flag is toggled only when the saved setting differs from the current one.
		If mRepeatPlay = Not TheMask.RepeatPlay Then
			ToggleRepeatPlay()
		End If

		Dim InFile As String
		Try
			If System.IO.File.Exists(TheMask.FileName) Then
				InFile = TheMask.FileName
			Else
                Dim alternate As String
                ' When the stored path is gone, the same file name is tried next to the clip-list
                ' file. For a stored "C:\old\movie.mpg" InStrRev returns 7, Substring(7) gives
                ' "movie.mpg", and the candidate becomes the clip list's folder plus that name.
                alternate = String.Concat(New FileInfo(File2Open).DirectoryName, "\")
                alternate &= TheMask.FileName.Substring(InStrRev(TheMask.FileName, "\"))
                If System.IO.File.Exists(alternate) Then
                    InFile = alternate
                Else
                    MsgBox("Cannot find file '" & TheMask.FileName & "'." & vbCrLf & "Please check to see if the file is available in the orginal location or " & vbCrLf & "alternatively, in the same folder as the MoviClip file", MsgBoxStyle.Exclamation, "Cannot find the Movie")
                    Exit Sub
                End If
			End If
		Catch ex As Exception
			Exit Sub
		End Try

		lvPositions.Items.Clear()

        For Each Seg As Segment In TheMask.Segments
            Dim NewSeg = lvPositions.Items.Add(SecToMin(Seg.Start))
            NewSeg.SubItems.Add(SecToMin(Seg.Finish))
        Next

		mSelsDirty = False

		mMaskFilename = File2Open
        ' The dirty flag is cleared before the file opens. Nine characters are cut from the
        ' clip-list name for the title, the length of ".MoviClip", so "a.MoviClip" becomes "a".
        OpenFile(InFile, New FileInfo(File2Open).Name.Remove(Len(New FileInfo(File2Open).Name) - 9, 9))
    End Sub

	Private Sub tbPositions_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbPositions.ButtonClick
		' Toolbar buttons are dispatched by their Tag strings, so a renamed tag leaves its button
		' without an action.
		Select Case CStr(e.Button.Tag)
			Case "Open"
				dlgOpenFile.Filter = "Movica MoviClips |*.moviclip"
				dlgOpenFile.Multiselect = False
				If dlgOpenFile.ShowDialog = DialogResult.OK Then
					Refresh()
					If Len(dlgOpenFile.FileName) > 0 Then
						LoadMask(dlgOpenFile.FileName)
					End If
				End If
			Case "Save"
				SaveMask()
			Case "Play"
				PlayAllSelected()
			Case "PlayNotSelected"
				PlayAllNotSelected()
			Case "PlaySelected"
				TestSegment()
            Case "ToggleRepeat"
                ToggleRepeatPlay()
        End Select
    End Sub

    ''' <summary>
    ''' The translator's language is set first so that ChangeLanguage picks up the new texts.
    ''' </summary>
    Private Sub cbLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLang.SelectedIndexChanged
        Main.mTranslator.Language = cbLang.SelectedItem.ToString
        ChangeLanguage()
    End Sub

    ''' <summary>
    ''' Refills the combo with every language and selects the entry equal to the current language.
    ''' Setting SelectedIndex raises the change handler above.
    ''' </summary>
    Private Sub LoadLangList()
        Dim Langs() As String = Main.mTranslator.Languages
        Dim i As Int32 = 0
        cbLang.Items.Clear()
        For i = 0 To UBound(Langs)
            cbLang.Items.Add(Langs(i))
            If Langs(i) = Main.mTranslator.Language Then
                cbLang.SelectedIndex = i
            End If
        Next
    End Sub
End Class

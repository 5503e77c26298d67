#Region "Imports"

Imports System.ComponentModel

Imports Un4seen.Bass

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#Region "Declarations"

    ''' <summary>
    ''' Field initializers run after MyBase.New and before InitializeComponent, so at that point the
    ''' controls declared WithEvents are still Nothing. Code that reads them belongs after the
    ''' InitializeComponent call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mDisplayControl = mPlayer

        AddHandler lvPositions.KeyDown, AddressOf lvPositions_KeyDown
        AddHandler lvPositions.KeyUp, AddressOf lvPositions_KeyUp
        AddHandler lvPositions.SelectedIndexChanged, AddressOf lvPositions_SelectedIndexChanged
        AddHandler lvPositions.GotFocus, AddressOf lvPositions_GotFocus
        AddHandler SegMenu.Popup, AddressOf SegMenu_Popup
        AddHandler MenuItem9.Click, AddressOf MenuItem9_Click
        AddHandler MenuItem10.Click, AddressOf MenuItem10_Click
        AddHandler MenuItem11.Click, AddressOf MenuItem11_Click
        AddHandler cStrtFrRev.Click, AddressOf cStrtFrRev_Click
        AddHandler cStrtFrFwd.Click, AddressOf cStrtFrFwd_Click
        AddHandler cEndFrRev.Click, AddressOf cEndFrRev_Click
        AddHandler cEndFrFwd.Click, AddressOf cEndFrFwd_Click
        AddHandler cSplit.Click, AddressOf cSplit_Click
        AddHandler cSplitBrw.Click, AddressOf cSplitBrw_Click
        For Each Box As NumericUpDown In New NumericUpDown() {numHr, numMin, numSec, numPcs}
            AddHandler Box.Enter, AddressOf numPick_Enter
            AddHandler Box.ValueChanged, AddressOf numHr_ValueChanged
        Next
        AddHandler cbSize.Enter, AddressOf cbSize_Enter
        AddHandler cbSize.TextChanged, AddressOf cbSize_TextChanged
        AddHandler radTime.CheckedChanged, AddressOf radTime_CheckedChanged
        AddHandler radPieces.CheckedChanged, AddressOf radTime_CheckedChanged
        AddHandler radSize.CheckedChanged, AddressOf radTime_CheckedChanged
        AddHandler tbJoin.ButtonClick, AddressOf tbJoin_ButtonClick
        AddHandler tbTrace.ButtonClick, AddressOf tbTrace_ButtonClick
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose. When a finalizer calls this with
        ' disposing False, other managed objects may already be gone and are not touched.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This call runs whether or not disposing is set, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any Handles clause in this class is attached to
    ''' whatever instance the field holds. Assigning a new control to a field moves its handlers to
    ''' that control.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mainTabs As System.Windows.Forms.TabControl
    Friend WithEvents tabPlayer As System.Windows.Forms.TabPage
    Friend WithEvents tabTrace As System.Windows.Forms.TabPage
    Friend WithEvents mPlayer As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents rtfTrace As System.Windows.Forms.RichTextBox
    Friend WithEvents panSegments As System.Windows.Forms.Panel
    Friend WithEvents lvPositions As System.Windows.Forms.ListView
    Friend WithEvents colStart As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEnd As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents tabJoin As System.Windows.Forms.TabPage
    Friend WithEvents cSort As System.Windows.Forms.ToolBarButton
    Friend WithEvents cJoin As System.Windows.Forms.ToolBarButton
    Friend WithEvents cClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents cRemove As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents cOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents lvFiles As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveX As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlaySel As System.Windows.Forms.MenuItem
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents mnuPlayUns As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestSeg As System.Windows.Forms.MenuItem
    Friend WithEvents SegMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents Helper As System.Windows.Forms.HelpProvider
    Friend WithEvents MPcontrols As Editor.ucMPcontrols
    Friend WithEvents chkDel As System.Windows.Forms.CheckBox
    Friend WithEvents mnuCheckUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents tabSplit As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radTime As System.Windows.Forms.RadioButton
    Friend WithEvents radPieces As System.Windows.Forms.RadioButton
    Friend WithEvents radSize As System.Windows.Forms.RadioButton
    Friend WithEvents cSplit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numSec As System.Windows.Forms.NumericUpDown
    Friend WithEvents numMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHr As System.Windows.Forms.NumericUpDown
    Friend WithEvents numPcs As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbSize As System.Windows.Forms.ComboBox
    Friend WithEvents tFile2Split As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tSplitName As System.Windows.Forms.TextBox
    Friend WithEvents cSplitBrw As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents cDn As System.Windows.Forms.ToolBarButton
    Friend WithEvents PanelFine As System.Windows.Forms.Panel
    Friend WithEvents cStrtFrRev As System.Windows.Forms.Button
    Friend WithEvents cStrtFrFwd As System.Windows.Forms.Button
    Friend WithEvents cEndFrFwd As System.Windows.Forms.Button
    Friend WithEvents cEndFrRev As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents FineResolution As Editor.ucSlider
    Friend WithEvents lSize As System.Windows.Forms.Label
    Friend WithEvents cInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbJoin As System.Windows.Forms.ToolBar
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents tbTrace As System.Windows.Forms.ToolBar
    Friend WithEvents tcClearTrace As System.Windows.Forms.ToolBarButton

#End Region

#Region "Members"

    ''' <summary>
    ''' The Ansi modifier and the "A" alias marshal the structure's strings as single-byte text in
    ''' the current code page. The structure goes ByRef because the shell function takes a pointer
    ''' to it.
    ''' </summary>
    Private Declare Ansi Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    ''' <summary>
    ''' The shell function reads this from the structure's wFunc field as the operation code, and a
    ''' value of 3 requests a delete.
    ''' </summary>
    Private Const FO_DELETE As Short = &H3

    ''' <summary>
    ''' What SHFileOperation is to do, laid out as shell32 reads it.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As IntPtr
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As IntPtr
        Dim lpszProgressTitle As String
    End Structure
    ''' <summary>
    ''' With this flag, deleted files go to the Recycle Bin rather than being removed outright.
    ''' Or-ing it with FOF_NOCONFIRMATION gives &amp;H50, which deletes to the Recycle Bin without
    ''' prompting.
    ''' </summary>
    Private Const FOF_ALLOWUNDO As Short = &H40
    ''' <summary>
    ''' This flag stops the shell from asking the user to confirm the operation. Both flags are
    ''' Short because fFlags in SHFILEOPSTRUCT is a 16-bit field.
    ''' </summary>
    Private Const FOF_NOCONFIRMATION As Short = &H10

    Private mFileLoaded As Boolean      'A source file has been loaded
    Private mSliderMoving As Boolean    'User is currently adjusting the output range
    Private mInFile As String           'Name of parsed source file
    Private mHandler As AbstractMediaHandler    'Media handler module
    Private mFrameAdjPossible As Boolean        'Link: Only adjust frames when enabled checkbox is checked
    Private mSelStrt As Double          'Frame adjustment info
    Private mSelStop As Double
    Private mOneSidedSelection As Boolean
    ''' <summary>
    ''' Nothing until a file opens; CopySelected fills it.
    ''' </summary>
    Private mCopiedRows() As ListViewItem    'Rows copied from lvPositions.
    Private mTypes As New MediaTypes    'List of supported media extensions
    Private mFFwd As Boolean            'set if fast forward.
    Private mFRev As Boolean            'set if fast reverse.
    Private mAllowListIndexChange As Boolean = True  'set to false when programmatically changing listview to prevent recursion.
    Private mPlaySelected As Boolean = False     'set if playing only selected segments
    ''' <summary>
    ''' This starts at 0, the first entry of mPlaySegments. It is only meaningful while
    ''' mPlaySelected is True.
    ''' </summary>
    Private mPlaySelIndex As Integer = 0     'position in mPlaySegments.
    Private mPlaySegments() As Segment  'segments to be played.
    Private mMaskFile As Boolean        'are we playing a mask file?
    Private mMaskFilename As String     'if so, what is its name?
    Private mRepeatPlay As Boolean      'needed if LOOP selected when playing segments.
    Private mPlayMuted As Boolean       'set when playing only selections.
    Private mSuspendPlayerRefresh As Boolean    'set true when entering a frame difference into the input boxes, to avoid setting start frame repeatedly when a range (but not a single frame) selected.
    Private mStdToolMgr As New StdToolMgr
    ''' <summary>
    ''' An upper bound of 0 gives this array exactly one slot.
    ''' </summary>
    Private mnuRecent(0) As MenuItem       'Temp. var. used to add menu items
    Private mSelsDirty As Boolean       'set when initial selections changed but files not yet forced
    ''' <summary>
    ''' This is Nothing until a waveform has been built for the current audio file.
    ''' </summary>
    Private mAudioWF As Un4seen.Bass.Misc.WaveForm   'waveform data for current audio file
    Private mIsAudio As Boolean         'Are we dealing with an audio file?
    Private mDisplayControl As Control = mPlayer 'either the player or the picture box used to display audio waveform
    Private mOpenFileExtender As New cOpenFileDialogExt
    ' Info Trace on the Player tab
    Private StrStd As New System.Text.StringBuilder
    ''' <summary>
    ''' Error text is kept here, separately from StrStd, so the two traces can be shown or saved
    ''' apart.
    ''' </summary>
    Private StrErr As New System.Text.StringBuilder
    ' max and min positions for Audio display
    Private mAudioMaxPos As Double
    ''' <summary>
    ''' Together with mAudioMaxPos, this bounds the range shown in the audio display.
    ''' </summary>
    Private mAudioMinPos As Double
    Private Const mAudioDet As Integer = 10   ' Parameter value used to determine the sensitivity of peak/valley identifiers in the AudioWF object.   Higher = fewer peaks.

#End Region

#End Region

#Region " Player tab "

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        MPcontrols.Player = mPlayer
        MPcontrols.Volume = mPlayer.settings.volume
        DisplayFineControls(False)
        LoadSettings()
        LoadLangList()
        If chkUpdate.Checked Then CheckForUpdates(False)
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpen.Click
        With dlgOpenFile
            .Filter = "Supported Media Files|" & Replace(Replace(mStdToolMgr.ValidExtenstions(True), ".", "*."), "|", ";")
            .Multiselect = False
            .FileName = ""
            If chkDialogView.Checked Then mOpenFileExtender.Enabled = True
            Dim Answer As DialogResult = .ShowDialog()
            mOpenFileExtender.Enabled = False
            If Answer = DialogResult.OK Then OpenMediaOrClip(.FileName)
        End With
    End Sub

    ''' <summary>
    ''' A clip list (.MoviClip) opens through LoadMask, any other file as media.
    ''' </summary>
    Private Sub OpenMediaOrClip(ByVal File As String)
        Refresh()
        If LCase(IO.Path.GetExtension(File)) = ".moviclip" Then
            LoadMask(File)
        Else
            OpenFile(File, "")
        End If
    End Sub

    ''' <summary>
    ''' Loads a media file into the player. MaskName is the clip list it comes from, "" for none.
    ''' </summary>
    Private Sub OpenFile(ByVal File As String, ByVal MaskName As String)
        Dim Extension As String = IO.Path.GetExtension(File)
        mFileLoaded = False
        mMaskFile = (MaskName <> "")
        If Not mMaskFile Then mMaskFilename = ""
        mInFile = File
        dlgOpenFile.InitialDirectory = IO.Path.GetDirectoryName(File)
        Waiting(True)
        If Not CreateHandler(Extension) Then
            Waiting(False)
            UpdateTitle("", "")
            Exit Sub
        End If
        mAudioWF = Nothing
        picAudioSumm.BackgroundImage = Nothing
        If mIsAudio Then
            mAudioWF = New Un4seen.Bass.Misc.WaveForm(File)
            If mAudioWF.RenderStart() Then picAudioSumm.BackgroundImage = mAudioWF.CreateBitmap(picAudioSumm.ClientSize.Width, picAudioSumm.ClientSize.Height)
        End If
        mPlayer.URL = File
        tFile2Split.Text = File
        UpdateEditorOptions(Extension)
        UpdateTitle(IO.Path.GetFileName(File), MaskName)
        AddRecent(If(mMaskFile, mMaskFilename, File))
    End Sub

    ''' <summary>
    ''' The window's title: the program's name, then the media file and the clip list in use.
    ''' </summary>
    Private Sub UpdateTitle(ByVal FileName As String, ByVal MaskName As String)
        Me.Text = Split(Me.Text, " - ")(0)
        If FileName <> "" Then Me.Text &= " - " & FileName
        If MaskName <> "" Then Me.Text &= " [" & MaskName & "]"
    End Sub

    ''' <summary>
    ''' Shows the player for video, the waveform panel for audio, and the empty tab when Clear.
    ''' </summary>
    Private Sub SwitchVisual(ByVal Clear As Boolean)
        mPlayer.Visible = Not Clear AndAlso Not mIsAudio
        panAudio.Visible = Not Clear AndAlso mIsAudio
        If panAudio.Visible Then mDisplayControl = picAudioSumm Else mDisplayControl = mPlayer
    End Sub

    Private Sub frmMain_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub frmMain_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles MyBase.DragDrop
        Dim Files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If Files IsNot Nothing AndAlso Files.Length > 0 Then OpenMediaOrClip(Files(0))
    End Sub

    Private Sub MPcontrols_ButtonPress(ByVal Name As String) Handles MPcontrols.ButtonPress
        If Not mFileLoaded Then Exit Sub
        Select Case Name
            Case "cStop"
                mPlayer.Ctlcontrols.stop()
            Case "cPlay"
                If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
                    mPlayer.Ctlcontrols.pause()
                Else
                    mPlayer.Ctlcontrols.play()
                End If
            Case "cBegin"
                mPlayer.Ctlcontrols.currentPosition = 0
            Case "cEnd"
                mPlayer.Ctlcontrols.currentPosition = mPlayer.currentMedia.duration
            Case "cFRev"
                ToggleFastReverse()
            Case "cFFwd"
                ToggleFastForward()
            Case "cSelStrt"
                StartSelection()
            Case "cSelEnd"
                EndSelection()
        End Select
        mDisplayControl.Focus()
    End Sub

    Private Sub MPcontrols_SliderMoved(ByVal Start As Double) Handles MPcontrols.SliderMoved
        mPlayer.Ctlcontrols.currentPosition = Start
    End Sub

    Private Sub MPcontrols_VolumeChanged(ByVal Value As Integer) Handles MPcontrols.VolumeChanged
        mPlayer.settings.volume = Value
    End Sub

    ''' <summary>
    ''' Closes an open last row at the end of the media. False when it cannot be closed there.
    ''' </summary>
    Private Function FinishTheList() As Boolean
        If lvPositions.Items.Count = 0 Then Return True
        Dim Last As ListViewItem = lvPositions.Items(lvPositions.Items.Count - 1)
        If Last.SubItems.Count > 1 Then Return True
        If mPlayer.currentMedia Is Nothing OrElse MinToSec(Last.Text) >= mPlayer.currentMedia.duration Then Return False
        Last.SubItems.Add(SecToMin(mPlayer.currentMedia.duration))
        UpdateSelDur()
        Return True
    End Function

    ''' <summary>
    ''' The parts for Mode from the rows of lvPositions, in their order; an open row runs to the
    ''' end of the media. DeleteSelected gives the parts between them: with 10-20 s and 35-40 s
    ''' selected in 60 s, 0-10, 20-35 and 40-60.
    ''' </summary>
    Private Function GetSegmentArray(ByVal Mode As AbstractMediaHandler.Mode) As Segment()
        Dim Parts As New List(Of Segment)
        For Each Row As ListViewItem In lvPositions.Items
            Parts.Add(RowSegment(Row))
        Next
        If Mode <> AbstractMediaHandler.Mode.DeleteSelected Then Return Parts.ToArray()

        Parts.Sort(Function(a, b) a.Start.CompareTo(b.Start))
        Dim Between As New List(Of Segment)
        Dim From As Double = 0
        For Each Part As Segment In Parts
            If Part.Start > From Then Between.Add(New Segment With {.Start = From, .Finish = Part.Start})
            From = Math.Max(From, Part.Finish)
        Next
        If mPlayer.currentMedia.duration > From Then Between.Add(New Segment With {.Start = From, .Finish = mPlayer.currentMedia.duration})
        Return Between.ToArray()
    End Function

    Private Function RowSegment(ByVal Row As ListViewItem) As Segment
        Dim Part As New Segment With {.Start = MinToSec(Row.Text), .Finish = mPlayer.currentMedia.duration}
        If Row.SubItems.Count > 1 Then Part.Finish = MinToSec(Row.SubItems(1).Text)
        Return Part
    End Function

    Private Sub mnuPlaySel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPlaySel.Click
        PlayAllSelected()
    End Sub

    Private Sub mnuPlayUns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPlayUns.Click
        PlayAllNotSelected()
    End Sub

    Private Sub mnuTestSeg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTestSeg.Click
        TestSegment()
    End Sub

    Private Sub mnuLoop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLoop.Click
        ToggleRepeatPlay()
    End Sub

    Private Sub PlayAllSelected()
        PlaySegments(GetSegmentArray(AbstractMediaHandler.Mode.SaveSelected))
    End Sub

    Private Sub PlayAllNotSelected()
        PlaySegments(GetSegmentArray(AbstractMediaHandler.Mode.DeleteSelected))
    End Sub

    ''' <summary>
    ''' Plays the highlighted rows.
    ''' </summary>
    Private Sub TestSegment()
        Dim Parts As New List(Of Segment)
        For Each Row As ListViewItem In lvPositions.SelectedItems
            Parts.Add(RowSegment(Row))
        Next
        PlaySegments(Parts.ToArray())
    End Sub

    ''' <summary>
    ''' Plays Parts one after the other; the Timer moves from one to the next.
    ''' </summary>
    Private Sub PlaySegments(ByVal Parts() As Segment)
        If Not mFileLoaded OrElse Parts.Length = 0 Then Exit Sub
        mPlaySegments = Parts
        mPlaySelIndex = 0
        mPlayer.Ctlcontrols.currentPosition = Parts(0).Start
        mPlayer.Ctlcontrols.play()
        mPlaySelected = True
        Timer.Enabled = True
    End Sub

    Private Sub ToggleRepeatPlay()
        mRepeatPlay = Not mRepeatPlay
        mnuLoop.Checked = mRepeatPlay
        cLoop.Pushed = mRepeatPlay
    End Sub

    ''' <summary>
    ''' At the end of a part, goes on to the next, muted while it jumps; after the last it starts
    ''' again with Play in Loop, or stops.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
        DrawWavePosition()
        If Not mPlaySelected Then Exit Sub
        If mPlayer.Ctlcontrols.currentPosition < mPlaySegments(mPlaySelIndex).Finish Then Exit Sub
        mPlaySelIndex += 1
        If mPlaySelIndex > UBound(mPlaySegments) Then
            If Not mRepeatPlay Then
                mPlayer.Ctlcontrols.stop()
                Exit Sub
            End If
            mPlaySelIndex = 0
        End If
        mPlayMuted = mPlayer.settings.mute
        mPlayer.settings.mute = True
        mPlayer.Ctlcontrols.currentPosition = mPlaySegments(mPlaySelIndex).Start
        mPlayer.settings.mute = mPlayMuted
    End Sub

    ''' <summary>
    ''' Marks the play position on the waveform of an audio file.
    ''' </summary>
    Private Sub DrawWavePosition()
        If mAudioWF Is Nothing OrElse mPlayer.openState <> WMPLib.WMPOpenState.wmposMediaOpen Then Exit Sub
        picAudioSumm.Refresh()
        Dim X As Integer = CInt(picAudioSumm.ClientSize.Width * mPlayer.Ctlcontrols.currentPosition / mPlayer.currentMedia.duration)
        Using G As Graphics = picAudioSumm.CreateGraphics()
            G.DrawLine(Pens.Red, X, 0, X, picAudioSumm.ClientSize.Height)
        End Using
    End Sub

    Private Sub mnuCompact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCompact.Click
        mnuCompact.Checked = Not mnuCompact.Checked
        If mnuCompact.Checked Then
            MPcontrols.DisplayMode = ucMPcontrols.MPCDisplayMode.Compact
        Else
            MPcontrols.DisplayMode = ucMPcontrols.MPCDisplayMode.Normal
        End If
    End Sub

    Private Sub mnuFullscreen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFullscreen.Click
        mPlayer.fullScreen = True
    End Sub

    Private Sub mnuUnload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUnload.Click
        If KeepSelections() Then UnloadMovie()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Close()
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not KeepSelections() Then
            e.Cancel = True
            Exit Sub
        End If
        UnloadMovie()
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Where the selected parts changed since they were saved, asks to keep them: into the clip
    ''' list they came from, else into a new one. False when the user cancels.
    ''' </summary>
    Private Function KeepSelections() As Boolean
        If Not mSelsDirty OrElse lvPositions.Items.Count = 0 Then Return True
        Select Case MsgBox("The selected parts have changed. Save them as a clip list?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            Case MsgBoxResult.Cancel
                Return False
            Case MsgBoxResult.Yes
                SaveMask(mMaskFilename <> "")
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Empties the player and puts the window back as it is with no file.
    ''' </summary>
    Private Sub UnloadMovie()
        mPlayer.URL = ""
        lvPositions.Items.Clear()
        mHandler = Nothing
        mFileLoaded = False
        mIsAudio = False
        mAudioWF = Nothing
        mMaskFilename = ""
        mSelsDirty = False
        SwitchVisual(True)
        DisplayFineControls(False)
        tFile2Split.Text = ""
        UpdateEditorOptions("")
        UpdateTitle("", "")
        statSel.Text = ""
        statDur.Text = ""
        statMain.Text = Main.mTranslator.LangText(23)
    End Sub

#End Region

#Region " Editing "

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click, mnuSaveX.Click, mnuSaveSepFiles.Click
        If sender Is mnuSaveX Then
            SaveParts(AbstractMediaHandler.Mode.DeleteSelected)
        ElseIf sender Is mnuSaveSepFiles Then
            SaveParts(AbstractMediaHandler.Mode.SaveSeparate)
        Else
            SaveParts(AbstractMediaHandler.Mode.SaveSelected)
        End If
    End Sub

    ''' <summary>
    ''' Saves the parts for Mode into the file that the user names, through the handler's
    ''' converter, and shows the converter's trace and how it went.
    ''' </summary>
    Private Sub SaveParts(ByVal Mode As AbstractMediaHandler.Mode)
        If mHandler Is Nothing Then Exit Sub
        Dim Parts() As Segment = GetSegmentArray(Mode)
        If lvPositions.Items.Count = 0 OrElse Parts.Length = 0 Then
            MsgBox("No parts are selected. Mark them on the Player tab first.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        With dlgSaveFile
            .InitialDirectory = dlgOpenFile.InitialDirectory
            .DefaultExt = mHandler.Extension(False)
            .FileName = ""
            .Filter = mHandler.Extension(True) & " |*" & mHandler.Extension(False)
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
        End With
        Refresh()
        UpdateHandlerOptions()
        mainTabs.SelectedTab = tabTrace
        rtfTrace.SelectedText = vbCrLf
        Dim Outcome As MessageType = If(mHandler.Save(dlgSaveFile.FileName, Parts, Mode), MessageType.Success, MessageType.Failure)
        UpdateRTF(vbCrLf & If(Outcome = MessageType.Success, "Success !", "Failure !") & vbCrLf, Outcome)
        ShowProcessStat(Outcome)
        statMain.Text = Main.mTranslator.LangText(23)
        If chkBeep.Checked Then Beep()
    End Sub

    Private Sub mnuInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuInfo.Click
        mainTabs.SelectedTab = tabTrace
        mHandler.ShowInfo()
    End Sub

    Private Sub mnuImpSkip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImpSkip.Click
        ' SmartSkip: <cutlist><Region><start/><end/></Region>...</cutlist>, in units of 100 ns.
        Dim Doc As New Xml.XmlDocument
        Doc.Load(mInFile & ".chapters.xml")
        Dim Regions As New List(Of Segment)
        For Each Region As Xml.XmlNode In Doc.SelectNodes("/cutlist/Region")
            Regions.Add(New Segment With {.Start = Val(Region("start").InnerText) / 10000000, .Finish = Val(Region("end").InnerText) / 10000000})
        Next
        ShowRegions(Regions)
    End Sub

    Private Sub mnuImpComskip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImpComskip.Click
        ' Comskip: "FILE PROCESSING COMPLETE <frames> FRAMES AT <frames a second x 100>", a line
        ' of dashes, then "<start frame><tab><end frame>" a line.
        Dim Lines() As String = IO.File.ReadAllLines(StripExtention(mInFile) & ".txt")
        Dim Words() As String = Split(Trim(Lines(0)), " ")
        Dim FrameRate As Double = Val(Words(UBound(Words))) / 100
        Dim Regions As New List(Of Segment)
        For i As Integer = 2 To UBound(Lines)
            Dim Frames() As String = Split(Trim(Lines(i)), vbTab)
            If Frames.Length = 2 Then Regions.Add(New Segment With {.Start = Val(Frames(0)) / FrameRate, .Finish = Val(Frames(1)) / FrameRate})
        Next
        ShowRegions(Regions)
    End Sub

    ''' <summary>
    ''' Imported regions take the place of the rows of lvPositions.
    ''' </summary>
    Private Sub ShowRegions(ByVal Regions As List(Of Segment))
        lvPositions.Items.Clear()
        For Each Region As Segment In Regions
            lvPositions.Items.Add(SecToMin(Region.Start)).SubItems.Add(SecToMin(Region.Finish))
        Next
        mSelsDirty = True
        UpdateSelDur()
    End Sub

#End Region

#Region " Settings, languages, recent files, tools and help "

    Private mRecent As New List(Of String)    ' media files and clip lists opened last, newest first

    Private Function OptionBoxes() As CheckBox()
        Return New CheckBox() {chkForceJoin, chkKeepMRU, chkDialogView, chkBeep, chkOnTop, chkUpdate, chkFrameAccurate}
    End Function

    ''' <summary>
    ''' Puts back what the last run kept: the Advanced tab, the language and the recent files.
    ''' </summary>
    Private Sub LoadSettings()
        Dim Kept As Xml.XmlNode = gSettings.Item("Options")
        If Kept Is Nothing Then Exit Sub
        For Each Box As CheckBox In OptionBoxes()
            If Kept(Box.Name) IsNot Nothing Then Box.Checked = CBool(Kept(Box.Name).InnerText)
        Next
        If Kept("Language") IsNot Nothing Then Main.mTranslator.Language = Kept("Language").InnerText
        For Each Recent As Xml.XmlNode In Kept.SelectNodes("Recent")
            mRecent.Add(Recent.InnerText)
        Next
    End Sub

    Private Sub SaveSettings()
        Dim Doc As New Xml.XmlDocument
        Dim Kept As Xml.XmlElement = Doc.CreateElement("Options")
        For Each Box As CheckBox In OptionBoxes()
            Kept.AppendChild(Doc.CreateElement(Box.Name)).InnerText = CStr(Box.Checked)
        Next
        Kept.AppendChild(Doc.CreateElement("Language")).InnerText = Main.mTranslator.Language
        For Each Recent As String In mRecent
            Kept.AppendChild(Doc.CreateElement("Recent")).InnerText = Recent
        Next
        gSettings.Item("Options") = Kept
        mStdToolMgr.Save()
        gSettings.Save()
    End Sub

    ''' <summary>
    ''' Puts the chosen language's captions on the menus and the tabs: texts 201 onwards, in the
    ''' order of this list.
    ''' </summary>
    Private Sub ChangeLanguage()
        Dim Captioned() As Object = {MenuItem1, mnuOpen, mnuSave, mnuSaveX, mnuSaveSepFiles, mnuSaveMask, mnuUnload, mnuExit, _
            MenuItem2, mnuInfo, mnuDShow, mnuImpSkip, mnuImpComskip, MenuItem7, mnuPlaySel, mnuPlayUns, mnuTestSeg, mnuLoop, _
            mnuView, mnuCompact, mnuFullscreen, MenuItem5, mnuHelp, mnuCheckUpdate, mnuDonate, MenuItem6, _
            tabPlayer, tabJoin, tabSplit, tabTrace, tabSettings, tabTools}
        For i As Integer = 0 To UBound(Captioned)
            Dim Caption As String = Main.mTranslator.LangText(201 + i)
            If Caption IsNot Nothing Then Captioned(i).Text = Caption
        Next
    End Sub

    Private Sub cTransleditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cTransleditor.Click
        OpenAddress(Main.mTranslator.FileName)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenAddress("mailto:" & My.Settings.TranslationsAddress & "?subject=" & Main.mTranslator.Language)
    End Sub

    Private Sub AddRecent(ByVal File As String)
        If Not chkKeepMRU.Checked Then Exit Sub
        mRecent.Remove(File)
        mRecent.Insert(0, File)
        If mRecent.Count > 8 Then mRecent.RemoveAt(8)
    End Sub

    ''' <summary>
    ''' Lists the recent files between the File menu's two separators.
    ''' </summary>
    Private Sub MenuItem1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem1.Popup
        For Each Item As MenuItem In mnuRecent
            If Item IsNot Nothing Then MenuItem1.MenuItems.Remove(Item)
        Next
        ReDim mnuRecent(mRecent.Count - 1)
        For i As Integer = 0 To mRecent.Count - 1
            mnuRecent(i) = New MenuItem((i + 1) & " " & mRecent(i), AddressOf RecentFile_Click)
            MenuItem1.MenuItems.Add(MenuItem14.Index, mnuRecent(i))
        Next
    End Sub

    Private Sub RecentFile_Click(ByVal sender As Object, ByVal e As EventArgs)
        OpenMediaOrClip(mRecent(Array.IndexOf(mnuRecent, sender)))
    End Sub

    Private Sub chkKeepMRU_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkKeepMRU.CheckedChanged
        If Not chkKeepMRU.Checked Then mRecent.Clear()
    End Sub

    Private Sub RenderStdToolList()
        lbStdTools.Items.Clear()
        For Each Spec As ToolSpec In mStdToolMgr.ToolList
            lbStdTools.Items.Add(Spec)
        Next
    End Sub

    Private Function SelectedTool() As ToolSpec
        Return CType(lbStdTools.SelectedItem, ToolSpec)
    End Function

    Private Sub lbStdTools_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbStdTools.SelectedIndexChanged
        Dim Spec As ToolSpec = SelectedTool()
        If Spec Is Nothing Then Exit Sub
        lblToolDesc.Text = Spec.Desc
        linkToolURL.Text = Spec.URL
        tStdToolPath.Text = Spec.Path.Value
        chkEnabled.Checked = Spec.Enabled
        cToolFind.Enabled = True
        cDetect.Enabled = True
    End Sub

    Private Sub chkEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnabled.CheckedChanged, chkEnabled.Click
        If SelectedTool() IsNot Nothing Then SelectedTool().Enabled = chkEnabled.Checked
    End Sub

    Private Sub linkToolURL_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkToolURL.LinkClicked
        OpenAddress(linkToolURL.Text)
    End Sub

    Private Sub cToolFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cToolFind.Click
        With dlgOpenFile
            .Filter = "All files|*"
            .Multiselect = False
            .FileName = ""
            If .ShowDialog() <> DialogResult.OK Then Exit Sub
            SelectedTool().Path.Value = .FileName
            tStdToolPath.Text = .FileName
        End With
    End Sub

    Private Sub cDetect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cDetect.Click
        If mStdToolMgr.isValid(SelectedTool().DisplayName) Then
            chkEnabled.Checked = True
        Else
            MsgBox(SelectedTool().DisplayName & " was not found: give its path, and check that its filter (" & SelectedTool().Filter & ") is installed.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub cDShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cDShow.Click, mnuDShow.Click
        mainTabs.SelectedTab = tabTrace
        UpdateRTF(vbCrLf & "DirectShow filters:" & vbCrLf & Join(mStdToolMgr.FilterList, vbCrLf) & vbCrLf, MessageType.AsUsual)
    End Sub

    ''' <summary>
    ''' The path of a standard tool, by the name of its path in the catalog.
    ''' </summary>
    Friend Function ToolPath(ByVal Name As String) As String
        For Each Spec As ToolSpec In mStdToolMgr.ToolList
            If Spec.Path.Name = Name Then Return Spec.Path.Value
        Next
        Return ""
    End Function

    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp.Click
        OpenAddress(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help.html"))
    End Sub

    Private Sub mnuDonate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDonate.Click
        OpenAddress(Address(My.Settings.DonateAddress))
    End Sub

    Private Sub mnuCheckUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCheckUpdate.Click
        CheckForUpdates(True)
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem6.Click
        MsgBox(Split(Me.Text, " - ")(0) & " " & My.Application.Info.Version.ToString(), MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Compares the version published at the update address with the program's own. At start
    ''' (Always False) only a newer one is told.
    ''' </summary>
    Private Sub CheckForUpdates(ByVal Always As Boolean)
        Dim Own As Version = My.Application.Info.Version
        Dim Published As Version
        Try
            Using Client As New Net.WebClient
                Published = New Version(Client.DownloadString(Address(My.Settings.UpdateAddress)).Trim())
            End Using
        Catch ex As Exception
            If Always Then MsgBox("The published version could not be read: " & ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        If Published > Own Then
            MsgBox("Version " & Published.ToString() & " is newer than this one, " & Own.ToString() & ".", MsgBoxStyle.Information)
        ElseIf Always Then
            MsgBox("This version, " & Own.ToString() & ", is up to date: the published one is " & Published.ToString() & ".", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' An address from the settings; a relative one is taken from the program's folder.
    ''' </summary>
    Private Function Address(ByVal Setting As String) As String
        Return New Uri(New Uri(AppDomain.CurrentDomain.BaseDirectory), Setting).AbsoluteUri
    End Function

    ''' <summary>
    ''' Opens a file or an address with the program that the desktop has for it: the shell on
    ''' Windows, xdg-open elsewhere.
    ''' </summary>
    Private Sub OpenAddress(ByVal Target As String)
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start(New ProcessStartInfo("xdg-open", """" & Target & """") With {.UseShellExecute = False})
            Else
                Process.Start(Target)
            End If
        Catch ex As Exception
            MsgBox("Could not open " & Target & ": " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

#End Region

End Class

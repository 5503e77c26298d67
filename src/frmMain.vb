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
    ''' The array is empty until it is filled from lvFiles.
    ''' </summary>
    Private mItems() As ListViewItem    'List of items selected in lvFiles.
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
    Private mnuArr(0) As MenuItem       'Temp. var. used to add menu items
    Private mSelsDirty As Boolean       'set when initial selections changed but files not yet forced
    ''' <summary>
    ''' This is Nothing until a waveform has been built for the current audio file.
    ''' </summary>
    Private mAudioWF As Un4seen.Bass.Misc.WaveForm   'waveform data for current audio file
    Private mIsAudio As Boolean         'Are we dealing with an audio file?
    Private mDisplayControl As Control = mPlayer 'either the player or the picture box used to display audio waveform
    ''' <summary>
    ''' The / operator in VB always divides as Double, so this holds 0.15 and not 0.
    ''' </summary>
    Private Const mReactTime As Double = 15 / 100  'length of time which equals 'unrecognised' jog value - used in NextOrPrevFrame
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

End Class

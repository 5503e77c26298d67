Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.mnuOpen = New System.Windows.Forms.MenuItem
		Me.mnuSave = New System.Windows.Forms.MenuItem
		Me.mnuSaveX = New System.Windows.Forms.MenuItem
		Me.mnuSaveSepFiles = New System.Windows.Forms.MenuItem
		Me.MenuItem4 = New System.Windows.Forms.MenuItem
		Me.mnuSaveMask = New System.Windows.Forms.MenuItem
		Me.MenuItem17 = New System.Windows.Forms.MenuItem
		Me.MenuItem14 = New System.Windows.Forms.MenuItem
		Me.mnuUnload = New System.Windows.Forms.MenuItem
		Me.mnuExit = New System.Windows.Forms.MenuItem
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.mnuInfo = New System.Windows.Forms.MenuItem
		Me.mnuDShow = New System.Windows.Forms.MenuItem
		Me.MenuItem3 = New System.Windows.Forms.MenuItem
		Me.MenuItem12 = New System.Windows.Forms.MenuItem
		Me.mnuImpSkip = New System.Windows.Forms.MenuItem
		Me.mnuImpComskip = New System.Windows.Forms.MenuItem
		Me.MenuItem15 = New System.Windows.Forms.MenuItem
		Me.MenuItem16 = New System.Windows.Forms.MenuItem
		Me.MenuItem7 = New System.Windows.Forms.MenuItem
		Me.mnuPlaySel = New System.Windows.Forms.MenuItem
		Me.mnuPlayUns = New System.Windows.Forms.MenuItem
		Me.MenuItem8 = New System.Windows.Forms.MenuItem
		Me.mnuTestSeg = New System.Windows.Forms.MenuItem
		Me.MenuItem13 = New System.Windows.Forms.MenuItem
		Me.mnuLoop = New System.Windows.Forms.MenuItem
		Me.mnuView = New System.Windows.Forms.MenuItem
		Me.mnuCompact = New System.Windows.Forms.MenuItem
		Me.mnuFullscreen = New System.Windows.Forms.MenuItem
		Me.MenuItem5 = New System.Windows.Forms.MenuItem
		Me.mnuHelp = New System.Windows.Forms.MenuItem
		Me.mnuCheckUpdate = New System.Windows.Forms.MenuItem
		Me.mnuDonate = New System.Windows.Forms.MenuItem
		Me.MenuItem6 = New System.Windows.Forms.MenuItem
		Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
		Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
		Me.mainTabs = New System.Windows.Forms.TabControl
		Me.tabPlayer = New System.Windows.Forms.TabPage
		Me.panAudio = New System.Windows.Forms.Panel
		Me.picAudioDetail = New System.Windows.Forms.PictureBox
		Me.picAudioSumm = New System.Windows.Forms.PictureBox
		Me.mPlayer = New AxWMPLib.AxWindowsMediaPlayer
		Me.MPcontrols = New Editor.ucMPcontrols
		Me.tabJoin = New System.Windows.Forms.TabPage
		Me.chkDel = New System.Windows.Forms.CheckBox
		Me.chkAuto = New System.Windows.Forms.CheckBox
		Me.lvFiles = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.tbJoin = New System.Windows.Forms.ToolBar
		Me.cSort = New System.Windows.Forms.ToolBarButton
		Me.cRemove = New System.Windows.Forms.ToolBarButton
		Me.cClear = New System.Windows.Forms.ToolBarButton
		Me.cJoin = New System.Windows.Forms.ToolBarButton
		Me.cOpen = New System.Windows.Forms.ToolBarButton
		Me.cUp = New System.Windows.Forms.ToolBarButton
		Me.cDn = New System.Windows.Forms.ToolBarButton
		Me.cInfo = New System.Windows.Forms.ToolBarButton
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.tabSplit = New System.Windows.Forms.TabPage
		Me.lSize = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.cSplitBrw = New System.Windows.Forms.Button
		Me.tSplitName = New System.Windows.Forms.TextBox
		Me.cSplit = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.cbSize = New System.Windows.Forms.ComboBox
		Me.numSec = New System.Windows.Forms.NumericUpDown
		Me.Label2 = New System.Windows.Forms.Label
		Me.radTime = New System.Windows.Forms.RadioButton
		Me.radPieces = New System.Windows.Forms.RadioButton
		Me.radSize = New System.Windows.Forms.RadioButton
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.numMin = New System.Windows.Forms.NumericUpDown
		Me.numHr = New System.Windows.Forms.NumericUpDown
		Me.numPcs = New System.Windows.Forms.NumericUpDown
		Me.Label5 = New System.Windows.Forms.Label
		Me.tFile2Split = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.tabTrace = New System.Windows.Forms.TabPage
		Me.panStatus = New System.Windows.Forms.Panel
		Me.lMsgStat = New System.Windows.Forms.Label
		Me.picStat = New System.Windows.Forms.PictureBox
		Me.CheckBox1 = New System.Windows.Forms.CheckBox
		Me.rtfTrace = New System.Windows.Forms.RichTextBox
		Me.tbTrace = New System.Windows.Forms.ToolBar
		Me.tcClearTrace = New System.Windows.Forms.ToolBarButton
		Me.tcSaveTrace = New System.Windows.Forms.ToolBarButton
		Me.tabSettings = New System.Windows.Forms.TabPage
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.chkForceJoin = New System.Windows.Forms.CheckBox
		Me.chkKeepMRU = New System.Windows.Forms.CheckBox
		Me.chkDialogView = New System.Windows.Forms.CheckBox
		Me.chkBeep = New System.Windows.Forms.CheckBox
		Me.chkOnTop = New System.Windows.Forms.CheckBox
		Me.chkUpdate = New System.Windows.Forms.CheckBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.chkFrameAccurate = New System.Windows.Forms.CheckBox
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
		Me.cTransleditor = New System.Windows.Forms.Button
		Me.Label8 = New System.Windows.Forms.Label
		Me.cbLang = New System.Windows.Forms.ComboBox
		Me.tabTools = New System.Windows.Forms.TabPage
		Me.GroupBox6 = New System.Windows.Forms.GroupBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.GroupBox5 = New System.Windows.Forms.GroupBox
		Me.cDShow = New System.Windows.Forms.Button
		Me.tStdToolPath = New System.Windows.Forms.TextBox
		Me.Label10 = New System.Windows.Forms.Label
		Me.chkEnabled = New System.Windows.Forms.CheckBox
		Me.cDetect = New System.Windows.Forms.Button
		Me.cToolFind = New System.Windows.Forms.Button
		Me.linkToolURL = New System.Windows.Forms.LinkLabel
		Me.lblToolDesc = New System.Windows.Forms.Label
		Me.lbStdTools = New System.Windows.Forms.ListBox
		Me.panSegments = New System.Windows.Forms.Panel
		Me.lvPositions = New System.Windows.Forms.ListView
		Me.colStart = New System.Windows.Forms.ColumnHeader
		Me.colEnd = New System.Windows.Forms.ColumnHeader
		Me.SegMenu = New System.Windows.Forms.ContextMenu
		Me.MenuItem10 = New System.Windows.Forms.MenuItem
		Me.MenuItem9 = New System.Windows.Forms.MenuItem
		Me.MenuItem11 = New System.Windows.Forms.MenuItem
		Me.tbPositions = New System.Windows.Forms.ToolBar
		Me.cPlayAll = New System.Windows.Forms.ToolBarButton
		Me.cPlayNotSelected = New System.Windows.Forms.ToolBarButton
		Me.cPlaySelected = New System.Windows.Forms.ToolBarButton
		Me.cSaveMask = New System.Windows.Forms.ToolBarButton
		Me.cOpenMask = New System.Windows.Forms.ToolBarButton
		Me.cLoop = New System.Windows.Forms.ToolBarButton
		Me.Label11 = New System.Windows.Forms.Label
		Me.Splitter1 = New System.Windows.Forms.Splitter
		Me.Timer = New System.Windows.Forms.Timer(Me.components)
		Me.Helper = New System.Windows.Forms.HelpProvider
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.statBar = New System.Windows.Forms.StatusBar
		Me.statMain = New System.Windows.Forms.StatusBarPanel
		Me.statSel = New System.Windows.Forms.StatusBarPanel
		Me.statDur = New System.Windows.Forms.StatusBarPanel
		Me.picStatus = New System.Windows.Forms.PictureBox
		Me.PanelFine = New System.Windows.Forms.Panel
		Me.FineResolution = New Editor.ucSlider
		Me.Label9 = New System.Windows.Forms.Label
		Me.cEndFrRev = New System.Windows.Forms.Button
		Me.cEndFrFwd = New System.Windows.Forms.Button
		Me.cStrtFrFwd = New System.Windows.Forms.Button
		Me.cStrtFrRev = New System.Windows.Forms.Button
		Me.lpanFineText = New System.Windows.Forms.Label
		Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
		Me.mainTabs.SuspendLayout()
		Me.tabPlayer.SuspendLayout()
		Me.panAudio.SuspendLayout()
		CType(Me.picAudioDetail, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picAudioSumm, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mPlayer, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabJoin.SuspendLayout()
		Me.tabSplit.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.numSec, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numMin, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numHr, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numPcs, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabTrace.SuspendLayout()
		Me.panStatus.SuspendLayout()
		CType(Me.picStat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabSettings.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.tabTools.SuspendLayout()
		Me.GroupBox6.SuspendLayout()
		Me.GroupBox5.SuspendLayout()
		Me.panSegments.SuspendLayout()
		Me.Panel1.SuspendLayout()
		CType(Me.statMain, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statSel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.statDur, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelFine.SuspendLayout()
		Me.SuspendLayout()
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem7, Me.mnuView, Me.MenuItem5})
		'
		'MenuItem1
		'
		Me.MenuItem1.Index = 0
		Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveX, Me.mnuSaveSepFiles, Me.MenuItem4, Me.mnuSaveMask, Me.MenuItem17, Me.MenuItem14, Me.mnuUnload, Me.mnuExit})
		Me.MenuItem1.Text = "&File"
		'
		'mnuOpen
		'
		Me.mnuOpen.Index = 0
		Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
		Me.mnuOpen.Text = "&Open Movie File"
		'
		'mnuSave
		'
		Me.mnuSave.Index = 1
		Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.F7
		Me.mnuSave.Text = "Sa&ve Selected Parts"
		'
		'mnuSaveX
		'
		Me.mnuSaveX.Index = 2
		Me.mnuSaveX.Shortcut = System.Windows.Forms.Shortcut.ShiftF7
		Me.mnuSaveX.Text = "Save &Without Selected Parts"
		'
		'mnuSaveSepFiles
		'
		Me.mnuSaveSepFiles.Index = 3
		Me.mnuSaveSepFiles.Shortcut = System.Windows.Forms.Shortcut.F6
		Me.mnuSaveSepFiles.Text = "Save Selections as Se&parate files"
		'
		'MenuItem4
		'
		Me.MenuItem4.Index = 4
		Me.MenuItem4.Text = "-"
		'
		'mnuSaveMask
		'
		Me.mnuSaveMask.Index = 5
		Me.mnuSaveMask.Shortcut = System.Windows.Forms.Shortcut.CtrlM
		Me.mnuSaveMask.Text = "&Save Selections as MoviClips"
		'
		'MenuItem17
		'
		Me.MenuItem17.Index = 6
		Me.MenuItem17.Text = "-"
		'
		'MenuItem14
		'
		Me.MenuItem14.Index = 7
		Me.MenuItem14.Text = "-"
		'
		'mnuUnload
		'
		Me.mnuUnload.Index = 8
		Me.mnuUnload.Shortcut = System.Windows.Forms.Shortcut.CtrlW
		Me.mnuUnload.Text = "&Unload Movie"
		'
		'mnuExit
		'
		Me.mnuExit.Index = 9
		Me.mnuExit.Shortcut = System.Windows.Forms.Shortcut.CtrlX
		Me.mnuExit.Text = "E&xit"
		'
		'MenuItem2
		'
		Me.MenuItem2.Index = 1
		Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInfo, Me.mnuDShow, Me.MenuItem3, Me.MenuItem12, Me.mnuImpSkip, Me.mnuImpComskip, Me.MenuItem15, Me.MenuItem16})
		Me.MenuItem2.Text = "&Tools"
		'
		'mnuInfo
		'
		Me.mnuInfo.Enabled = False
		Me.mnuInfo.Index = 0
		Me.mnuInfo.Shortcut = System.Windows.Forms.Shortcut.CtrlI
		Me.mnuInfo.Text = "Show &Information on Movie"
		'
		'mnuDShow
		'
		Me.mnuDShow.Index = 1
		Me.mnuDShow.Text = "Show directShow filters"
		'
		'MenuItem3
		'
		Me.MenuItem3.Index = 2
		Me.MenuItem3.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
		Me.MenuItem3.Text = "&Test"
		Me.MenuItem3.Visible = False
		'
		'MenuItem12
		'
		Me.MenuItem12.Index = 3
		Me.MenuItem12.Text = "-"
		'
		'mnuImpSkip
		'
		Me.mnuImpSkip.Enabled = False
		Me.mnuImpSkip.Index = 4
		Me.mnuImpSkip.Text = "Import SmartSkip file"
		'
		'mnuImpComskip
		'
		Me.mnuImpComskip.Enabled = False
		Me.mnuImpComskip.Index = 5
		Me.mnuImpComskip.Text = "Import Comskip file"
		'
		'MenuItem15
		'
		Me.MenuItem15.Index = 6
		Me.MenuItem15.Text = "-"
		'
		'MenuItem16
		'
		Me.MenuItem16.Enabled = False
		Me.MenuItem16.Index = 7
		Me.MenuItem16.Text = "Run Comskip"
		Me.MenuItem16.Visible = False
		'
		'MenuItem7
		'
		Me.MenuItem7.Index = 2
		Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPlaySel, Me.mnuPlayUns, Me.MenuItem8, Me.mnuTestSeg, Me.MenuItem13, Me.mnuLoop})
		Me.MenuItem7.Text = "&Play"
		'
		'mnuPlaySel
		'
		Me.mnuPlaySel.Index = 0
		Me.mnuPlaySel.Shortcut = System.Windows.Forms.Shortcut.CtrlP
		Me.mnuPlaySel.Text = "Play All &Selected Parts"
		'
		'mnuPlayUns
		'
		Me.mnuPlayUns.Index = 1
		Me.mnuPlayUns.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftP
		Me.mnuPlayUns.Text = "Play Parts &Not Selected"
		'
		'MenuItem8
		'
		Me.MenuItem8.Index = 2
		Me.MenuItem8.Text = "-"
		'
		'mnuTestSeg
		'
		Me.mnuTestSeg.Index = 3
		Me.mnuTestSeg.Shortcut = System.Windows.Forms.Shortcut.CtrlT
		Me.mnuTestSeg.Text = "Play Highligh&ted Part(s)"
		'
		'MenuItem13
		'
		Me.MenuItem13.Index = 4
		Me.MenuItem13.Text = "-"
		'
		'mnuLoop
		'
		Me.mnuLoop.Index = 5
		Me.mnuLoop.Shortcut = System.Windows.Forms.Shortcut.CtrlL
		Me.mnuLoop.Text = "Play in Loop"
		'
		'mnuView
		'
		Me.mnuView.Index = 3
		Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCompact, Me.mnuFullscreen})
		Me.mnuView.Text = "&View"
		'
		'mnuCompact
		'
		Me.mnuCompact.Index = 0
		Me.mnuCompact.Text = "Compact Mode"
		'
		'mnuFullscreen
		'
		Me.mnuFullscreen.Index = 1
		Me.mnuFullscreen.Text = "Full Screen"
		'
		'MenuItem5
		'
		Me.MenuItem5.Index = 4
		Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelp, Me.mnuCheckUpdate, Me.mnuDonate, Me.MenuItem6})
		Me.MenuItem5.Text = "&Help"
		'
		'mnuHelp
		'
		Me.mnuHelp.Index = 0
		Me.mnuHelp.Shortcut = System.Windows.Forms.Shortcut.F1
		Me.mnuHelp.Text = "&Help"
		'
		'mnuCheckUpdate
		'
		Me.mnuCheckUpdate.Index = 1
		Me.mnuCheckUpdate.Text = "&Check for updates"
		'
		'mnuDonate
		'
		Me.mnuDonate.Index = 2
		Me.mnuDonate.Text = "Donate"
		'
		'MenuItem6
		'
		Me.MenuItem6.Index = 3
		Me.MenuItem6.Text = "&About Movica"
		'
		'dlgOpenFile
		'
		Me.dlgOpenFile.Title = "Select video file"
		'
		'dlgSaveFile
		'
		Me.dlgSaveFile.Title = "Select Output file"
		'
		'mainTabs
		'
		Me.mainTabs.Controls.Add(Me.tabPlayer)
		Me.mainTabs.Controls.Add(Me.tabJoin)
		Me.mainTabs.Controls.Add(Me.tabSplit)
		Me.mainTabs.Controls.Add(Me.tabTrace)
		Me.mainTabs.Controls.Add(Me.tabSettings)
		Me.mainTabs.Controls.Add(Me.tabTools)
		Me.mainTabs.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mainTabs.Location = New System.Drawing.Point(0, 0)
		Me.mainTabs.Name = "mainTabs"
		Me.mainTabs.SelectedIndex = 0
		Me.mainTabs.Size = New System.Drawing.Size(594, 420)
		Me.mainTabs.TabIndex = 5
		'
		'tabPlayer
		'
		Me.tabPlayer.BackColor = System.Drawing.Color.Black
		Me.tabPlayer.BackgroundImage = CType(resources.GetObject("tabPlayer.BackgroundImage"), System.Drawing.Image)
		Me.tabPlayer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.tabPlayer.Controls.Add(Me.panAudio)
		Me.tabPlayer.Controls.Add(Me.mPlayer)
		Me.tabPlayer.Controls.Add(Me.MPcontrols)
		Me.tabPlayer.Location = New System.Drawing.Point(4, 22)
		Me.tabPlayer.Name = "tabPlayer"
		Me.tabPlayer.Size = New System.Drawing.Size(586, 394)
		Me.tabPlayer.TabIndex = 0
		Me.tabPlayer.Text = "Player"
		'
		'panAudio
		'
		Me.panAudio.BackColor = System.Drawing.Color.Black
		Me.panAudio.Controls.Add(Me.picAudioDetail)
		Me.panAudio.Controls.Add(Me.picAudioSumm)
		Me.panAudio.Dock = System.Windows.Forms.DockStyle.Fill
		Me.panAudio.Location = New System.Drawing.Point(0, 0)
		Me.panAudio.Name = "panAudio"
		Me.panAudio.Size = New System.Drawing.Size(586, 338)
		Me.panAudio.TabIndex = 4
		Me.panAudio.Visible = False
		'
		'picAudioDetail
		'
		Me.picAudioDetail.BackColor = System.Drawing.Color.White
		Me.picAudioDetail.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
		Me.picAudioDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picAudioDetail.Dock = System.Windows.Forms.DockStyle.Fill
		Me.picAudioDetail.Location = New System.Drawing.Point(0, 0)
		Me.picAudioDetail.Margin = New System.Windows.Forms.Padding(0)
		Me.picAudioDetail.Name = "picAudioDetail"
		Me.picAudioDetail.Size = New System.Drawing.Size(586, 252)
		Me.picAudioDetail.TabIndex = 5
		Me.picAudioDetail.TabStop = False
		Me.ToolTips.SetToolTip(Me.picAudioDetail, "The next release will show detailed waveform views of the audio here")
		'
		'picAudioSumm
		'
		Me.picAudioSumm.BackColor = System.Drawing.Color.White
		Me.picAudioSumm.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.picAudioSumm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picAudioSumm.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.picAudioSumm.Location = New System.Drawing.Point(0, 252)
		Me.picAudioSumm.Name = "picAudioSumm"
		Me.picAudioSumm.Size = New System.Drawing.Size(586, 86)
		Me.picAudioSumm.TabIndex = 4
		Me.picAudioSumm.TabStop = False
		'
		'mPlayer
		'
		Me.mPlayer.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mPlayer.Enabled = True
		Me.mPlayer.Location = New System.Drawing.Point(0, 0)
		Me.mPlayer.Name = "mPlayer"
		Me.mPlayer.OcxState = CType(resources.GetObject("mPlayer.OcxState"), System.Windows.Forms.AxHost.State)
		Me.mPlayer.Size = New System.Drawing.Size(586, 338)
		Me.mPlayer.TabIndex = 1
		Me.mPlayer.TabStop = False
		Me.mPlayer.Visible = False
		'
		'MPcontrols
		'
		Me.MPcontrols.BackColor = System.Drawing.SystemColors.Control
		Me.MPcontrols.DisplayMode = Editor.ucMPcontrols.MPCDisplayMode.Normal
		Me.MPcontrols.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.MPcontrols.Location = New System.Drawing.Point(0, 338)
		Me.MPcontrols.Margin = New System.Windows.Forms.Padding(0)
		Me.MPcontrols.Mute = False
		Me.MPcontrols.Name = "MPcontrols"
		Me.MPcontrols.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
		Me.MPcontrols.Size = New System.Drawing.Size(586, 56)
		Me.MPcontrols.TabIndex = 2
		Me.MPcontrols.Volume = 0
		'
		'tabJoin
		'
		Me.tabJoin.Controls.Add(Me.chkDel)
		Me.tabJoin.Controls.Add(Me.chkAuto)
		Me.tabJoin.Controls.Add(Me.lvFiles)
		Me.tabJoin.Controls.Add(Me.tbJoin)
		Me.tabJoin.Location = New System.Drawing.Point(4, 22)
		Me.tabJoin.Name = "tabJoin"
		Me.tabJoin.Size = New System.Drawing.Size(586, 394)
		Me.tabJoin.TabIndex = 2
		Me.tabJoin.Text = "Join"
		Me.tabJoin.UseVisualStyleBackColor = True
		'
		'chkDel
		'
		Me.chkDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkDel.BackColor = System.Drawing.SystemColors.Control
		Me.chkDel.Location = New System.Drawing.Point(248, 3)
		Me.chkDel.Name = "chkDel"
		Me.chkDel.Size = New System.Drawing.Size(184, 25)
		Me.chkDel.TabIndex = 2
		Me.chkDel.Text = "Delete after joining"
		Me.chkDel.UseVisualStyleBackColor = False
		'
		'chkAuto
		'
		Me.chkAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkAuto.BackColor = System.Drawing.SystemColors.Control
		Me.chkAuto.Checked = True
		Me.chkAuto.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAuto.Location = New System.Drawing.Point(440, 3)
		Me.chkAuto.Name = "chkAuto"
		Me.chkAuto.Size = New System.Drawing.Size(136, 25)
		Me.chkAuto.TabIndex = 2
		Me.chkAuto.Text = "Auto detect parts"
		Me.chkAuto.UseVisualStyleBackColor = False
		'
		'lvFiles
		'
		Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
		Me.lvFiles.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lvFiles.FullRowSelect = True
		Me.lvFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvFiles.Location = New System.Drawing.Point(0, 28)
		Me.lvFiles.Name = "lvFiles"
		Me.lvFiles.Size = New System.Drawing.Size(586, 366)
		Me.lvFiles.TabIndex = 1
		Me.lvFiles.UseCompatibleStateImageBehavior = False
		Me.lvFiles.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Width = 495
		'
		'tbJoin
		'
		Me.tbJoin.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.cSort, Me.cRemove, Me.cClear, Me.cJoin, Me.cOpen, Me.cUp, Me.cDn, Me.cInfo})
		Me.tbJoin.DropDownArrows = True
		Me.tbJoin.ImageList = Me.ImageList1
		Me.tbJoin.Location = New System.Drawing.Point(0, 0)
		Me.tbJoin.Name = "tbJoin"
		Me.tbJoin.ShowToolTips = True
		Me.tbJoin.Size = New System.Drawing.Size(586, 28)
		Me.tbJoin.TabIndex = 0
		'
		'cSort
		'
		Me.cSort.ImageIndex = 1
		Me.cSort.Name = "cSort"
		Me.cSort.Tag = "Sort"
		Me.cSort.ToolTipText = "Sort the list"
		'
		'cRemove
		'
		Me.cRemove.ImageIndex = 5
		Me.cRemove.Name = "cRemove"
		Me.cRemove.Tag = "Remove"
		Me.cRemove.ToolTipText = "Remove the items from the list"
		'
		'cClear
		'
		Me.cClear.ImageIndex = 0
		Me.cClear.Name = "cClear"
		Me.cClear.Tag = "Clear"
		Me.cClear.ToolTipText = "Clear list"
		'
		'cJoin
		'
		Me.cJoin.ImageIndex = 3
		Me.cJoin.Name = "cJoin"
		Me.cJoin.Tag = "Join"
		Me.cJoin.ToolTipText = "Join files in the list"
		'
		'cOpen
		'
		Me.cOpen.ImageIndex = 4
		Me.cOpen.Name = "cOpen"
		Me.cOpen.Tag = "Open"
		Me.cOpen.ToolTipText = "Select file to join"
		'
		'cUp
		'
		Me.cUp.ImageIndex = 6
		Me.cUp.Name = "cUp"
		Me.cUp.Tag = "Up"
		Me.cUp.ToolTipText = "Move highlighted files up"
		'
		'cDn
		'
		Me.cDn.ImageIndex = 7
		Me.cDn.Name = "cDn"
		Me.cDn.Tag = "Dn"
		Me.cDn.ToolTipText = "Move highlighted files down"
		'
		'cInfo
		'
		Me.cInfo.ImageIndex = 10
		Me.cInfo.Name = "cInfo"
		Me.cInfo.Tag = "Info"
		Me.cInfo.ToolTipText = "Show information on files"
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.White
		Me.ImageList1.Images.SetKeyName(0, "")
		Me.ImageList1.Images.SetKeyName(1, "")
		Me.ImageList1.Images.SetKeyName(2, "")
		Me.ImageList1.Images.SetKeyName(3, "")
		Me.ImageList1.Images.SetKeyName(4, "")
		Me.ImageList1.Images.SetKeyName(5, "")
		Me.ImageList1.Images.SetKeyName(6, "")
		Me.ImageList1.Images.SetKeyName(7, "")
		Me.ImageList1.Images.SetKeyName(8, "")
		Me.ImageList1.Images.SetKeyName(9, "")
		Me.ImageList1.Images.SetKeyName(10, "")
		Me.ImageList1.Images.SetKeyName(11, "")
		Me.ImageList1.Images.SetKeyName(12, "")
		Me.ImageList1.Images.SetKeyName(13, "")
		Me.ImageList1.Images.SetKeyName(14, "")
		Me.ImageList1.Images.SetKeyName(15, "")
		Me.ImageList1.Images.SetKeyName(16, "")
		Me.ImageList1.Images.SetKeyName(17, "")
		'
		'tabSplit
		'
		Me.tabSplit.Controls.Add(Me.lSize)
		Me.tabSplit.Controls.Add(Me.Label6)
		Me.tabSplit.Controls.Add(Me.cSplitBrw)
		Me.tabSplit.Controls.Add(Me.tSplitName)
		Me.tabSplit.Controls.Add(Me.cSplit)
		Me.tabSplit.Controls.Add(Me.GroupBox1)
		Me.tabSplit.Controls.Add(Me.tFile2Split)
		Me.tabSplit.Controls.Add(Me.Label1)
		Me.tabSplit.Controls.Add(Me.Label7)
		Me.tabSplit.Location = New System.Drawing.Point(4, 22)
		Me.tabSplit.Name = "tabSplit"
		Me.tabSplit.Size = New System.Drawing.Size(586, 394)
		Me.tabSplit.TabIndex = 3
		Me.tabSplit.Text = "Split"
		Me.tabSplit.UseVisualStyleBackColor = True
		'
		'lSize
		'
		Me.lSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lSize.Location = New System.Drawing.Point(24, 235)
		Me.lSize.Name = "lSize"
		Me.lSize.Size = New System.Drawing.Size(136, 24)
		Me.lSize.TabIndex = 5
		Me.lSize.Text = "0 kb"
		Me.lSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 173)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(104, 40)
		Me.Label6.TabIndex = 5
		Me.Label6.Text = "Name for split files"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cSplitBrw
		'
		Me.cSplitBrw.Enabled = False
		Me.cSplitBrw.Location = New System.Drawing.Point(464, 181)
		Me.cSplitBrw.Name = "cSplitBrw"
		Me.cSplitBrw.Size = New System.Drawing.Size(56, 22)
		Me.cSplitBrw.TabIndex = 4
		Me.cSplitBrw.Text = "Browse"
		'
		'tSplitName
		'
		Me.tSplitName.Location = New System.Drawing.Point(120, 181)
		Me.tSplitName.Name = "tSplitName"
		Me.tSplitName.Size = New System.Drawing.Size(336, 20)
		Me.tSplitName.TabIndex = 3
		'
		'cSplit
		'
		Me.cSplit.Enabled = False
		Me.cSplit.Location = New System.Drawing.Point(16, 269)
		Me.cSplit.Name = "cSplit"
		Me.cSplit.Size = New System.Drawing.Size(504, 32)
		Me.cSplit.TabIndex = 2
		Me.cSplit.Text = "&Split the file"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.cbSize)
		Me.GroupBox1.Controls.Add(Me.numSec)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.radTime)
		Me.GroupBox1.Controls.Add(Me.radPieces)
		Me.GroupBox1.Controls.Add(Me.radSize)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.numMin)
		Me.GroupBox1.Controls.Add(Me.numHr)
		Me.GroupBox1.Controls.Add(Me.numPcs)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(512, 120)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Select splitting method"
		'
		'cbSize
		'
		Me.cbSize.Location = New System.Drawing.Point(128, 84)
		Me.cbSize.Name = "cbSize"
		Me.cbSize.Size = New System.Drawing.Size(72, 21)
		Me.cbSize.Sorted = True
		Me.cbSize.TabIndex = 7
		'
		'numSec
		'
		Me.numSec.Location = New System.Drawing.Point(273, 24)
		Me.numSec.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
		Me.numSec.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numSec.Name = "numSec"
		Me.numSec.Size = New System.Drawing.Size(40, 20)
		Me.numSec.TabIndex = 5
		Me.numSec.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(162, 27)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(16, 23)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "hr"
		'
		'radTime
		'
		Me.radTime.Checked = True
		Me.radTime.Location = New System.Drawing.Point(16, 24)
		Me.radTime.Name = "radTime"
		Me.radTime.Size = New System.Drawing.Size(104, 24)
		Me.radTime.TabIndex = 0
		Me.radTime.TabStop = True
		Me.radTime.Text = "Play Duration"
		'
		'radPieces
		'
		Me.radPieces.Location = New System.Drawing.Point(16, 53)
		Me.radPieces.Name = "radPieces"
		Me.radPieces.Size = New System.Drawing.Size(104, 24)
		Me.radPieces.TabIndex = 0
		Me.radPieces.Text = "Pieces"
		'
		'radSize
		'
		Me.radSize.Location = New System.Drawing.Point(16, 84)
		Me.radSize.Name = "radSize"
		Me.radSize.Size = New System.Drawing.Size(104, 24)
		Me.radSize.TabIndex = 0
		Me.radSize.Text = "Size"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(237, 26)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(24, 23)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "min"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(318, 27)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(35, 23)
		Me.Label4.TabIndex = 2
		Me.Label4.Text = "sec"
		'
		'numMin
		'
		Me.numMin.Location = New System.Drawing.Point(194, 24)
		Me.numMin.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
		Me.numMin.Name = "numMin"
		Me.numMin.Size = New System.Drawing.Size(40, 20)
		Me.numMin.TabIndex = 4
		'
		'numHr
		'
		Me.numHr.Location = New System.Drawing.Point(128, 24)
		Me.numHr.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
		Me.numHr.Name = "numHr"
		Me.numHr.Size = New System.Drawing.Size(32, 20)
		Me.numHr.TabIndex = 3
		'
		'numPcs
		'
		Me.numPcs.Location = New System.Drawing.Point(128, 53)
		Me.numPcs.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
		Me.numPcs.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
		Me.numPcs.Name = "numPcs"
		Me.numPcs.Size = New System.Drawing.Size(40, 20)
		Me.numPcs.TabIndex = 6
		Me.numPcs.Value = New Decimal(New Integer() {2, 0, 0, 0})
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(204, 90)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(35, 23)
		Me.Label5.TabIndex = 2
		Me.Label5.Text = "kb"
		'
		'tFile2Split
		'
		Me.tFile2Split.Location = New System.Drawing.Point(8, 16)
		Me.tFile2Split.Name = "tFile2Split"
		Me.tFile2Split.ReadOnly = True
		Me.tFile2Split.Size = New System.Drawing.Size(512, 20)
		Me.tFile2Split.TabIndex = 0
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(168, 205)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(352, 64)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Note: The durations and file sizes may differ. This is because the logical bound" & _
			"aries of the peices may not co-incide with those inferred from the settings abov" & _
			"e."
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(8, 217)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(160, 16)
		Me.Label7.TabIndex = 5
		Me.Label7.Text = "Estimated file size"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'tabTrace
		'
		Me.tabTrace.Controls.Add(Me.panStatus)
		Me.tabTrace.Controls.Add(Me.CheckBox1)
		Me.tabTrace.Controls.Add(Me.rtfTrace)
		Me.tabTrace.Controls.Add(Me.tbTrace)
		Me.tabTrace.Location = New System.Drawing.Point(4, 22)
		Me.tabTrace.Name = "tabTrace"
		Me.tabTrace.Size = New System.Drawing.Size(586, 394)
		Me.tabTrace.TabIndex = 1
		Me.tabTrace.Text = "Trace"
		Me.tabTrace.UseVisualStyleBackColor = True
		'
		'panStatus
		'
		Me.panStatus.BackColor = System.Drawing.SystemColors.Info
		Me.panStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.panStatus.Controls.Add(Me.lMsgStat)
		Me.panStatus.Controls.Add(Me.picStat)
		Me.panStatus.Location = New System.Drawing.Point(96, 5)
		Me.panStatus.Name = "panStatus"
		Me.Helper.SetShowHelp(Me.panStatus, True)
		Me.panStatus.Size = New System.Drawing.Size(232, 20)
		Me.panStatus.TabIndex = 2
		'
		'lMsgStat
		'
		Me.lMsgStat.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lMsgStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lMsgStat.Location = New System.Drawing.Point(16, 0)
		Me.lMsgStat.Name = "lMsgStat"
		Me.lMsgStat.Size = New System.Drawing.Size(212, 16)
		Me.lMsgStat.TabIndex = 1
		Me.lMsgStat.Text = "Status of last operation"
		Me.lMsgStat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'picStat
		'
		Me.picStat.Dock = System.Windows.Forms.DockStyle.Left
		Me.picStat.Location = New System.Drawing.Point(0, 0)
		Me.picStat.Name = "picStat"
		Me.picStat.Size = New System.Drawing.Size(16, 16)
		Me.picStat.TabIndex = 0
		Me.picStat.TabStop = False
		'
		'CheckBox1
		'
		Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBox1.Checked = True
		Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckBox1.Enabled = False
		Me.CheckBox1.Location = New System.Drawing.Point(408, 8)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(160, 16)
		Me.CheckBox1.TabIndex = 0
		Me.CheckBox1.Text = "Show detailed results"
		Me.CheckBox1.UseVisualStyleBackColor = False
		'
		'rtfTrace
		'
		Me.rtfTrace.DetectUrls = False
		Me.rtfTrace.Dock = System.Windows.Forms.DockStyle.Fill
		Me.rtfTrace.Location = New System.Drawing.Point(0, 28)
		Me.rtfTrace.Name = "rtfTrace"
		Me.rtfTrace.ReadOnly = True
		Me.rtfTrace.Size = New System.Drawing.Size(586, 366)
		Me.rtfTrace.TabIndex = 0
		Me.rtfTrace.Text = "Output from converter shown here"
		'
		'tbTrace
		'
		Me.tbTrace.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tcClearTrace, Me.tcSaveTrace})
		Me.tbTrace.ButtonSize = New System.Drawing.Size(23, 22)
		Me.tbTrace.DropDownArrows = True
		Me.tbTrace.ImageList = Me.ImageList1
		Me.tbTrace.Location = New System.Drawing.Point(0, 0)
		Me.tbTrace.Name = "tbTrace"
		Me.tbTrace.ShowToolTips = True
		Me.tbTrace.Size = New System.Drawing.Size(586, 28)
		Me.tbTrace.TabIndex = 1
		'
		'tcClearTrace
		'
		Me.tcClearTrace.ImageIndex = 0
		Me.tcClearTrace.Name = "tcClearTrace"
		Me.tcClearTrace.Tag = "Clear"
		Me.tcClearTrace.ToolTipText = "Clear the log displayed below"
		'
		'tcSaveTrace
		'
		Me.tcSaveTrace.ImageIndex = 11
		Me.tcSaveTrace.Name = "tcSaveTrace"
		Me.tcSaveTrace.Tag = "Save"
		Me.tcSaveTrace.ToolTipText = "Save the log shown below"
		'
		'tabSettings
		'
		Me.tabSettings.Controls.Add(Me.GroupBox3)
		Me.tabSettings.Controls.Add(Me.GroupBox2)
		Me.tabSettings.Controls.Add(Me.GroupBox4)
		Me.tabSettings.Location = New System.Drawing.Point(4, 22)
		Me.tabSettings.Name = "tabSettings"
		Me.tabSettings.Size = New System.Drawing.Size(586, 394)
		Me.tabSettings.TabIndex = 4
		Me.tabSettings.Text = "Advanced"
		Me.tabSettings.UseVisualStyleBackColor = True
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.chkForceJoin)
		Me.GroupBox3.Controls.Add(Me.chkKeepMRU)
		Me.GroupBox3.Controls.Add(Me.chkDialogView)
		Me.GroupBox3.Controls.Add(Me.chkBeep)
		Me.GroupBox3.Controls.Add(Me.chkOnTop)
		Me.GroupBox3.Controls.Add(Me.chkUpdate)
		Me.GroupBox3.Location = New System.Drawing.Point(16, 15)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(552, 165)
		Me.GroupBox3.TabIndex = 2
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "General"
		'
		'chkForceJoin
		'
		Me.chkForceJoin.Location = New System.Drawing.Point(8, 15)
		Me.chkForceJoin.Name = "chkForceJoin"
		Me.chkForceJoin.Size = New System.Drawing.Size(538, 30)
		Me.chkForceJoin.TabIndex = 0
		Me.chkForceJoin.Text = "Force joining of incompatible files. As the name suggests the results will be unp" & _
			"redictable."
		'
		'chkKeepMRU
		'
		Me.chkKeepMRU.Location = New System.Drawing.Point(8, 114)
		Me.chkKeepMRU.Name = "chkKeepMRU"
		Me.chkKeepMRU.Size = New System.Drawing.Size(538, 23)
		Me.chkKeepMRU.TabIndex = 0
		Me.chkKeepMRU.Text = "Keep history"
		'
		'chkDialogView
		'
		Me.chkDialogView.Checked = True
		Me.chkDialogView.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkDialogView.Location = New System.Drawing.Point(8, 41)
		Me.chkDialogView.Name = "chkDialogView"
		Me.chkDialogView.Size = New System.Drawing.Size(538, 23)
		Me.chkDialogView.TabIndex = 0
		Me.chkDialogView.Text = "Show thumbnails when selecting video files"
		'
		'chkBeep
		'
		Me.chkBeep.Location = New System.Drawing.Point(8, 90)
		Me.chkBeep.Name = "chkBeep"
		Me.chkBeep.Size = New System.Drawing.Size(538, 23)
		Me.chkBeep.TabIndex = 0
		Me.chkBeep.Text = "Beep when done"
		'
		'chkOnTop
		'
		Me.chkOnTop.Location = New System.Drawing.Point(8, 66)
		Me.chkOnTop.Name = "chkOnTop"
		Me.chkOnTop.Size = New System.Drawing.Size(538, 23)
		Me.chkOnTop.TabIndex = 0
		Me.chkOnTop.Text = "Keep Movica window on top when playing"
		'
		'chkUpdate
		'
		Me.chkUpdate.Location = New System.Drawing.Point(8, 138)
		Me.chkUpdate.Name = "chkUpdate"
		Me.chkUpdate.Size = New System.Drawing.Size(538, 23)
		Me.chkUpdate.TabIndex = 0
		Me.chkUpdate.Text = "Check for updates at startup"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.chkFrameAccurate)
		Me.GroupBox2.Location = New System.Drawing.Point(16, 186)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(552, 62)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Windows Media (.wmv / .asf)"
		'
		'chkFrameAccurate
		'
		Me.chkFrameAccurate.Location = New System.Drawing.Point(8, 22)
		Me.chkFrameAccurate.Name = "chkFrameAccurate"
		Me.chkFrameAccurate.Size = New System.Drawing.Size(512, 32)
		Me.chkFrameAccurate.TabIndex = 0
		Me.chkFrameAccurate.Text = "Enable frame accurate editing (This does not work on all files; turn this option " & _
			"off if your edit is not successful)"
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.LinkLabel1)
		Me.GroupBox4.Controls.Add(Me.cTransleditor)
		Me.GroupBox4.Controls.Add(Me.Label8)
		Me.GroupBox4.Controls.Add(Me.cbLang)
		Me.GroupBox4.Location = New System.Drawing.Point(16, 256)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(552, 104)
		Me.GroupBox4.TabIndex = 3
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Language"
		'
		'LinkLabel1
		'
		Me.LinkLabel1.Location = New System.Drawing.Point(392, 72)
		Me.LinkLabel1.Name = "LinkLabel1"
		Me.LinkLabel1.Size = New System.Drawing.Size(100, 23)
		Me.LinkLabel1.TabIndex = 3
		Me.LinkLabel1.TabStop = True
		Me.LinkLabel1.Text = "Send it to Movica"
		Me.ToolTips.SetToolTip(Me.LinkLabel1, "email your translations for addition in the next version")
		'
		'cTransleditor
		'
		Me.cTransleditor.Location = New System.Drawing.Point(232, 72)
		Me.cTransleditor.Name = "cTransleditor"
		Me.cTransleditor.Size = New System.Drawing.Size(152, 24)
		Me.cTransleditor.TabIndex = 2
		Me.cTransleditor.Text = "Edit Languages"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(232, 24)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(248, 48)
		Me.Label8.TabIndex = 1
		Me.Label8.Text = "Please do not laugh too hard at the translations. Help me by sending me your tran" & _
			"slations. Use button below to edit."
		'
		'cbLang
		'
		Me.cbLang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbLang.Location = New System.Drawing.Point(8, 32)
		Me.cbLang.Name = "cbLang"
		Me.cbLang.Size = New System.Drawing.Size(192, 21)
		Me.cbLang.TabIndex = 0
		'
		'tabTools
		'
		Me.tabTools.Controls.Add(Me.GroupBox6)
		Me.tabTools.Controls.Add(Me.GroupBox5)
		Me.tabTools.Location = New System.Drawing.Point(4, 22)
		Me.tabTools.Name = "tabTools"
		Me.tabTools.Padding = New System.Windows.Forms.Padding(3)
		Me.tabTools.Size = New System.Drawing.Size(586, 394)
		Me.tabTools.TabIndex = 5
		Me.tabTools.Text = "Add Tools"
		Me.tabTools.ToolTipText = "Add support for more tools"
		Me.tabTools.UseVisualStyleBackColor = True
		'
		'GroupBox6
		'
		Me.GroupBox6.Controls.Add(Me.Label12)
		Me.GroupBox6.Location = New System.Drawing.Point(6, 230)
		Me.GroupBox6.Name = "GroupBox6"
		Me.GroupBox6.Size = New System.Drawing.Size(574, 156)
		Me.GroupBox6.TabIndex = 1
		Me.GroupBox6.TabStop = False
		Me.GroupBox6.Text = "Any command-line tool"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(13, 30)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(86, 13)
		Me.Label12.TabIndex = 0
		Me.Label12.Text = "Still working on it"
		'
		'GroupBox5
		'
		Me.GroupBox5.Controls.Add(Me.cDShow)
		Me.GroupBox5.Controls.Add(Me.tStdToolPath)
		Me.GroupBox5.Controls.Add(Me.Label10)
		Me.GroupBox5.Controls.Add(Me.chkEnabled)
		Me.GroupBox5.Controls.Add(Me.cDetect)
		Me.GroupBox5.Controls.Add(Me.cToolFind)
		Me.GroupBox5.Controls.Add(Me.linkToolURL)
		Me.GroupBox5.Controls.Add(Me.lblToolDesc)
		Me.GroupBox5.Controls.Add(Me.lbStdTools)
		Me.GroupBox5.Location = New System.Drawing.Point(6, 6)
		Me.GroupBox5.Name = "GroupBox5"
		Me.GroupBox5.Size = New System.Drawing.Size(574, 218)
		Me.GroupBox5.TabIndex = 0
		Me.GroupBox5.TabStop = False
		Me.GroupBox5.Text = "Standard tools"
		'
		'cDShow
		'
		Me.cDShow.Location = New System.Drawing.Point(174, 183)
		Me.cDShow.Name = "cDShow"
		Me.cDShow.Size = New System.Drawing.Size(387, 22)
		Me.cDShow.TabIndex = 8
		Me.cDShow.Text = "List filters"
		Me.cDShow.UseVisualStyleBackColor = True
		'
		'tStdToolPath
		'
		Me.tStdToolPath.Location = New System.Drawing.Point(206, 157)
		Me.tStdToolPath.Name = "tStdToolPath"
		Me.tStdToolPath.ReadOnly = True
		Me.tStdToolPath.Size = New System.Drawing.Size(300, 20)
		Me.tStdToolPath.TabIndex = 3
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(171, 160)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(29, 13)
		Me.Label10.TabIndex = 7
		Me.Label10.Text = "Path"
		'
		'chkEnabled
		'
		Me.chkEnabled.AutoSize = True
		Me.chkEnabled.Location = New System.Drawing.Point(174, 20)
		Me.chkEnabled.Name = "chkEnabled"
		Me.chkEnabled.Size = New System.Drawing.Size(98, 17)
		Me.chkEnabled.TabIndex = 6
		Me.chkEnabled.Text = "Enable this tool"
		Me.chkEnabled.UseVisualStyleBackColor = True
		'
		'cDetect
		'
		Me.cDetect.Enabled = False
		Me.cDetect.Location = New System.Drawing.Point(513, 16)
		Me.cDetect.Name = "cDetect"
		Me.cDetect.Size = New System.Drawing.Size(49, 47)
		Me.cDetect.TabIndex = 5
		Me.cDetect.Text = "Auto Detect"
		Me.cDetect.UseVisualStyleBackColor = True
		'
		'cToolFind
		'
		Me.cToolFind.Enabled = False
		Me.cToolFind.Location = New System.Drawing.Point(512, 156)
		Me.cToolFind.Name = "cToolFind"
		Me.cToolFind.Size = New System.Drawing.Size(50, 20)
		Me.cToolFind.TabIndex = 4
		Me.cToolFind.Text = "&Browse"
		Me.cToolFind.UseVisualStyleBackColor = True
		'
		'linkToolURL
		'
		Me.linkToolURL.AutoSize = True
		Me.linkToolURL.Location = New System.Drawing.Point(171, 134)
		Me.linkToolURL.Name = "linkToolURL"
		Me.linkToolURL.Size = New System.Drawing.Size(59, 13)
		Me.linkToolURL.TabIndex = 2
		Me.linkToolURL.TabStop = True
		Me.linkToolURL.Text = "LinkLabel2"
		'
		'lblToolDesc
		'
		Me.lblToolDesc.Location = New System.Drawing.Point(174, 45)
		Me.lblToolDesc.Name = "lblToolDesc"
		Me.lblToolDesc.Size = New System.Drawing.Size(332, 82)
		Me.lblToolDesc.TabIndex = 1
		Me.lblToolDesc.Text = "Label10"
		'
		'lbStdTools
		'
		Me.lbStdTools.DisplayMember = "DisplayName"
		Me.lbStdTools.FormattingEnabled = True
		Me.lbStdTools.Location = New System.Drawing.Point(14, 20)
		Me.lbStdTools.Name = "lbStdTools"
		Me.lbStdTools.Size = New System.Drawing.Size(151, 186)
		Me.lbStdTools.Sorted = True
		Me.lbStdTools.TabIndex = 0
		'
		'panSegments
		'
		Me.panSegments.Controls.Add(Me.lvPositions)
		Me.panSegments.Controls.Add(Me.tbPositions)
		Me.panSegments.Controls.Add(Me.Label11)
		Me.panSegments.Dock = System.Windows.Forms.DockStyle.Right
		Me.panSegments.Location = New System.Drawing.Point(597, 0)
		Me.panSegments.Name = "panSegments"
		Me.panSegments.Size = New System.Drawing.Size(139, 420)
		Me.panSegments.TabIndex = 6
		'
		'lvPositions
		'
		Me.lvPositions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStart, Me.colEnd})
		Me.lvPositions.ContextMenu = Me.SegMenu
		Me.lvPositions.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lvPositions.FullRowSelect = True
		Me.lvPositions.HideSelection = False
		Me.lvPositions.Location = New System.Drawing.Point(0, 44)
		Me.lvPositions.Name = "lvPositions"
		Me.lvPositions.Size = New System.Drawing.Size(139, 376)
		Me.lvPositions.TabIndex = 4
		Me.lvPositions.UseCompatibleStateImageBehavior = False
		Me.lvPositions.View = System.Windows.Forms.View.Details
		'
		'colStart
		'
		Me.colStart.Text = "Start"
		Me.colStart.Width = 67
		'
		'colEnd
		'
		Me.colEnd.Text = "End"
		Me.colEnd.Width = 68
		'
		'SegMenu
		'
		Me.SegMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem9, Me.MenuItem11})
		'
		'MenuItem10
		'
		Me.MenuItem10.Index = 0
		Me.MenuItem10.Text = "&Delete"
		'
		'MenuItem9
		'
		Me.MenuItem9.Index = 1
		Me.MenuItem9.Text = "&Copy"
		'
		'MenuItem11
		'
		Me.MenuItem11.Index = 2
		Me.MenuItem11.Text = "&Paste"
		'
		'tbPositions
		'
		Me.tbPositions.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.tbPositions.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.cPlayAll, Me.cPlayNotSelected, Me.cPlaySelected, Me.cSaveMask, Me.cOpenMask, Me.cLoop})
		Me.tbPositions.ButtonSize = New System.Drawing.Size(22, 22)
		Me.tbPositions.DropDownArrows = True
		Me.tbPositions.ImageList = Me.ImageList1
		Me.tbPositions.Location = New System.Drawing.Point(0, 16)
		Me.tbPositions.Name = "tbPositions"
		Me.tbPositions.ShowToolTips = True
		Me.tbPositions.Size = New System.Drawing.Size(139, 28)
		Me.tbPositions.TabIndex = 6
		'
		'cPlayAll
		'
		Me.cPlayAll.ImageIndex = 14
		Me.cPlayAll.Name = "cPlayAll"
		Me.cPlayAll.Tag = "Play"
		Me.cPlayAll.ToolTipText = "Play all the selected parts. Closest thing to a proof test [Ctrl + P]"
		'
		'cPlayNotSelected
		'
		Me.cPlayNotSelected.ImageIndex = 15
		Me.cPlayNotSelected.Name = "cPlayNotSelected"
		Me.cPlayNotSelected.Tag = "PlayNotSelected"
		Me.cPlayNotSelected.ToolTipText = "Plays all those parts of the movie that are not selected [Shift + Ctrl + P]"
		'
		'cPlaySelected
		'
		Me.cPlaySelected.ImageIndex = 16
		Me.cPlaySelected.Name = "cPlaySelected"
		Me.cPlaySelected.Tag = "PlaySelected"
		Me.cPlaySelected.ToolTipText = "Play just the highlighted parts from the list below [Ctrl + T]"
		'
		'cSaveMask
		'
		Me.cSaveMask.ImageIndex = 11
		Me.cSaveMask.Name = "cSaveMask"
		Me.cSaveMask.Tag = "Save"
		Me.cSaveMask.ToolTipText = "Save the parts as a MoviClip (er..cliplist?) [Ctrl + M]"
		'
		'cOpenMask
		'
		Me.cOpenMask.ImageIndex = 4
		Me.cOpenMask.Name = "cOpenMask"
		Me.cOpenMask.Tag = "Open"
		Me.cOpenMask.ToolTipText = "Open a MoviClip"
		'
		'cLoop
		'
		Me.cLoop.ImageIndex = 17
		Me.cLoop.Name = "cLoop"
		Me.cLoop.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
		Me.cLoop.Tag = "ToggleRepeat"
		Me.cLoop.ToolTipText = "Repeat play (Ctrl + L)"
		'
		'Label11
		'
		Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label11.Location = New System.Drawing.Point(0, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(139, 16)
		Me.Label11.TabIndex = 5
		Me.Label11.Text = "Selected Parts"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Splitter1
		'
		Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
		Me.Splitter1.Location = New System.Drawing.Point(594, 0)
		Me.Splitter1.Name = "Splitter1"
		Me.Splitter1.Size = New System.Drawing.Size(3, 420)
		Me.Splitter1.TabIndex = 8
		Me.Splitter1.TabStop = False
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.statBar)
		Me.Panel1.Controls.Add(Me.picStatus)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 436)
		Me.Panel1.Name = "Panel1"
		Me.Helper.SetShowHelp(Me.Panel1, True)
		Me.Panel1.Size = New System.Drawing.Size(736, 22)
		Me.Panel1.TabIndex = 9
		'
		'statBar
		'
		Me.statBar.Location = New System.Drawing.Point(22, 0)
		Me.statBar.Name = "statBar"
		Me.statBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statMain, Me.statSel, Me.statDur})
		Me.statBar.ShowPanels = True
		Me.statBar.Size = New System.Drawing.Size(714, 22)
		Me.statBar.TabIndex = 3
		'
		'statMain
		'
		Me.statMain.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.statMain.Name = "statMain"
		Me.statMain.Text = "Status displayed here"
		Me.statMain.Width = 617
		'
		'statSel
		'
		Me.statSel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statSel.MinWidth = 40
		Me.statSel.Name = "statSel"
		Me.statSel.Width = 40
		'
		'statDur
		'
		Me.statDur.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.statDur.MinWidth = 40
		Me.statDur.Name = "statDur"
		Me.statDur.Width = 40
		'
		'picStatus
		'
		Me.picStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.picStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picStatus.Dock = System.Windows.Forms.DockStyle.Left
		Me.picStatus.Image = CType(resources.GetObject("picStatus.Image"), System.Drawing.Image)
		Me.picStatus.ImageLocation = ""
		Me.picStatus.InitialImage = Nothing
		Me.picStatus.Location = New System.Drawing.Point(0, 0)
		Me.picStatus.Name = "picStatus"
		Me.picStatus.Padding = New System.Windows.Forms.Padding(2)
		Me.picStatus.Size = New System.Drawing.Size(22, 22)
		Me.picStatus.TabIndex = 1
		Me.picStatus.TabStop = False
		Me.picStatus.Visible = False
		'
		'PanelFine
		'
		Me.PanelFine.Controls.Add(Me.FineResolution)
		Me.PanelFine.Controls.Add(Me.Label9)
		Me.PanelFine.Controls.Add(Me.cEndFrRev)
		Me.PanelFine.Controls.Add(Me.cEndFrFwd)
		Me.PanelFine.Controls.Add(Me.cStrtFrFwd)
		Me.PanelFine.Controls.Add(Me.cStrtFrRev)
		Me.PanelFine.Controls.Add(Me.lpanFineText)
		Me.PanelFine.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.PanelFine.Location = New System.Drawing.Point(0, 420)
		Me.PanelFine.Name = "PanelFine"
		Me.PanelFine.Size = New System.Drawing.Size(736, 16)
		Me.PanelFine.TabIndex = 3
		'
		'FineResolution
		'
		Me.FineResolution.BackColor = System.Drawing.SystemColors.ControlDark
		Me.FineResolution.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.FineResolution.Location = New System.Drawing.Point(120, 0)
		Me.FineResolution.Maximum = 1.0!
		Me.FineResolution.Minimum = 0.01!
		Me.FineResolution.Name = "FineResolution"
		Me.FineResolution.Padding = New System.Windows.Forms.Padding(2)
		Me.FineResolution.Size = New System.Drawing.Size(568, 16)
		Me.FineResolution.TabIndex = 15
		Me.ToolTips.SetToolTip(Me.FineResolution, "Please use the slider to set the granularity of the fine tuning arrow buttons")
		Me.FineResolution.Value = 0.15!
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.ControlDark
		Me.Label9.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label9.Location = New System.Drawing.Point(48, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(72, 16)
		Me.Label9.TabIndex = 16
		Me.Label9.Text = "  Granularity"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.ToolTips.SetToolTip(Me.Label9, "Please use the slider to set the granularity of the fine tuning arrow buttons")
		'
		'cEndFrRev
		'
		Me.cEndFrRev.BackColor = System.Drawing.SystemColors.ControlDark
		Me.cEndFrRev.Dock = System.Windows.Forms.DockStyle.Right
		Me.cEndFrRev.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.cEndFrRev.ImageIndex = 9
		Me.cEndFrRev.ImageList = Me.ImageList1
		Me.cEndFrRev.Location = New System.Drawing.Point(688, 0)
		Me.cEndFrRev.Name = "cEndFrRev"
		Me.cEndFrRev.Size = New System.Drawing.Size(24, 16)
		Me.cEndFrRev.TabIndex = 14
		Me.ToolTips.SetToolTip(Me.cEndFrRev, "Move end point earlier")
		Me.cEndFrRev.UseVisualStyleBackColor = False
		'
		'cEndFrFwd
		'
		Me.cEndFrFwd.BackColor = System.Drawing.SystemColors.ControlDark
		Me.cEndFrFwd.Dock = System.Windows.Forms.DockStyle.Right
		Me.cEndFrFwd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.cEndFrFwd.ImageIndex = 8
		Me.cEndFrFwd.ImageList = Me.ImageList1
		Me.cEndFrFwd.Location = New System.Drawing.Point(712, 0)
		Me.cEndFrFwd.Name = "cEndFrFwd"
		Me.cEndFrFwd.Size = New System.Drawing.Size(24, 16)
		Me.cEndFrFwd.TabIndex = 13
		Me.ToolTips.SetToolTip(Me.cEndFrFwd, "Move end point later")
		Me.cEndFrFwd.UseVisualStyleBackColor = False
		'
		'cStrtFrFwd
		'
		Me.cStrtFrFwd.BackColor = System.Drawing.SystemColors.ControlDark
		Me.cStrtFrFwd.Dock = System.Windows.Forms.DockStyle.Left
		Me.cStrtFrFwd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.cStrtFrFwd.ImageIndex = 8
		Me.cStrtFrFwd.ImageList = Me.ImageList1
		Me.cStrtFrFwd.Location = New System.Drawing.Point(24, 0)
		Me.cStrtFrFwd.Name = "cStrtFrFwd"
		Me.cStrtFrFwd.Size = New System.Drawing.Size(24, 16)
		Me.cStrtFrFwd.TabIndex = 12
		Me.ToolTips.SetToolTip(Me.cStrtFrFwd, "Move starting point later")
		Me.cStrtFrFwd.UseVisualStyleBackColor = False
		'
		'cStrtFrRev
		'
		Me.cStrtFrRev.BackColor = System.Drawing.SystemColors.ControlDark
		Me.cStrtFrRev.Dock = System.Windows.Forms.DockStyle.Left
		Me.cStrtFrRev.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.cStrtFrRev.ImageIndex = 9
		Me.cStrtFrRev.ImageList = Me.ImageList1
		Me.cStrtFrRev.Location = New System.Drawing.Point(0, 0)
		Me.cStrtFrRev.Name = "cStrtFrRev"
		Me.cStrtFrRev.Size = New System.Drawing.Size(24, 16)
		Me.cStrtFrRev.TabIndex = 11
		Me.ToolTips.SetToolTip(Me.cStrtFrRev, "Move starting point earlier")
		Me.cStrtFrRev.UseVisualStyleBackColor = False
		'
		'lpanFineText
		'
		Me.lpanFineText.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lpanFineText.Location = New System.Drawing.Point(0, 0)
		Me.lpanFineText.Name = "lpanFineText"
		Me.lpanFineText.Size = New System.Drawing.Size(736, 16)
		Me.lpanFineText.TabIndex = 18
		Me.lpanFineText.Text = "The fine tuning controls will be available here when you highlight a particular s" & _
			"election from the right on the 'Player' tab."
		Me.lpanFineText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'frmMain
		'
		Me.AllowDrop = True
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ClientSize = New System.Drawing.Size(736, 458)
		Me.Controls.Add(Me.mainTabs)
		Me.Controls.Add(Me.Splitter1)
		Me.Controls.Add(Me.panSegments)
		Me.Controls.Add(Me.PanelFine)
		Me.Controls.Add(Me.Panel1)
		Me.DoubleBuffered = True
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Menu = Me.MainMenu1
		Me.MinimumSize = New System.Drawing.Size(600, 485)
		Me.Name = "frmMain"
		Me.Text = "Movica"
		Me.mainTabs.ResumeLayout(False)
		Me.tabPlayer.ResumeLayout(False)
		Me.panAudio.ResumeLayout(False)
		CType(Me.picAudioDetail, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picAudioSumm, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mPlayer, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabJoin.ResumeLayout(False)
		Me.tabJoin.PerformLayout()
		Me.tabSplit.ResumeLayout(False)
		Me.tabSplit.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.numSec, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numMin, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numHr, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numPcs, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabTrace.ResumeLayout(False)
		Me.tabTrace.PerformLayout()
		Me.panStatus.ResumeLayout(False)
		CType(Me.picStat, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabSettings.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox4.ResumeLayout(False)
		Me.tabTools.ResumeLayout(False)
		Me.GroupBox6.ResumeLayout(False)
		Me.GroupBox6.PerformLayout()
		Me.GroupBox5.ResumeLayout(False)
		Me.GroupBox5.PerformLayout()
		Me.panSegments.ResumeLayout(False)
		Me.panSegments.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		CType(Me.statMain, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statSel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.statDur, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picStatus, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelFine.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class

Imports Editor

''' <summary>
''' Settings kept across runs, languages, recent files, the Add Tools tab, skip files and the
''' Help menu.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' What the program asks the desktop to open while Act runs.
    ''' </summary>
    Private Function OpenedBy(ByVal Act As Action) As String
        ' Each request to open something adds a line to the Opened file, so counting the lines
        ' before Act lets the wait detect the new one.
        Dim Before As Integer = If(File.Exists(Opened), File.ReadAllLines(Opened).Length, 0)
        Act()
        WaitFor(Function() File.Exists(Opened) AndAlso File.ReadAllLines(Opened).Length > Before, "the opener")
        ' Under Mono, the opener's end, if it comes while a message box is up, ends that box.
        Pump(500)
        ' The newest line is whatever Act caused the desktop to open.
        Return File.ReadAllLines(Opened).Last()
    End Function

    Private Function Told(ByVal Act As Action) As String
        Using Answers As New Dialogs("OK")
            Act()
            ' Single fails the test unless Act showed exactly one message box.
            Return Answers.Told.Single()
        End Using
    End Function

    <Fact>
    Sub KeepsTheOptionsTheLanguageAndTheToolsForTheNextRun()
        Run(Sub()
                Dim Form As frmMain = Start()
                Form.chkBeep.Checked = True
                Form.chkDialogView.Checked = False
                Form.chkFrameAccurate.Checked = True
                ' The chosen language and the enabled second catalog tool are saved along with the
                ' three check boxes.
                Form.cbLang.SelectedItem = "Deutsch"
                Form.mainTabs.SelectedTab = Form.tabTools
                Form.lbStdTools.SelectedIndex = 1
                Form.chkEnabled.Checked = True
                Quit(Form)

                ' KeepSettings makes the new start read what the last Quit saved. chkKeepMRU was
                ' never set, so it comes back off.
                Form = Start(KeepSettings:=True)
                Assert.True(Form.chkBeep.Checked)
                Assert.False(Form.chkDialogView.Checked)
                Assert.True(Form.chkFrameAccurate.Checked)
                Assert.False(Form.chkKeepMRU.Checked)
                Assert.Equal("Deutsch", Form.cbLang.SelectedItem)
                ' The saved language is applied at start, so the tab already carries its Deutsch
                ' caption.
                Assert.Equal("Abspielen", Form.tabPlayer.Text)
                ' The enabled Real Media tool adds .rm to the enabled extensions.
                Assert.Contains(".rm", Field(Of StdToolMgr)(Form, "mStdToolMgr").ValidExtenstions(True))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub PutsTheChosenLanguageOnTheMenusAndTabs()
        Run(Sub()
                Dim Form As frmMain = Start()
                Assert.Equal({"Deutsch", "English"}, Form.cbLang.Items.Cast(Of String))
                Form.mainTabs.SelectedTab = Form.tabSettings
                Form.cbLang.SelectedItem = "Deutsch"
                Assert.Equal("Film &öffnen", Form.mnuOpen.Text)
                Assert.Equal("Verbinden", Form.tabJoin.Text)
                ' The shared translator's texts change too, not just the form's captions.
                Assert.Equal("Dauer", Main.mTranslator.LangText(121))
                ' The translator editor button opens the chosen language's text file in the
                ' Languages folder, and the link opens a mail with the language as its subject.
                Assert.Equal(Folder & "Languages/Deutsch.txt", OpenedBy(Sub() Form.cTransleditor.PerformClick()))
                Assert.Equal("mailto:translations@localhost?subject=Deutsch", OpenedBy(Sub() Invoke(Form.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Form.LinkLabel1.Links(0)))))
                ' Switching back to English restores the captions without a restart.
                Form.cbLang.SelectedItem = "English"
                Assert.Equal("&Open Movie File", Form.mnuOpen.Text)
                Assert.Equal("Join", Form.tabJoin.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ListsTheFilesOpenedLastInTheFileMenu()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' Listed raises the File menu's popup so the menu rebuilds, then returns the
                ' captions between MenuItem17 and MenuItem14, where the recent files sit.
                Dim Listed As Func(Of String()) = Function()
                                                      Invoke(Form.MenuItem1, "OnPopup", EventArgs.Empty)
                                                      Dim Items As List(Of MenuItem) = Form.MenuItem1.MenuItems.Cast(Of MenuItem).ToList()
                                                      Return Items.Skip(Form.MenuItem17.Index + 1).Take(Form.MenuItem14.Index - Form.MenuItem17.Index - 1).Select(Function(Item) Item.Text).ToArray()
                                                  End Function
                Form.chkKeepMRU.Checked = True
                Load(Form, Clip(".mpg"))
                Load(Form, Clip(".wmv"))
                ' The list is newest first and numbered, so the .wmv opened last is entry 1.
                Assert.Equal({"1 " & Clip(".wmv"), "2 " & Clip(".mpg")}, Listed())
                ' Index + 2 is the second recent entry, the .mpg. Choosing it reopens that file,
                ' which the wait checks through the URL and the private mFileLoaded flag, and
                ' moves the file to the top of the list.
                Form.MenuItem1.MenuItems(Form.MenuItem17.Index + 2).PerformClick()
                WaitFor(Function() Form.mPlayer.URL = Clip(".mpg") AndAlso Field(Of Boolean)(Form, "mFileLoaded"), "the file chosen")
                Assert.Equal({"1 " & Clip(".mpg"), "2 " & Clip(".wmv")}, Listed())
                ' Turning the option off empties the list at once.
                Form.chkKeepMRU.Checked = False
                Assert.Empty(Listed())
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub TheAddToolsTabShowsEnablesAndFindsTools()
        Run(Sub()
                Dim Form As frmMain = Start()
                Form.mainTabs.SelectedTab = Form.tabTools
                Assert.Equal({"Flash video (flvtool2)", "Real Media (rmeditor)"}, From Spec As ToolSpec In Form.lbStdTools.Items Select Spec.DisplayName)
                Form.lbStdTools.SelectedIndex = 1
                Assert.StartsWith("Cuts, joins and splits Real Media", Form.lblToolDesc.Text)
                ' Before detection, the path box shows the catalog's default install path and the
                ' tool is off.
                Assert.Equal("C:\Program Files\Real\RealProducer Basic 11\rmeditor.exe", Form.tStdToolPath.Text)
                Assert.False(Form.chkEnabled.Checked)
                ' Detect reports the missing tool in a single message and leaves the tool
                ' disabled.
                Assert.StartsWith("Real Media (rmeditor) was not found", Told(Sub() Form.cDetect.PerformClick()))
                ' The find dialog is answered with a path, which goes into the path box. Detect
                ' then finds the tool there, enables it and adds .rm to the extensions.
                Using New Dialogs(Folder & "rmeditor")
                    Form.cToolFind.PerformClick()
                End Using
                Assert.Equal(Folder & "rmeditor", Form.tStdToolPath.Text)
                Form.cDetect.PerformClick()
                Assert.True(Form.chkEnabled.Checked)
                Assert.Contains(".rm", Field(Of StdToolMgr)(Form, "mStdToolMgr").ValidExtenstions(True))
                Assert.Equal("https://www.realnetworks.com", OpenedBy(Sub() Invoke(Form.linkToolURL, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Form.linkToolURL.Links(0)))))
                ' The DirectShow button writes a listing to the trace box, and that listing must
                ' name the RealMedia source.
                Form.cDShow.PerformClick()
                Assert.Contains("RealMedia Source", Form.rtfTrace.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub ToolsComeBackFromTheSettingsOverTheCatalog()
        Run(Sub()
                ' Starting and disposing a form once sets up the shared settings before the test
                ' replaces their Tools entry.
                Start().Dispose()
                Dim Saved As New Xml.XmlDocument
                Saved.LoadXml("<Tools><Tool><DisplayName>Real Media (rmeditor)</DisplayName><Enabled>yes</Enabled><Path>/nowhere/rmeditor</Path></Tool>" &
                              "<Tool><DisplayName>Flash video (flvtool2)</DisplayName><Enabled></Enabled><Path></Path></Tool>" &
                              "<Tool><DisplayName>A tool no longer in the catalog</DisplayName><Enabled>yes</Enabled><Path></Path></Tool></Tools>")
                ' The saved Tools element is put in place before StdToolMgr is built, so the new
                ' manager reads it over its catalog. The third entry names a tool that is not in
                ' the catalog.
                Main.gSettings.Item("Tools") = Saved.DocumentElement
                Dim Tools As New StdToolMgr
                Dim Real As ToolSpec = Tools.ToolList.Cast(Of ToolSpec).Single(Function(Spec) Spec.Path.Name = "rmeditor")
                Assert.Equal("/nowhere/rmeditor", Real.Path.Value)
                ' The saved path and Enabled value are taken as they are, yet with that path the
                ' tool is not valid.
                Assert.True(Real.Enabled)
                Assert.False(Tools.isValid(Real.DisplayName))
                ' Flash video counts as valid even though its saved Enabled and Path are empty.
                Assert.True(Tools.isValid("Flash video (flvtool2)"))
                Assert.Contains(".flv", Tools.ValidExtenstions(True))
                ' ValidExtenstions(True) lists .rm while the tool is enabled, even though the tool
                ' is not valid. Disabling the tool drops .rm there, while ValidExtenstions(False)
                ' still lists it.
                Assert.Contains(".rm", Tools.ValidExtenstions(True))
                Real.Enabled = False
                Assert.DoesNotContain(".rm", Tools.ValidExtenstions(True))
                Assert.Contains(".rm", Tools.ValidExtenstions(False))
                ' An empty path also leaves the tool not valid.
                Real.Path.Value = ""
                Assert.False(Tools.isValid(Real.DisplayName))
            End Sub)
    End Sub

    <Fact>
    Sub ImportsSmartSkipAndComskipFiles()
        Run(Sub()
                Dim Movie As String = Path.Combine(NewFolder("skip"), "clip.mpg")
                File.Copy(Clip(".mpg"), Movie)
                ' The Smart Skip file is named after the movie plus .chapters.xml. Its times are
                ' in units of 100 ns, so 100000000 is 10 s.
                File.WriteAllText(Movie & ".chapters.xml", "<cutlist><Region><start>100000000</start><end>200000000</end></Region><Region><start>350000000</start><end>400000000</end></Region></cutlist>")
                ' The Comskip file takes the movie's name with .txt. The asserted rows match 25
                ' frames a second, so frames 250 to 500 become 10–20 s.
                File.WriteAllText(Path.ChangeExtension(Movie, ".txt"), "FILE PROCESSING COMPLETE 1500 FRAMES AT 2500" & vbCrLf & "-------------------" & vbCrLf & "250" & vbTab & "500" & vbCrLf & "1000" & vbTab & "1250" & vbCrLf)
                Dim Form As frmMain = Start()
                Load(Form, Movie)
                ' Both import items are enabled when their files sit beside the movie.
                Assert.True(Form.mnuImpSkip.Enabled)
                Assert.True(Form.mnuImpComskip.Enabled)
                Form.mnuImpSkip.PerformClick()
                Assert.Equal("00:10.000-00:20.000 00:35.000-00:40.000", Rows(Form))
                ' Importing Comskip replaces the rows instead of adding to them, so the second row
                ' is now 40–50.
                Form.mnuImpComskip.PerformClick()
                Assert.Equal("00:10.000-00:20.000 00:40.000-00:50.000", Rows(Form))
                ' Two 10-second rows give 20 seconds selected.
                Assert.Equal("Selected:00:20.00", Form.statSel.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub TheHelpMenuOpensTheHelpAndDonationPagesAndTellsTheVersion()
        Run(Sub()
                Dim Form As frmMain = Start()
                ' Help opens the page in the program folder, and Donate opens the donation page as
                ' a file URL.
                Assert.Equal(Folder & "Help.html", OpenedBy(Sub() Form.mnuHelp.PerformClick()))
                Assert.Equal("file://" & Folder & "Web/donate.html", OpenedBy(Sub() Form.mnuDonate.PerformClick()))
                ' MenuItem6's message ends with the program's version.
                Assert.EndsWith(" 1.0.0.0", Told(Sub() Form.MenuItem6.PerformClick()))
                Assert.Equal("Version 1.1.0.0 is newer than this one, 1.0.0.0.", Told(Sub() Form.mnuCheckUpdate.PerformClick()))
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub TheUpdateCheckSaysWhichVersionIsNewer()
        Run(Sub()
                Dim Published As String = Path.Combine(NewFolder("update"), "version.txt")
                Try
                    ' UpdateAddress points at a local file so the test controls the published
                    ' version; Finally puts the default back for the other tests.
                    Editor.My.MySettings.Default("UpdateAddress") = Published
                    File.WriteAllText(Published, "0.9")
                    Dim Form As frmMain = Start()
                    ' The published 0.9 is older, so the check says this version is up to date.
                    Assert.Equal("This version, 1.0.0.0, is up to date: the published one is 0.9.", Told(Sub() Form.mnuCheckUpdate.PerformClick()))
                    ' Checking chkUpdate makes the next start run the check by itself, so starting
                    ' again with the kept settings shows the newer 2.0 in one message.
                    Form.chkUpdate.Checked = True
                    Quit(Form)
                    File.WriteAllText(Published, "2.0")
                    Assert.Equal("Version 2.0 is newer than this one, 1.0.0.0.", Told(Sub() Quit(Start(KeepSettings:=True))))
                Finally
                    Editor.My.MySettings.Default("UpdateAddress") = "Web/version.txt"
                End Try
            End Sub)
    End Sub

End Class

Imports Editor

''' <summary>
''' The program's start, and the jobs of the Player tab.
''' </summary>
Public Class PlayerTests

    <Fact>
    Sub StartsWithItsSixTabsAndMenus()
        Run(Sub()
                Dim Form As frmMain = Start()
                Assert.Equal({"Player", "Join", "Split", "Trace", "Advanced", "Add Tools"}, From Page As TabPage In Form.mainTabs.TabPages Select Page.Text)
                Assert.Equal({"&File", "&Tools", "&Play", "&View", "&Help"}, From Item As MenuItem In Form.MainMenu1.MenuItems Select Item.Text)
                Quit(Form)
            End Sub)
    End Sub

    <Fact>
    Sub OpensAMovieFromTheFileMenu()
        Run(Sub()
                Dim Form As frmMain = Start()
                Load(Form, Clip(".mpg"))
                Assert.True(Form.mPlayer.Visible)
                Assert.Equal(Clip(".mpg"), Form.tFile2Split.Text)
                Assert.EndsWith(" - clip.mpg", Form.Text)
                Assert.True(Form.mnuSave.Enabled)
                Assert.Equal("0-", Rows(Form))
                Quit(Form)
            End Sub)
    End Sub

End Class

''' <summary>Start, archival settings, Preferences and About.</summary>
Public Class StartTests

    <Fact>
    Public Sub NoUserFileAsksForUserAndMakesSettingsFile()
        OnUi(Sub()
                 Dim dir As String = NewFolder()
                 Dim form As MainForm = Start(dir)
                 ' A missing user file brings a prompt, selects the settings tab and writes a
                 ' settings file.
                 Assert.StartsWith("No User Information Found", Messages.Single())
                 Assert.Equal(0, form.TabControl1.SelectedIndex)
                 Assert.True(File.Exists(Path.Combine(dir, "FlickrCrawlerData.xml")))
             End Sub)
    End Sub

    ''' <summary>Mono's local event log keeps its entries as files under the folder given.</summary>
    <Fact>
    Public Sub SavedOkReplySetsUserAndNameAndLogsTheStart()
        OnUi(Sub()
                 Dim log As String = NewFolder()
                 ' Set before the form starts, so its "FlickrCrawler Started" entry is written as
                 ' a file under log.
                 Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & log)
                 Dim form As MainForm = StartAsAlice(NewFolder())
                 Assert.Equal(AliceId, form.USER_ID)
                 Assert.Equal("alice", form.TextBox2.Text)
                 Assert.Empty(Messages)
                 Assert.Contains(Directory.GetFiles(log, "*.log", SearchOption.AllDirectories), Function(f) File.ReadAllText(f).Contains("FlickrCrawler Started"))
             End Sub)
    End Sub

    ''' <summary>A fail reply shows its message and the start goes on; an unknown stat stops it.</summary>
    <Theory>
    <InlineData("<rsp stat=""fail""><err code=""1"" msg=""User not found"" /></rsp>", "User not found", 3)>
    <InlineData("<rsp stat=""odd"" />", "Unspecified error", 10)>
    Public Sub SavedReplyWithoutUserShowsItsMessage(ByVal reply As String, ByVal message As String, ByVal threads As Integer)
        OnUi(Sub()
                 Dim dir As String = NewFolder()
                 File.WriteAllText(Path.Combine(dir, "FlickrCrawlerUserInfo.xml"), reply)
                 File.WriteAllText(Path.Combine(dir, "FlickrCrawlerData.xml"), "<settings><max_threads>3</max_threads></settings>")
                 Dim form As MainForm = Start(dir)
                 ' The saved reply is read before the settings. A fail reply shows its message and
                 ' the start goes on to load max_threads 3. An unknown stat stops the start first,
                 ' so MaxThreads keeps 10.
                 Assert.StartsWith(message, Messages.Single())
                 Assert.Null(form.USER_ID)
                 Assert.Equal(threads, form.MaxThreads.Value)
             End Sub)
    End Sub

    <Fact>
    Public Sub ArchivalSettingsSurviveRestart()
        OnUi(Sub()
                 Dim dir As String = NewFolder()
                 Dim boxes = Function(f As MainForm) {f.cbSmall, f.cbMedium, f.cbLarge, f.cbOriginal, f.cbDetails, f.cbComments}
                 Dim form As MainForm = StartAsAlice(dir)
                 For Each box As CheckBox In boxes(form)
                     box.Checked = True
                 Next
                 form.MaxThreads.Value = 4
                 ' Start disposes the old form, so the new one can only get these values from the
                 ' saved settings file.
                 form = Start(dir)
                 Assert.All(boxes(form), Sub(box) Assert.True(box.Checked, box.Name))
                 ' NumericUpDown.Value is a Decimal, so the expected value is 4D.
                 Assert.Equal(4D, form.MaxThreads.Value)
             End Sub)
    End Sub

    <Fact>
    Public Sub PreferencesGoBackToSettingsTab()
        OnUi(Sub()
                 Dim form As MainForm = StartAsAlice(NewFolder())
                 Answer = DialogResult.Cancel
                 ' Cancel declines the connect prompt, and an empty photosets tab opens at index
                 ' 1.
                 form.PhotosetsToolStripMenuItem.PerformClick()
                 For Each item As ToolStripMenuItem In {form.ConfigurationToolStripMenuItem, form.PreferencesToolStripMenuItem}
                     form.TabControl1.SelectedIndex = 1
                     ' Each item must switch back to the settings tab at index 0.
                     item.PerformClick()
                     Assert.Equal(0, form.TabControl1.SelectedIndex)
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub AboutOpensAboutBoxThatOkCloses()
        OnUi(Sub()
                 Dim form As MainForm = StartAsAlice(NewFolder())
                 form.AboutToolStripMenuItem1.PerformClick()
                 Dim about As AboutBox1 = Application.OpenForms.OfType(Of AboutBox1)().Single()
                 ' The product name comes from the test build's assembly information.
                 Assert.Equal("FlickrCrawler", about.LabelProductName.Text)
                 about.OKButton.PerformClick()
                 Assert.True(about.IsDisposed)
             End Sub)
    End Sub

End Class

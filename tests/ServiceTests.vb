''' <summary>Verify, the Sets menu, Photosets from the cache and Close Tab.</summary>
Public Class ServiceTests

    <Fact>
    Public Sub VerifyByUserNameSavesTheReply()
        OnUi(Sub()
                 Using New Service()
                     Dim dir As String = NewFolder()
                     Dim form As MainForm = Start(dir)
                     form.TextBox2.Text = "alice"
                     ' Button1 sends the user name to the stub and saves its reply.
                     form.Button1.PerformClick()
                     Assert.Equal("User Verified.", Messages.Last())
                     Assert.Equal(AliceId, form.USER_ID)
                     Assert.Contains(AliceId, File.ReadAllText(Path.Combine(dir, "FlickrCrawlerUserInfo.xml")))
                     form.TextBox2.Text = "nobody"
                     ' An unknown name shows the stub's failure message, and that failed reply
                     ' overwrites the saved file as well.
                     form.Button1.PerformClick()
                     Assert.Equal("User not found", Messages.Last())
                     Assert.Contains("User not found", File.ReadAllText(Path.Combine(dir, "FlickrCrawlerUserInfo.xml")))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub SetsMenuListsSetsMakesFoldersAndPhotosetsTabOnce()
        OnUi(Sub()
                 Using New Service()
                     Dim dir As String = NewFolder()
                     Dim form As MainForm = StartAsAlice(dir)
                     form.SetsToolStripMenuItem.PerformClick()
                     ' Clicking twice still gives three entries, so reloading replaces the list.
                     ' Each entry shows the mapped title with its photo count, carries the set id
                     ' as Tag and the folder name as Name.
                     form.SetsToolStripMenuItem.PerformClick()
                     Dim items As ToolStripItemCollection = form.SetsToolStripMenuItem.DropDownItems
                     Assert.Equal({"Trip- 2-3- (2)", "Home (1)", "Birds (1)"}, items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                     Assert.Equal("721", items(0).Tag)
                     Assert.Equal("Trip- 2-3-", items(0).Name)
                     Assert.True(Directory.Exists(Path.Combine(dir, "Trip- 2-3-")))
                     ' Two tabs: the settings tab and one photosets tab, so the second load opened
                     ' no duplicate.
                     Assert.Equal(2, form.TabControl1.TabCount)
                     Assert.Equal(3, Assert.IsType(Of PhotoSetTab)(form.TabControl1.SelectedTab).ListView1.Items.Count)
                 End Using
             End Sub)
    End Sub

    ''' <summary>With no saved list Cancel gives an empty tab; a saved list needs no request.</summary>
    <Fact>
    Public Sub PhotosetsTabFromTheSavedList()
        OnUi(Sub()
                 Dim form As MainForm
                 Using New Service()
                     form = StartAsAlice(NewFolder())
                     ' Cancel declines the "Connect to Flickr" prompt, so the tab opens empty.
                     Answer = DialogResult.Cancel
                     form.PhotosetsToolStripMenuItem.PerformClick()
                     Assert.StartsWith("Connect to Flickr", Messages.Single())
                     Assert.Empty(Assert.IsType(Of PhotoSetTab)(form.TabControl1.SelectedTab).ListView1.Items)
                     ' Loading the sets while the service runs saves the list that the later tab
                     ' reads.
                     form.SetsToolStripMenuItem.PerformClick()
                 End Using
                 ' The stub is stopped here. The tab count of 4 is settings, the empty tab, the
                 ' tab from the Sets menu and this one, all filled from the saved list.
                 form.PhotosetsToolStripMenuItem.PerformClick()
                 Assert.Equal(4, form.TabControl1.TabCount)
                 Assert.Equal(3, Assert.IsType(Of PhotoSetTab)(form.TabControl1.SelectedTab).ListView1.Items.Count)
             End Sub)
    End Sub

    <Fact>
    Public Sub CloseTabKeepsTheSettingsTab()
        OnUi(Sub()
                 Dim form As MainForm = StartAsAlice(NewFolder())
                 Answer = DialogResult.Cancel
                 form.PhotosetsToolStripMenuItem.PerformClick()
                 ' Closes the selected photosets tab, leaving only the settings tab.
                 form.ToolStripMenuItem1.PerformClick()
                 Assert.Equal(1, form.TabControl1.TabCount)
                 ' A second close with only the settings tab left keeps it and leaves it selected.
                 form.ToolStripMenuItem1.PerformClick()
                 Assert.Same(form.TabPage1, form.TabControl1.SelectedTab)
             End Sub)
    End Sub

End Class

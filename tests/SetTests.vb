Imports System.Reflection

''' <summary>Open a set, view a photo, archive the current set, all sets, and the unattended run.</summary>
Public Class SetTests

    ''' <summary>A set whose index can't be fetched opens no tab.</summary>
    <Fact>
    Public Sub OpenSetFromMenuAndFromPhotosetsTab()
        OnUi(Sub()
                 Dim form As MainForm
                 Using New Service()
                     Dim dir As String = NewFolder()
                     form = StartAsAlice(dir)
                     Dim trip As PhotoTab = OpenTrip(form)
                     Assert.Equal("721", trip.Tag)
                     Assert.Equal(2, trip.ListView1.Items.Count)
                     ' Opening a set saves its photo index and each photo's thumbnail in the set
                     ' folder.
                     Assert.True(File.Exists(Path.Combine(dir, "Trip- 2-3-", "flickr.photosets.getPhotos.xml")))
                     Assert.True(File.Exists(Path.Combine(dir, "Trip- 2-3-", "102_aa12_s.jpg")))
                     ' Row 1 of the photosets tab is Home, so double-clicking it opens that set.
                     DoubleClick(form.TabControl1.TabPages.OfType(Of PhotoSetTab)().Single().ListView1, 1)
                     Assert.Single(SetTab(form, "Home").ListView1.Items)
                 End Using
                 ' With the service stopped, Birds' index cannot be fetched. Waiting for no active
                 ' threads lets the failed load finish before the check.
                 form.SetsToolStripMenuItem.DropDownItems(2).PerformClick()
                 PumpUntil(Function() form.ActiveThreads = 0)
                 Assert.DoesNotContain(form.TabControl1.TabPages.OfType(Of PhotoTab)(), Function(t) t.Text = "Birds")
             End Sub)
    End Sub

    ''' <summary>An archived medium photo is shown as it is; a missing one is fetched, or reported.</summary>
    <Fact>
    Public Sub ViewPhotoAtMediumSize()
        OnUi(Sub()
                 Dim dir As String = NewFolder()
                 Dim form As MainForm = StartAsAlice(dir)
                 Dim service As New Service()
                 Dim trip As PhotoTab = OpenTrip(form)
                 Dim archived As String = Path.Combine(dir, "Trip- 2-3-", "101_aa11-2.jpg")
                 ' A planted 321x123 medium file is shown as it is, proving no request was made
                 ' for it.
                 Using photo As New Bitmap(321, 123)
                     photo.Save(archived, Imaging.ImageFormat.Jpeg)
                 End Using
                 DoubleClick(trip.ListView1, 0)
                 Dim window As PictureBox = Application.OpenForms.OfType(Of PictureBox)().Single()
                 Assert.Equal("Harbour", window.Text)
                 Assert.Equal(New Size(321, 123), window.PictureBox1.Image.Size)
                 window.Dispose()
                 DoubleClick(trip.ListView1, 1)
                 ' Medium asks the stub for the unsuffixed size with a longest side of 500. Photo
                 ' 102 is 600x900, so the scale is 500/900 and the result is 333x500.
                 Assert.Equal(New Size(333, 500), Application.OpenForms.OfType(Of PictureBox)().Single().PictureBox1.Image.Size)
                 Assert.Equal(333, ImageWidth(Path.Combine(dir, "Trip- 2-3-", "102_aa12-2.jpg")))
                 service.Dispose()
                 ' With the stub stopped and the file deleted, photo 101 can't be had. The new
                 ' window reports this and disposes itself, so only the 102 window stays open.
                 File.Delete(archived)
                 DoubleClick(trip.ListView1, 0)
                 Assert.StartsWith("The photo could not be loaded", Messages.Single())
                 Assert.Single(Application.OpenForms.OfType(Of PictureBox)())
             End Sub)
    End Sub

    ''' <summary>Every checked size and description is saved once; the settings tab has no set.</summary>
    <Fact>
    Public Sub ArchiveCurrentSetSavesCheckedSizesOnce()
        OnUi(Sub()
                 Using New Service()
                     Dim dir As String = NewFolder()
                     Dim form As MainForm = StartAsAlice(dir)
                     For Each box As CheckBox In {form.cbSmall, form.cbMedium, form.cbLarge, form.cbOriginal, form.cbDetails}
                         box.Checked = True
                     Next
                     OpenTrip(form)
                     Dim folder As String = Path.Combine(dir, "Trip- 2-3-")
                     form.ArchiveCurrentSetToolStripMenuItem1.PerformClick()
                     PumpUntil(Function() form.ActiveThreads = 0)
                     ' Photo 101 is 800x600: Small gives 240 wide, Medium 500, Large 1024 and
                     ' Original the data's 800.
                     Assert.Equal({240, 500, 1024, 800}, Enumerable.Range(1, 4).Select(Function(n) ImageWidth(Path.Combine(folder, "101_aa11-" & n & ".jpg"))))
                     Dim saved = Directory.GetFiles(folder, "*-?.jpg").Concat(Directory.GetFiles(folder, "flickr.photos.getInfo.*")).ToDictionary(Function(f) f, AddressOf File.GetLastWriteTimeUtc)
                     ' 10 files are 2 photos at 4 sizes each, plus one getInfo file per photo.
                     Assert.Equal(10, saved.Count)
                     form.ArchiveCurrentSetToolStripMenuItem1.PerformClick()
                     PumpUntil(Function() form.ActiveThreads = 0)
                     ' The second run must rewrite nothing, so every write time stays the same.
                     Assert.All(saved, Sub(f) Assert.Equal(f.Value, File.GetLastWriteTimeUtc(f.Key)))
                     ' Index 0 is the settings tab, which holds no set.
                     form.TabControl1.SelectedIndex = 0
                     form.ArchiveCurrentSetToolStripMenuItem1.PerformClick()
                     Assert.Equal("No Set Selected", Messages.Single())
                 End Using
             End Sub)
    End Sub

    ''' <summary>
    ''' A batch of Maximum Threads sets starts when the last batch is done; 0 starts all. "No Set
    ''' Selected" before it leaves no window counted.
    ''' </summary>
    <Theory>
    <InlineData(2, 2)>
    <InlineData(0, 3)>
    Public Sub ArchiveAllSetsInBatches(ByVal limit As Integer, ByVal batch As Integer)
        OnUi(Sub()
                 Using New Service()
                     Dim dir As String = NewFolder()
                     Dim form As MainForm = StartAsAlice(dir)
                     form.cbSmall.Checked = True
                     ' With a limit of 2 the three sets run as 2 and then 1. With 0 all three
                     ' start together.
                     form.MaxThreads.Value = limit
                     form.SetsToolStripMenuItem.PerformClick()
                     form.TabControl1.SelectedIndex = 0
                     form.ArchiveCurrentSetToolStripMenuItem1.PerformClick()
                     ' Asked before the run, this message must leave the active count at 0, so the
                     ' first batch is counted exactly.
                     Assert.Equal("No Set Selected", Messages.Single())
                     form.ArchiveAllSetsToolStripMenuItem1.PerformClick()
                     ' Right after the click the count equals the first batch.
                     Assert.Equal(batch, form.ActiveThreads)
                     Dim most As Long = 0
                     ' Records the peak count until no set is active and no batch is waiting.
                     PumpUntil(Function()
                                   most = Math.Max(most, form.ActiveThreads)
                                   Return form.ActiveThreads = 0 AndAlso Not form.PendingThreads
                               End Function)
                     Assert.Equal(batch, most)
                     Assert.True(AllSetsArchived(dir))
                 End Using
             End Sub)
    End Sub

    ''' <summary>Cancel once the run has started closes the window, opens no tab and uncounts it.</summary>
    <Fact>
    Public Sub CancelStopsTheRun()
        OnUi(Sub()
                 Using New Service()
                     Dim form As MainForm = StartAsAlice(NewFolder())
                     form.SetsToolStripMenuItem.PerformClick()
                     form.SetsToolStripMenuItem.DropDownItems(0).PerformClick()
                     Dim window As ProgressBar = Application.OpenForms.OfType(Of ProgressBar)().Single()
                     ' Cancel is pressed at the first progress report while the button is enabled,
                     ' so the run has already started.
                     AddHandler window.bgrLongProcess.ProgressChanged, Sub() If window.btnCancel.Enabled Then window.btnCancel.PerformClick()
                     PumpUntil(Function() window.IsDisposed)
                     ' Within 5 s the window's count must be taken back.
                     PumpUntil(Function() form.ActiveThreads = 0, 5)
                     Assert.Empty(form.TabControl1.TabPages.OfType(Of PhotoTab)())
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub UnattendedArchivesEverySetThenCloses()
        OnUi(Sub()
                 Using New Service()
                     Dim dir As String = NewFolder()
                     Dim form As MainForm = StartAsAlice(dir)
                     form.cbSmall.Checked = True
                     form.MaxThreads.Value = 2
                     ' RunUnattended is private, so it is called through reflection. It archives
                     ' all sets with the saved settings and then disposes the form.
                     GetType(MainForm).GetMethod("RunUnattended", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
                     PumpUntil(Function() form.IsDisposed)
                     Assert.True(AllSetsArchived(dir))
                 End Using
             End Sub)
    End Sub

End Class

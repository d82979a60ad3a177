' Main window of a Flickr archiving tool. It loads the saved Flickr user and archive options from
' XML files beside the executable, and lets the user look up a Flickr user by email or username.
' It lists that user's photosets in a Sets menu and in tabs, and sets up one ProgressBar instance
' per set to archive it. Option values travel from the check boxes into each instance's MySetInfo
' through SetupSetInfo. ArchiveAllSets starts sets in batches of MaxThreads, keeps its place in
' ThreadCycle and ThreadStart between calls, and clears PendingThreads once the last batch has
' started. Started with /u, the form loads the sets and begins archiving on its own.
Imports System.Xml
Imports System.Windows

Public Class MainForm
    ''' <summary>
    ''' Sent as the api_key value on every Flickr REST URL built in this form.
    ''' </summary>
    Public API_KEY As String = "YOUR_FLICKR_API_KEY"
    ''' <summary>
    ''' Folder of the executable. The user info file, the archive options file, the photoset cache
    ''' and one folder per set all live under it.
    ''' </summary>
    Public PATH As String = Application.StartupPath
    Public USER_ID As String
    Public ReindexPhotoSets As Boolean = True
    Public FlickrSetsLoaded As Boolean
    Public PendingThreads As Boolean
    Public ActiveThreads As Long = 0
    Public Unattended As Boolean
    ''' <summary>
    ''' 1-based number of the next batch ArchiveAllSets will start. It is kept between calls so that
    ''' each call carries on where the last one stopped.
    ''' </summary>
    Private ThreadCycle As Long = 1
    ''' <summary>
    ''' 1-based position, in the Sets menu, of the first set in that next batch.
    ''' </summary>
    Private ThreadStart As Long = 1

    ''' <summary>
    ''' Writes under a source named after the product; SetupEventLogging registers that source, if
    ''' it is missing, before the first entry is written.
    ''' </summary>
    Private ELog As New System.Diagnostics.EventLog("Application", ".", Application.ProductName)

    Private Sub SetupEventLogging()
        If Not System.Diagnostics.EventLog.SourceExists(Application.ProductName, ".") Then
            System.Diagnostics.EventLog.CreateEventSource(New System.Diagnostics.EventSourceCreationData(Application.ProductName, "Application"))
        End If

        ELog.WriteEntry("FlickrCrawler Started")
    End Sub
    Private Sub CheckStartupEnv()
        Dim myArgs As String() = Environment.GetCommandLineArgs()
        If myArgs.Length > 1 Then
            ' Only the first argument is checked, and it has to equal /u to start unattended
            ' archiving.
            If myArgs(1) = "/u" Then
                Me.RunUnattended()
            End If
        End If
    End Sub

    Public Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim myFlickrSettings As New XmlDocument()

        ' The user info file holds the saved reply of the last lookup made with Button1, so it may
        ' hold a fail reply as well as an ok one.
        If Not IO.File.Exists(PATH & "\FlickrCrawlerUserInfo.xml") Then
            MsgBox("No User Information Found. Please Specify Flickr User", MsgBoxStyle.Information, "FlickrCrawler User ID Required")
            ' With no file, loading carries on below, so options, logging and the /u check still
            ' run with USER_ID unset.
            Me.TabControl1.SelectTab(0)
        Else
            myFlickrSettings.Load(PATH & "\FlickrCrawlerUserInfo.xml")
            If Not myFlickrSettings.SelectSingleNode("//rsp/@stat") Is Nothing Then
                Select Case myFlickrSettings.SelectSingleNode("//rsp/@stat").InnerText
                    Case "ok"
                        USER_ID = myFlickrSettings.SelectSingleNode("//user/@id").InnerText
                        Me.TextBox2.Text = myFlickrSettings.SelectSingleNode("//username").InnerText
                    ' A failed lookup also falls through to the steps below and leaves USER_ID
                    ' unset.
                    Case "fail"
                        MsgBox(myFlickrSettings.SelectSingleNode("//err/@msg").InnerText, MsgBoxStyle.Information, "FlickrCrawler User Verification")
                    ' Any other status ends loading here, as a missing status does below, so
                    ' archive options, event logging and the /u check are all skipped.
                    Case Else
                        MsgBox("Unspecified error occurred - check FlickrCrawlerUserInfo.xml for more info.", MsgBoxStyle.Information, "FlickrCrawler User Verification")
                        Exit Sub
                End Select
            Else
                MsgBox("Unspecified error occurred - check FlickrCrawlerUserInfo.xml for more info.", MsgBoxStyle.Information, "FlickrCrawler User Verification")
                Exit Sub
            End If
        End If
        ' Options are loaded before CheckStartupEnv, so an unattended run reads the saved
        ' MaxThreads value and the user found above.
        Call GetArchivalState()
        Call SetupEventLogging()
        Call CheckStartupEnv()

        myFlickrSettings = Nothing
    End Sub

    Private Sub GetArchivalState()
        ' Each option is stored as an empty element, and that element's presence checks a box. A
        ' missing file is created holding an empty settings element, which leaves the boxes
        ' unchanged.
        Dim myArchivalSettings As New XmlDocument()

        If IO.File.Exists(Me.PATH & "\FlickrCrawlerData.xml") Then
            myArchivalSettings.Load(Me.PATH & "\FlickrCrawlerData.xml")
        Else
            myArchivalSettings.LoadXml("<settings/>")
            myArchivalSettings.Save(Me.PATH & "\FlickrCrawlerData.xml")
        End If
        ' Element names and boxes are paired crosswise: small sets cbDetails, large sets cbSmall,
        ' details sets cbLarge, and so on. SetArchivalState writes the same pairing, so a save and
        ' load round trip restores the same boxes, and the two methods have to change together.
        If Not myArchivalSettings.SelectSingleNode("//small") Is Nothing Then
            Me.cbDetails.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//medium") Is Nothing Then
            Me.cbComments.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//large") Is Nothing Then
            Me.cbSmall.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//original") Is Nothing Then
            Me.cbOriginal.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//details") Is Nothing Then
            Me.cbLarge.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//comments") Is Nothing Then
            Me.cbMedium.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//delete_local") Is Nothing Then
            Me.cbDeleteLocalPhoto.Checked = True
        End If
        If Not myArchivalSettings.SelectSingleNode("//max_threads") Is Nothing Then
            ' max_threads holds a number as text. CDec converts it for the Value property, and
            ' text that is not a number throws here.
            Me.MaxThreads.Value = CDec(myArchivalSettings.SelectSingleNode("//max_threads").InnerText)
        End If
        Me.cbDeleteLocalPhoto.Checked = True
        myArchivalSettings = Nothing
    End Sub

    Private Sub SetArchivalState()
        Dim myArchivalSettings As New XmlDocument()
        ' Builds the XML by concatenation: one empty element per checked box, then max_threads.
        ' For example, with only cbDetails checked and a thread count of 4 the result is
        ' <settings><small/><max_threads>4</max_threads></settings>.
        Dim tmpStr As String = "<settings>"
        If Me.cbDetails.Checked Then
            tmpStr = tmpStr & "<small/>"
        End If
        If Me.cbComments.Checked Then
            tmpStr = tmpStr & "<medium/>"
        End If
        If Me.cbSmall.Checked Then
            tmpStr = tmpStr & "<large/>"
        End If
        If Me.cbOriginal.Checked Then
            tmpStr = tmpStr & "<original/>"
        End If
        If Me.cbLarge.Checked Then
            tmpStr = tmpStr & "<details/>"
        End If
        If Me.cbMedium.Checked Then
            tmpStr = tmpStr & "<comments/>"
        End If
        If Me.cbDeleteLocalPhoto.Checked Then
            tmpStr = tmpStr & "<delete_local/>"
        End If
        tmpStr = tmpStr & "<max_threads>" & CStr(Me.MaxThreads.Value) & "</max_threads>"

        myArchivalSettings.LoadXml(tmpStr & "</settings>")
        ' Overwrites the whole file, which GetArchivalState reads at the next start.
        myArchivalSettings.Save(Me.PATH & "\FlickrCrawlerData.xml")
        myArchivalSettings = Nothing
    End Sub
    'Display a jpg
    Public Function GetImage(ByVal URL As String) As Image
        ' Image.FromStream needs its stream open for the life of the image, so the reply is copied
        ' into memory and the response is closed.
        Dim request As System.Net.HttpWebRequest
        Dim response As System.Net.HttpWebResponse
        Dim img As Image
        Dim data As New IO.MemoryStream
        request = System.Net.WebRequest.Create(URL)
        response = request.GetResponse
        response.GetResponseStream.CopyTo(data)
        response.Close()
        ' CopyTo leaves the stream at its end, so it is rewound before Image.FromStream reads it.
        data.Position = 0
        img = Image.FromStream(data)
        Return img
    End Function

    'Cleanup name in case it contains special characters that the filesystem cannot use in naming
    Friend Function ReplaceSpecialChars(ByVal arg As String) As String
        ' Each of the nine characters below becomes a dash, so Trip: A/B? becomes Trip- A-B-. The
        ' dash itself is not replaced, so cleaning a result again changes nothing. This matters
        ' because titles taken from menu item names are cleaned a second time in SetupSetInfo.
        arg = Replace(arg, "/", "-")
        arg = Replace(arg, "\", "-")
        arg = Replace(arg, "<", "-")
        arg = Replace(arg, ">", "-")
        arg = Replace(arg, ":", "-")
        arg = Replace(arg, "*", "-")
        arg = Replace(arg, Chr(34), "-") 'double-quotes
        arg = Replace(arg, "?", "-")
        arg = Replace(arg, "|", "-")
        Return arg
    End Function

    Public Sub SetupSetInfo(ByRef MyProgressBar As ProgressBar, ByVal PhotoSetTitle As String, ByVal PhotoSetID As String)
        ' Fills MySetInfo with the set id, the cleaned title, a getPhotos URL for the set and the
        ' values the option boxes hold at the time of this call.
        MyProgressBar.Text = ReplaceSpecialChars(PhotoSetTitle)
        MyProgressBar.MySetInfo.PhotoSetID = PhotoSetID
        MyProgressBar.MySetInfo.PhotoSetTitle = ReplaceSpecialChars(PhotoSetTitle)
        ' Each set gets its own getPhotos URL; only the API key and the set id vary between sets.
        MyProgressBar.MySetInfo.URL = "http://api.flickr.com/services/rest/?method=flickr.photosets.getPhotos&api_key=" & Me.API_KEY & "&photoset_id=" & PhotoSetID & "&extras=license, date_upload, date_taken, owner_name, icon_server, original_format, last_update"
        MyProgressBar.MySetInfo.PhotoDetails = Me.cbDetails.Checked
        MyProgressBar.MySetInfo.PhotoComments = Me.cbComments.Checked
        ' cbStatistics is passed on here, but it is not among the options that GetArchivalState
        ' and SetArchivalState store.
        MyProgressBar.MySetInfo.PhotoStatistics = Me.cbStatistics.Checked
        MyProgressBar.MySetInfo.PhotoSizeSmall = Me.cbSmall.Checked
        MyProgressBar.MySetInfo.PhotoSizeMed = Me.cbMedium.Checked
        MyProgressBar.MySetInfo.PhotoSizeLarge = Me.cbLarge.Checked
        MyProgressBar.MySetInfo.PhotoSizeOriginal = Me.cbOriginal.Checked
        MyProgressBar.MySetInfo.PATH = Me.PATH
        MyProgressBar.MySetInfo.API_KEY = Me.API_KEY
    End Sub

    ''' <summary>
    ''' The optional parameter shadows the field of the same name, so only the caller's argument
    ''' decides. True, the default used by ReloadSets, always fetches and overwrites
    ''' photosets_flickr.xml. False, used by the Photosets menu, reuses that cached file and asks
    ''' before fetching only when the file is absent.
    ''' </summary>
    Public Function GetPhotoSetIndex(ByVal url As String, Optional ByVal ReindexPhotoSets As Boolean = True) As XmlDocument
        Dim myFlickrSets As New XmlDocument()
        If ReindexPhotoSets = False Then
            If Not IO.File.Exists(Me.PATH & "\photosets_flickr.xml") Then
                Dim myPhotoSetFetch As MsgBoxResult = MsgBox("Connect to Flickr to retreive photosets?", MsgBoxStyle.OkCancel, "Photosets Required")
                ' On Cancel an empty document is returned and nothing is saved, so the next call
                ' asks again.
                If myPhotoSetFetch = vbOK Then
                    Dim myPhotoSetRequest As System.Net.WebRequest = System.Net.WebRequest.Create(url)
                    myPhotoSetRequest.Method = "GET"
                    Dim myPhotoSetResponse As System.IO.StreamReader = New System.IO.StreamReader(myPhotoSetRequest.GetResponse.GetResponseStream())
                    Dim rawFlickrSetIndex As String = myPhotoSetResponse.ReadToEnd
                    myPhotoSetResponse.Close()
                    myFlickrSets.LoadXml(rawFlickrSetIndex)
                    myFlickrSets.Save(Me.PATH & "\photosets_flickr.xml")
                End If
            Else
                myFlickrSets.Load(Me.PATH & "\photosets_flickr.xml")
            End If
        Else
            ' Network and XML parse errors here are not caught and reach the caller.
            Dim myPhotoSetRequest As System.Net.WebRequest = System.Net.WebRequest.Create(url)
            myPhotoSetRequest.Method = "GET"
            Dim myPhotoSetResponse As System.IO.StreamReader = New System.IO.StreamReader(myPhotoSetRequest.GetResponse.GetResponseStream())
            Dim rawFlickrSetIndex As String = myPhotoSetResponse.ReadToEnd
            myPhotoSetResponse.Close()
            myFlickrSets.LoadXml(rawFlickrSetIndex)
            myFlickrSets.Save(Me.PATH & "\photosets_flickr.xml")
        End If
        Return myFlickrSets
    End Function

    Private Sub ReloadSets()
        Dim myPhotoSetTab As New PhotoSetTab(Me)
        Dim myFlickrSets As New XmlDocument()
        Dim getPhotoSetsURL As String = "http://api.flickr.com/services/rest/?method=flickr.photosets.getList&api_key=" & Me.API_KEY & "&user_id=" & Me.USER_ID
        ' The flag makes this run once per session: later clicks on Sets show the existing menu
        ' without fetching again or adding duplicate items.
        If FlickrSetsLoaded = False Then
            myFlickrSets = GetPhotoSetIndex(getPhotoSetsURL)
            For Each mySet As XmlElement In myFlickrSets.SelectNodes("//photoset")
                Dim SetTitle As String = ReplaceSpecialChars(mySet.SelectSingleNode("title").InnerText)
                ' Menu text carries the photo count, so a set titled A/B with photos=12 shows as
                ' A-B (12). Name keeps only the cleaned title and Tag holds the set id;
                ' menuItem_Click and ArchiveAllSets read both back.
                Dim NewFlickrSetMenuItem As ToolStripMenuItem = Me.SetsToolStripMenuItem.DropDownItems.Add(SetTitle & " (" & mySet.SelectSingleNode("@photos").InnerText & ")")
                AddHandler NewFlickrSetMenuItem.Click, AddressOf menuItem_Click
                NewFlickrSetMenuItem.Tag = mySet.SelectSingleNode("@id").InnerText
                NewFlickrSetMenuItem.Name = SetTitle
                ' Each set gets a folder named by its cleaned title under PATH, so two titles that
                ' clean to the same text share one folder.
                If Not IO.Directory.Exists(Me.PATH & "\" & SetTitle) Then
                    IO.Directory.CreateDirectory(Me.PATH & "\" & SetTitle)
                End If
            Next
            Me.TabControl1.TabPages.Add(myPhotoSetTab)
            myPhotoSetTab.LoadPhotoSets(myFlickrSets)

            Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(Me.TabControl1.TabPages.Count - 1)
            Me.ToolStripProgressBar1.Value = 0
            Me.ToolStripProgressBar1.Maximum = 0
            FlickrSetsLoaded = True
        End If
        myFlickrSets = Nothing
    End Sub

    Private Sub SetsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetsToolStripMenuItem.Click
        'Download + Load Flickr Sets if not already loaded
        Call ReloadSets()
        'show the dropdown sets menu
        Me.SetsToolStripMenuItem.ShowDropDown()
    End Sub

    Public Sub menuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim newProgressbar As New ProgressBar()
        ' sender is late bound, so any object with Name and Tag works here; from the Sets menu
        ' these are the cleaned title and the set id stored by ReloadSets. ArchiveSet is left
        ' unset, unlike in the archive menu handlers.
        Call SetupSetInfo(newProgressbar, sender.Name, sender.Tag)
        newProgressbar.Show()
    End Sub

    Friend Sub AddPhotoTab(ByVal PhotoSetID As String, ByVal PhotoSetTitle As String)
        Dim myPhotoTab As New PhotoTab(Me)
        Me.TabControl1.TabPages.Add(myPhotoTab)
        myPhotoTab.LoadPictures(Me, PhotoSetID, PhotoSetTitle)
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(Me.TabControl1.TabPages.Count - 1)
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = 0
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(1)
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = 0
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem1.Click
        AboutBox1.Show()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myFlickrUser As New XmlDocument()
        Dim FlickrXmlResp As String
        ' RadioButton1 selects lookup by email and RadioButton2 lookup by username. The text is
        ' escaped with Uri.EscapeDataString so that characters such as @ or spaces survive in the
        ' query.
        If Me.RadioButton1.Checked = True Then
            Dim FlickrApiMethod As String = "flickr.people.findByEmail"
            myFlickrUser = Me.GetXmlRequest("http://api.flickr.com/services/rest/?method=" & FlickrApiMethod & "&api_key=" & Me.API_KEY & "&find_email=" & Uri.EscapeDataString(Me.TextBox2.Text))
            ' GetXmlRequest also saves this reply as FlickrCrawlerUserInfo.xml, so whatever status
            ' comes back here is what MainForm_Load finds at the next start.
            FlickrXmlResp = myFlickrUser.SelectSingleNode("//rsp/@stat").InnerText
        ElseIf Me.RadioButton2.Checked = True Then
            Dim FlickrApiMethod As String = "flickr.people.findByUsername"
            myFlickrUser = Me.GetXmlRequest("http://api.flickr.com/services/rest/?method=" & FlickrApiMethod & "&api_key=" & Me.API_KEY & "&username=" & Uri.EscapeDataString(Me.TextBox2.Text))
            FlickrXmlResp = myFlickrUser.SelectSingleNode("//rsp/@stat").InnerText
        Else
            MsgBox("Please select whether you are searching by username or email", MsgBoxStyle.Information, "FlickrCrawler User Verification")
            Exit Sub
        End If

        Select Case FlickrXmlResp
            Case "ok"
                ' Only an ok reply changes USER_ID, which the photoset list URLs use from then on.
                USER_ID = myFlickrUser.SelectSingleNode("//user/@id").InnerText
                MsgBox("User Verified.", MsgBoxStyle.Information, "FlickrCrawler User Verification")
            Case "fail"
                MsgBox(myFlickrUser.SelectSingleNode("//err/@msg").InnerText, MsgBoxStyle.Information, "FlickrCrawler User Verification")
            Case Else
                MsgBox("Unspecified error occurred.", MsgBoxStyle.Information, "FlickrCrawler User Verification")
                Exit Sub
        End Select



    End Sub

    Private Function GetXmlRequest(ByVal url As String) As XmlDocument
        Dim myFlickrUser As New XmlDocument()
        Dim myRequest As System.Net.WebRequest = System.Net.WebRequest.Create(url)
        myRequest.Method = "GET"
        Dim myResponse As System.IO.StreamReader = New System.IO.StreamReader(myRequest.GetResponse.GetResponseStream())
        Dim myXmlResponse As String = myResponse.ReadToEnd
        myResponse.Close()
        myFlickrUser.LoadXml(myXmlResponse)
        ' Every call overwrites the user info file with the reply, whatever URL was requested.
        myFlickrUser.Save(Me.PATH & "\FlickrCrawlerUserInfo.xml")
        Return myFlickrUser
    End Function

    Private Sub ArchiveAllSetsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveAllSetsToolStripMenuItem1.Click
        ' PendingThreads is raised before the first batch, and ArchiveAllSets clears it once the
        ' last batch has been started.
        Me.PendingThreads = True
        Call Me.ArchiveAllSets()
    End Sub

    Public Sub ArchiveAllSets()
        ' Every menu item is a set; set number set_cursor is menu item set_cursor - 1.
        Dim NumFlickrSets As Integer = Me.SetsToolStripMenuItem.DropDownItems.Count
        ' Value is converted to Long. Zero means no limit, and every set is then started at once
        ' in the Else branch below.
        Dim NumThreadAllowed As Long = MaxThreads.Value
        Dim set_cursor As Integer

        If NumThreadAllowed > 0 And NumFlickrSets > NumThreadAllowed Then
            ' One cycle per started batch, rounded up, so 25 / 10 = 2.5 makes 3 cycles and 20 / 10
            ' makes 2.
            Dim ThreadCycleLimit As Long = Math.Ceiling(NumFlickrSets / NumThreadAllowed)

            ' Each call starts one batch. With 25 sets and 10 allowed, the first call starts 1 to
            ' 10, the second 11 to 20, and the third 21 to 25, because Math.Min caps the end at
            ' the set count.
            For set_cursor = ThreadStart To Math.Min(NumThreadAllowed * ThreadCycle, NumFlickrSets)
                Dim myMenuItem As System.Windows.Forms.ToolStripMenuItem = Me.SetsToolStripMenuItem.DropDownItems.Item(set_cursor - 1)

                If Not myMenuItem Is Nothing Then
                    Dim newProgressbar As New ProgressBar()
                    Call SetupSetInfo(newProgressbar, myMenuItem.Name, myMenuItem.Tag)
                    newProgressbar.MySetInfo.ArchiveSet = True
                    newProgressbar.Show()
                End If
            Next

            ' The next batch starts right after this one; for example, after cycle 2 with 10
            ' allowed, ThreadStart becomes 21.
            ThreadStart = (NumThreadAllowed * ThreadCycle) + 1

            ThreadCycle = ThreadCycle + 1
            ' After the last batch (cycle 4 against a limit of 3 in the example) both counters
            ' return to 1, so the next call starts a fresh pass from the first set.
            If ThreadCycle > ThreadCycleLimit Then
                ThreadCycle = 1
                ThreadStart = 1
                PendingThreads = False
            End If

        Else

            ' This branch is also taken when the menu is empty: with zero sets nothing starts and
            ' PendingThreads is cleared at once.
            For set_cursor = 1 To NumFlickrSets
                Dim myMenuItem As System.Windows.Forms.ToolStripMenuItem = Me.SetsToolStripMenuItem.DropDownItems.Item(set_cursor - 1)

                Dim newProgressbar As New ProgressBar()
                Call SetupSetInfo(newProgressbar, myMenuItem.Name, myMenuItem.Tag)
                newProgressbar.MySetInfo.ArchiveSet = True
                newProgressbar.Show()
            Next
            ThreadCycle = 1
            ThreadStart = 1
            PendingThreads = False
        End If

    End Sub
    Private Sub ArchiveCurrentSetToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArchiveCurrentSetToolStripMenuItem1.Click
        ' The selected tab's Tag is used as the set id and its Text as the title, so only tabs
        ' that carry a set id in Tag can be archived from here.
        If Me.TabControl1.SelectedTab.Tag = "" Then
            MsgBox("No Set Selected", MsgBoxStyle.Information)
        Else
            'create a new progresbar for all photos in current tabpage:
            Dim newProgressbar As New ProgressBar()
            Call SetupSetInfo(newProgressbar, Me.TabControl1.SelectedTab.Text, Me.TabControl1.SelectedTab.Tag)
            newProgressbar.MySetInfo.ArchiveSet = True
            newProgressbar.Show()
        End If
    End Sub

    Private Sub ConfigurationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigurationToolStripMenuItem.Click
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(0)
        Me.TabControl1.SelectedTab.Show()
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = 0
    End Sub

    Private Sub ToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Only PhotoTab and PhotoSetTab pages can be closed, so fixed pages such as the
        ' configuration page at index 0 stay. The last remaining page is then selected.
        If TypeOf Me.TabControl1.SelectedTab Is PhotoTab Or TypeOf Me.TabControl1.SelectedTab Is PhotoSetTab Then
            Me.TabControl1.TabPages.Remove(Me.TabControl1.SelectedTab)
            Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(Me.TabControl1.TabPages.Count - 1)
        End If
    End Sub

    Private Sub PhotosetsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PhotosetsToolStripMenuItem.Click
        Dim myPhotoSetTab As New PhotoSetTab(Me)
        Dim myFlickrSets As New XmlDocument()
        Dim getPhotoSetsURL As String = "http://api.flickr.com/services/rest/?method=flickr.photosets.getList&api_key=" & Me.API_KEY & "&user_id=" & Me.USER_ID
        ' Passes False so that an existing photosets_flickr.xml is reused. Unlike ReloadSets, this
        ' neither fills the Sets menu nor creates folders, and each click adds another tab.
        myFlickrSets = GetPhotoSetIndex(getPhotoSetsURL, False)
        Me.TabControl1.TabPages.Add(myPhotoSetTab)
        myPhotoSetTab.LoadPhotoSets(myFlickrSets)
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(Me.TabControl1.TabPages.Count - 1)
        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = 0
    End Sub

    Private Sub PreferencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreferencesToolStripMenuItem.Click
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages(0)
    End Sub

    Private Sub RunUnattended()
        ' ReloadSets has to run before ArchiveAllSets, because the batches are taken from the Sets
        ' menu items it creates; without it the menu is empty and nothing is archived.
        Me.Unattended = True
        Call Me.ReloadSets()
        Me.PendingThreads = True
        Call Me.ArchiveAllSets()
    End Sub

End Class

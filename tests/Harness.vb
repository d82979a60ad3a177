Imports System.Collections.Concurrent
Imports System.Net
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test on one UI thread, as the program's own start does, starts the program's main
''' form (its default instance), closes message boxes, and hosts the stand-in Flickr service.
''' </summary>
Friend Module Harness
    ''' <summary>
    ''' Same id as the user written into the Service data file, so saved replies and stub answers
    ''' agree.
    ''' </summary>
    Friend Const AliceId As String = "10001@N01"
    ''' <summary>
    ''' Filled by CloseMessageBoxes and cleared before each OnUi body, so a test sees only its own
    ''' boxes, in the order they opened.
    ''' </summary>
    Friend ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Reset to OK before each body. A test sets it to Cancel to decline the prompts that follow.
    ''' </summary>
    Friend Answer As DialogResult
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread

    ''' <summary>
    ''' Queues body to the single UI thread, blocks until it ends, and rethrows its exception on the
    ''' calling thread. ExceptionDispatchInfo keeps the original stack trace. The SyncLock lets only
    ''' the first caller create the thread.
    ''' </summary>
    Friend Sub OnUi(ByVal body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
                ' A background thread does not keep the test process alive after the last test.
                UiThread = New Thread(AddressOf RunUi) With {.IsBackground = True}
                ' Windows Forms needs a single-threaded apartment for its forms and message boxes.
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim
            Work.Add(Sub()
                         Messages.Clear()
                         Answer = DialogResult.OK
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         done.Set()
                     End Sub)
            ' After 3 minutes the wait gives up and the test fails with a timeout.
            If Not done.Wait(TimeSpan.FromMinutes(3)) Then failure = New TimeoutException("test still running after 3 minutes")
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub RunUi()
        ' BackgroundWorker and similar components capture the current context, so their progress
        ' and completion events come back to this thread.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' This timer ticks only while the thread pumps messages. That happens inside a modal
        ' message box's own loop or in PumpUntil's DoEvents, so a box opened by code under test is
        ' answered without blocking it.
        Dim closer As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
        AddHandler closer.Tick, AddressOf CloseMessageBoxes
        ' Blocks until the next action is queued, and runs actions one at a time in the order they
        ' were added.
        For Each action As Action In Work.GetConsumingEnumerable()
            action()
        Next
    End Sub

    ''' <summary>Records the text of each open message box and answers it with Answer.</summary>
    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' Finds boxes by the internal form type name and its private text field. The DialogResult
        ' filter skips a box already answered but not yet closed, so it is not recorded twice.
        ' ToList copies the list first, because answering a box changes OpenForms.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None).ToList()
            Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.DialogResult = Answer
        Next
    End Sub

    ''' <summary>
    ''' Waits on the UI thread by pumping messages with DoEvents, so timers, worker events and
    ''' message-box closing keep running. With seconds = 5, the first check after 5 s that still
    ''' fails throws.
    ''' </summary>
    Friend Sub PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
        Dim limit As Date = Now.AddSeconds(seconds)
        While Not condition()
            If Now > limit Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Each call makes a new, uniquely named temp folder, so tests share no settings or archive
    ''' files.
    ''' </summary>
    Friend Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fc" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>
    ''' Disposes the running main form and starts a new default instance on folder dir. An open Sets
    ''' drop-down is closed first: Mono throws painting one whose form is gone, and exits the thread.
    ''' </summary>
    Friend Function Start(ByVal dir As String) As MainForm
        For Each running As MainForm In Application.OpenForms.OfType(Of MainForm)().ToList()
            running.SetsToolStripMenuItem.HideDropDown()
        Next
        ' Assigning Nothing to a default instance disposes it, and the next read creates a fresh
        ' form.
        FlickrCrawler.My.MyProject.Forms.MainForm = Nothing
        Dim form As MainForm = FlickrCrawler.My.MyProject.Forms.MainForm
        ' PATH is set before Show because the form's Load, raised by the first Show, reads and
        ' writes its files there.
        form.PATH = dir
        form.Show()
        Return form
    End Function

    ''' <summary>Starts with alice's saved user reply and, when given, saved archival settings.</summary>
    Friend Function StartAsAlice(ByVal dir As String, Optional ByVal settings As String = Nothing) As MainForm
        ' A saved ok reply lets the form start as alice without asking the service.
        File.WriteAllText(Path.Combine(dir, "FlickrCrawlerUserInfo.xml"), "<rsp stat=""ok""><user id=""" & AliceId & """><username>alice</username></user></rsp>")
        If settings IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "FlickrCrawlerData.xml"), settings)
        Return Start(dir)
    End Function

    Friend Sub DoubleClick(ByVal list As ListView, ByVal index As Integer)
        list.SelectedItems.Clear()
        list.Items(index).Selected = True
        ' OnDoubleClick is protected, so it is invoked through reflection. It raises DoubleClick
        ' on the selected item as a user double-click would, with no mouse input.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
    End Sub

    Friend Function SetTab(ByVal form As MainForm, ByVal title As String) As PhotoTab
        ' Tabs appear after background work finishes, so this pumps until one with the title
        ' exists. The title is the folder name: "Trip: 2/3?" becomes "Trip- 2-3-".
        PumpUntil(Function() form.TabControl1.TabPages.OfType(Of PhotoTab)().Any(Function(t) t.Text = title))
        Return form.TabControl1.TabPages.OfType(Of PhotoTab)().First(Function(t) t.Text = title)
    End Function

    ''' <summary>Loads the sets (Sets menu) and opens the first, "Trip- 2-3-", from its menu item.</summary>
    Friend Function OpenTrip(ByVal form As MainForm) As PhotoTab
        ' The first click loads the set list into the drop-down, and the second opens its first
        ' entry.
        form.SetsToolStripMenuItem.PerformClick()
        form.SetsToolStripMenuItem.DropDownItems(0).PerformClick()
        Return SetTab(form, "Trip- 2-3-")
    End Function

    ''' <summary>Whether every photo of the stand-in's three sets is archived at Small size, with its thumbnail.</summary>
    Friend Function AllSetsArchived(ByVal dir As String) As Boolean
        ' Archived names are id_secret-size, where Small is 1, and the thumbnail is id_secret_s.
        Return {Path.Combine(dir, "Trip- 2-3-", "101_aa11-1.jpg"), Path.Combine(dir, "Trip- 2-3-", "102_aa12-1.jpg"),
                Path.Combine(dir, "Home", "201_bb21-1.jpg"), Path.Combine(dir, "Birds", "301_cc31-1.jpg"),
                Path.Combine(dir, "Birds", "301_cc31_s.jpg")}.All(AddressOf File.Exists)
    End Function

    Friend Function ImageWidth(ByVal file As String) As Integer
        ' The Using block frees the file, so later tests can delete or overwrite it.
        Using img As Image = Image.FromFile(file)
            Return img.Width
        End Using
    End Function
End Module

''' <summary>The stand-in Flickr service on a free port, set as the proxy of every request.</summary>
Friend Class Service
    Implements IDisposable
    Private ReadOnly Stub As FlickrStub.Server

    Public Sub New()
        Dim data As String = Path.GetTempFileName()
        ' The first set's title holds ':', '/' and '?' to exercise folder naming. The widths and
        ' heights drive the size checks, for example 600x900 for the tower.
        File.WriteAllText(data, "<flickr><user id=""" & AliceId & """ username=""alice"">" &
            "<set id=""721"" title=""Trip: 2/3?""><photo id=""101"" secret=""aa11"" originalsecret=""0a11"" server=""1"" farm=""1"" width=""800"" height=""600"" title=""Harbour""/>" &
            "<photo id=""102"" secret=""aa12"" originalsecret=""0a12"" server=""1"" farm=""1"" width=""600"" height=""900"" title=""Tower""/></set>" &
            "<set id=""722"" title=""Home""><photo id=""201"" secret=""bb21"" originalsecret=""0b21"" server=""2"" farm=""2"" width=""640"" height=""480"" title=""Garden""/></set>" &
            "<set id=""723"" title=""Birds""><photo id=""301"" secret=""cc31"" originalsecret=""0c31"" server=""3"" farm=""3"" width=""900"" height=""600"" title=""Heron""/></set>" &
            "</user></flickr>")
        ' Port 0 lets the system pick a free port. The probe is stopped at once so the stub can
        ' bind that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Stub = New FlickrStub.Server(data, port)
        Stub.Start()
        ' Every WebRequest without its own proxy now goes through the stub, which tells API calls
        ' from photo requests by the host asked for.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Stub.Stop()
    End Sub
End Class

' Downloads one photo set in the background: the worker fetches or reuses the set's XML index,
' saves a thumbnail for each listed photo and, for an archive run, saves the chosen photo sizes
' and detail XML through SetInfo. The form's SetInfo goes to the worker as its argument, and the
' progress and completed handlers read the same object on the UI thread. The worker only reports a
' percentage and a status string, which the UI thread shows in the bar, label and title. When the
' run ends, the form may open a tab, updates the thread count it shares with MainForm, may start
' the next archive batch and may close the main form in unattended mode. Each file name is checked
' to resolve inside the set's folder under PATH before it is read or written.
Imports System.Net
Imports System.IO
Imports System.Xml

Public Class ProgressBar

    ''' <summary>
    ''' Its fields must be set before the form is shown, because Shown starts the worker at once.
    ''' </summary>
    Friend MySetInfo As New SetInfo


    Public Sub New()

        InitializeComponent()
        ' Add the number of active threads to the form's title bar.
        MainForm.ActiveThreads += 1
        ' The count rises here and falls only in the completed handler, so a form counts as active
        ' from construction until its run ends.
        Text &= " (" & MainForm.ActiveThreads & ")"

    End Sub

    Private Sub btnStartProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartProcess.Click

       DoClick()

    End Sub

    ''' <summary>
    ''' Called by both the Shown handler and the start button; the start button is disabled first
    ''' because RunWorkerAsync throws if the worker is already busy.
    ''' </summary>
    Private Sub DoClick()
        btnStartProcess.Enabled = False
        btnCancel.Enabled = True
        ' Set to 0 when running the worker in a new thread.
        prgLongProcess.Value = 0
        ' Set the BackgroundWorker to support progress updates.
        bgrLongProcess.WorkerReportsProgress = True
        ' Set the BackgroundWorker to support cancel.
        bgrLongProcess.WorkerSupportsCancellation = True
        ' Start up the worker in the new thread.
        bgrLongProcess.RunWorkerAsync(MySetInfo)

    End Sub

    ''' <summary>
    ''' This only asks for a stop; the worker sees the request only after the current photo's
    ''' downloads are done.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Disbale the Cancel Button.
        btnCancel.Enabled = False
        ' Use the BackgroundWorker to call a cancel.
        bgrLongProcess.CancelAsync()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; every ReportProgress call passes a status string, so UserState is
    ''' never Nothing here.
    ''' </summary>
    Private Sub bgrLongProcess_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgrLongProcess.ProgressChanged
        ' Make sure the value does not stay at 100 before a new process work starts.

        prgLongProcess.Value = e.ProgressPercentage
        ' Change a label to display the value.
        Label1.Text = e.UserState.ToString
        ' Update title bar text

        Text = MySetInfo.PhotoSetTitle & " - " & e.UserState.ToString

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns or throws; an exception from the worker arrives
    ''' as e.Error instead of reaching the caller.
    ''' </summary>
    Private Sub bgrLongProcess_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgrLongProcess.RunWorkerCompleted

        btnStartProcess.Enabled = True
        Hide()

        ' btnCancel is still enabled only when the user did not cancel. A tab is opened only for a
        ' completed, non-archiving run that raised no error.
        If btnCancel.Enabled = True And MySetInfo.ArchiveSet = False And e.Error Is Nothing Then
            MainForm.AddPhotoTab(MySetInfo.PhotoSetID, MySetInfo.PhotoSetTitle)
        End If
        
        MainForm.ActiveThreads -= 1
        ' The count is read before ArchiveAllSets runs; the close check below reads it again, so
        ' the windows of a batch that ArchiveAllSets starts keep the program open.
        Dim active As Long = MainForm.ActiveThreads
        If MainForm.PendingThreads = True And active = 0 Then
            MainForm.ArchiveAllSets()
        End If

        btnCancel.Enabled = False
        Dispose()

        ' The main form is closed only in unattended mode, by the form that finishes last, and
        ' only when no batch is pending and no form is still running.
        If MainForm.Unattended = True And MainForm.PendingThreads = False And MainForm.ActiveThreads = 0 Then
            MainForm.Dispose()
        End If
    End Sub

    Private Sub bgrLongProcess_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgrLongProcess.DoWork
        '  Start up the worker in the new thread.
        DoWork(e.Argument)

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls and speaks to the UI only through
    ''' ReportProgress; the parameter hides the field, but both refer to the object passed to
    ''' RunWorkerAsync.
    ''' </summary>
    Public Sub DoWork(ByRef MySetInfo As SetInfo)


        bgrLongProcess.WorkerReportsProgress = True

        Const SetIndexName As String = "flickr.photosets.getPhotos"

        ' The index name is fixed, so this fails only when PhotoSetTitle leads outside PATH, for
        ' example a title of "..\x"; the run then ends with nothing downloaded.
        If Not IsInsideSetFolder(MySetInfo, SetIndexName & ".xml") Then
            Return
        End If

        Dim Request As WebRequest
        Dim xml As XmlDocument = New XmlDocument
        Dim Status As String

        ' The saved index is reused unless the set is being archived, so a repeated view run makes
        ' no index request while an archive run always gets the current photo list.
        If MySetInfo.ArchiveSet = True Or IO.File.Exists(MySetInfo.PATH & "\" & MySetInfo.PhotoSetTitle & "\" & SetIndexName & ".xml") = False Then
            Status = "Downloading Latest Set Index"
            bgrLongProcess.ReportProgress(0, Status)

            Request = WebRequest.Create(MySetInfo.URL)
            Request.Method = "GET"

            ' The whole reply is read into a string before parsing; a failed request or malformed
            ' XML throws, ends the run and shows up as e.Error.
            Dim photoReader As New StreamReader(Request.GetResponse.GetResponseStream)
            Dim photoResult As String = photoReader.ReadToEnd
            photoReader.Close()
            xml.LoadXml(photoResult)
            ' Save the file
            xml.Save(MySetInfo.PATH & "\" & MySetInfo.PhotoSetTitle & "\" & SetIndexName & ".xml")

        Else
            xml.Load(MySetInfo.PATH & "\" & MySetInfo.PhotoSetTitle & "\" & SetIndexName & ".xml")

        End If

        If xml.SelectNodes("//photo") IsNot Nothing Then
            ' setCount is used only inside the loop, so an index with no photo elements never
            ' reaches the division.
            Dim setCount As Integer = xml.SelectNodes("//photo").Count

            Dim setnode As XmlNode

            Dim photoCount As Integer
            Dim farm As String
            Dim photoid As String
            Dim originalsecret As String
            Dim secret As String
            Dim server As String
            Dim photoTitle As String


            For Each setnode In xml.SelectNodes("//photo")
                ' A photo element missing any of these attributes makes SelectSingleNode return
                ' Nothing and Value throw, which ends the whole run.
                photoTitle = setnode.SelectSingleNode("@title").Value
                farm = setnode.SelectSingleNode("@farm").Value
                secret = setnode.SelectSingleNode("@secret").Value
                server = setnode.SelectSingleNode("@server").Value
        
                photoid = setnode.SelectSingleNode("@id").Value
                originalsecret = setnode.SelectSingleNode("@originalsecret").Value

                ' Counting starts at 1, so the last photo reports 100 percent.
                photoCount += 1
                ' Thumbnails are fetched on every kind of run but only when missing, so a rerun
                ' skips the ones already saved.
                If IsInsideSetFolder(MySetInfo, photoid & "_" & secret & "_s.jpg") AndAlso IO.File.Exists(MySetInfo.PATH & "\" & MySetInfo.PhotoSetTitle & "\" & photoid & "_" & secret & "_s.jpg") = False Then
                    Status = "Photo " & photoCount & " of " & setCount & " Downloading Thumbnail"
                    ' The Double result is converted to Integer with banker's rounding; for photo
                    ' 3 of 8, 300 / 8 = 37.5 becomes 38.
                    bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)

                    Dim Request2 As HttpWebRequest = WebRequest.Create("http://farm" & farm & ".static.flickr.com/" & server & "/" & photoid & "_" & secret & "_s.jpg")
                    Dim Response2 As HttpWebResponse = Request2.GetResponse
                    ' Unlike GetImage, this image is built straight on the response stream and
                    ' saved before the response is closed.
                    Dim bmp As System.Drawing.Image = Image.FromStream(Response2.GetResponseStream())
                    bmp.Save(IO.Path.GetFullPath(MySetInfo.PATH & "\" & MySetInfo.PhotoSetTitle & "\" & photoid & "_" & secret & "_s.jpg"))
                    bmp.Dispose()
                    Response2.Close()
                End If


                ' Each enabled item is fetched in turn, and every report for one photo carries the
                ' same percentage, with only the status text changing.
                If MySetInfo.ArchiveSet = True Then
                    If MySetInfo.PhotoDetails = True Then
                        Status = "Photo " & photoCount & " of " & setCount & " Saving Photo Detatils"
                        bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)
                        MySetInfo.SavePhotoInfoXML(photoid)
                    End If

                    If MySetInfo.PhotoSizeSmall = True Then
                        Status = "Photo " & photoCount & " of " & setCount & " Saving Small Photo"
                        bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)
                        MySetInfo.ArchivePhoto(farm, server, photoid, originalsecret, secret, "Small", 1)
                    End If

                    If MySetInfo.PhotoSizeMed = True Then
                        Status = "Photo " & photoCount & " of " & setCount & " Saving Medium Photo"
                        bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)
                        MySetInfo.ArchivePhoto(farm, server, photoid, originalsecret, secret, "Medium", 2)
                    End If

                    If MySetInfo.PhotoSizeLarge = True Then
                        Status = "Photo " & photoCount & " of " & setCount & " Saving Large Photo"
                        bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)
                        MySetInfo.ArchivePhoto(farm, server, photoid, originalsecret, secret, "Large", 3)
                    End If
                    
                    If MySetInfo.PhotoSizeOriginal = True Then
                        Status = "Photo " & photoCount & " of " & setCount & " Saving Original Photo"
                        bgrLongProcess.ReportProgress((100 * photoCount) / setCount, Status)
                        MySetInfo.ArchivePhoto(farm, server, photoid, originalsecret, secret, "Original", 4)
                    End If
                End If

                ' Break out of the loop if BackgroundWorker.CancelAsync() was called.
                If bgrLongProcess.CancellationPending Then
                    ' Returning here leaves e.Cancelled false, so the completed handler tells a
                    ' cancelled run apart by the cancel button's state instead.
                    Return
                End If


            Next

        End If
    End Sub


    ''' <summary>
    ''' The run therefore starts as soon as the form appears, with no click needed.
    ''' </summary>
    Private Sub ProgressBar_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        DoClick()
    End Sub

    ''' <summary>
    ''' For PATH "C:\Sets", title "A" and file "..\x.jpg", the target resolves to "C:\Sets\x.jpg",
    ''' which is outside "C:\Sets\A\", so the result is False; the length test rejects a name that
    ''' resolves to the folder itself.
    ''' </summary>
    Private Shared Function IsInsideSetFolder(ByVal info As SetInfo, ByVal fileName As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(info.PATH & "\")
        Dim setFolder As String = System.IO.Path.GetFullPath(info.PATH & "\" & info.PhotoSetTitle & "\")
        Dim target As String = System.IO.Path.GetFullPath(info.PATH & "\" & info.PhotoSetTitle & "\" & fileName)
        Return setFolder.StartsWith(root, StringComparison.OrdinalIgnoreCase) AndAlso target.StartsWith(setFolder, StringComparison.OrdinalIgnoreCase) AndAlso target.Length > setFolder.Length
    End Function
End Class


''' <summary>
''' Holds the settings for one set together with the download helpers the worker calls; all their
''' file names are relative to PATH\PhotoSetTitle.
''' </summary>
Public Class SetInfo

    Friend PhotoSetID As String
    Friend PhotoSetTitle As String
    Friend PATH As String
    Friend API_KEY As String
    Friend URL As String
    Friend ArchiveSet As Boolean
    Friend PhotoSizeSmall As Boolean
    Friend PhotoSizeMed As Boolean
    Friend PhotoSizeLarge As Boolean
    Friend PhotoSizeOriginal As Boolean
    Friend PhotoDetails As Boolean
    Friend PhotoComments As Boolean
    Friend PhotoStatistics As Boolean

    Public Sub SavePhotoInfoXML(ByVal photo_id As String)
        Dim responseData As String
        Dim request As WebRequest
        Dim xml As XmlDocument = New XmlDocument
        Dim URL As String

        If Not IsInsideSetFolder("flickr.photos.getInfo." & photo_id & ".xml") Then
            Return
        End If

        ' An existing details file is never fetched again, so an interrupted archive can be
        ' resumed without repeating these requests.
        If IO.File.Exists(PATH & "\" & PhotoSetTitle & "\flickr.photos.getInfo." & photo_id & ".xml") = False Then
            URL = "http://api.flickr.com/services/rest/?method=flickr.photos.getInfo&api_key=" & API_KEY & "&photoset_id=" & PhotoSetID & "&photo_id=" & photo_id

            request = WebRequest.Create(URL)
            request.Method = "GET"

            Dim responseReader As New StreamReader(request.GetResponse.GetResponseStream)
            responseData = responseReader.ReadToEnd
            responseReader.Close()
            xml.LoadXml(responseData)
            xml.Save(PATH & "\" & PhotoSetTitle & "\flickr.photos.getInfo." & photo_id & ".xml")
        End If

        xml = Nothing
        request = Nothing

    End Sub

    ''' <summary>
    ''' The saved name joins the id, secret and suffix number, so id 123, secret ab and suffix 3
    ''' give "123_ab-3.jpg". Suffixes 1, 2 and 3 fetch "_m", plain and "_b" files built from secret,
    ''' while 4 fetches "_o" built from orig_secret. Any other suffix downloads nothing.
    ''' </summary>
    Public Sub ArchivePhoto(ByVal farm As String, ByVal srvr As String, ByVal photo_id As String, ByVal orig_secret As String, ByVal secret As String, ByVal size As String, ByVal photosuffix As String)
        Dim img_small As Image
        Dim img_med As Image
        Dim img_large As Image
        Dim img_orig As Image

        If Not IsInsideSetFolder(photo_id & "_" & secret & "-" & photosuffix & ".jpg") Then
            Return
        End If

        If IO.File.Exists(PATH & "\" & PhotoSetTitle & "\" & photo_id & "_" & secret & "-" & photosuffix & ".jpg") = False Then
            If photosuffix = 4 Then
                img_orig = GetImage("http://farm" & farm & ".static.flickr.com/" & srvr & "/" & photo_id & "_" & orig_secret & "_o.jpg")
                img_orig.Save(IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\" & photo_id & "_" & secret & "-" & photosuffix & ".jpg"))
                img_orig.Dispose()
            Else
                If photosuffix = 1 Then
                    img_small = GetImage("http://farm" & farm & ".static.flickr.com/" & srvr & "/" & photo_id & "_" & secret & "_m.jpg")
                    img_small.Save(IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\" & photo_id & "_" & secret & "-" & photosuffix & ".jpg"))
                    img_small.Dispose()

                End If

                If photosuffix = 2 Then
                    img_med = GetImage("http://farm" & farm & ".static.flickr.com/" & srvr & "/" & photo_id & "_" & secret & ".jpg")
                    img_med.Save(IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\" & photo_id & "_" & secret & "-" & photosuffix & ".jpg"))
                    img_med.Dispose()
                End If

                If photosuffix = 3 Then
                    img_large = GetImage("http://farm" & farm & ".static.flickr.com/" & srvr & "/" & photo_id & "_" & secret & "_b.jpg")
                    img_large.Save(IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\" & photo_id & "_" & secret & "-" & photosuffix & ".jpg"))
                    img_large.Dispose()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The caller owns the returned image; ArchivePhoto disposes each one right after saving it.
    ''' </summary>
    Public Function GetImage(ByVal URL As String) As Image

        Dim Request As HttpWebRequest = WebRequest.Create(URL)
        Dim Response As HttpWebResponse = Request.GetResponse

        ' The image needs its stream for its whole life, so the reply is copied and the response
        ' closed.
        Dim Data As New MemoryStream
        Response.GetResponseStream.CopyTo(Data)
        Response.Close()
        Data.Position = 0
        GetImage = Image.FromStream(Data)

    End Function

    ''' <summary>
    ''' This is the same test as ProgressBar.IsInsideSetFolder, applied to this instance's own PATH
    ''' and PhotoSetTitle.
    ''' </summary>
    Private Function IsInsideSetFolder(ByVal fileName As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(PATH & "\")
        Dim setFolder As String = System.IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\")
        Dim target As String = System.IO.Path.GetFullPath(PATH & "\" & PhotoSetTitle & "\" & fileName)
        Return setFolder.StartsWith(root, StringComparison.OrdinalIgnoreCase) AndAlso target.StartsWith(setFolder, StringComparison.OrdinalIgnoreCase) AndAlso target.Length > setFolder.Length
    End Function

End Class

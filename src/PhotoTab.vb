' Shows the photos of one photoset as thumbnails in a tab, using the set's title both as the tab
' text and as the name of a cache subfolder. LoadPictures reads the flickr.photosets.getPhotos
' response from a cached XML file, or fetches it and saves it there. For each photo it then makes
' sure a thumbnail is cached, adds it to the list and advances MainForm's progress bar.
' Double-clicking an item opens a PictureBox built from this tab and the selected item at medium
' size.
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml

Public Class PhotoTab
    Inherits TabPage


    Public WithEvents ListView1 As New ListView
    Dim ParentForm As MainForm

    Public Sub New(ByRef ParentFormRef As MainForm)
        Me.ParentForm = ParentFormRef
        ListView1.Dock = DockStyle.Fill
        ListView1.BorderStyle = BorderStyle.FixedSingle
        ListView1.Location = New System.Drawing.Point(0, 24)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ContextMenuStrip = ParentFormRef.ContextMenuStrip1
        Me.Controls.Add(ListView1)

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' This PictureBox is the program's own class, taking this tab, the item and a size; it is
        ' shown only if it is not already disposed when construction returns.
        Dim pb As PictureBox = New PictureBox(Me, sender.SelectedItems.Item(0), PictureBox.PictureSize.Medium)

        If Not pb.IsDisposed Then
            pb.Show()
        End If
    End Sub
    ''' <summary>
    ''' The ParentForm parameter shadows the field of the same name, so every use below goes through
    ''' the argument.
    ''' </summary>
    Public Sub LoadPictures(ByRef ParentForm As MainForm, ByVal photoset_id As String, ByVal photoset_title As String)
        Dim photos As Integer
        Dim method As String = "flickr.photosets.getPhotos"
        Dim url As String = "http://api.flickr.com/services/rest/?method=" & method & "&api_key=" & ParentForm.API_KEY & "&photoset_id=" & photoset_id & "&extras=license, date_upload, date_taken, owner_name, icon_server, original_format, last_update"
        Me.Text = photoset_title
        Me.Tag = photoset_id

        Dim XmlDoc As XmlDocument = New XmlDocument
        ' With no resolver, external resources referenced by the XML are not fetched while it
        ' loads.
        XmlDoc.XmlResolver = Nothing
        Dim request As System.Net.WebRequest
        Dim sr As StreamReader
        Dim oNode As XmlNode
        Dim response As String
        Dim img_url As String
        Dim farm_id As String
        Dim server_id As String
        Dim photo_id As String
        Dim secret_id As String
        Dim title As String
        ParentForm.ToolStripProgressBar1.Value = 0
        ParentForm.ToolStripProgressBar1.Invalidate()
        ' The response is cached per photoset title, e.g. title Trip gives
        ' Trip\flickr.photosets.getPhotos.xml under the cache folder, so a later load of the same
        ' set makes no request.
        Dim xml_path As String = CachePath(ParentForm.PATH, photoset_title & "\flickr.photosets.getPhotos.xml")
        If Not File.Exists(xml_path) Then
            request = System.Net.WebRequest.Create(url)
            request.Method = "GET"
            sr = New StreamReader(request.GetResponse.GetResponseStream)
            response = sr.ReadToEnd
            sr.Close()
            XmlDoc.LoadXml(response)
            XmlDoc.Save(xml_path)
        Else
            XmlDoc.Load(xml_path)
        End If
        ' The set's total from the response sizes the progress bar, one step per photo.
        photos = XmlDoc.SelectSingleNode("//photoset/@total").Value
        ParentForm.ToolStripProgressBar1.Invalidate()
        ParentForm.ToolStripProgressBar1.Maximum = photos
        If Not XmlDoc.SelectNodes("//photo") Is Nothing Then
            Dim imgList As System.Windows.Forms.ImageList = New ImageList
            imgList.ImageSize = New Size(75, 75)
            ListView1.LargeImageList = imgList
            ListView1.SmallImageList = imgList
            Dim imgs As System.Drawing.Image
            For Each oNode In XmlDoc.SelectNodes("//photo")
                title = oNode.SelectSingleNode("@title").Value
                farm_id = oNode.SelectSingleNode("@farm").Value
                secret_id = oNode.SelectSingleNode("@secret").Value
                server_id = oNode.SelectSingleNode("@server").Value
                photo_id = oNode.SelectSingleNode("@id").Value
                ' Thumbnails sit in the set's subfolder, e.g. title Trip, id 123 and secret ab
                ' give Trip\123_ab_s.jpg.
                Dim thumb_path As String = CachePath(ParentForm.PATH, photoset_title & "\" & photo_id & "_" & secret_id & "_s.jpg")
                If Not File.Exists(thumb_path) Then
                    img_url = "http://farm" & farm_id & ".static.flickr.com/" & server_id & "/" & photo_id & "_" & secret_id & "_s.jpg"
                    imgs = ParentForm.GetImage(img_url)
                    imgs.Save(thumb_path)
                    imgs.Dispose()
                End If
                ParentForm.ToolStripProgressBar1.Increment(1)
                ' The image is always read back from disk, so a freshly downloaded thumbnail goes
                ' through the same path as a cached one.
                ' Reading the file's bytes keeps the file from being held open.
                imgs = Image.FromStream(New MemoryStream(File.ReadAllBytes(thumb_path)))
                imgList.Images.Add(imgs)
                ' Items.Item(Count - 1) addresses the item just added only while items and images
                ' grow one for one from an empty list.
                ListView1.Items.Add(photo_id, title, imgList.Images.Count - 1)
                ' Tag holds the cache path stem without the _s.jpg suffix, e.g. Trip\123_ab.
                ListView1.Items.Item(imgList.Images.Count - 1).Tag = photoset_title & "\" & photo_id & "_" & secret_id
                ListView1.Items.Item(imgList.Images.Count - 1).Name = photo_id
                ListView1.Items.Item(imgList.Images.Count - 1).ForeColor = Color.Red
                ' Scrolling to and repainting each item as it is added lets the list fill visibly
                ' during the load.
                ListView1.Items.Item(imgList.Images.Count - 1).EnsureVisible()
                ListView1.Refresh()
            Next oNode
        End If
        ParentForm.ToolStripProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Same containment check as in PhotoSetTab; here it also covers the photoset title used as a
    ''' folder name, e.g. a title of ..\x resolves outside the cache folder and throws.
    ''' </summary>
    Private Shared Function CachePath(ByVal basePath As String, ByVal relativePath As String) As String
        Dim baseDir As String = Path.GetFullPath(basePath & "\")
        Dim fullPath As String = Path.GetFullPath(basePath & "\" & relativePath)
        If Not fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidDataException("Path is outside the cache folder: " & relativePath)
        End If
        Return fullPath
    End Function
End Class

' Shows the user's photosets as a thumbnail list inside a tab of MainForm, reading each set from
' the XML document given to LoadPhotoSets. Each set's cover thumbnail comes from a disk cache
' under ParentForm.PATH, or is downloaded and saved there first, and CachePath keeps every file
' inside that folder. Double-clicking a set passes its title and id, with a new ProgressBar, to
' MainForm.SetupSetInfo.
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml

Public Class PhotoSetTab
    Inherits TabPage
    Public WithEvents ListView1 As New ListView
    Dim ParentForm As MainForm

    Public Sub New(ByRef ParentFormRef As MainForm)

        Me.ParentForm = ParentFormRef
        ListView1.Dock = DockStyle.Fill
        ListView1.BorderStyle = BorderStyle.FixedSingle
        ListView1.Location = New System.Drawing.Point(0, 24)
        ' The handler has no Handles clause, so it is wired here with AddHandler; it reads the
        ' selected item's Name and Tag, which LoadPhotoSets sets to the title and the photoset id.
        AddHandler ListView1.DoubleClick, AddressOf Me.ListView1_DoubleClick
        Me.ContextMenuStrip = ParentFormRef.ContextMenuStrip1
        Me.Controls.Add(ListView1)
        Me.Text = "Photosets"
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pg As ProgressBar = New ProgressBar()
        ParentForm.SetupSetInfo(pg, sender.SelectedItems.Item(0).Name, sender.SelectedItems.Item(0).Tag)
        pg.Show()
    End Sub
    Public Sub LoadPhotoSets(ByRef oXML As XmlDocument)
        Dim oPhotoSetNode As XmlNode
        Dim imgs As System.Drawing.Image
        Dim pic_url As String
        Dim imgList As System.Windows.Forms.ImageList = New ImageList
        Dim photo_count As Int64
        Dim node_count As Integer
        Dim farm_id As String
        Dim server_id As String
        Dim primary_id As String
        Dim secret_id As String
        Dim photoset_id As String
        Dim title As String
        Dim photos As Integer
        ' The list is cleared and a new ImageList is built on every call, so image index n and
        ' item index n always refer to the same photoset during the loop below.
        ListView1.Clear()
        imgList.ImageSize = New Size(75, 75)
        ListView1.LargeImageList = imgList
        ListView1.SmallImageList = imgList
        node_count = oXML.SelectNodes("//photoset").Count
        ParentForm.ToolStripProgressBar1.Maximum = node_count
        For Each oPhotoSetNode In oXML.SelectNodes("//photoset")
            farm_id = oPhotoSetNode.SelectSingleNode("@farm").Value
            server_id = oPhotoSetNode.SelectSingleNode("@server").Value
            primary_id = oPhotoSetNode.SelectSingleNode("@primary").Value
            secret_id = oPhotoSetNode.SelectSingleNode("@secret").Value
            photoset_id = oPhotoSetNode.SelectSingleNode("@id").Value
            title = ParentForm.ReplaceSpecialChars(oPhotoSetNode.SelectSingleNode("title").InnerText)
            photos = oPhotoSetNode.SelectSingleNode("@photos").Value
            photo_count = photo_count + photos
            ' Cover thumbnails are cached by primary photo id and secret directly in the cache
            ' folder, e.g. primary 123 and secret ab give 123_ab_s.jpg.
            Dim thumb_path As String = CachePath(ParentForm.PATH, primary_id & "_" & secret_id & "_s.jpg")
            If Not File.Exists(thumb_path) Then
                pic_url = "http://farm" & farm_id & ".static.flickr.com/" & server_id & "/" & primary_id & "_" & secret_id & "_s.jpg"
                imgs = ParentForm.GetImage(pic_url)
                imgs.Save(thumb_path)
            Else
                imgs = Image.FromStream(New MemoryStream(File.ReadAllBytes(thumb_path)))
            End If
            imgList.Images.Add(imgs)
            ParentForm.ToolStripProgressBar1.Increment(1)

            ListView1.Items.Add(photoset_id, title, imgList.Images.Count - 1)
            ListView1.Items.Item(imgList.Images.Count - 1).Tag = photoset_id
            ' Items.Add stored the photoset id as Name; here the title replaces it, while Tag
            ' keeps the id for the double-click handler.
            ListView1.Items.Item(imgList.Images.Count - 1).Name = title
        Next
        ParentForm.ToolStripProgressBar1.Value = 0

    End Sub

    ''' <summary>
    ''' Resolves relativePath under basePath and throws InvalidDataException for anything that lands
    ''' outside it. The trailing backslash on baseDir stops a sibling folder such as C:\cache2 from
    ''' matching C:\cache. For example, base C:\cache with ..\x.jpg resolves to C:\x.jpg, which
    ''' fails the prefix test.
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

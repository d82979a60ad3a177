Imports System.Xml

''' <summary>
''' Window showing one photo of a set's tab. The photo is the archive's file
''' PATH\&lt;item Tag&gt;-&lt;size&gt;.jpg; when it is missing it is fetched with SetInfo.ArchivePhoto,
''' which saves it under that name.
''' </summary>
Public Class PictureBox

    ''' <summary>
    ''' The numbers are the file suffixes SetInfo.ArchivePhoto uses for each size.
    ''' </summary>
    Public Enum PictureSize
        Small = 1
        Medium = 2
        Large = 3
        Original = 4
    End Enum

    ''' <summary>
    ''' The item's Tag is the stem "set title\id_secret" and its Name the photo id. When the photo
    ''' can't be had the window says so and disposes itself, so the caller checks IsDisposed.
    ''' </summary>
    Public Sub New(ByVal Tab As PhotoTab, ByVal Item As ListViewItem, ByVal Size As PictureSize)
        InitializeComponent()
        Me.Text = Item.Text
        Dim photoPath As String = IO.Path.GetFullPath(MainForm.PATH & "\" & Item.Tag & "-" & CInt(Size) & ".jpg")
        Try
            If Not IO.File.Exists(photoPath) Then
                Call FetchPhoto(Tab.Text, Item.Name, Size)
            End If
            ' A copy of the file's image, so the archive file is not held open while it is shown.
            Using photo As Image = Image.FromFile(photoPath)
                Me.PictureBox1.Image = New Bitmap(photo)
            End Using
            Me.ClientSize = Me.PictureBox1.Image.Size
        Catch ex As Exception
            MsgBox("The photo could not be loaded: " & ex.Message, MsgBoxStyle.Information, "FlickrCrawler Photo")
            Me.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Farm, server and secrets come from the set's saved index, which the tab was loaded from.
    ''' </summary>
    Private Sub FetchPhoto(ByVal PhotoSetTitle As String, ByVal PhotoID As String, ByVal Size As PictureSize)
        Dim info As New SetInfo
        Dim xml As New XmlDocument
        info.PATH = MainForm.PATH
        info.PhotoSetTitle = PhotoSetTitle
        xml.Load(MainForm.PATH & "\" & PhotoSetTitle & "\flickr.photosets.getPhotos.xml")
        For Each photo As XmlNode In xml.SelectNodes("//photo")
            If photo.SelectSingleNode("@id").Value = PhotoID Then
                info.ArchivePhoto(photo.SelectSingleNode("@farm").Value, photo.SelectSingleNode("@server").Value, PhotoID, photo.SelectSingleNode("@originalsecret").Value, photo.SelectSingleNode("@secret").Value, Size.ToString, CInt(Size))
            End If
        Next
    End Sub

End Class

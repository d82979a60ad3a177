' Stand-in for the Flickr service (the REST API at api.flickr.com and the photo farms at
' farmN.static.flickr.com), which can't be reached here. It is an HTTP proxy: FlickrCrawler reaches
' it through http_proxy=http://127.0.0.1:PORT and every answer is computed from a data file of
' users, sets and photos (see data.xml). Only the methods FlickrCrawler calls are served.
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public Class Server
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Data As XElement

    Public Sub New(ByVal DataFile As String, ByVal Port As Integer)
        Data = XElement.Load(DataFile)
        Listener.Prefixes.Add("http://*:" & Port & "/")
    End Sub

    Public Sub Start()
        Listener.Start()
        Listener.BeginGetContext(AddressOf OnContext, Nothing)
    End Sub

    Public Sub [Stop]()
        Listener.Close()
    End Sub

    Private Sub OnContext(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = Listener.EndGetContext(result)
            Listener.BeginGetContext(AddressOf OnContext, Nothing)
        Catch ex As ObjectDisposedException
            Return
        Catch ex As HttpListenerException
            Return
        End Try
        Try
            If context.Request.Url.Host = "api.flickr.com" Then
                Dim body As Byte() = System.Text.Encoding.UTF8.GetBytes(Rest(context.Request.QueryString).ToString())
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.OutputStream.Write(body, 0, body.Length)
            Else
                ServeImage(context.Request.Url.AbsolutePath, context.Response)
            End If
        Finally
            context.Response.Close()
        End Try
    End Sub

    Private Function Rest(ByVal query As NameValueCollection) As XElement
        ' Any non-empty api_key is accepted here, whereas Flickr answers code 100 for a key it
        ' does not know.
        If String.IsNullOrEmpty(query("api_key")) Then Return Fail(100, "Invalid API Key (Key not found)")
        Select Case query("method")
            Case "flickr.people.findByUsername"
                Return FindUser(Data.<user>.FirstOrDefault(Function(u) u.@username = query("username")))
            Case "flickr.people.findByEmail"
                Return FindUser(Data.<user>.FirstOrDefault(Function(u) u.@email = query("find_email")))
            Case "flickr.photosets.getList"
                Dim user As XElement = Data.<user>.FirstOrDefault(Function(u) u.@id = query("user_id"))
                If user Is Nothing Then Return Fail(1, "User not found")
                Return Ok(<photosets><%= From s In user.<set> Select SetNode(s) %></photosets>)
            Case "flickr.photosets.getPhotos"
                Dim photoSet As XElement = Data...<set>.FirstOrDefault(Function(s) s.@id = query("photoset_id"))
                If photoSet Is Nothing Then Return Fail(1, "Photoset not found")
                ' The extras are a comma list, which FlickrCrawler sends with spaces.
                Dim original As Boolean = If(query("extras"), "").Split(","c).Any(Function(x) x.Trim() = "original_format")
                ' originalformat is always "jpg" in this stub, whereas Flickr reports the format
                ' the original was uploaded in.
                Return Ok(<photoset id=<%= photoSet.@id %> total=<%= photoSet.<photo>.Count %>>
                              <%= From p In photoSet.<photo> Select <photo id=<%= p.@id %> secret=<%= p.@secret %> server=<%= p.@server %> farm=<%= p.@farm %> title=<%= p.@title %>
                                                                        originalsecret=<%= If(original, p.@originalsecret, Nothing) %> originalformat=<%= If(original, "jpg", Nothing) %>/> %>
                          </photoset>)
            Case "flickr.photos.getInfo"
                Dim photo As XElement = Data...<photo>.FirstOrDefault(Function(p) p.@id = query("photo_id"))
                If photo Is Nothing Then Return Fail(1, "Photo not found")
                ' This stub returns no owner, dates, tags or URLs, and its originalformat is fixed
                ' at "jpg", unlike Flickr's getInfo reply.
                Return Ok(<photo id=<%= photo.@id %> secret=<%= photo.@secret %> server=<%= photo.@server %> farm=<%= photo.@farm %> originalsecret=<%= photo.@originalsecret %> originalformat="jpg">
                              <title><%= photo.@title %></title>
                              <description><%= photo.@description %></description>
                          </photo>)
            Case Else
                Return Fail(112, "Method """ & query("method") & """ not found")
        End Select
    End Function

    Private Shared Function FindUser(ByVal user As XElement) As XElement
        If user Is Nothing Then Return Fail(1, "User not found")
        Return Ok(<user id=<%= user.@id %> nsid=<%= user.@id %>><username><%= user.@username %></username></user>)
    End Function

    ''' <summary>A set's cover is its first photo.</summary>
    Private Shared Function SetNode(ByVal photoSet As XElement) As XElement
        Dim primary As XElement = photoSet.<photo>.First
        Return <photoset id=<%= photoSet.@id %> primary=<%= primary.@id %> secret=<%= primary.@secret %> server=<%= primary.@server %> farm=<%= primary.@farm %> photos=<%= photoSet.<photo>.Count %>>
                   <title><%= photoSet.@title %></title>
                   <description/>
               </photoset>
    End Function

    Private Shared Function Ok(ByVal content As XElement) As XElement
        Return <rsp stat="ok"><%= content %></rsp>
    End Function

    Private Shared Function Fail(ByVal code As Integer, ByVal message As String) As XElement
        Return <rsp stat="fail"><err code=<%= code %> msg=<%= message %>/></rsp>
    End Function

    ''' <summary>
    ''' /server/id_secret[_s|_m|_b].jpg and /server/id_originalsecret_o.jpg: a JPEG of the size
    ''' asked for (75 square, longest side 240, 500 or 1024, or the original width and height of the
    ''' data) in a colour taken from the photo id. A wrong secret or an unknown photo gives 404.
    ''' </summary>
    Private Sub ServeImage(ByVal path As String, ByVal response As HttpListenerResponse)
        Dim m As Match = Regex.Match(path, "/(\d+)_([0-9a-z]+)(?:_([smbo]))?\.jpg$")
        Dim photo As XElement = If(m.Success, Data...<photo>.FirstOrDefault(Function(p) p.@id = m.Groups(1).Value), Nothing)
        If photo Is Nothing OrElse m.Groups(2).Value <> If(m.Groups(3).Value = "o", photo.@originalsecret, photo.@secret) Then
            response.StatusCode = 404
            Return
        End If
        Dim width As Integer = CInt(photo.@width)
        Dim height As Integer = CInt(photo.@height)
        Dim longest As Integer
        Select Case m.Groups(3).Value
            Case "s" : width = 75 : height = 75
            Case "m" : longest = 240
            Case "" : longest = 500
            Case "b" : longest = 1024
        End Select
        If longest > 0 Then
            Dim scale As Double = longest / Math.Max(width, height)
            width = CInt(width * scale)
            height = CInt(height * scale)
        End If
        Dim id As Integer = CInt(photo.@id)
        Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp), jpeg As New IO.MemoryStream
            ' The picture is one flat colour worked out from the photo id, whereas Flickr returns
            ' the photo itself. For id 101 the colour is (101*37 mod 256, 101*91 mod 256, 101*53
            ' mod 256).
            g.Clear(Color.FromArgb(id * 37 Mod 256, id * 91 Mod 256, id * 53 Mod 256))
            bmp.Save(jpeg, Imaging.ImageFormat.Jpeg)
            response.ContentType = "image/jpeg"
            response.OutputStream.Write(jpeg.ToArray(), 0, CInt(jpeg.Length))
        End Using
    End Sub

End Class

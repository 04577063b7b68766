Imports System.Globalization
Imports System.Net
Imports System.Text

''' <summary>
''' Stand-in for the SNS web server of the "PNE2" kind (see Program.vb). Listens on its port for any
''' host name and builds every page from the data file. A request for a host that the data file
''' names in a host element, as it comes through this server as a proxy, gets that host's page; any
''' other is for the SNS. Pages but the top page, the stylesheet and skin images need a logged-in
''' session (cookie "sid").
''' </summary>
Public Class SnsServer
    Private ReadOnly _port As Integer
    Private ReadOnly _data As XElement
    Private ReadOnly _listSize As Integer
    Private ReadOnly _sessions As New Dictionary(Of String, String)
    Private ReadOnly _images As New Dictionary(Of String, Drawing.Size)
    Private _listener As HttpListener

    Public Sub New(ByVal port As Integer, ByVal dataPath As String)
        _port = port
        _data = XElement.Load(dataPath)
        _listSize = If(_data.@listsize Is Nothing, 10, CInt(_data.@listsize))
        For Each e As XElement In _data.Descendants()
            Dim file As String = If(e.@file, If(e.@image, e.@cover))
            If file IsNot Nothing AndAlso e.@w IsNot Nothing Then
                _images(file) = New Drawing.Size(CInt(e.@w), CInt(e.@h))
            End If
        Next
    End Sub

    Public Sub Start()
        _listener = New HttpListener()
        _listener.Prefixes.Add("http://*:" & _port & "/")
        _listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = _listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            ' Each answer closes its connection, so no idle connection outlives the listener's
            ' time-out and is reused by the client after this side closed it.
            ctx.Response.KeepAlive = False
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        End While
    End Sub

    Private Sub Handle(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim res As HttpListenerResponse = ctx.Response
        Dim path As String = req.Url.AbsolutePath
        Dim other As XElement = _data.<host>.FirstOrDefault(Function(h) h.@name = req.Url.Host)
        If other IsNot Nothing Then
            SendHtml(res, Text(other))
            Return
        End If
        If path = "/xhtml_style.php" Then
            Send(res, "text/css", Encoding.UTF8.GetBytes("body { font-size: 80%; color: " & If(_data.@color, "#333") & "; }" & vbLf & "th { text-align: left; }" & vbLf))
            Return
        End If
        If path.StartsWith("/skin/") Then
            Send(res, "image/gif", Picture(16, 16, ".gif"))
            Return
        End If

        Dim q As Specialized.NameValueCollection = req.QueryString
        If req.HttpMethod = "POST" Then
            q = New Specialized.NameValueCollection()
            For Each pair As String In New IO.StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd().Split("&"c)
                If pair.Contains("=") Then q(Uri.UnescapeDataString(pair.Split("="c)(0))) = Uri.UnescapeDataString(pair.Substring(pair.IndexOf("=") + 1).Replace("+", " "))
            Next
        End If

        Dim sid As Cookie = req.Cookies("sid")
        Dim me_id As String = Nothing
        If sid IsNot Nothing AndAlso _sessions.ContainsKey(sid.Value) Then me_id = _sessions(sid.Value)

        If q("a") = "do_o_login" Then
            Dim member As XElement = _data.<member>.FirstOrDefault(Function(m) m.@login = q("username") AndAlso m.@password = q("password"))
            If member Is Nothing Then
                SendHtml(res, TopPage())
            Else
                Dim token As String = Guid.NewGuid().ToString("N")
                _sessions(token) = member.@id
                res.AppendCookie(New Cookie("sid", token, "/"))
                SendHtml(res, Layout("ホーム", "<div class=""partsHeading""><h3>" & member.@nickname & "さんのホーム</h3></div>"))
            End If
            Return
        End If
        If me_id Is Nothing Then
            If path = "/" AndAlso q("a") Is Nothing Then
                SendHtml(res, TopPage())
            Else
                res.StatusCode = 403
            End If
            Return
        End If

        If path = "/img.php" Then
            If Not _images.ContainsKey(q("filename")) Then
                res.StatusCode = 404
                Return
            End If
            ' Only the data file's size and the file name's extension shape the reply: w and h in
            ' the query are ignored, and a flat one-colour picture is sent, where the real SNS
            ' returns the uploaded photo.
            Dim size As Drawing.Size = _images(q("filename"))
            Send(res, "image/jpeg", Picture(size.Width, size.Height, IO.Path.GetExtension(q("filename"))))
            Return
        End If

        Dim page As Integer = If(q("page") Is Nothing, 1, CInt(q("page")))
        Dim html As String = Nothing
        Select Case q("a")
            ' Logout only shows the top page: the token stays in _sessions, so the same sid cookie
            ' keeps working, whereas a real logout ends the session.
            Case Nothing, "do_inc_page_header_logout"
                html = TopPage()
            Case "page_h_prof"
                html = ProfilePage(me_id)
            Case "page_f_home"
                html = ProfilePage(q("target_c_member_id"))
            Case "page_h_config_prof"
                html = ConfigProfPage(me_id)
            Case "page_fh_intro"
                html = IntroPage(q("target_c_member_id"))
            Case "page_h_manage_friend"
                html = FriendPage(me_id, page)
            Case "page_fh_diary_list"
                html = DiaryListPage(If(q("target_c_member_id"), me_id), q("year"), q("month"), page)
            Case "page_fh_diary"
                html = DiaryPage(q("target_c_diary_id"), page)
            Case "page_h_message_box"
                html = MessageBoxPage(me_id, If(q("box"), "inbox"), q("year"), q("month"), CInt(If(q("ru_page"), If(q("s_page"), "1"))))
            Case "page_h_message"
                html = MessagePage(me_id, q("target_c_message_id"))
            Case "page_fh_album_list"
                html = AlbumListPage(If(q("target_c_member_id"), me_id), page)
            Case "page_fh_album"
                html = AlbumPage(q("target_c_album_id"), page)
            Case "page_fh_album_image_show"
                html = AlbumImagePage(q("target_c_album_image_id"))
            Case "page_c_home"
                html = CommuPage(q("target_c_commu_id"))
            Case "page_c_topic_list"
                html = TopicListPage(q("target_c_commu_id"), page)
            Case "page_c_topic_detail"
                html = TopicPage(q("target_c_commu_topic_id"), page)
        End Select
        If html Is Nothing Then
            res.StatusCode = 404
        Else
            SendHtml(res, html)
        End If
    End Sub

#Region "Response"
    Private Sub Send(ByVal res As HttpListenerResponse, ByVal type As String, ByVal body As Byte())
        res.ContentType = type
        res.ContentLength64 = body.Length
        res.OutputStream.Write(body, 0, body.Length)
    End Sub

    Private Sub SendHtml(ByVal res As HttpListenerResponse, ByVal html As String)
        Send(res, "text/html; charset=UTF-8", Encoding.UTF8.GetBytes(html))
    End Sub

    ''' <summary>
    ''' A plain picture of the given size, in the format its file name's extension names.
    ''' </summary>
    Private Function Picture(ByVal width As Integer, ByVal height As Integer, ByVal ext As String) As Byte()
        Using bmp As New Drawing.Bitmap(width, height)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                g.Clear(Drawing.Color.LightSteelBlue)
            End Using
            Using ms As New IO.MemoryStream()
                Dim format As Drawing.Imaging.ImageFormat = Drawing.Imaging.ImageFormat.Jpeg
                If ext.ToLower() = ".gif" Then format = Drawing.Imaging.ImageFormat.Gif
                If ext.ToLower() = ".png" Then format = Drawing.Imaging.ImageFormat.Png
                bmp.Save(ms, format)
                Return ms.ToArray()
            End Using
        End Using
    End Function
#End Region

#Region "Markup helpers"
    ''' <summary>
    ''' The start of every page, with the robots refusal where the data file asks for it.
    ''' </summary>
    Private Function Head() As String
        Return "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"" />" & If(_data.@robots = "true", "<meta name=""Robots"" content=""noindex,nofollow"">", "")
    End Function

    Private Function Layout(ByVal title As String, ByVal center As String, Optional ByVal side As String = "") As String
        Return Head() &
            "<link rel=""stylesheet"" type=""text/css"" href=""./xhtml_style.php"" /><title>" & If(_data.@name, "SNS") & " " & title & "</title></head><body>" & vbLf &
            "<div id=""Container"">" & vbLf &
            "<div id=""Header""><p><img src=""./skin/default/img/logo.gif"" alt="""" /> <a href=""./?m=pc&amp;a=page_h_home"">ホーム</a> <a href=""./?m=pc&amp;a=do_inc_page_header_logout"">ログアウト</a></p></div>" & vbLf &
            "<div id=""Layout"">" & vbLf & "<div id=""Center"">" & vbLf & center & vbLf & "</div><!-- Center -->" & vbLf &
            "<div id=""Right"">" & vbLf & side & vbLf & "</div>" & vbLf & "</div><!-- Layout -->" & vbLf & "</div><!-- Container -->" & vbLf & "</body></html>"
    End Function

    Private Function TopPage() As String
        Return Head() &
            "<title>" & If(_data.@name, "SNS") & "</title></head><body>" & vbLf &
            "<form action=""./"" method=""post"">" & vbLf &
            "<input type=""hidden"" name=""m"" value=""pc"" />" & vbLf &
            "<input type=""hidden"" name=""a"" value=""do_o_login"" />" & vbLf &
            "<input type=""hidden"" name=""login_params"" value="""" />" & vbLf &
            "<p>ログイン名 <input type=""text"" name=""username"" /></p>" & vbLf &
            "<p>パスワード <input type=""password"" name=""password"" /></p>" & vbLf &
            "<p><input type=""submit"" value=""ログイン"" /></p>" & vbLf & "</form>" & vbLf & "</body></html>"
    End Function

    Private Shared Function D(ByVal e As XElement) As DateTime
        Return DateTime.ParseExact(e.@date, "yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Fmt(ByVal e As XElement, ByVal format As String) As String
        Return D(e).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The text of an entry as markup: it may hold tags, such as pictures of the skin.
    ''' </summary>
    Private Shared Function Text(ByVal e As XElement) As String
        Return String.Concat(e.<text>.Nodes())
    End Function

    Private Function Member(ByVal id As String) As XElement
        Return _data.<member>.FirstOrDefault(Function(m) m.@id = id)
    End Function

    Private Function MemberLink(ByVal id As String) As String
        Dim m As XElement = Member(id)
        Return "<a href=""./?m=pc&amp;a=page_f_home&amp;target_c_member_id=" & id & """>" & If(m Is Nothing, "", m.@nickname) & "</a>"
    End Function

    ''' <summary>
    ''' The photo group of a diary, comment, message or topic: each links the full picture.
    ''' </summary>
    Private Shared Function PhotoList(ByVal e As XElement) As String
        If Not e.<photo>.Any() Then Return ""
        Dim sb As New StringBuilder("<ul class=""photo"">")
        For Each p As XElement In e.<photo>
            sb.Append("<li><a href=""./img.php?filename=" & p.@file & "&amp;m=pc"" target=""_blank""><img src=""./img.php?filename=" & p.@file & "&amp;w=120&amp;h=120&amp;m=pc"" alt="""" /></a></li>")
        Next
        Return sb.Append("</ul>" & vbLf).ToString()
    End Function

    Private Shared Function MoreLink(ByVal a As String, ByVal param As String, ByVal page As Integer) As String
        Return "<p><a href=""./?m=pc&amp;a=" & a & param & "&amp;page=" & page & """>次を表示</a></p>" & vbLf
    End Function

    Private Function PageOf(Of T)(ByVal items As IEnumerable(Of T), ByVal page As Integer) As List(Of T)
        Return items.Skip((page - 1) * _listSize).Take(_listSize).ToList()
    End Function

    Private Function HasMore(Of T)(ByVal items As IEnumerable(Of T), ByVal page As Integer) As Boolean
        Return items.Count() > page * _listSize
    End Function

    Private Function Friends(ByVal id As String) As List(Of String)
        Return _data.<friend>.Where(Function(f) f.@a = id OrElse f.@b = id).Select(Function(f) If(f.@a = id, f.@b, f.@a)).ToList()
    End Function
#End Region

#Region "Members"
    Private Function ProfilePage(ByVal id As String) As String
        Dim m As XElement = Member(id)
        If m Is Nothing Then Return Nothing
        Dim sb As New StringBuilder("<div class=""parts homePhotoBox"">")
        If m.@image IsNot Nothing Then
            sb.Append("<p class=""photo""><img src=""./img.php?filename=" & m.@image & "&amp;w=180&amp;h=180&amp;m=pc"" class=""pict"" alt=""プロフィール写真"" /></p>")
        End If
        sb.Append("<p class=""text"">" & MemberLink(id) & "</p></div>" & vbLf)
        sb.Append("<div class=""partsHeading""><h3>プロフィール</h3></div>" & vbLf & "<table>" & vbLf)
        sb.Append("<tr><th>ニックネーム</th><td>" & m.@nickname & "</td></tr>" & vbLf)
        For Each p As XElement In m.<prof>
            sb.Append("<tr><th>" & p.@name & "</th><td>" & p.Value & "</td></tr>" & vbLf)
        Next
        Return Layout("プロフィール", sb.Append("</table>").ToString())
    End Function

    Private Function ConfigProfPage(ByVal id As String) As String
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>プロフィール変更</h3></div>" & vbLf & "<table>" & vbLf)
        sb.Append("<tr><th>ニックネーム <strong>※</strong></th><td><input type=""text"" name=""nickname"" /></td></tr>" & vbLf)
        For Each p As XElement In Member(id).<prof>
            sb.Append("<tr><th>" & p.@name & "</th><td><input type=""text"" name=""profile"" /></td></tr>" & vbLf)
        Next
        Return Layout("プロフィール変更", sb.Append("</table>").ToString())
    End Function

    Private Function IntroPage(ByVal id As String) As String
        If Member(id) Is Nothing Then Return Nothing
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>フレンドからの紹介文</h3></div>" & vbLf & "<table>" & vbLf)
        For Each i As XElement In _data.<intro>.Where(Function(x) x.@to = id)
            sb.Append("<tr>" & vbLf & "<th><a href=""./?m=pc&amp;a=page_f_home&amp;target_c_member_id=" & i.@from & """><br />" & Member(i.@from).@nickname & "</a></th>" & vbLf &
                      "<td><p class=""text"">" & i.Value & "</p></td>" & vbLf & "</tr>" & vbLf)
        Next
        Return Layout("紹介文", sb.Append("</table>").ToString())
    End Function

    Private Function FriendPage(ByVal id As String, ByVal page As Integer) As String
        Dim all As List(Of String) = Friends(id)
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>フレンド管理</h3></div>" & vbLf)
        If all.Count = 0 Then Return Layout("フレンド管理", sb.Append("<p>マイフレンド登録がありません。</p>").ToString())
        sb.Append("<p>" & page & "ページ目</p>" & vbLf & "<table><tr>" & vbLf)
        For Each f As String In PageOf(all, page)
            Dim m As XElement = Member(f)
            sb.Append("<td class=""photo""><a href=""./?m=pc&amp;a=page_f_home&amp;target_c_member_id=" & f & """><img src=""./img.php?filename=" & m.@image & "&amp;w=76&amp;h=76&amp;m=pc"" alt="""" /><br />" & m.@nickname & "</a></td>" & vbLf)
        Next
        sb.Append("</tr></table>" & vbLf)
        If HasMore(all, page) Then sb.Append(MoreLink("page_h_manage_friend", "", page + 1))
        Return Layout("フレンド管理", sb.ToString())
    End Function
#End Region

#Region "Diary"
    Private Function Diaries(ByVal member_id As String) As List(Of XElement)
        Return _data.<diary>.Where(Function(x) x.@member = member_id).OrderByDescending(Function(x) D(x)).ToList()
    End Function

    ''' <summary>
    ''' Months holding diaries, newest first; the last item is the oldest month.
    ''' </summary>
    Private Function DiaryMonths(ByVal member_id As String) As String
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>日記を書く</h3></div>" & vbLf & "<div class=""partsHeading""><h3>各月の日記</h3></div>" & vbLf)
        If Diaries(member_id).Count = 0 Then Return sb.ToString()
        sb.Append("<ul>" & vbLf)
        For Each ym As String In Diaries(member_id).Select(Function(x) Fmt(x, "yyyy/M")).Distinct()
            Dim p As String() = ym.Split("/"c)
            sb.Append("<li><a href=""./?m=pc&amp;a=page_fh_diary_list&amp;target_c_member_id=" & member_id & "&amp;year=" & p(0) & "&amp;month=" & p(1) & """>" & p(0) & "年" & p(1) & "月</a></li>" & vbLf)
        Next
        Return sb.Append("</ul>").ToString()
    End Function

    Private Function DiaryListPage(ByVal member_id As String, ByVal year As String, ByVal month As String, ByVal page As Integer) As String
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>日記一覧</h3></div>" & vbLf)
        If year IsNot Nothing Then
            Dim all As List(Of XElement) = Diaries(member_id).Where(Function(x) D(x).Year = CInt(year) AndAlso D(x).Month = CInt(month)).ToList()
            Dim shown As List(Of XElement) = PageOf(all, page)
            If shown.Count > 0 Then
                sb.Append("<p>" & ((page - 1) * _listSize + 1) & "件～" & ((page - 1) * _listSize + shown.Count) & "件を表示</p>" & vbLf)
            End If
            For Each x As XElement In shown
                sb.Append("<dl>" & vbLf & "<dt>" & Fmt(x, "MM月dd日<br />HH:mm") & "</dt>" & vbLf & "<dd><p><a href=""./?m=pc&amp;a=page_fh_diary&amp;target_c_diary_id=" & x.@id & "&amp;target_c_member_id=" & member_id & """>" & x.@title & "</a></p></dd>" & vbLf & "</dl>" & vbLf)
            Next
        End If
        Return Layout("日記", sb.ToString(), DiaryMonths(member_id))
    End Function

    Private Function DiaryPage(ByVal id As String, ByVal page As Integer) As String
        Dim x As XElement = _data.<diary>.FirstOrDefault(Function(e) e.@id = id)
        If x Is Nothing Then Return Nothing
        Dim own As List(Of XElement) = Diaries(x.@member)
        Dim idx As Integer = own.IndexOf(x)
        Dim sb As New StringBuilder("<div class=""dparts diaryDetailBox""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>" & Member(x.@member).@nickname & "さんの日記</h3></div>" & vbLf)
        sb.Append("<dl>" & vbLf & "<dt>" & Fmt(x, "yyyy年<br />MM月dd日<br />HH:mm") & "</dt>" & vbLf & "<dd>" & vbLf & "<div class=""title"">" & vbLf & "<p class=""heading"">" & x.@title & "</p>" & vbLf & "</div>" & vbLf)
        sb.Append("<div class=""body"">" & vbLf & PhotoList(x) & Text(x) & vbLf & "</div>" & vbLf & "</dd>" & vbLf & "</dl>" & vbLf)
        sb.Append("<div class=""block""><p class=""public"">" & vbLf & "（" & x.@public & "）" & vbLf & "</p></div>" & vbLf)
        sb.Append("<form action=""./"" method=""get""><ul class=""moreInfo button"">" & vbLf & "<li><input type=""submit"" class=""input_submit"" value=""　編　集　"" /></li>" & vbLf & "</ul></form>" & vbLf & "</div></div>" & vbLf)
        sb.Append("<div class=""parts prevNextLinkLine"">")
        sb.Append(If(idx + 1 < own.Count, "<p class=""prev""><a href=""./?m=pc&amp;a=page_fh_diary&amp;target_c_member_id=" & x.@member & "&amp;target_c_diary_id=" & own(idx + 1).@id & """>前の日記</a></p>", "<p class=""prev"">前の日記</p>"))
        sb.Append(If(idx > 0, "<p class=""next""><a href=""./?m=pc&amp;a=page_fh_diary&amp;target_c_member_id=" & x.@member & "&amp;target_c_diary_id=" & own(idx - 1).@id & """>次の日記</a></p>", "<p class=""next"">次の日記</p>"))
        sb.Append("</div>" & vbLf)
        sb.Append(Comments(x, page, "target_c_diary_comment_id", "a=page_fh_diary&amp;target_c_diary_id=" & id, "コメント"))
        Return Layout("日記", sb.ToString())
    End Function

    ''' <summary>
    ''' One page of the comments of a diary or topic, numbered from 1, with the "100件ずつ表示" link
    ''' while more pages follow. A page past the last has no heading. Diary comments carry a delete
    ''' box in their date.
    ''' </summary>
    Private Function Comments(ByVal x As XElement, ByVal page As Integer, ByVal box As String, ByVal link As String, ByVal heading As String) As String
        Dim all As List(Of XElement) = x.<comment>.ToList()
        Dim shown As List(Of XElement) = PageOf(all, page)
        If shown.Count = 0 Then Return ""
        Dim sb As New StringBuilder("<div class=""dparts commentList""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>" & heading & "</h3></div>" & vbLf)
        For Each c As XElement In shown
            Dim seq As Integer = all.IndexOf(c) + 1
            Dim dt As String = Fmt(c, "yyyy年<br />MM月dd日<br />HH:mm")
            If box = "target_c_diary_comment_id" Then dt &= "<br /><input type=""checkbox"" name=""" & box & "[]"" value=""" & seq & """ class=""input_checkbox"" />"
            sb.Append("<dl>" & vbLf & "<dt>" & dt & "</dt>" & vbLf & "<dd>" & vbLf & "<div class=""title"">" & vbLf & "<p class=""heading""><strong>" & seq & "</strong>:" & MemberLink(c.@member) & "</p>" & vbLf & "</div>" & vbLf)
            sb.Append("<div class=""body"">" & vbLf & PhotoList(c) & "<p class=""text"">" & Text(c) & "</p>" & vbLf & "</div>" & vbLf & "</dd>" & vbLf & "</dl>" & vbLf)
        Next
        If HasMore(all, page) Then sb.Append("<p><a href=""./?m=pc&amp;" & link & "&amp;page_size=100#commentList"">100件ずつ表示</a></p>" & vbLf)
        Return sb.Append("</div></div>").ToString()
    End Function
#End Region

#Region "Message"
    Private Function Box(ByVal me_id As String, ByVal kind As String) As List(Of XElement)
        Dim key As String = If(kind = "outbox", "from", "to")
        Return _data.<message>.Where(Function(x) x.Attribute(key).Value = me_id).OrderByDescending(Function(x) D(x)).ToList()
    End Function

    Private Function MessageBoxPage(ByVal me_id As String, ByVal kind As String, ByVal year As String, ByVal month As String, ByVal page As Integer) As String
        Dim all As List(Of XElement) = Box(me_id, kind)
        Dim name As String = If(kind = "outbox", "送信箱", "受信箱")
        Dim side As New StringBuilder("<div class=""partsHeading""><h3>各月のメッセージ</h3></div>" & vbLf)
        If all.Count = 0 Then
            side.Append("<p>メッセージがありません。</p>")
        Else
            side.Append("<ul>" & vbLf)
            For Each ym As String In all.Select(Function(x) Fmt(x, "yyyy/M")).Distinct()
                Dim p As String() = ym.Split("/"c)
                side.Append("<li><a href=""./?m=pc&amp;a=page_h_message_box&amp;box=" & kind & "&amp;year=" & p(0) & "&amp;month=" & p(1) & """>" & p(0) & "年" & p(1) & "月</a></li>" & vbLf)
            Next
            side.Append("</ul>")
        End If
        Dim sb As New StringBuilder("<div class=""partsHeading""><h3>" & name & "</h3></div>" & vbLf)
        If year IsNot Nothing Then
            Dim month_all As List(Of XElement) = all.Where(Function(x) D(x).Year = CInt(year) AndAlso D(x).Month = CInt(month)).ToList()
            Dim shown As List(Of XElement) = PageOf(month_all, page)
            If shown.Count = 0 Then
                sb.Append("<p>メッセージがありません。</p>" & vbLf)
            Else
                sb.Append("<table>" & vbLf & "<tr><th>" & If(kind = "outbox", "宛先", "差出人") & "</th><th>件名</th><th>日付</th></tr>" & vbLf)
                For Each x As XElement In shown
                    sb.Append("<tr><td>" & Member(If(kind = "outbox", x.@to, x.@from)).@nickname & "</td><td><a href=""./?m=pc&amp;a=page_h_message&amp;target_c_message_id=" & x.@id & "&amp;box=" & kind & """>" & x.@subject & "</a></td><td>" & Fmt(x, "MM月dd日") & "</td></tr>" & vbLf)
                Next
                sb.Append("</table>" & vbLf)
                If HasMore(month_all, page) Then sb.Append("<p><a href=""./?m=pc&amp;a=page_h_message_box&amp;box=" & kind & "&amp;year=" & year & "&amp;month=" & month & "&amp;" & If(kind = "outbox", "s_page=", "ru_page=") & (page + 1) & """>次を表示</a></p>" & vbLf)
            End If
        End If
        Return Layout("メッセージ", sb.ToString(), side.ToString())
    End Function

    Private Function MessagePage(ByVal me_id As String, ByVal id As String) As String
        Dim x As XElement = _data.<message>.FirstOrDefault(Function(e) e.@id = id AndAlso (e.@to = me_id OrElse e.@from = me_id))
        If x Is Nothing Then Return Nothing
        Dim kind As String = If(x.@to = me_id, "inbox", "outbox")
        Dim all As List(Of XElement) = Box(me_id, kind)
        Dim idx As Integer = all.IndexOf(x)
        Dim sb As New StringBuilder("<div class=""dparts messageDetailBox""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>メッセージの詳細</h3></div>" & vbLf & "<table>" & vbLf)
        sb.Append(If(kind = "inbox", "<tr><th>差出人</th>" & vbLf & "<td>" & MemberLink(x.@from), "<tr><th>宛 先</th>" & vbLf & "<td>" & MemberLink(x.@to)) & "</td></tr>" & vbLf)
        sb.Append("<tr><th>日付</th>" & vbLf & "<td>" & Fmt(x, "yyyy年MM月dd日 HH:mm") & "</td></tr>" & vbLf & "<tr><th>件名</th>" & vbLf & "<td>" & x.@subject & "</td></tr>" & vbLf & "</table>" & vbLf)
        sb.Append("<div class=""block"">" & vbLf & PhotoList(x) & "<p class=""text"">" & Text(x) & "</p>" & vbLf & "</div>" & vbLf)
        sb.Append("<div class=""block prevNextLinkLine"">")
        If idx + 1 < all.Count Then sb.Append("<p class=""prev""><a href=""./?m=pc&amp;a=page_h_message&amp;target_c_message_id=" & all(idx + 1).@id & "&amp;box=" & kind & """>前のメッセージ</a></p>")
        If idx > 0 Then sb.Append("<p class=""next""><a href=""./?m=pc&amp;a=page_h_message&amp;target_c_message_id=" & all(idx - 1).@id & "&amp;box=" & kind & """>次のメッセージ</a></p>")
        Return Layout("メッセージ", sb.Append("</div>" & vbLf & "</div></div>").ToString())
    End Function
#End Region

#Region "Album"
    Private Function AlbumListPage(ByVal member_id As String, ByVal page As Integer) As String
        Dim all As List(Of XElement) = _data.<album>.Where(Function(x) x.@member = member_id).OrderByDescending(Function(x) D(x)).ToList()
        Dim shown As List(Of XElement) = PageOf(all, page)
        Dim sb As New StringBuilder()
        If shown.Count > 0 Then
            sb.Append("<div class=""dparts albumList""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>アルバム一覧</h3></div>" & vbLf)
            For Each x As XElement In shown
                sb.Append("<table>" & vbLf & "<tr>" & vbLf & "<td class=""photo"" rowspan=""4""><a href=""./?m=pc&amp;a=page_fh_album&amp;target_c_album_id=" & x.@id & """><img src=""./img.php?filename=" & x.@cover & "&amp;w=120&amp;h=120&amp;m=pc"" alt="""" /></a></td>" & vbLf)
                sb.Append("<th>タイトル</th>" & vbLf & "<td colspan=""2"">" & x.@title & "</td>" & vbLf & "</tr>" & vbLf & "<tr>" & vbLf & "<th>説明文</th>" & vbLf & "<td colspan=""2"">" & Text(x) & "</td>" & vbLf & "</tr>" & vbLf)
                sb.Append("<tr>" & vbLf & "<th>公開範囲</th>" & vbLf & "<td colspan=""2"">" & x.@public & "</td>" & vbLf & "</tr>" & vbLf & "<tr>" & vbLf & "<th>作成日時</th>" & vbLf & "<td colspan=""2"">" & Fmt(x, "yyyy年MM月dd日 HH:mm") & "</td>" & vbLf & "</tr>" & vbLf & "</table>" & vbLf)
            Next
            If HasMore(all, page) Then sb.Append(MoreLink("page_fh_album_list", "&amp;target_c_member_id=" & member_id, page + 1))
            sb.Append("</div></div>")
        End If
        Return Layout("アルバム", sb.ToString(), "<div class=""partsHeading""><h3>アルバムを作成する</h3></div>")
    End Function

    Private Function AlbumPage(ByVal id As String, ByVal page As Integer) As String
        Dim x As XElement = _data.<album>.FirstOrDefault(Function(e) e.@id = id)
        If x Is Nothing Then Return Nothing
        Dim sb As New StringBuilder("<div class=""dparts albumDetailBox""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>アルバム</h3></div>" & vbLf & "<table>" & vbLf & "<tr>" & vbLf & "<td class=""photo"" rowspan=""5"">" & vbLf)
        sb.Append("<a href=""./img.php?filename=" & x.@cover & "&amp;m=pc"" target=""_blank""><img src=""./img.php?filename=" & x.@cover & "&amp;w=180&amp;h=180&amp;m=pc"" alt="""" /></a></td>" & vbLf)
        sb.Append("<th>タイトル</th>" & vbLf & "<td>" & x.@title & "</td>" & vbLf & "</tr>" & vbLf & "<tr>" & vbLf & "<th>説明文</th>" & vbLf & "<td>" & Text(x) & "</td>" & vbLf & "</tr>" & vbLf)
        sb.Append("<tr>" & vbLf & "<th>公開範囲</th>" & vbLf & "<td>" & x.@public & "</td>" & vbLf & "</tr>" & vbLf & "<tr>" & vbLf & "<th>作成日時</th>" & vbLf & "<td>" & Fmt(x, "yyyy年MM月dd日 HH:mm") & "</td>" & vbLf & "</tr>" & vbLf & "</table>" & vbLf & "</div></div>" & vbLf)
        Dim shown As List(Of XElement) = PageOf(x.<photo>, page)
        If shown.Count > 0 Then
            sb.Append("<div class=""dparts albumImageList""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>写真一覧</h3></div>" & vbLf)
            For Each p As XElement In shown
                sb.Append("<p class=""image""><a href=""./?m=pc&amp;a=page_fh_album_image_show&amp;target_c_album_image_id=" & p.@id & """><img src=""./img.php?filename=" & p.@file & "&amp;w=180&amp;h=180&amp;m=pc"" alt="""" /></a></p>" & vbLf)
            Next
            If HasMore(x.<photo>, page) Then sb.Append(MoreLink("page_fh_album", "&amp;target_c_album_id=" & id, page + 1))
            sb.Append("</div></div>")
        End If
        Return Layout("アルバム", sb.ToString(), "<div class=""partsHeading""><h3>最新のアルバム</h3></div>")
    End Function

    Private Function AlbumImagePage(ByVal id As String) As String
        Dim p As XElement = _data.<album>.<photo>.FirstOrDefault(Function(e) e.@id = id)
        If p Is Nothing Then Return Nothing
        Return Layout("写真", "<div class=""partsHeading""><h3>写真の表示</h3></div>" & vbLf & "<p class=""photo""><img src=""./img.php?filename=" & p.@file & "&amp;w=600&amp;h=600&amp;m=pc"" alt="""" /></p>" & vbLf &
                      "<table>" & vbLf & "<tr>" & vbLf & "<th>写真説明</th>" & vbLf & "<td>" & p.Value & "</td>" & vbLf & "</tr>" & vbLf & "</table>")
    End Function
#End Region

#Region "Community"
    Private Function CommuLinks(ByVal id As String) As String
        Return "<div class=""parts linkLine""><ul class=""moreInfo""><li><a href=""./?m=pc&amp;a=page_c_home&amp;target_c_commu_id=" & id & """>コミュニティトップ</a></li><li><a href=""./?m=pc&amp;a=page_c_topic_list&amp;target_c_commu_id=" & id & """>トピック一覧</a></li></ul></div>"
    End Function

    Private Function CommuPage(ByVal id As String) As String
        Dim c As XElement = _data.<commu>.FirstOrDefault(Function(e) e.@id = id)
        If c Is Nothing Then Return Layout("コミュニティ", "<table><tr><td>該当するコミュニティが見つかりません。</td></tr></table>")
        Dim sb As New StringBuilder("<div class=""parts commuPhotoBox""><p class=""photo""><img src=""./img.php?filename=" & c.@image & "&amp;w=180&amp;h=180&amp;m=pc"" class=""pict"" alt=""コミュニティ写真"" /></p></div>" & vbLf)
        sb.Append("<div class=""partsHeading""><h3>コミュニティ情報</h3></div>" & vbLf & "<table>" & vbLf & "<tr><th>コミュニティ名</th><td>" & c.@name & "</td></tr>" & vbLf)
        sb.Append("<tr><th>開設日</th><td>" & Fmt(c, "yyyy年MM月dd日") & "</td></tr>" & vbLf & "<tr><th>管理者</th><td>" & MemberLink(c.@admin) & "</td></tr>" & vbLf)
        sb.Append("<tr><th>カテゴリ</th><td>" & c.@category & "</td></tr>" & vbLf & "<tr><th>メンバー数</th><td>" & c.@members & "人</td></tr>" & vbLf)
        sb.Append("<tr><th>参加条件と<br />公開範囲</th><td>" & c.@conditions & "</td></tr>" & vbLf & "<tr><th>コミュニティ<br />説明文</th><td>" & Text(c) & "</td></tr>" & vbLf & "</table>" & vbLf)
        Return Layout("コミュニティ", sb.Append(CommuLinks(id)).ToString())
    End Function

    Private Function TopicListPage(ByVal id As String, ByVal page As Integer) As String
        Dim c As XElement = _data.<commu>.FirstOrDefault(Function(e) e.@id = id)
        If c Is Nothing Then Return Nothing
        Dim all As List(Of XElement) = c.<topic>.OrderByDescending(Function(t) D(If(t.<comment>.LastOrDefault(), t))).ToList()
        Dim shown As List(Of XElement) = PageOf(all, page)
        Dim sb As New StringBuilder(CommuLinks(id) & vbLf)
        If shown.Count > 0 Then
            sb.Append("<div class=""partsHeading""><h3>トピック一覧</h3></div>" & vbLf)
            For Each t As XElement In shown
                sb.Append("<dl>" & vbLf & "<dt>" & Fmt(t, "yyyy年MM月dd日<br />HH:mm") & "</dt>" & vbLf & "<dd>" & vbLf & "<p class=""heading""><a href=""./?m=pc&amp;a=page_c_topic_detail&amp;target_c_commu_topic_id=" & t.@id & """>" & t.@title & "</a></p>" & vbLf & "</dd>" & vbLf & "</dl>" & vbLf)
            Next
            If HasMore(all, page) Then sb.Append(MoreLink("page_c_topic_list", "&amp;target_c_commu_id=" & id, page + 1))
        End If
        Return Layout("トピック一覧", sb.ToString())
    End Function

    Private Function TopicPage(ByVal id As String, ByVal page As Integer) As String
        Dim t As XElement = _data.<commu>.<topic>.FirstOrDefault(Function(e) e.@id = id)
        If t Is Nothing Then Return Nothing
        Dim sb As New StringBuilder("<div class=""dparts topicDetailBox""><div class=""parts"">" & vbLf & "<div class=""partsHeading""><h3>[" & t.Parent.@name & "] トピック</h3></div>" & vbLf)
        sb.Append("<dl>" & vbLf & "<dt>" & Fmt(t, "yyyy年MM月dd日<br />HH:mm") & "</dt>" & vbLf & "<dd>" & vbLf & "<div class=""title"">" & vbLf & "<p>" & t.@title & "</p>" & vbLf & "</div>" & vbLf)
        sb.Append("<div class=""name"">" & vbLf & "<p>" & MemberLink(t.@member) & "</p>" & vbLf & "</div>" & vbLf)
        sb.Append("<div class=""body"">" & vbLf & PhotoList(t) & "<p class=""text"">" & Text(t) & "</p>" & vbLf & "</div>" & vbLf & "</dd>" & vbLf & "</dl>" & vbLf & "</div></div>" & vbLf)
        sb.Append(CommuLinks(t.Parent.@id) & vbLf)
        sb.Append(Comments(t, page, "", "a=page_c_topic_detail&amp;target_c_commu_topic_id=" & id, "書き込み"))
        Return Layout("トピック", sb.ToString())
    End Function
#End Region
End Class

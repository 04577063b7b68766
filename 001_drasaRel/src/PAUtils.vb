' Shared helpers for a tool that logs in to an SNS site, downloads its pages and images, and
' stores them under a folder relative to the working directory. Each HTTP helper first calls
' RequestCommon, which appends to the access log and lowers the remaining-request count shown on
' the form. After a successful call it reports completion and sleeps one second, so requests are
' spaced out. DLCommon logs in, rejects sites marked noindex,nofollow, caches the stylesheet and
' the profile item list, and returns the member id. ReadResource and the file helpers supply
' templates and UTF-8 text I/O.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports zenviTor

Public Class PAUtils
    Friend Const NAME_SPACE As String = "drasaRel"
    Public Shared IS_DEBUG As Boolean = False
    Public Const DIR_DIARY_NAME As String = "diary_work"
    Public Const DIR_COMMU_NAME As String = "commu_work"
    Public Const DIR_MSG_NAME As String = "msg_work"
    Public Const DIR_ALBUM_NAME As String = "album_work"
    Public Const DIR_MEMBER_NAME As String = "member_work"

    Public Shared DIR_SEPARATOR As String = Path.DirectorySeparatorChar.ToString
    ''' <summary>
    ''' Resolves against the current working directory, e.g. ".\drasaRel\" on Windows, so logs and
    ''' work files move with the start folder.
    ''' </summary>
    Public Shared PATH_APP_ROOT As String = "." & DIR_SEPARATOR & NAME_SPACE & DIR_SEPARATOR
    Public Shared PATH_Log = PATH_APP_ROOT & "log.txt"
    Public Shared PATH_AccLog = PATH_APP_ROOT & "acclog.txt"
    '通信
    '1秒/１回 (1/2条件：DL時刻が一致している)  
    Private Const REQUEST_TIMEOUT As Integer = 7
    ''' <summary>
    ''' Seconds to sleep after each completed request. Multiplied by 1000 for Thread.Sleep, so 1
    ''' gives 1000 ms. REQUEST_TIMEOUT above is converted the same way, giving 7000 ms.
    ''' </summary>
    Private Const INTERVAL As Integer = 1

    Private Shared EncodingUTF8 As Encoding = Encoding.GetEncoding("UTF-8")

#Region "HTTP通信基本機能"

    ''' <summary>
    ''' Matched as an exact, case-sensitive substring, so only this exact spelling of the tag is
    ''' detected.
    ''' </summary>
    Friend Const NOROBOT_KEYWORD As String = "<meta name=""Robots"" content=""noindex,nofollow"">"

    ''' <summary>
    ''' Sequence: start message, RequestCommon, fetch, finish message, then a blocking sleep.
    ''' RequestCommon runs before the fetch, so the request is logged and counted even if the fetch
    ''' throws.
    ''' </summary>
    Public Overloads Shared Function HttpGet(ByVal url As String, ByRef cookie As CookieContainer, ByVal message As String, ByRef form As NSCanDislay) As String
        form.DisplayMessage("【アクセス開始】" & message)
        'ミクシー対策_http通信に二回失敗するとIPブロックされる
        RequestCommon(form, url)

        Dim html As String = NSUtils.HttpGetHtml(url, EncodingUTF8, cookie, REQUEST_TIMEOUT * 1000)
        form.DisplayMessage("【アクセス完了】" & message & "・・・" & INTERVAL & "秒間休憩します。")
        System.Threading.Thread.Sleep(INTERVAL * 1000)

        Return html
    End Function

    ''' <summary>
    ''' Same as the overload above, but decodes the response with the given encoding instead of
    ''' UTF-8.
    ''' </summary>
    Public Overloads Shared Function HttpGet(ByVal url As String, ByRef cookie As CookieContainer, ByVal message As String, ByRef form As NSCanDislay, ByVal enc As Encoding) As String
        form.DisplayMessage("【アクセス開始】" & message)
        'ミクシー対策_http通信に二回失敗するとIPブロックされる
        RequestCommon(form, url)

        Dim html As String = NSUtils.HttpGetHtml(url, enc, cookie, REQUEST_TIMEOUT * 1000)
        form.DisplayMessage("【アクセス完了】" & message & "・・・" & INTERVAL & "秒間休憩します。")
        System.Threading.Thread.Sleep(INTERVAL * 1000)

        Return html
    End Function

    ''' <summary>
    ''' Skips any path that already exists. Because HttpGet_ImgStore deletes cut-off copies, an
    ''' existing file can be taken as a finished download.
    ''' </summary>
    Public Shared Sub HttpGet_ImgStoreOnce(ByVal url As String, ByRef cookie As CookieContainer, ByVal path As String, ByVal message As String, ByRef form As PAForm)
        If Not File.Exists(path) Then
            HttpGet_ImgStore(url, cookie, path, message, form)
        End If
    End Sub
    Public Shared Sub HttpGet_ImgStore(ByVal url As String, ByRef cookie As CookieContainer, ByVal path As String, ByVal message As String, ByRef form As PAForm)
        form.DisplayMessage("【アクセス開始】" & message)
        'ミクシー対策_http通信に二回失敗するとIPブロックされる
        RequestCommon(form, url)

        Dim stream As Stream = Nothing
        Dim out As FileStream = Nothing
        ' Set only after the last byte is written. The Finally block reads it to decide whether
        ' the output file is kept.
        Dim completed As Boolean = False
        Try
            NSUtils.HttpGetStream(url, stream, cookie, REQUEST_TIMEOUT * 1000)
            out = New FileStream(path, FileMode.Create, FileAccess.Write)
            Dim i As Integer
            While True
                ' ReadByte returns -1 at end of stream. Any other value is 0..255, so
                ' Convert.ToByte cannot overflow.
                i = stream.ReadByte()
                If i = -1 Then Exit While
                out.WriteByte(Convert.ToByte(i))
            End While
            completed = True

            form.DisplayMessage("【アクセス完了】" & message & "・・・" & INTERVAL & "秒間休憩します。")
            System.Threading.Thread.Sleep(INTERVAL * 1000)
        Catch ex As WebException
            Throw ex
        Finally
            If out IsNot Nothing Then
                out.Close()
                ' A copy cut off part way is removed, so a later run fetches the picture again.
                If Not completed Then File.Delete(path)
            End If
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' RequestCommon runs before the start message here, unlike the GET helpers, and also tags the
    ''' access-log line with "(Post)".
    ''' </summary>
    Friend Shared Function HttpPost(ByVal url As String, ByVal params As Hashtable, ByRef cookie As CookieContainer, ByVal message As String, ByRef form As PAForm, ByVal enc As System.Text.Encoding, Optional ByVal responseHeader As NSMap = Nothing) As String
        'ミクシー対策_http通信に二回失敗するとIPブロックされる
        RequestCommon(form, url, params)
        form.DisplayMessage("【アクセス開始】" & message)
        Dim html As String = NSUtils.HttpPost(url, enc, params, cookie, REQUEST_TIMEOUT * 1000)
        form.DisplayMessage("【アクセス完了】" & message & "・・・" & INTERVAL & "秒間休憩します。")
        System.Threading.Thread.Sleep(INTERVAL * 1000)
        Return html
    End Function
    ''' <summary>
    ''' Defaults the encoding to UTF-8.
    ''' </summary>
    Friend Shared Function HttpPost(ByVal url As String, ByVal params As Hashtable, ByRef cookie As CookieContainer, ByVal message As String, ByRef form As PAForm, Optional ByVal responseHeader As NSMap = Nothing) As String
        Return HttpPost(url, params, cookie, message, form, EncodingUTF8, responseHeader)
    End Function
    ''' <summary>
    ''' Called once per HTTP request, so the permission counter falls by exactly one for each access
    ''' attempt.
    ''' </summary>
    Private Shared Sub RequestCommon(ByRef form As PAForm, ByVal url As String, Optional ByVal postParams As Hashtable = Nothing)

        If Not IsNothing(postParams) Then
            Dim sb As New Text.StringBuilder
            For Each key As String In postParams.Keys
                sb.Append(String.Format("{0}={1}&", key, postParams.Item(key)))
            Next
            ' Only the URL and a "(Post)" marker are logged, never the posted values.
            WriteAddTextPA(PATH_AccLog, "[ACC  ] " & DateTime.Now.ToString & " " & url & " (Post)" & vbCr)
        Else
            WriteAddTextPA(PATH_AccLog, "[ACC  ] " & DateTime.Now.ToString & " " & url & vbCr)

        End If

        PAPermission.DecrementRemainderDL()
        form.LabelRemainderRequestCount.Text = PAPermission.GetRemainderRequest
        ' Update forces the label to repaint now, because the calling thread then blocks in the
        ' request and in Thread.Sleep.
        form.LabelRemainderRequestCount.Update()
    End Sub

    ''' <summary>
    ''' Throws PAException when the page opts out of robots, which stops the caller before any
    ''' further automated access.
    ''' </summary>
    Friend Shared Sub CheckAccessAllowed(ByVal html As String)
        If html.Contains(NOROBOT_KEYWORD) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "このサイトは[<meta name=""Robots"" content=""noindex,nofollow"">]が指定されています。自動アクセスを拒否するSNSと判断します。")
        End If
    End Sub

    ''' <summary>
    ''' The login form decides the type. PNE2 needs all four field markers and is tested first. FC2
    ''' needs its own three. Any page matching neither gets the catch-all label.
    ''' </summary>
    Friend Shared Function ClassificationSNS(ByVal html As String, ByRef form As NSCanDislay) As String
        If html.Contains("name=""m""") AndAlso _
            html.Contains("name=""username""") AndAlso _
            html.Contains("name=""password""") AndAlso _
            html.Contains("action=""./""") Then
            Return "PNE2"

        ElseIf html.Contains("name=""email""") AndAlso _
            html.Contains("name=""password""") AndAlso _
            html.Contains("action=""/exec/public/login/login/""") Then
            Return "FC2"

        Else
            Return "その他の形式のサイト"
        End If
    End Function

#End Region

    '######## 以後 SNS別 ########

#Region "PNE2"

    '########※プロフィール変更者,ニックネーム以外を返す

#Region "DL"

    ''' <summary>
    ''' Returns the member id as a Double. It throws PAException if credentials are empty, login
    ''' fails, the site opts out of robots, or the profile pages do not have the expected layout.
    ''' </summary>
    Public Shared Function DLCommon(ByVal login_user_name As String, ByVal login_password As String, ByRef cookie As CookieContainer, ByRef form As PAForm)
        Dim currentSettings As PASettings = PACfg.GetCurrentSettings()
        ' Empty user name or empty password is rejected before any request is sent.
        If login_user_name = "" Or login_password = "" Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "ログイン情報が未入力です。")
        End If


        '########ログイン

        Dim params As Hashtable = New Hashtable
        ' The extension setting chooses the login flow. Only the exact value "login.mixi" selects
        ' the alternate branch, and the default "non" takes the standard form post.
        Dim extend As String = PACfg.GetExtensions("PAUtils.DLCommon.1", "non")
        Dim html As String
        Dim login_check As String
        If extend = "login.mixi" Then
            params.Item("email") = login_user_name
            params.Item("password") = login_password
            ' Login is confirmed by a marker in the returned page: a logout link for this branch,
            ' a header-logout parameter for the other.
            html = PAWebBrowserForm.HttpPost("http://mixi.jp/", "login_form", params, cookie, "ログイン", form)
            login_check = "a title=""ログアウト"" href=""http://mixi.jp/logout.pl"""
        Else
            params.Item("m") = "pc"
            params.Item("a") = "do_o_login"
            params.Item("login_params") = ""
            params.Item("username") = login_user_name
            params.Item("password") = login_password
            html = PAUtils.HttpPost(PACfg.UrlBase, params, cookie, "ログイン", form)
            login_check = "a=do_inc_page_header_logout"
        End If

        ' A response without the logout marker is treated as a failed login, whatever the HTTP
        ' status.
        If html.Contains(login_check) = False Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "ログインに失敗しました。")
        End If

        'SNS運営者がアクセス拒否を指定している場合例外を発生させる。
        If html.Contains(PAUtils.NOROBOT_KEYWORD) Then
            Throw New PAException("TYPE_INVALIDATE_OPERATION", "このサイトは[<meta name=""Robots"" content=""noindex,nofollow"">]が指定されています。自動アクセスを拒否するSNSと判断します。")
        End If


        'スタイルシート取得
        Dim extends_xhtml_style As String
        extends_xhtml_style = PACfg.GetExtensions("PAUtils.1", "xhtml_style.php")
        Try
            ' Fetched only while the CSS file is missing. A WebException here is non-fatal: it is
            ' written to warning.log and the login continues.
            If Not File.Exists(PACfg.PathCss) Then
                WriteTextPA(PACfg.PathCss, PAUtils.HttpGet(PACfg.UrlBase & extends_xhtml_style, cookie, extends_xhtml_style, form))
            End If
        Catch ex As WebException
            ' WriteTextPA overwrites, so warning.log keeps only the latest stylesheet failure.
            WriteTextPA(Path.Combine(PAUtils.PATH_APP_ROOT, "warning.log"), extends_xhtml_style & "の取得に失敗")
        End Try

        'マイページ確認後,member_idを取得する。(index_work/my_onwerに 値は格納せず,すぐ値を返す)'
        Dim member_id As Double
        Dim memberPageHtml As String = PAUtils.HttpGet(PACfg.UrlBase & "?m=pc&a=page_h_prof", cookie, "『マイページ確認』", form)
        ' Val parses the leading number of the captured text, e.g. "1234" gives 1234. It returns 0
        ' when the capture is empty or not numeric, and that case is checked next.
        member_id = Val(NSUtils.PickoutText(memberPageHtml, "target_c_member_id=(.*?)</p>"))
        If member_id = 0 Then
            Throw New PAException("TYPE_INVALIDATE_FORMAT", "『マイページ確認』")
        End If

        'プロフィール項目取得
        ' prof_itemsのDL

        Dim path_prof_items As String = Path.Combine(PACfg.PathSnsRoot, "prof_items.txt")
        ' The profile item list is downloaded only while this file is absent, so later runs reuse
        ' it.
        If Not File.Exists(path_prof_items) Then

            Dim prof_items_html As String = PAUtils.HttpGet(PACfg.UrlBase & "?m=pc&a=page_h_config_prof", cookie, "『プロフィール項目一覧』", form)
            ' An empty result means the expected Center block was not found. That is taken as an
            ' FC2 site, which uses the configured default items instead.
            prof_items_html = NSUtils.PickoutMidWithoutEscape(prof_items_html, "<div id=""Center"">", "</div><!-- Center -->")
            Dim prof_items_text As New Text.StringBuilder
            If prof_items_html <> "" Then
                If prof_items_html.Contains("<h3>プロフィール変更</h3>") = False Then
                    Throw New PAException("TYPE_INVALIDATE_FORMAT", "『プロフィール項目一覧』")
                End If
                Dim list As List(Of String) = NSUtils.PickoutTexts(prof_items_html, "<th>(.*?)</th>")
                For Each item As String In list
                    ' Removes the required-field marker, so "<strong>※</strong>生まれた年 " becomes
                    ' "生まれた年". The next checks then turn it into "年齢".
                    item = item.Replace("<strong>※</strong>", "").Trim
                    If item = "検索設定" Then
                        '検索設定は"◎"の羅列で意味をなさないので無視する。
                        Continue For
                    ElseIf item = "ニックネーム" Then
                        Continue For
                    ElseIf item = "生まれた年" Then
                        item = "年齢"
                    End If

                    prof_items_text.Append(item).Append(vbCrLf)
                Next

            Else
                'FC2モード
                For Each item As String In getProfItems()
                    ' Items are written one per line, separated by CRLF.
                    prof_items_text.Append(item).Append(vbCrLf)
                Next
            End If
            WriteTextPA(PACfg.PathProfItems, prof_items_text.ToString)
        End If

        'フォームを更新
        PAForm.TextBoxMemberId.Text = member_id
        ' Writes to the form's default instance, not the form argument, and repaints it right
        ' away.
        PAForm.TextBoxMemberId.Update()

        Return member_id
    End Function
#End Region


    ''' <summary>
    ''' The setting is split on commas. The default yields seven items, and empty fields from
    ''' doubled commas are kept.
    ''' </summary>
    Public Shared Function getProfItems() As String()
        Return PACfg.GetExtensions("PAUtils.2", "年齢,誕生日,性別,血液型,現住所,出身地,自己紹介").Split(","c)
    End Function

    ''' <summary>
    ''' Copies template text to disk, taking the extension-folder copy first through ReadResource.
    ''' </summary>
    Public Shared Sub WriteResourceToFile(ByVal file_path As String, ByVal resource_name As String)
        WriteTextPA(file_path, ReadResource(resource_name))
    End Sub

    'リンク情報の解析
    'imgリスト,userリスト

    Public Shared Function GetImgIdListFromPhotoUL(ByVal text As String) As List(Of String)
        ' Collects image file names from links such as "./img.php?filename=abc.jpg&amp;m=pc",
        ' which gives "abc.jpg".
        Dim imgIdList As New List(Of String)

        Dim ulList As List(Of String) = NSUtils.PickoutTexts(text, "<ul class=""photo"">(.*?)</ul>")
        ' More than one photo list aborts with the whole page in the message. No photo list
        ' returns an empty list, never Nothing.
        If ulList.Count > 1 Then
            Throw New ApplicationException("複数の写真グループが検出されました。" & text)
        ElseIf ulList.Count > 0 Then
            Dim imgIdList_t As List(Of String) = NSUtils.PickoutTexts(ulList.Item(0), "<a href=""\./img\.php\?filename=(.*?)&amp;m=pc")
            For Each val As String In imgIdList_t
                imgIdList.Add(val)
            Next
        End If

        Return imgIdList
    End Function
    ''' <summary>
    ''' Returns a two-item list, member id then nickname, or Nothing when the text has no member
    ''' home link.
    ''' </summary>
    Public Shared Function PickupUserIdName(ByVal text As String) As List(Of String)
        Dim memberListRaw As String = NSUtils.PickoutText(text, "<a href=""\./\?m=pc\&amp;a=page_f_home\&amp;target_c_member_id=[0-9]*?"">(.*?)</a>")
        If memberListRaw = "" Then
            Return Nothing
        End If
        ' The id pattern needs digits followed directly by '">', so
        ' "target_c_member_id=42">Taro</a>" gives "42", and the nickname pattern gives "Taro".
        Dim memberId As String = NSUtils.PickoutText(text, "target_c_member_id=([0-9]*?)"">")
        Dim nickname As String = NSUtils.PickoutText(text, "target_c_member_id=[0-9]*?"">(.*?)</a>")
        Dim retList As New List(Of String)
        retList.Add(memberId)
        retList.Add(nickname)
        Return retList
    End Function

    '-------  obs-----
    Public Shared Function NicknameWithLink(ByRef nicknameWithLinkCache As NSMap, ByVal nickname As String, ByVal member_id As String) As String
        ' The caller holds the cache through ByRef. The member folder is scanned once, and files
        ' added later are not seen until the caller resets the map to Nothing.
        If IsNothing(nicknameWithLinkCache) Then
            nicknameWithLinkCache = New NSMap
            If Directory.Exists(PACfg.PathMemberWork()) Then
                For Each mpath As String In Directory.GetFiles(PACfg.PathMemberWork())
                    Dim fileName As String = New FileInfo(mpath).Name
                    If fileName.StartsWith("m_prof_") AndAlso fileName.EndsWith(".html") Then
                        nicknameWithLinkCache.Put(fileName, fileName)
                    End If
                Next
            End If
        End If

        ' For id 42 this checks for "m_prof_42.html". If the file exists, the result links to
        ' "../member_work/f_m_42.html". Otherwise it is the nickname followed by "id=42" in small
        ' text.
        If nicknameWithLinkCache.ContainsKey("m_prof_" & member_id & ".html") Then
            Return "<a href='../member_work/f_m_" & member_id & ".html'>" & nickname & "</a>"
        Else
            Return nickname & "<small>id=" & member_id & "</small>"
        End If
    End Function

    ''' <summary>
    ''' base and name are joined by plain concatenation, so base needs a trailing separator. The
    ''' root always gets one, so "C:\data2\x" is not taken as inside "C:\data\". Base "C:\data\"
    ''' with name "..\x" resolves to "C:\x" and returns False.
    ''' </summary>
    Friend Shared Function IsInsideFolder(base As String, name As String) As Boolean
        Dim root As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(base), ".", base))
        If Not root.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
            root = root & IO.Path.DirectorySeparatorChar
        End If
        ' GetFullPath collapses ".." segments before the prefix comparison.
        Dim target As String = IO.Path.GetFullPath(base & name)
        Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Like IsInsideFolder, but both paths lose trailing separators first. A path equal to the root
    ''' also counts.
    ''' </summary>
    Friend Shared Function IsUnderDir(ByVal baseDir As String, ByVal name As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir)).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Dim combined As String = baseDir & name
        Dim full As String = System.IO.Path.GetFullPath(If(combined = "", ".", combined)).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        ' Base "C:\data" with name "\sub" gives "C:\data\sub", which returns True. With name "2\x"
        ' it gives "C:\data2\x", which is neither the root nor under "C:\data\", so it returns
        ' False.
        Return full.Equals(root, StringComparison.OrdinalIgnoreCase) OrElse full.StartsWith(root & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Appends one timestamped line to log.txt.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal text As String)
        WriteAddTextPA(PATH_Log, "[ERROR] " & DateTime.Now.ToString & " " & text & vbCr)
    End Sub

    ''' <summary>
    ''' Writes two lines: the short message, then ToString, which adds the exception type and stack
    ''' trace.
    ''' </summary>
    Public Shared Sub WriteErrorLog(ByVal e As Exception)
        WriteAddTextPA(PATH_Log, "[ERROR] " & DateTime.Now.ToString & " " & e.Message & vbCr)
        WriteAddTextPA(PATH_Log, "[ERROR] " & DateTime.Now.ToString & " " & e.ToString & vbCr)

    End Sub

#Region "obs"

    ''' <summary>
    ''' All text file I/O in this class goes through these wrappers, so every file uses the same
    ''' UTF-8 encoding.
    ''' </summary>
    Public Shared Sub WriteTextPA(ByVal path As String, ByVal text As String)
        NSUtils.WriteText(path, text, EncodingUTF8)
    End Sub

    Public Shared Sub WriteAddTextPA(ByVal path As String, ByVal text As String)
        NSUtils.WriteAddText(path, text, EncodingUTF8)
    End Sub

    Public Shared Function ReadTextPA(ByVal filepath As String)
        Return NSUtils.ReadText(filepath, EncodingUTF8)
    End Function

#End Region

    ''' <summary>
    ''' A same-named file in the extension folder overrides the embedded resource, but only when
    ''' current settings exist and the folder is present.
    ''' </summary>
    Public Shared Function ReadResource(ByVal resource_name As String) As String
        Call zenviTor.NSSw.s("ReadResource")
        Dim text As String = ""
        '########templete(resource_name)のDL
        If PACfg.existCurrentSettings AndAlso Directory.Exists(PACfg.PathExtensionDir()) Then
            'リクエストを打つ前に「拡張機能フォルダ」に要求するファイルがあればそれを優先する。
            Dim flist As List(Of FileInfo) = New List(Of FileInfo)
            NSUtils.GetFileInfoAll(PACfg.PathExtensionDir(), flist)
            ' The loop does not stop at the first match, so with duplicate names in subfolders the
            ' last file listed wins. The name comparison is exact.
            For Each f As FileInfo In flist
                If f.Name = resource_name Then
                    text = ReadTextPA(f.FullName)
                End If
            Next
        End If

        ' An empty override file counts as not found, so the embedded resource is used instead.
        If text <> "" Then
            Return text
        End If

        ' Embedded resources are named with the root namespace prefix; "x.html" becomes
        ' "drasaRel.x.html".
        resource_name = "drasaRel." & resource_name

        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' GetManifestResourceStream returns Nothing for an unknown name, and the StreamReader
        ' constructor then throws ArgumentNullException.
        Dim sr As StreamReader = New StreamReader(asm.GetManifestResourceStream(resource_name), EncodingUTF8)

        Dim result As String = sr.ReadToEnd()
        sr.Close()
        zenviTor.NSSw.p("ReadResource")
        Return result
    End Function

#End Region

End Class

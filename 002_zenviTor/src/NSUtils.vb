' Shared helpers for version checks against built-in constants, regex matching and capture
' extraction, delimiter-based string cutting, file and folder IO, key=value property parsing, XML
' object persistence, HTTP GET and POST with optional cookies, and Windows Forms message, input
' and file dialogs. The helpers are independent except where they chain: PickoutText builds on
' PickoutTexts, PickoutMidWithoutEscape on PickoutAfter then PickoutBefore, ReadProperties and
' ReadPropertiesFromResource on the text readers plus CreateProperty, and HttpGetHtml on
' HttpGetStream. Streams are closed in Finally blocks, and IO and web exceptions pass on to the
' caller.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Every member is Shared or a constant, so the class holds no instance state and is used without
''' creating an object.
''' </summary>
Public Class NSUtils

    ''' <summary>
    ''' このバージョンの構成マジックナンバー
    ''' </summary>
    Public Const C_VER1 As Integer = 1
    ''' <summary>
    ''' このバージョンの構成マジックナンバー
    ''' </summary>
    Public Const C_VER2 As Integer = 2
    ''' <summary>
    ''' このバージョンの構成マジックナンバー
    ''' </summary>
    Public Const C_VER3 As Integer = 0

    ''' <summary>
    ''' Anchored at both ends, so the whole string must be one or more ASCII letters or digits; an
    ''' empty string does not match.
    ''' </summary>
    Public Const PATTERN_AlphaNum As String = "^[0-9a-zA-Z]+$"
    ''' <summary>
    ''' Anchored at both ends: an optional leading "s", then http or https, "://", and one or more
    ''' of the listed URL characters, so any space or non-ASCII character makes the whole test fail.
    ''' </summary>
    Public Const PATTERN_URL As String = "^s?https?://[-_.!~*'()a-zA-Z0-9;/?:@&=+$,%#]+$"
    ''' <summary>
    ''' Quoted runs are consumed whole by the first two alternatives, so a "&gt;" inside a single-
    ''' or double-quoted attribute value does not end the tag early.
    ''' </summary>
    Public Const PATTERN_HTML_TAG As String = "<(""[^""]*""|'[^']*'|[^'"">])*>"

    ''' <summary>
    ''' バージョンが読み込み可能かの検証
    ''' </summary>
    ''' <param name="ver1">読み込み対象バージョン</param>
    ''' <param name="ver2">読み込み対象バージョン</param>
    ''' <param name="ver3">読み込み対象バージョン</param>
    ''' <returns>可能な場合 true(以外ない場合)</returns>
    Public Shared Function ChkVer(ByVal ver1 As Integer, ByVal ver2 As Integer, ByVal ver3 As Integer) As Boolean
        ' Compares part by part, major first: a lower part returns True at once, a higher one
        ' False, and only an equal part moves on to the next. Example: (1,1,9) gives True at the
        ' minor step since 1 < 2; (1,2,1) gives False at the last step; (0,9,9) gives True at the
        ' first step.
        If ver1 < C_VER1 Then
            Return True
        ElseIf ver1 > C_VER1 Then
            Return False
        Else

            If ver2 < C_VER2 Then
                Return True
            ElseIf ver2 > C_VER2 Then
                Return False
            Else

                If ver3 < C_VER3 Then
                    Return True
                ElseIf ver3 > C_VER3 Then
                    Return False
                End If
                ' Reached only when all three parts equal the constants, so the same version is
                ' also readable.
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' 正規表現によるパターン一致を検証する
    ''' </summary>
    ''' <param name="text">対象文字列 nullの場合はエラー</param>
    ''' <param name="pattern">パターン文字列 nullの場合はエラー</param>
    ''' <returns>マッチした場合 true</returns>
    Public Shared Function IsMatchPattern(ByVal text As String, ByVal pattern As String) As Boolean
        ' Uses default Regex options, so unlike the helpers below the match is case-sensitive and
        ' "." does not cross newlines.
        Return Regex.IsMatch(text, pattern)
    End Function

    ''' <summary>
    ''' 正規表現をもとに置換を行う
    ''' </summary>
    ''' <param name="text">置換検索文字列</param>
    ''' <param name="pattern">置換対象検索パターン</param>
    ''' <param name="replacement">置換文字列</param>
    ''' <returns>置換された文字列</returns>
    Public Shared Function RegexRplace(ByVal text As String, ByVal pattern As String, ByVal replacement As String) As String
        ' IgnoreCase makes letters match either case, and Singleline lets "." match line breaks,
        ' so a pattern can span several lines of text; the Regex is built anew on each call.
        Dim regex As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Return regex.Replace(text, replacement)
    End Function

    ''' <summary>
    ''' 正規表現をもとに文字列を抽出する
    ''' </summary>
    ''' <param name="text">抽出元検索文字列</param>
    ''' <param name="pattern">検索パターン</param>
    ''' <returns>最初にマッチした文字列 マッチしない場合""</returns>
    Public Shared Function PickoutText(ByVal text As String, ByVal pattern As String) As String
        ' Because PickoutTexts keeps only capture group 1, this returns group 1 of the first
        ' match; "" comes back both when nothing matches and when that group captured an empty
        ' string.
        Dim results As List(Of String) = PickoutTexts(text, pattern)
        If results.Count > 0 Then
            Return results(0)
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    '''　正規表現をもとに文字列を抽出する
    ''' </summary>
    ''' <param name="text">抽出元検索文字列</param>
    ''' <param name="pattern">検索パターン</param>
    ''' <returns>マッチした全ての文字列リスト マッチしない場合件数0のList</returns>
    Public Shared Function PickoutTexts(ByVal text As String, ByVal pattern As String) As List(Of String)
        Dim results As New List(Of String)

        Dim regex As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Dim matchs As MatchCollection = regex.Matches(text)
        For Each match As Match In matchs
            ' Only group 1 is kept, so the pattern needs at least one capture group; without one
            ' each match adds an empty string. Example: text "a=1;b=2" with pattern "=(\d)" gives
            ' {"1", "2"}.
            results.Add(match.Groups(1).Value)
        Next

        Return results
    End Function
    ''' <summary>
    ''' グループキャプチャーパターンで文字列を抽出する
    ''' </summary>
    ''' <param name="text">抽出元文字列</param>
    ''' <param name="pattern">キャプチャー先パターン</param>
    ''' <returns>グループ番号をキーとした、キャプチャーされた文字列のマップ。パターンが1度だけ一致しない場合は例外となる。</returns>
    Public Shared Function PickoutGroup(ByVal text As String, ByVal pattern As String) As NSMap

        Dim regex As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Dim matchs As MatchCollection = regex.Matches(text)

        'パターンが1つ検出されていること
        If matchs.Count <> 1 Then
            Throw New Exception("パターンが1度も検出できないか、複数回一致しました。：" & pattern)
        End If
        Dim match As Match = matchs(0)

        Dim i As Integer
        Dim caps As New NSMap

        ' Groups includes group 0, the whole match, so key "0" holds the full matched text and
        ' keys "1", "2" and so on hold the capture groups in order; i starts at 0 by default.
        For Each group As Group In match.Groups
            'キャプチャーが1つであること
            If group.Captures.Count <> 1 Then
                Throw New Exception("グループキャプチャーの個数が不正です。" & group.Captures.Count)
            End If
            caps.Put(i.ToString, group.Value)
            i += 1
        Next

        Return caps
    End Function

    ''' <summary>
    ''' 文字列の前部分を抽出する
    ''' </summary>
    ''' <param name="text">元文字列</param>
    ''' <param name="delimiter">前文字列末</param>
    ''' <returns>区切り文字がない場合、""</returns>
    Public Shared Function PickoutBefore(ByVal text As String, ByVal delimiter As String) As String
        ' Cuts at the first occurrence. Example: "k=v=w" with "=" gives "k"; a delimiter at
        ' position 0 also yields "", the same as a missing one.
        Dim p As Integer = text.IndexOf(delimiter)
        If p = -1 Then Return ""
        Return text.Substring(0, p)
    End Function
    ''' <summary>
    ''' 文字列の後部分を抽出する
    ''' </summary>
    ''' <param name="text">元文字列</param>
    ''' <param name="delimiter">後文字列冒頭</param>
    ''' <returns>区切り文字がない場合、""</returns>
    Public Shared Function PickoutAfter(ByVal text As String, ByVal delimiter As String) As String
        ' Cuts after the last occurrence. Example: "a/b/c" with "/" gives "c".
        Dim p As Integer = text.LastIndexOf(delimiter)
        If p = -1 Then Return ""
        Return text.Substring(p + delimiter.Length)
    End Function
    ''' <summary>
    ''' エスケープされていない区切り文字で分離された文字列の間にある文字列を抽出する
    ''' </summary>
    ''' <param name="text">元文字列</param>
    ''' <param name="delimiter1">前区切り文字</param>
    ''' <param name="delimiter2">後区切り文字</param>
    ''' <returns>区切りが少なくとも一つ存在しない場合は""</returns>
    Public Shared Function PickoutMidWithoutEscape(ByVal text As String, ByVal delimiter1 As String, ByVal delimiter2 As String) As String
        ' After takes the text behind the last delimiter1, then Before keeps what precedes the
        ' first delimiter2 in that remainder. Example: "[a][b]" with "[" and "]" gives "b]" and
        ' then "b"; if either delimiter is missing the result is "".
        text = PickoutAfter(text, delimiter1)
        text = PickoutBefore(text, delimiter2)
        Return text
    End Function
    ''' <summary>
    ''' 区切られた文字列をStringの配列に分割します
    ''' </summary>
    ''' <param name="str">文字列</param>
    ''' <param name="delimiter">区切り文字列</param>
    ''' <returns>分割された、Stringの配列</returns>
    Public Shared Function Separate(ByVal str As String, ByVal delimiter As String) As String()
        ' Splits at the first occurrence only, into exactly two parts, so later delimiters stay in
        ' the second part. Example: "a,b,c" with "," gives {"a", "b,c"}; a missing delimiter
        ' throws instead of returning one part.
        Dim i As Integer = str.IndexOf(delimiter)
        If i = -1 Then
            Throw New Exception("区切り文字が含まれないため文字列を分割できません。" & str & "[" & delimiter & "]")
        End If

        Dim s1 As String = str.Substring(0, i)
        ' The length argument equals all remaining characters, so s2 is everything after the
        ' delimiter and may be "".
        Dim s2 As String = str.Substring(i + delimiter.Length, str.Length - i - delimiter.Length)

        Dim ss As String() = {s1, s2}
        Return ss
    End Function
    ''' <summary>
    ''' 渡されたパスのフォルダを作成する
    ''' </summary>
    ''' <param name="path">作成するフォルダのパス</param>
    ''' <remarks>既にフォルダが存在する場合は何もしない。</remarks>
    Public Shared Sub MkDirAll(ByVal path)
        ' CreateDirectory also creates every missing parent folder and does nothing when the
        ' folder already exists.
        System.IO.Directory.CreateDirectory(path)
    End Sub
    ''' <summary>
    ''' 渡されたパスのフォルダ内のファイル、
    ''' サブディレクトリを全て削除する
    ''' </summary>
    ''' <param name="path">フォルダのパス</param>
    ''' <remarks>
    ''' use [System.IO]
    ''' </remarks>
    Public Shared Sub ClearDirAll(ByVal path)
        ' Only the contents are removed; the folder at path itself remains.
        Dim currentDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(path)

        ' ファイルを全て削除
        Dim file As System.IO.FileInfo
        For Each file In currentDir.GetFiles()
            ' The Delete call below would fail on a read-only file, so its attributes are reset to
            ' 0 first, which also drops any other attribute flags.
            If (file.Attributes And IO.FileAttributes.ReadOnly) = _
     System.IO.FileAttributes.ReadOnly Then
                '読み取り専用属性があればはずす
                file.Attributes = 0
            End If
            file.Delete()
        Next

        ' 再帰的に呼び出す
        Dim dir As System.IO.DirectoryInfo
        For Each dir In currentDir.GetDirectories()
            ' The subfolder is emptied by recursion first, because the parameterless
            ' DirectoryInfo.Delete only removes an empty directory.
            ClearDirAll(dir.FullName)
            dir.Delete()
        Next
    End Sub
    ''' <summary>
    ''' ファイルにテキストを書き込む
    ''' </summary>
    ''' <param name="path">対象ファイルパス</param>
    ''' <param name="text">書き込む文字列</param>
    ''' <param name="enc">書き込み文字コード</param>
    ''' <remarks>指定されたファイルが存在しない場合、新規作成される。</remarks>
    Public Shared Sub WriteText(ByVal path As String, ByVal text As String, ByVal enc As System.Text.Encoding)

        ' SW starts as Nothing so the Finally block closes it only if the writer was created;
        ' closing also flushes the written text to disk.
        Dim SW As System.IO.StreamWriter = Nothing
        Try
            '書き込むファイルが既に存在している場合は、上書きする
            SW = New System.IO.StreamWriter(path, False, enc)
            '対象に書き込み
            SW.Write(text)
        Catch ex As System.IO.IOException
            Throw ex
        Finally
            If Not SW Is Nothing Then
                '閉じる
                SW.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' ファイルにテキストを追記する
    ''' </summary>
    ''' <param name="path">対象ファイルパス</param>
    ''' <param name="text">追記する文字列</param>
    ''' <param name="enc">書き込み文字コード</param>
    ''' <remarks>指定されたファイルが存在しない場合、新規作成される。</remarks>
    Public Shared Sub WriteAddText(ByVal path As String, ByVal text As String, ByVal enc As System.Text.Encoding)

        ' Same flow as WriteText, except the True append flag keeps the existing content and
        ' writes after it.
        Dim SW As System.IO.StreamWriter = Nothing
        Try
            '書き込むファイルが既に存在している場合は、末尾に追記する
            SW = New System.IO.StreamWriter(path, True, enc)
            '対象に書き込み
            SW.Write(text)
        Catch ex As System.IO.IOException
            Throw ex
        Finally
            If Not SW Is Nothing Then
                '閉じる
                SW.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' ファイルからテキストを読み込み
    ''' </summary>
    ''' <param name="path">対象ファイルパス</param>
    ''' <param name="enc">対象ファイルの文字コード</param>
    ''' <returns>読み込みテキスト</returns>
    Public Shared Function ReadText(ByVal path As String, ByVal enc As System.Text.Encoding) As String

        Dim returnTxt As String = ""
        Dim SR As System.IO.StreamReader = Nothing
        Try
            '対象を読み込む
            Dim fs As New System.IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ' The StreamReader owns fs, so closing SR also closes the underlying file stream.
            SR = New System.IO.StreamReader(fs, enc)

            '読み込む
            returnTxt = SR.ReadToEnd
            'ファイルを閉じる
            SR.Close()

        Catch ex As System.IO.IOException
            Throw ex
        Finally
            If Not SR Is Nothing Then
                '閉じる
                SR.Close()
            End If
        End Try

        Return returnTxt
    End Function

    ''' <summary>
    ''' The resource is looked up in the manifest of the assembly that contains this code, and the
    ''' name must match its manifest name exactly; a missing name yields a Nothing stream, on which
    ''' the StreamReader constructor throws.
    ''' </summary>
    Public Shared Function ReadTextFromResource(ByVal resourceName As String, ByVal enc As System.Text.Encoding) As String
        Dim myAssembly As System.Reflection.Assembly = _
            System.Reflection.Assembly.GetExecutingAssembly()

        'Assembly内からリソースを読み込む
        Dim sr As New IO.StreamReader( _
            myAssembly.GetManifestResourceStream(resourceName), _
            enc)
        Dim returnTxt As String = sr.ReadToEnd()
        sr.Close()

        Return returnTxt
    End Function

    Public Shared Function ReadProperties(ByVal path As String) As Hashtable
        ' Property files are always decoded as UTF-8; the text is parsed by CreateProperty.
        Return CreateProperty(ReadText(path, System.Text.Encoding.UTF8))
    End Function
    Public Shared Function ReadPropertiesFromResource(ByVal resourceName As String) As Hashtable
        Return CreateProperty(ReadTextFromResource(resourceName, System.Text.Encoding.UTF8))
    End Function

    ''' <summary>
    ''' Lines are split on CR LF only, so a file with bare LF endings is treated as one line whose
    ''' value runs on past the first "=".
    ''' </summary>
    Private Shared Function CreateProperty(ByVal text As String) As Hashtable
        Dim retProp As New Hashtable
        Dim list As New List(Of String)
        For Each line As String In Split(text, vbCrLf)
            ' Blank lines, lines starting with "#" and lines without "=" are skipped.
            If String.IsNullOrEmpty(line) OrElse line.StartsWith("#") OrElse line.IndexOf("=") = -1 Then
                Continue For
            End If
            ' The key is everything before the first "=" and the value everything after it, with
            ' no trimming. Example: "a=b=c" gives key "a" and value "b=c"; " a = b" keeps the
            ' spaces in both.
            Dim key As String = PickoutBefore(line, "=")
            Dim val As String = line.Substring(key.Length + 1)
            ' A repeated key throws rather than overwriting the earlier value.
            If retProp.ContainsKey(key) Then
                Throw New Exception("プロパティのキーが重複しています。 key=" & key)
            End If
            retProp.Add(key, val)
        Next
        Return retProp
    End Function

    ''' <summary>
    ''' ファイルパス内の全てのファイル情報を取得する
    ''' </summary>
    ''' <param name="path">ファイルパス</param>
    ''' <param name="files">ファイル情報のリスト</param>
    Public Shared Sub GetFileInfoAll(ByVal path As String, ByRef files As List(Of System.IO.FileInfo))
        ' Results are appended to the caller's list, which must already exist; a missing folder
        ' adds nothing. Each folder's own files are added before those of its subfolders, depth
        ' first.
        Dim currentDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(path)

        If Not currentDir.Exists Then
            Exit Sub
        End If

        ' ファイルを全て取得
        Dim file As System.IO.FileInfo
        For Each file In currentDir.GetFiles()
            files.Add(file)
        Next

        ' 再帰的に呼び出す
        Dim dir As System.IO.DirectoryInfo
        For Each dir In currentDir.GetDirectories()
            GetFileInfoAll(dir.FullName, files)
        Next
    End Sub
    ''' <summary>
    ''' XMLシリアライズ
    ''' </summary>
    ''' <param name="filePath">保存先パス</param>
    ''' <param name="obj">オブジェクト</param>
    Public Shared Sub WriteObject(ByVal filePath As String, ByVal obj As Object)

        ' obj.GetType is needed to build the serializer, so Nothing is rejected up front.
        If IsNothing(obj) Then
            Throw New Exception("保存するオブジェクトがNothingです。")
        End If

        ' FileMode.Create replaces any existing file; the stream is opened before Try so the
        ' Finally block can always close it.
        Dim fs As New IO.FileStream( _
            filePath, IO.FileMode.Create)

        Try
            'シリアライズ
            Dim sz As New XmlSerializer(obj.GetType)
            sz.Serialize(fs, obj)
        Catch ex As Exception
            Throw ex
        Finally
            fs.Close()
        End Try

    End Sub

    ''' <summary>
    ''' XMLデシリアライズ
    ''' </summary>
    ''' <param name="filePath">保存されたファイルのパス</param>
    ''' <param name="objType">生成するオブジェクトの型</param>
    ''' <returns>生成されたオブジェクト ファイルが存在しない場合Nothing</returns>
    Public Shared Function ReadObject(ByVal filePath As String, ByVal objType As Type) As Object
        ' A missing file returns Nothing instead of throwing, so callers must check for it before
        ' casting to objType.
        If Not IO.File.Exists(filePath) Then
            Return Nothing
        End If

        Dim fs As New IO.FileStream( _
            filePath, IO.FileMode.Open)

        Try
            'デシリアライズ
            Dim sz As New XmlSerializer(objType)

            ' Returning from inside Try still runs the Finally block, so the file is closed after
            ' deserialization finishes.
            Return sz.Deserialize(fs)

        Catch ex As Exception
            Throw ex
        Finally
            fs.Close()
        End Try
    End Function

    ''' <summary>
    ''' URLからHTMLを取得する
    ''' </summary>
    ''' <param name="url">HTMLのURL</param>
    ''' <returns>HTML文字列</returns>
    Public Shared Function HttpGetHtml(ByVal url As String, ByVal enc As System.Text.Encoding, Optional ByRef cookie As System.Net.CookieContainer = Nothing, Optional ByVal timeout As Integer = 10000) _
        As String

        ' HttpGetStream fills st through its ByRef parameter; both reader and stream are closed in
        ' Finally. timeout is in milliseconds, so the default waits 10 seconds.
        Dim st As IO.Stream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try

            HttpGetStream(url, st, cookie, timeout)

            sr = New System.IO.StreamReader(st, enc)

            Return sr.ReadToEnd()
        Catch ex As System.Net.WebException
            Throw ex
        Finally
            If Not sr Is Nothing Then
                sr.Close()
            End If
            If Not st Is Nothing Then
                st.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' The caller receives the response stream and must close it. A CookieContainer passed in is
    ''' attached to the request so it sends stored cookies and collects any the server sets; Nothing
    ''' sends and keeps none.
    ''' </summary>
    Public Shared Sub HttpGetStream(ByVal url As String, ByRef resStream As System.IO.Stream, Optional ByRef cookie As System.Net.CookieContainer = Nothing, Optional ByVal timeout As Integer = 10000)

        Try
            'ResponseからStreamを取得
            Dim httpReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            httpReq.CookieContainer = cookie
            httpReq.Timeout = timeout

            Dim httpRes As System.Net.WebResponse = httpReq.GetResponse()

            resStream = httpRes.GetResponseStream()

        Catch ex As System.Net.WebException
            Throw ex
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' HTTPでPOSTを行う
    ''' </summary>
    ''' <param name="url">POST先の作業対象URL</param>
    ''' <param name="params">パラメータ</param>
    ''' <returns>POST後に取得できたHTML</returns>
    Public Shared Function HttpPost(ByVal url As String, ByVal enc As System.Text.Encoding, ByVal params As Hashtable, Optional ByRef cookie As System.Net.CookieContainer = Nothing, Optional ByVal timeout As Integer = 10000) As String
        'サーバに送信するパラメータ "param1=value1&param2=value2" の形式
        Dim pstr As String = ""
        ' Pairs are joined as key=value& with a trailing "&", values inserted as given with no URL
        ' encoding, and the order follows Hashtable enumeration. Example: a=1 and b=2 give
        ' "a=1&b=2&" or "b=2&a=1&".
        For Each key As String In params.Keys
            pstr += String.Format("{0}={1}&", key, params(key))
        Next

        'ASCIIを推奨 同じ文字数なら ASCIIの方が速度が良い？
        Dim sendBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(pstr)

        Dim rs As IO.Stream = Nothing
        Dim sr As IO.StreamReader = Nothing
        Try
            'Requestの作成
            Dim httpReq As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)

            'POST送信するデータの長さを指定
            httpReq.Method = "POST"
            httpReq.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength must equal the number of bytes written to the request stream below.
            httpReq.ContentLength = sendBytes.Length

            'Cookie
            httpReq.CookieContainer = cookie
            httpReq.Timeout = timeout

            'データを送信するためのStreamを取得し、書き込む
            ' The request body must be closed before GetResponse sends it; Using closes it also
            ' when the write fails.
            Using st As IO.Stream = httpReq.GetRequestStream()
                st.Write(sendBytes, 0, sendBytes.Length)
            End Using

            'サーバーからの応答を受信するためのWebResponseを取得
            Dim httpRes As System.Net.WebResponse = httpReq.GetResponse()

            'ResponseからStreamを取得
            rs = httpRes.GetResponseStream()

            ' The response is decoded with enc, separately from the ASCII request body.
            sr = New System.IO.StreamReader(rs, enc)

            Dim resTxt As String = sr.ReadToEnd()

            ' Closed here before returning; the second Close in Finally does nothing more.
            sr.Close()

            Return resTxt
        Catch ex As System.Net.WebException
            Throw ex
        Finally
            If Not sr Is Nothing Then
                sr.Close()
            End If
            If Not rs Is Nothing Then
                rs.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' はい、いいえの質問のメッセージダイアログを表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <returns>はいを押した場合 true</returns>
    Public Shared Function MsgConfirm(ByVal message As String) As Boolean
        ' The asterisk system sound plays before the modal dialog; only the Yes button gives True.
        System.Media.SystemSounds.Asterisk.Play()
        Dim res As DialogResult = MessageBox.Show(message, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        Return (res = Windows.Forms.DialogResult.Yes)
    End Function

    ''' <summary>
    ''' OKボタンのみのお知らせメッセージダイアログを表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Public Shared Sub MsgInfo(ByVal message As String)
        ' MsgWarn and MsgErr below follow the same form, differing only in caption and icon.
        MessageBox.Show(message, "お知らせ", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub MsgWarn(ByVal message As String)
        MessageBox.Show(message, "ご注意", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Public Shared Sub MsgErr(ByVal message As String)
        MessageBox.Show(message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    'TopMost
    ''' <summary>
    ''' はい、いいえの質問のメッセージダイアログをトップに表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <returns>はいを押した場合 true</returns>
    Public Shared Function MsgConfirmTop(ByVal message As String) As Boolean
        System.Media.SystemSounds.Asterisk.Play()
        ' DefaultDesktopOnly shows the box on the active desktop without an owner window, and
        ' Button1 preselects Yes.
        Dim res As DialogResult = MessageBox.Show(message, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question _
                                                  , MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly _
                                                  )

        Return (res = DialogResult.Yes)
    End Function

    ''' <summary>
    ''' OKボタンのみのお知らせメッセージダイアログをトップに表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Public Shared Sub MsgInfoTop(ByVal message As String)
        ' The Top variants differ from the plain ones only by preselecting the first button and
        ' using DefaultDesktopOnly.
        MessageBox.Show(message, "お知らせ", MessageBoxButtons.OK, MessageBoxIcon.Information _
                        , MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly _
                        )
    End Sub

    'TopMost
    ''' <summary>
    ''' OKボタンのみのお知らせ(警告)メッセージダイアログをトップに表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Public Shared Sub MsgWarnTop(ByVal message As String)
        MessageBox.Show(message, "ご注意", MessageBoxButtons.OK, MessageBoxIcon.Warning _
                        , MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly _
                        )
    End Sub

    'TopMost
    ''' <summary>
    ''' OKボタンのみのエラーメッセージダイアログをトップに表示する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Public Shared Sub MsgErrTop(ByVal message As String)
        MessageBox.Show(message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error _
                        , MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly _
                        )
    End Sub

    ''' <summary>
    ''' ユーザーフォームを表示し、入力を促す
    ''' </summary>
    ''' <param name="message">ユーザー通知メッセージ</param>
    ''' <param name="defaultValue">デフォルト入力値</param>
    ''' <returns>入力された値</returns>
    Public Shared Function InputDialog(ByVal message As String, ByVal defaultValue As String) As String
        ' InputBox returns "" when the user cancels, so cancelling cannot be told apart from an
        ' empty entry.
        Return InputBox(message, "入力してください", defaultValue)
    End Function

    ''' <summary>
    ''' Nothing arguments become "", letting the dialog use its own start folder and an empty name;
    ''' a FileInfo is returned only when the user confirms with OK, otherwise Nothing.
    ''' </summary>
    Public Shared Function GetFilePathWithUI(ByRef owner As Form, ByVal defaultDir As String, ByVal defaultFileName As String) As System.IO.FileInfo

        Dim fd As OpenFileDialog = New OpenFileDialog()

        'はじめのフォルダを指定する
        'はじめに「ファイル名」で表示される文字列を指定する
        If defaultDir Is Nothing Then
            fd.InitialDirectory = ""
        Else
            fd.InitialDirectory = defaultDir
        End If
        If defaultFileName Is Nothing Then
            fd.FileName = ""
        Else
            fd.FileName = defaultFileName
        End If

        'ダイアログを表示する
        Dim select_result As DialogResult = fd.ShowDialog(owner)

        '何が選択されたか調べる
        If select_result = DialogResult.OK Then
            '選択されたファイルを返す
            Return New System.IO.FileInfo(fd.FileName)
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function GetFolderPathWithUI(ByRef owner As Form, ByVal defaultDir As String) As System.IO.DirectoryInfo

        ' The root is fixed to the Desktop, so browsing is limited to folders under it, and
        ' defaultDir is preselected; any result other than OK returns Nothing.
        Dim fd As FolderBrowserDialog = New FolderBrowserDialog

        'ダイアログの説明を指定する
        fd.Description = "フォルダを指定してください。"
        'ルートフォルダを指定する
        'デフォルトでDesktop
        fd.RootFolder = System.Environment.SpecialFolder.Desktop
        'はじめに選択されるパスを指定する
        fd.SelectedPath = defaultDir
        'フォルダを作成するボタンを表示する
        fd.ShowNewFolderButton = True

        'ダイアログを表示する
        If fd.ShowDialog(owner) = DialogResult.OK Then

            Return New System.IO.DirectoryInfo(fd.SelectedPath)

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 文字列がNothingの時にデフォルト値を返す
    ''' </summary>
    ''' <param name="value">評価文字列</param>
    ''' <param name="dValue">代替文字列</param>
    ''' <returns>評価文字列がNothingの場合代替文字列</returns>
    Public Shared Function DefaultValue(ByVal value As String, ByVal dValue As String) As String
        ' Only Nothing is replaced; an empty string is returned as it is.
        If value Is Nothing Then
            Return dValue
        Else
            Return value
        End If
    End Function
    ''' <summary>
    ''' リストがNothingの時にデフォルト値を返す
    ''' </summary>
    ''' <param name="list">評価リスト</param>
    ''' <param name="dList">代替リスト</param>
    ''' <returns>評価リストがNothingの場合代替リスト</returns>
    Public Shared Function DefaultList(ByVal list As List(Of String), ByVal dList As List(Of String)) As List(Of String)
        ' Returns the same list instance that was passed in, not a copy, and only Nothing is
        ' replaced.
        If list Is Nothing Then
            Return dList
        Else
            Return list
        End If
    End Function
End Class

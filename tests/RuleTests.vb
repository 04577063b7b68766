''' <summary>
''' Checks the program's shared rules without driving its window: how a login page is classified by
''' its form, how a page marked noindex,nofollow is refused, which exception kinds carry a title and
''' ask to be logged, that a picture download cut off midway leaves no file, and how the trial
''' licence counts saved diaries and spends requests. The download and trial tests run inside a Work
''' folder, because both touch the program's working directory and its selected SNS.
''' </summary>
Public Class RuleTests
    <Fact>
    Public Sub ClassifiesTheSiteByItsLoginForm()
        ' The two forms differ in their action and field names. Renaming the username field in the
        ' third assertion is enough to drop the page into the catch-all label.
        Dim pne As String = "<form action=""./""><input name=""m"" /><input name=""username"" /><input name=""password"" /></form>"
        Dim fc2 As String = "<form action=""/exec/public/login/login/""><input name=""email"" /><input name=""password"" /></form>"
        Assert.Equal("PNE2", PAUtils.ClassificationSNS(pne, Nothing))
        Assert.Equal("FC2", PAUtils.ClassificationSNS(fc2, Nothing))
        Assert.Equal("その他の形式のサイト", PAUtils.ClassificationSNS(pne.Replace("username", "user"), Nothing))
        ' A page without the robots meta tag passes without an exception. The same page with the
        ' tag prepended throws a PAException whose title starts with the invalid-operation prefix.
        PAUtils.CheckAccessAllowed(pne)
        Dim e As PAException = Assert.Throws(Of PAException)(Sub() PAUtils.CheckAccessAllowed("<meta name=""Robots"" content=""noindex,nofollow"">" & pne))
        Assert.StartsWith("不正な操作:", e.my_message)
    End Sub

    <Fact>
    Public Sub ExceptionsCarryTheirTitleAndWhetherToLog()
        Dim f As New PAException(PAException.TYPE_INVALIDATE_FORMAT, "x")
        ' Message joins the type constant's name and the detail with a colon. my_message joins the
        ' readable title and the detail instead.
        Assert.Equal("TYPE_INVALIDATE_FORMAT:x", f.Message)
        Assert.Equal("対応していない形式です。プログラムのカスタマイズが必要です。:x", f.my_message)
        Assert.True(f.must_log)
        Assert.True(New PAException(PAException.TYPE_AVOIDED_SAME_RESPONSE, "x").must_log)
        ' Only some kinds ask to be logged: the trial limit does not. TYPE_NONE has no title at
        ' all, so my_message is Nothing rather than a string.
        Assert.False(New PAException(PAException.TYPE_TRIAL_LIMIT, "x").must_log)
        Assert.Null(New PAException(PAException.TYPE_NONE, "x").my_message)
    End Sub

    <Fact>
    Public Sub APictureCutOffMidwayLeavesNoFile()
        Using w As New Work()
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            listener.Start()
            ' The server reads request lines up to the blank line and announces a chunked body. It
            ' sends one chunk of 10 bytes ("a" is hex for 10), then closes without the final
            ' zero-length chunk, so the client sees the body end early.
            Dim server As New Threading.Thread(Sub()
                                                   Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                                                       Dim stream As Net.Sockets.NetworkStream = client.GetStream()
                                                       Dim reader As New StreamReader(stream)
                                                       Do While reader.ReadLine() <> ""
                                                       Loop
                                                       Dim answer As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & vbCrLf & "a" & vbCrLf & "0123456789" & vbCrLf)
                                                       stream.Write(answer, 0, answer.Length)
                                                   End Using
                                               End Sub)
            server.Start()
            Dim target As String = Path.Combine(w.Dir, "cut.jpg")
            Dim url As String = "http://127.0.0.1:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port & "/img.php"
            ' The cut-off transfer must surface as a WebException, and cut.jpg must not exist
            ' afterwards, not even as a partial file.
            Assert.Throws(Of Net.WebException)(Sub() PAUtils.HttpGet_ImgStoreOnce(url, New Net.CookieContainer, target, "画像", w.Form()))
            Assert.False(File.Exists(target))
            listener.Stop()
        End Using
    End Sub

    <Fact>
    Public Sub TrialCountsSavedDiariesAndStopsAtZero()
        Using w As New Work()
            ' Seven list pages f_d_1 to f_d_7 and four diary pages d_1_1 to d_4_1 are saved before
            ' Init, and the trial then reports three diaries left.
            Directory.CreateDirectory(w.SnsPath("T1", "diary_work"))
            PACfg.GetInstance().AddSettings("T1", "http://127.0.0.1:1/", "PNE2")
            PACfg.ChangeSettings("T1")
            For i As Integer = 1 To 7
                File.WriteAllText(w.SnsPath("T1", "diary_work", "f_d_" & i & ".html"), "")
                If i <= 4 Then File.WriteAllText(w.SnsPath("T1", "diary_work", "d_" & i & "_1.html"), "")
            Next
            PAPermission.Init("user", "0000-00000")
            Assert.True(PAPermission.IsTrial())
            Assert.Equal(3, PAPermission.GetRemainderDiary())
            ' After three decrements the allowance is spent, so a fourth throws the trial-limit
            ' exception.
            For i As Integer = 1 To 3
                PAPermission.DecrementRemainder()
            Next
            Dim e As PAException = Assert.Throws(Of PAException)(Sub() PAPermission.DecrementRemainder())
            Assert.StartsWith("試用版の制限により処理できません。", e.my_message)
            ' A picture download spends one request from the separate request allowance.
            Dim requests As Integer = PAPermission.GetRemainderRequest()
            PAPermission.DecrementRemainderDL()
            Assert.Equal(requests - 1, PAPermission.GetRemainderRequest())
        End Using
    End Sub
End Class
